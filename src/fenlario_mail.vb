Imports System.Text.RegularExpressions
Imports System.Text
Imports System.IO
Imports System.Net.Sockets
Imports System.Windows.Forms

''' <summary>
''' Shared helpers for a POP3 mail client. One function runs a whole POP3 session that receives,
''' tracks and deletes messages. The others split raw messages into header and body, read header
''' fields, decode encoded words, build message ids and create mail folders.
''' </summary>
Public Class fenlario_mail

  'POP3でメール受信
  'strPopServerName  POPサーバ名
  '                  必須
  'intPortNumber  ポート番号
  '                  「110」
  'strUserId      ユーザーID
  '                  必須
  'strPassWord    パスワード
  '                  必須
  'blnRemainMail  メールを残すか
  '                  True  なんかのフラグにより残す
  '                  False 常に削除
  'intRemainDays  消さないでおく日数
  '                  (例)3を入れれば、3日経てば消す。
  'lngReceiveSizeMax 受信を抑止するサイズ
  '                  設定したバイト数より大きいメールは受信されない。
  'intTimeOut     受信に失敗したときに応答を待つ時間を指定する
  '               (例)20000 (1000で1秒)  通常20秒でタイムアウト
  '
  'いくつかのメール処理について本当はPOP3クラスを作成できるが
  'めんどうなので一つにしておく。
  '最終的にはメールのコントロールにPOP3クライアントなど受信する仕組みを素材とし
  'メール自体のコントロールをするクラスが欲しい。
  '
  Shared Function falstReceivePopMail(ByVal strPopServerName As String, ByVal intPortNumber As Integer, _
                        ByVal strUserId As String, ByVal strPassWord As String, _
                        ByVal blnRemainMail As Boolean, ByVal intRemainDays As Integer, _
                        ByVal lngReceiveSizeMax As Long, _
                        ByVal intTimeOut As Integer, _
                        Optional ByRef strPastItem As String = "", _
                        Optional ByRef strDeleteItem As String = "", _
                        Optional ByRef strErrorMessage As String = "") As ArrayList
    '                   過去このメーラで受信し、識別キーを作成した
    '                   もの。このキーをもとにすでにPOPサーバにおいて
    '                   受信の必要がないものに対して今後受信ができないように
    '                   しておく。
    Dim strMailHistory As String = strPastItem
    ' The history is a comma-separated list of ids from earlier runs and is sorted before being
    ' passed to the lookup helper.
    Dim strarrMailHistory() As String = strMailHistory.Split(",")
    Array.Sort(strarrMailHistory)
    ' The delete list is lower-cased because the ids built below are lower-cased too. The ByRef
    ' argument itself is changed, so the caller sees the lowered text until it is replaced at the
    ' end.
    strDeleteItem = strDeleteItem.ToLower
    Dim strarrMailDeleteList() As String = strDeleteItem.Split(",")
    Array.Sort(strarrMailDeleteList)
    ' Cleared so it can be rebuilt with only the ids kept on the server this run; on failure the
    ' catch block appends the old history back.
    strPastItem = ""
    Dim listMailReceived As ArrayList = New ArrayList
    Dim strResponseData As String = ""
    Dim client As TcpClient = New TcpClient
    ' These timeouts are in milliseconds and apply to each read and write on the stream, not to
    ' Connect.
    client.ReceiveTimeout = intTimeOut
    client.SendTimeout = intTimeOut
    ' True only while the PASS exchange is pending, so an exception raised there is reported as an
    ' account or password problem.
    Dim blnErrorInPassword As Boolean = False

    Try
      'TCP/IP はEndian 
      '2004.3.17 
      'TcpClient.Connect() への長時間のブロックを回避する方法はあるか?
      '.NET Compact Framework で TcpClient クラスを使ってプログラムを作成し、
      'デスクトップ 上でパソナルデバックしています。TcpClient.Connect() などの IP アドレスまたはドメイン名を使用してサーバー
      'に接続する 方法を呼び出すことで、例外が発生する 前に非常に長時間(約 21 秒)ブロック されます。経過時間を見ると、この遅延は非常に一定していますが、
      '接続が成立しないときに、Connect() に無限に時間をかけたくはありません。非ブロック の様式で
      'それを使った場合でも TcpClient へは非同期の Connect() 方法がないので、タイムアウトを設定する方法は見つかりません。Connect() 呼び出しに励起時間の制限を追加 する方法はあるでしょうか?
      client.Connect(strPopServerName, intPortNumber)
      Dim stream As NetworkStream = client.GetStream()
      ' Reads the server greeting. fstrReceiveData throws on a -ERR reply, so the session stops at
      ' the first refused command and goes to the catch block.
      strResponseData = fstrReceiveData(stream)

      pSendData(stream, "USER " + strUserId + vbCrLf)
      strResponseData = fstrReceiveData(stream)
      blnErrorInPassword = True
      pSendData(stream, "PASS " + strPassWord + vbCrLf)
      strResponseData = fstrReceiveData(stream)
      blnErrorInPassword = False
      pSendData(stream, "STAT" + vbCrLf)
      strResponseData = fstrReceiveData(stream)
      ' STAT answers '+OK count size', so element 1 is the message count; '+OK 3 4200' gives 3.
      Dim lngMailCount As Integer = _
        Integer.Parse(strResponseData.Split(" ")(1))

      pSendData(stream, "LIST" + vbCrLf)
      ' LIST is read as a multi-line reply, which fstrReceiveData treats as complete only at CRLF
      ' '.' CRLF.
      strResponseData = fstrReceiveData(stream, True)
      '受信データはすでにデリート（DELE）を実行している場合、
      'OKが返される。
      If strResponseData.TrimEnd().EndsWith("OK") Then
        ' When the text read so far ends in OK, one more single-line reply is read and used as the
        ' listing.
        strResponseData = fstrReceiveData(stream)
      End If
      Dim listMailContents As New ArrayList
      ' Splits on CR only, so lines after the first keep a leading LF.
      Dim strarrMailList() As String = strResponseData.Split(vbCr)
      Dim lngLoop As Integer

      For lngLoop = 0 To strarrMailList.Length - 1
        Dim strarrMailSize() As String = strarrMailList(lngLoop).Split(" ")
        ' A line is kept only when it has a second space-separated field and its first field is
        ' numeric. This drops the '+OK' status line and the closing '.' line.
        If strarrMailSize.Length >= 2 AndAlso IsNumeric(strarrMailSize(0)) Then
          listMailContents.Add(strarrMailList(lngLoop))
        Else
          strarrMailList(lngLoop) = ""
        End If
      Next

      ' Sizes are indexed by message number minus one. An entry stays 0 when the listed number
      ' does not equal its position; '1 500' and '2 800' fill index 0 with 500 and index 1 with
      ' 800.
      Dim listMailSize(listMailContents.Count - 1) As Integer
      For lngLoop2 As Integer = 0 To listMailContents.Count - 1
        Dim strarrMailSize() As String = listMailContents(lngLoop2).ToString.Split(" ")
        If lngLoop2 + 1 = Val(strarrMailSize(0)) Then
          listMailSize(lngLoop2) = CType(strarrMailSize(1), Integer)
        End If
      Next

      'サーバ上のメールは昇順になっている
      For lngLoop2 As Integer = 1 To lngMailCount
        ' Messages at or above the size limit are never retrieved and go straight to DELE in the
        ' else branch.
        If listMailSize(lngLoop2 - 1) < lngReceiveSizeMax Then
          Dim blnErrorFound As Boolean = False
          pSendData(stream, "RETR " + lngLoop2.ToString() + vbCrLf)
          '以下でエラーが起こる。要するに容量オーバーのメールのダウンロードを取り止めたいが
          '無理なのか。
          'Server:-ERR サーバー上のメールの大きさが制限を超えました。 給送出来ませんでした。
          strResponseData = fstrReceiveData(stream, True)
          ' Drops the '+OK' status line of the RETR reply, so the text starts at the first header
          ' line.
          strResponseData = strResponseData.Substring(strResponseData.IndexOf(vbCrLf) + 2)

          ' The date comes from the first Received header, or 1900/01/01 when there is none. It
          ' feeds both the id and the age check.
          Dim datDate As Date = fstrGetValueFromMailHeader(strResponseData, _MailHeaderItem.ReceivedDate)
          Dim strReceivedMailId As String = _
            fstrMakeMailId(strResponseData, listMailSize(lngLoop2 - 1), _
            datDate).ToLower
          ' A 'Mail-Id:' header line is prepended, so the returned message carries its own id.
          strResponseData = "Mail-Id: " + strReceivedMailId + vbCrLf + strResponseData


          '以前チェック対象となったメールかチェック
          Dim listHistorySearch As ArrayList
          listHistorySearch = fenlario.falstGetIndexs( _
                                              strarrMailHistory _
                                             , strReceivedMailId _
                                             , fenlario._MatchCondition.Equal _
                                             , False _
                                            )
          ' Only messages whose id is absent from the history are returned. Known messages are
          ' still checked for deletion below.
          If listHistorySearch.Count = 0 Then
            '今回新しくチェックされる可能性があるもの
            listMailReceived.Add(strResponseData)
          End If
          Dim lngDateStart As Long = datDate.ToLocalTime.ToBinary
          Dim lngDateEnd As Long = Now.ToBinary
          ' Converts the gap to days by dividing by 60*60*24 seconds and by 10,000,000 units per
          ' second; a difference of 864,000,000,000 gives 1.0.
          Dim dblDayPast As Double = (lngDateEnd - lngDateStart) / 60 / 60 / 24 / 10000000

          'メールの削除タイミング
          If blnRemainMail = False Then
            ' With blnRemainMail False, every retrieved message is marked. Otherwise only messages
            ' older than intRemainDays are marked; 3.5 days past with 3 days to keep marks it.
            blnErrorFound = True
            Debug.WriteLine("■メール削除（削除）：" + strReceivedMailId)
          ElseIf dblDayPast > intRemainDays Then
            blnErrorFound = True
            Debug.WriteLine("■メール削除（日数）：" + strReceivedMailId)
          End If

          Dim lngMailSearch() As Long
          ' An explicit request in the caller's delete list also marks the message; a Nothing
          ' result from the helper is treated as no match.
          lngMailSearch = fenlario.flngGetIndexs(strarrMailDeleteList, strReceivedMailId, fenlario._MatchCondition.Equal, False)
          If Not lngMailSearch Is Nothing Then
            blnErrorFound = True
            Debug.WriteLine("■メール削除（指示）：" + strReceivedMailId)
          End If

          If blnErrorFound = True Then
            ' Marked messages get DELE, which POP3 applies when QUIT ends the session. Marked ids
            ' are left out of the new history.
            pSendData(stream, "DELE " + lngLoop2.ToString() + vbCrLf)
            strResponseData = fstrReceiveData(stream)
          Else
            ' Each kept id is followed by a comma, so the history ends in ','; two kept ids give
            ' 'a,b,'.
            strPastItem = strPastItem & strReceivedMailId & ","
          End If
        Else
          ' Oversized messages are deleted unread and no id is made for them.
          pSendData(stream, "DELE " + lngLoop2.ToString() + vbCrLf)
          strResponseData = fstrReceiveData(stream)
          Debug.WriteLine("■メール削除（サイズ超過）")
        End If
      Next
      ' QUIT makes the server commit the DELE commands. An exception before this point skips QUIT,
      ' and the connection is only closed.
      pSendData(stream, "QUIT" + vbCrLf)
      strResponseData = fstrReceiveData(stream)

    Catch ex As Exception
      '途中で終わった場合は、以前の履歴も残す
      strPastItem = strPastItem & strMailHistory
      strErrorMessage = "Mail Received Error" + vbCrLf + ex.Message
      ' A failure during PASS replaces the generic text with an account and password message.
      If blnErrorInPassword Then
        strErrorMessage = "Mail Received Error" + vbCrLf + _
        "アカウントとパスワードを確認してください。"
      End If
    Finally
      client.Close()
    End Try
    ' The delete list handed back is reduced to the ids still present in the new history.
    strDeleteItem = fstrCheckDeleteItem(strPastItem, strDeleteItem)
    '現在のポップサーバー上のメールとと対比して受信済みメールをピックアップ
    'する。（strPastitem)


    '最終的に受信メールを次の３つに分ける
    '1.まだポップサーバー上にあり、過去このメーラーで受信されたメール
    '2.すでにポップサーバーから消されている。この受信メーラーでは
    '  まだ実際に受信していない
    '3.新たに受信された過去このメーラーで受信されていないメール


    Return listMailReceived
  End Function

  ''' <summary>
  ''' Returns, lower-cased and comma-terminated, each delete id that also appears in the received
  ''' list. For example, received 'a,b,' and delete 'b,c' give 'b,'. Either input empty yields ''.
  ''' </summary>
  Shared Function fstrCheckDeleteItem(ByVal strReceiveItem As String _
                    , ByVal strDeleteItem As String _
                    ) As String
    Dim strarrReceiveItem() As String
    Dim strarrDeleteItem() As String
    Dim strResult As String = ""

    If strReceiveItem <> "" AndAlso strDeleteItem <> "" Then
      strReceiveItem = strReceiveItem.ToLower
      strarrReceiveItem = strReceiveItem.Split(",")
      Array.Sort(strarrReceiveItem)
      strDeleteItem = strDeleteItem.ToLower
      strarrDeleteItem = strDeleteItem.Split(",")
      Array.Sort(strarrDeleteItem)

      Dim lngLoop As Long
      Dim lngSearch() As Long
      For lngLoop = 0 To strarrDeleteItem.Length - 1
        lngSearch = fenlario.flngGetIndexs(strarrReceiveItem, strarrDeleteItem(lngLoop), fenlario._MatchCondition.Equal, False)
        If Not lngSearch Is Nothing Then
          strResult = strResult + strarrDeleteItem(lngLoop) + ","
        End If
      Next
    End If
    Return strResult
  End Function

  ''' <summary>
  ''' Reads the From address and decoded Subject from the raw message, then builds the id with the
  ''' size and date through the overload below.
  ''' </summary>
  Shared Function fstrMakeMailId(ByVal strMail As String _
                               , intMailLength As Integer _
                               , ByVal datMailDate As Date _
                               ) As String
    Dim strFrom As String
    Dim strSubject As String
    strFrom = fstrGetValueFromMailHeader(strMail, _MailHeaderItem.From)
    strSubject = fstrGetValueFromMailHeader(strMail, _MailHeaderItem.Subject)
    Return fstrMakeMailId(strFrom, strSubject, intMailLength, datMailDate)
  End Function

  Shared Function fstrMakeMailId(ByVal strFrom As String _
                               , ByVal strSubject As String _
                               , intMailLength As Integer _
                               , ByVal datMailDate As Date _
                               ) As String
    Dim strTemp As String
    ' Fields are joined with no separator, with the size and date in their default string form,
    ' then hashed by fenlario.fstrMd5Text. Equal inputs therefore give equal text to hash.
    strTemp = strFrom & strSubject & intMailLength & datMailDate
    strTemp = fenlario.fstrMd5Text(strTemp)
    Return strTemp
  End Function

  ''' <summary>
  ''' Returns the text before the first blank line; the lazy header group stops at the first CRLF
  ''' CRLF. With no blank line the match fails and '' is returned.
  ''' </summary>
  Shared Function fstrGetMailHeader(ByVal strMessage As String) As String
    Dim mch As Match
    'newLine は"\r\n"にすると不都合がある場合に改行コードを識別するための
    '独自の文字型式にして使ってもよし。
    Const newLine As String = "\r\n"
    ' The VB string holds the escape text \r\n, which Regex reads as CR LF; Singleline lets '.'
    ' span lines.
    Const strRegex As String = "^(?<header>.*?)" + newLine + newLine + "(?<body>.*)$"
    Dim reg As Regex = New Regex(strRegex, RegexOptions.Singleline)
    mch = reg.Match(strMessage)
    'ヘッダとボディを分離
    Dim strHeader As String = mch.Groups("header").Value
    Return strHeader
  End Function

  ''' <summary>
  ''' Returns everything after the first blank line, using the same pattern as fstrGetMailHeader.
  ''' The result is empty when the message has no blank line.
  ''' </summary>
  Shared Function fstrGetMailBody(ByVal strMessage As String) As String
    Dim mch As Match
    'newLine は"\r\n"にすると不都合がある場合に改行コードを識別するための
    '独自の文字型式にして使ってもよし。

    Const newLine As String = "\r\n"
    '改行:	\r\n|\r|\n
    Const strRegex As String = "^(?<header>.*?)" + newLine + newLine + "(?<body>.*)$"
    Dim reg As Regex = New Regex(strRegex, RegexOptions.Singleline)
    mch = reg.Match(strMessage)
    'ヘッダとボディを分離
    Dim strBody As String = mch.Groups("body").Value
    Return strBody
  End Function

  ''' <summary>
  ''' Splits a multipart/mixed message into its parts using the boundary in its Content-Type header.
  ''' Any other message yields a one-element array holding its body.
  ''' </summary>
  Shared Function fstrSeparateMailBody(ByVal strMessage As String) As String()
    Dim reg As Regex
    Dim strarrResult() As String
    Dim listMultipart As New ArrayList

    ' Only a quoted boundary after 'multipart/mixed;' is recognised; other multipart types fall to
    ' the else branch.
    reg = New Regex("Content-Type:\s+multipart/mixed;\s+boundary=""(?<boundary>.*?)""", RegexOptions.IgnoreCase)
    Dim mch = reg.Match(strMessage)
    If Not mch.Groups("boundary").Value = "" Then
      Dim boundary As String = mch.Groups("boundary").Value
      Debug.WriteLine(boundary)

      '追加するArrayListの初期化
      'regexp default
      '.	改行(\r, \n)以外のすべての文字列	You can use .* as that.
      '?媊J段落を除く曖昧 （できるだけ短い）に一致 
      '*	前の文字列の0回以上の繰り返し 
      '(?<name>)	名前付き後方参照	正規表現の一致の名前付き後方参照 
      reg = New Regex("^.*?--" + Regex.Escape(boundary) + "\r\n(?:(?<multipart>.*?)--" + Regex.Escape(boundary) + "-*\r\n)+.*?$", RegexOptions.Singleline)
      ' The repeated group captures each part between boundary lines, so Captures holds one entry
      ' per part; two parts ending with '--B--' give two captures.
      mch = reg.Match(strMessage)
      Dim lngLoop As Integer
      For lngLoop = 0 To mch.Groups("multipart").Captures.Count - 1
        ' Empty captures are skipped.
        If Not mch.Groups("multipart").Captures(lngLoop).Value = "" Then
          Dim strMultipart As String = mch.Groups("multipart").Captures(lngLoop).Value
          listMultipart.Add(strMultipart)
        End If
      Next
    Else
      listMultipart.Add(fstrGetMailBody(strMessage))
    End If
    strarrResult = listMultipart.ToArray(GetType(String))

    Return strarrResult
  End Function

  ''' <summary>
  ''' Returns the header lines that start with the given field name, case-insensitively, in header
  ''' order. With an empty or Nothing name it returns every line. With blnValueOnly, the text after
  ''' the colon is taken through fenlario.fstrGetString.
  ''' </summary>
  Shared Function fstrGetValueFromMailHeader( _
                          ByVal strHeader As String _
                        , ByVal strItemName As String _
                        , ByVal blnValueOnly As Boolean _
                        ) As String()

    Dim strarrResult As String()
    'マルチラインに分割されている可能性
    'スペースTAB については行が継続されている可能性
    Dim strNewHeader As String = Regex.Replace(strHeader, "\r\n\s+", " ")
    If strItemName Is Nothing OrElse strItemName = "" Then
      '全てのアイテム
      strItemName = Nothing
    Else
      '指定されたアイテム
      If Not strItemName.EndsWith(":") Then
        ' The colon is appended so that 'To' matches only 'To:' and not longer field names
        ' starting with 'To'.
        strItemName = strItemName & ":"
      End If
      strItemName = strItemName.ToLower
    End If
    Dim listItems As New ArrayList
    ' Turning CRLF into LF before splitting handles either line ending.
    Dim strarrMailHeader As String() = strNewHeader.Replace(ControlChars.CrLf, ControlChars.Lf).Split(ControlChars.Lf)
    Dim lngLoop1 As Integer
    For lngLoop1 = 0 To strarrMailHeader.Length - 1
      Dim strItemData As String = strarrMailHeader(lngLoop1)
      Dim blnItemToAdd As Boolean = False
      If strItemName Is Nothing Then
        blnItemToAdd = True
      ElseIf strItemData.ToLower.StartsWith(strItemName) Then
        blnItemToAdd = True
      End If

      If blnItemToAdd = True Then
        Dim strValueToAdd As String = strItemData
        If blnValueOnly = True Then
          strValueToAdd = fenlario.fstrGetString(strItemData, ":", True, True)
        End If
        listItems.Add(strValueToAdd)
      End If
    Next

    strarrResult = listItems.ToArray(GetType(String))
    Return strarrResult
  End Function

  ''' <summary>
  ''' Returns one header value as text, chosen by kind. Address fields give a comma list of
  ''' addresses, Date and ReceivedDate a date in string form, and Subject and the content fields
  ''' decoded text. A missing field gives ''.
  ''' </summary>
  Shared Function fstrGetValueFromMailHeader( _
                          ByVal strHeader As String _
                        , ByVal enmValueType As _MailHeaderItem _
                        ) As String

    ' Turns CRLF '..' back into CRLF '.', undoing POP3 dot-stuffing at the start of lines.
    strHeader = Regex.Replace(strHeader, "\r\n\.\.", ControlChars.CrLf + ".")

    Dim strResult As String = ""
    Dim strItemName As String = ""
    Select Case enmValueType
      Case _MailHeaderItem.Bcc, _MailHeaderItem.Cc, _MailHeaderItem.From, _
           _MailHeaderItem.ReturnPath, _MailHeaderItem.To
        Select Case enmValueType
          Case _MailHeaderItem.Bcc
            strItemName = "Bcc"
          Case _MailHeaderItem.Cc
            strItemName = "Cc"
          Case _MailHeaderItem.From
            strItemName = "From"
          Case _MailHeaderItem.ReturnPath
            strItemName = "Return-Path"
          Case _MailHeaderItem.To
            strItemName = "To"
        End Select

        Dim strListAddress As String() = fstrGetValueFromMailHeader( _
                            strHeader, strItemName, True)
        ' All lines of the field are joined with commas before the addresses are pulled out.
        Dim strAddresses As String = fenlario.fstrConvineStringArray(strListAddress, ",")
        ' Each '<...>' part becomes one capture of the address group; 'A <a@x>, B <b@y>' gives
        ' 'a@x,b@y'.
        Dim reg As Regex = New Regex("(?:.*?<(?<address>.*?)>)+.*?$", _
                  RegexOptions.IgnoreCase)
        Dim mch As Match = reg.Match(strAddresses)
        strResult = ""
        ' Without angle brackets, text containing '@' is used with its spaces removed.
        If Not mch.Groups("address").Value = "" Then
          Dim lngLoop2 As Integer
          For lngLoop2 = 0 To mch.Groups("address").Captures.Count - 1
            If Not mch.Groups("address").Captures(lngLoop2).Value = "" Then
              Dim strCapture = mch.Groups("address").Captures(lngLoop2).Value
              strResult = strResult + strCapture + ","
            End If
          Next
        ElseIf strAddresses.Contains("@") Then
          '<>のないアドレスはそのまま
          strResult = strAddresses.Replace(" ", "")
        End If
        ' Drops the trailing comma added in the loop.
        If strResult.EndsWith(",") Then
          strResult = Mid(strResult, 1, strResult.Length - 1)
        End If
      Case _MailHeaderItem.Date
        strItemName = "Date"
        Dim strarrResponseDate() As String = fstrGetValueFromMailHeader(strHeader, strItemName, True)
        ' Only the first Date line is used. When there is none, the Received date is returned
        ' instead.
        If strarrResponseDate.Length > 0 Then
          Dim datResponseDate As Date = fenlario.fdatCDate(strarrResponseDate(0))
          strResult = datResponseDate
        Else
          '取れない場合には受信の時間を渡す。
          Return fstrGetValueFromMailHeader(strHeader, _MailHeaderItem.ReceivedDate)
        End If
      Case _MailHeaderItem.ReceivedDate
        ' Only the first Received header is read; its date is the text after the first ';' up to
        ' the line end.
        Dim lngStartPosition As Integer = strHeader.IndexOf("Received:")
        If lngStartPosition < 0 Then
          ' With no Received header this fixed date is returned, so the age check in
          ' falstReceivePopMail sees a very old message.
          strResult = "1900/01/01 00:00:00"
        Else
          ' IndexOf is zero-based and Mid is one-based, so adding 1 starts the text at
          ' 'Received:'.
          strHeader = Mid(strHeader, lngStartPosition + 1)
          ' The +2 makes Mid start right after the ';'; with ';' at index 10, Mid starts at
          ' position 12, which is index 11.
          lngStartPosition = strHeader.IndexOf(";") + 2
          strHeader = Mid(strHeader, lngStartPosition)
          lngStartPosition = strHeader.IndexOf(ControlChars.CrLf)
          If lngStartPosition > 0 Then
            ' Mid with a length equal to the CRLF index keeps exactly the characters before the
            ' CRLF.
            strHeader = Mid(strHeader, 1, lngStartPosition)
          End If
          Dim datReceive As Date = fenlario.fdatCDate(strHeader)
          strResult = datReceive
        End If
      Case _MailHeaderItem.Subject
        strItemName = "Subject"
        Dim strarrSubject() As String = fstrGetValueFromMailHeader(strHeader, strItemName, True)
        If strarrSubject.Length > 0 Then
          ' Only the first Subject line is decoded.
          strResult = fstrDecode(strarrSubject(0))
        End If
      Case _MailHeaderItem.ContentType, _MailHeaderItem.ContentTransferEncoding, _
           _MailHeaderItem.ContentDisposition
        Select Case enmValueType
          Case _MailHeaderItem.ContentType
            strItemName = "Content-Type"
          Case _MailHeaderItem.ContentTransferEncoding
            strItemName = "Content-Transfer-Encoding"
            'text/plain;
            '	charset="ISO-2022-JP"
          Case _MailHeaderItem.ContentDisposition
            strItemName = "Content-Disposition"
        End Select
        Dim strarrType() As String = fstrGetValueFromMailHeader(strHeader, strItemName, True)
        If strarrType.Length > 0 Then
          ' Only the first matching line is used, decoded like a Subject.
          strResult = fstrDecode(strarrType(0))
        End If
    End Select
    Return strResult
  End Function


  ''' <summary>
  ''' Reads one POP3 reply into a memory buffer and returns the decoded text. It throws when the
  ''' reply starts with -ERR, when the server closes mid-reply, or after too many empty reads.
  ''' </summary>
  Private Shared Function fstrReceiveData( _
                ByVal stream As NetworkStream _
              , ByVal multiLines As Boolean _
              , ByVal bufferSize As Integer _
              , ByVal enc As Encoding _
              , ByVal blnShowDetail As Boolean _
              ) As String
    Dim bytes As Byte() = New Byte(bufferSize - 1) {}
    Dim receivedSize As Integer
    Dim Response As String = ""
    Dim resStream As MemoryStream = New MemoryStream
    Dim lngError As Long = 0
    ' The loop goes on while data is waiting, or while a single-line or -ERR reply lacks its final
    ' CRLF, or while a multi-line reply lacks CRLF '.' CRLF. A LIST reply ending in '2 800' CRLF
    ' '.' CRLF stops it.
    Do
      receivedSize = stream.Read(bytes, 0, bytes.Length)
      resStream.Write(bytes, 0, receivedSize)
      ' The whole buffer is decoded again after every read, so a multi-byte sequence split across
      ' reads is decoded whole once it is complete.
      Response = enc.GetString(resStream.ToArray())
      '受信なしのーーーー
      If Response = "" Then
        lngError = lngError + 1
        ' Counts consecutive reads that leave the text empty and gives up after 1,000,000 of them.
        If lngError = 1000000 Then
          Throw New System.ApplicationException("Received Error")
        End If
      ElseIf receivedSize = 0 Then
        'サーバーが応答の途中で接続を閉じた
        Throw New System.ApplicationException("Received Error")
      Else
        lngError = 0
      End If
    Loop While stream.DataAvailable OrElse _
      ((Not multiLines OrElse Response.StartsWith("-ERR")) AndAlso _
      Not Response.EndsWith(ControlChars.CrLf)) OrElse _
      (multiLines AndAlso Not Response.StartsWith("-ERR") AndAlso _
      Not Response.EndsWith(ControlChars.CrLf + "." + _
      ControlChars.CrLf))
    resStream.Close()


    ' A -ERR reply becomes an exception, which falstReceivePopMail catches to end the session.
    If Response.StartsWith("-ERR") Then
      Throw New System.ApplicationException("Received Error")
    End If

    '受信データを短縮する。
    Dim strResponseData As String

    If blnShowDetail = False AndAlso Response.Length > 64 Then
      strResponseData = ControlChars.CrLf + _
      "■■■■■　短縮データ　■■■■■" + ControlChars.CrLf + _
       Mid(Response, 1, 64) + _
       ControlChars.CrLf + _
       "■■■■■■■■■■■■■■■■■" + ControlChars.CrLf
    Else
      strResponseData = Response

    End If

    ' Logs the full reply to the console with an 'S: ' prefix.
    Console.Write("S: " + Response)
    Return Response
  End Function

  Private Shared Function fstrReceiveData _
    ( _
    ByVal stream As NetworkStream, _
    ByVal multiLines As Boolean, ByVal bufferSize As Integer _
    ) As String
    ' Decodes replies with code page 50220, with detail on.
    Return fstrReceiveData(stream, multiLines, bufferSize, _
                Encoding.GetEncoding(50220), True)
  End Function

  Private Shared Function fstrReceiveData(ByVal stream As NetworkStream, _
          ByVal multiLines As Boolean) As String
    ' Reads in 256-byte chunks.
    Return fstrReceiveData(stream, multiLines, 256)
  End Function

  Private Shared Function fstrReceiveData(ByVal stream As NetworkStream) As String
    ' Used for single-line replies such as +OK status lines.
    Return fstrReceiveData(stream, False)
  End Function

  'エンコーディングを選択できるようにする
  Private Shared Sub pSendData(ByVal stream As NetworkStream, ByVal msg As String, _
            ByVal enc As Encoding)
    ' Encodes the command with the given encoding. The PASS command is logged with the password
    ' masked.
    Dim byteMessage As Byte() = enc.GetBytes(msg)
    stream.Write(byteMessage, 0, byteMessage.Length)
    If msg.StartsWith("PASS ") Then
      Console.Write("C: PASS ****" + vbCrLf)
    Else
      Console.Write("C: " + msg)
    End If
  End Sub

  Private Shared Sub pSendData(ByVal stream As NetworkStream, ByVal msg As String)
    ' With ASCII, characters outside ASCII in a user id or password are sent as '?'.
    pSendData(stream, msg, Encoding.ASCII)
  End Sub

  ''' <summary>
  ''' Creates Receive, Delete and Send subfolders under the parent and returns their paths, each
  ''' ending in a backslash, through the ByRef arguments. When the parent is missing it retries with
  ''' Application.UserAppDataPath. If that is missing too, it shows an error box and leaves the
  ''' paths unchanged.
  ''' </summary>
  Shared Sub pMakeMailFolder(ByVal strParentPath As String, ByRef ReceiveDir As String, ByRef SendDir As String, ByRef DeleteDir As String)
    Dim strDirStream As String

    If Directory.Exists(strParentPath) Then
      ' The backslash is added so that the subfolder names join to the parent path correctly.
      If strParentPath.EndsWith("\") = False Then
        strParentPath = strParentPath + "\"
      End If
      '受信フォルダ
      strDirStream = strParentPath + "Receive\"
      If Directory.Exists(strDirStream) = False Then
        Directory.CreateDirectory(strDirStream)
      End If
      ReceiveDir = strDirStream

      '削除フォルダ
      strDirStream = strParentPath + "Delete\"
      If Directory.Exists(strDirStream) = False Then
        Directory.CreateDirectory(strDirStream)
      End If
      DeleteDir = strDirStream

      '送信フォルダ
      strDirStream = strParentPath + "Send\"
      If Directory.Exists(strDirStream) = False Then
        Directory.CreateDirectory(strDirStream)
      End If
      SendDir = strDirStream
    Else
      strParentPath = Application.UserAppDataPath
      If Directory.Exists(strParentPath) Then
        ' The recursion ends after one level because this path is known to exist.
        pMakeMailFolder(strParentPath, ReceiveDir, SendDir, DeleteDir)
      Else
        Dim strMessage As String = "メールの保存フォルダが作成できません。"
        MessageBox.Show(strMessage, "メールフォルダ作成エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End If
    End If
  End Sub

  '2010年7月30日 改装
  Shared Function fstrDecode(ByVal encodedtext As String) As String
    'ISO-2022-JP→iso-2022-jp→string
    Dim strResult As String = ""
    ' Each pass copies the plain text before an encoded word, decodes the word, and loops on the
    ' text after it. The loop ends when no encoded word remains.
    While Not encodedtext = ""
      '改行:	\r\n|\r|\n
      Const strRegex As String = "^(?<preascii>.*?)" _
                    + "(?:=\?(?<charset>.+?)\?(?<encoding>.+?)" _
                    + "\?(?<encodedtext>.+?)\?=)+(?<postascii>.*?)$"
      Dim reg As Regex = New Regex(strRegex)
      Dim mch As Match = reg.Match(encodedtext)
      ' When any of the three parts is missing, the rest of the text is copied as it is and the
      ' loop ends.
      If mch.Groups("charset").Value = "" OrElse _
          mch.Groups("encoding").Value = "" OrElse _
          mch.Groups("encodedtext").Value = "" Then
        '終了場所
        strResult += encodedtext
        encodedtext = ""
      Else
        strResult += mch.Groups("preascii").Value
        Dim strEncoding As String = mch.Groups("encoding").Value.ToUpper
        ' Only B and Q encodings are decoded; any other letter is written back unchanged as its
        ' encoded word.
        If strEncoding = "B" OrElse strEncoding = "Q" Then
          Dim arrchBodyText As Char() = mch.Groups("encodedtext").Value.ToCharArray
          Dim byteBodyText As Byte()
          ' B is Base64. For Q, '_' becomes a space and each '=XX' a char with that hex code, and
          ' code page 28591 turns the string into bytes; '=41_B' gives the bytes for 'A B'.
          If strEncoding = "B" Then
            byteBodyText = Convert.FromBase64CharArray(arrchBodyText, 0, arrchBodyText.Length)
          Else
            'Q: "_" は空白、"=XX" は16進のバイト
            byteBodyText = Encoding.GetEncoding(28591).GetBytes(Regex.Replace(mch.Groups("encodedtext").Value.Replace("_", " "), _
                "=([0-9A-Fa-f]{2})", Function(m As Match) ChrW(Convert.ToInt32(m.Groups(1).Value, 16))))
          End If
          ' The bytes are decoded with the charset named in the word; GetEncoding throws on a name
          ' it does not know.
          Dim strBodyText As String = System.Text.Encoding.GetEncoding(mch.Groups("charset").Value).GetString(byteBodyText)
          ' A single space just before the encoded word is removed; 'Re: ' followed by a word
          ' becomes 'Re:' plus the decoded text.
          If strResult.Length > 0 AndAlso Right(strResult, 1) = " " Then
            strResult = Mid(strResult, 1, strResult.Length - 1)
          End If
          strResult += strBodyText
        Else
          strResult = strResult + "=?" + mch.Groups("charset").Value + "?" + _
                      mch.Groups("encoding").Value + "?" + _
                      mch.Groups("encodedtext").Value + "?="
        End If
        ' The text after the word becomes the input of the next pass.
        encodedtext = mch.Groups("postascii").Value
      End If
    End While
    Return strResult
  End Function


  '取扱の簡素化のために
  Public Enum _MailHeaderItem
    'メールアドレスに関するもの
    Bcc
    Cc
    [Date]
    From
    ''' <summary>
    ''' Read from the first Received header rather than from a field of its own name.
    ''' </summary>
    ReceivedDate
    ''' <summary>
    ''' Maps to the 'Return-Path' header.
    ''' </summary>
    ReturnPath
    Subject
    [To]
    'コンテンツ関連
    ContentType
    ''' <summary>
    ''' Maps to the 'Content-Transfer-Encoding' header.
    ''' </summary>
    ContentTransferEncoding
    ContentDisposition
  End Enum

End Class
