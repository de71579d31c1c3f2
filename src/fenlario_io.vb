' Static helpers for file input and output in a desktop app: writing and trimming text and log
' files, reading a whole text file with optional edge trimming, guessing a byte array's text
' encoding, and reading and writing fixed-length records addressed by a 1-based record number.
' Most text paths encode with code page 932, so text written by one helper reads back through
' another only when both use that code page. The record helpers come in pairs that share an offset
' rule and must be given the same record length: fblnRndAscWrite with fstrRndAscRead,
' fblnRndBinWrite with fstrRndBinRead, and prcRndAscWrite with fncstrRndAscRead. Many methods
' catch every exception and report failure as False, Nothing or an empty string, while others let
' exceptions reach the caller.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Public Class fenlario_io

#Region "テキストファイルライト"
  ''' <summary>
  ''' Writes Body followed by a line break, appending when Append is True and replacing the file
  ''' otherwise; any exception, such as a missing folder or a locked file, yields False instead of
  ''' propagating.
  ''' </summary>
  Public Shared Function fblnWriteString(ByVal Path As String, ByVal Append As Boolean, ByVal ec As Encoding, ByVal Body As String)
    Try
      Using sw As New System.IO.StreamWriter(Path, Append, ec)
        sw.WriteLine(Body)
      End Using
      Return True
    Catch Ex As Exception
      Return False
    End Try
  End Function
#End Region

#Region "バイナリーファイル操作"
  ''' <summary>
  ''' Writes the code page 932 bytes of strValue at byte offset intOffset. With blnNew the file is
  ''' truncated first; otherwise existing contents stay and only the bytes from the offset on are
  ''' overwritten. Returns False if the file cannot be opened or the write fails.
  ''' </summary>
  Public Shared Function fblnWriteRandomBinary(ByVal strFilename As String, ByVal strValue As String, ByVal intOffset As Integer, Optional ByVal intLength As Integer = 0, Optional ByVal blnNew As Boolean = False) As Boolean
    Dim e As Encoding = Encoding.GetEncoding(932)
    Dim bytes() As Byte = e.GetBytes(strValue)
    Dim fs As FileStream

    Try
      ' Zero means the full encoded length; a nonzero intLength writes that many bytes from the
      ' start of the encoded array, so the count is in bytes, not characters.
      If intLength = 0 Then
        intLength = bytes.Length
      ElseIf intLength < bytes.Length Then
      End If

      If blnNew = True Then
        fs = New FileStream(strFilename, FileMode.Create, FileAccess.Write)
      Else
        fs = New FileStream(strFilename, FileMode.OpenOrCreate, FileAccess.Write)
      End If

    Catch ex As Exception
      Return False
    End Try

    ' The stream is closed on both outcomes of this block, so the file handle is released before
    ' returning.
    Try
      fs.Seek(intOffset, SeekOrigin.Begin)
      fs.Write(bytes, 0, intLength)
      fs.Close()
      Return True
    Catch ex As Exception
      fs.Close()
      Return False
    End Try

  End Function
#End Region

#Region "ランダムアクセスファイルI/O"
  ''' <summary>
  ''' Reads 1-based record intRecNum from a file of fixed intRecLen-byte records and decodes it with
  ''' code page 932. Example: record 3 of 20-byte records starts at byte (3 - 1) * 20 = 40. Errors
  ''' on opening are not caught and reach the caller.
  ''' </summary>
  Public Shared Function fstrRndAscRead(ByVal strFilename As String, ByVal intRecNum As Integer, ByVal intRecLen As Integer) As String
    Dim bytes As Byte() = New Byte(intRecLen - 1) {}
    Dim encAsc As Encoding = Encoding.GetEncoding(932)

    Dim fs As FileStream = New FileStream(strFilename, FileMode.Open, FileAccess.Read)
    fs.Seek((intRecNum - 1) * intRecLen, SeekOrigin.Begin)
    ' If the file ends inside the record, fewer bytes are read and the rest of the zero-filled
    ' buffer decodes as NUL characters.
    fs.Read(bytes, 0, intRecLen)
    fs.Close()

    Return encAsc.GetString(bytes)
  End Function
#End Region

#Region "ファイル行数調整"
  ''' <summary>
  ''' Default form: keeps the last intLineCount lines and adds no padding when the text is shorter.
  ''' </summary>
  Public Shared Function fstrAdjustLineCount(ByVal strText As String, ByVal intLineCount As Integer) As String
    Return fstrAdjustLineCount(strText, intLineCount, True, False, True)
  End Function

  ''' <summary>
  ''' Cuts text to intLineCount lines, keeping the tail when blnCutHeadSide is True and the head
  ''' otherwise. Shorter text is padded with empty lines at the front or the end when
  ''' blnWithBlankLine is set, or is returned unchanged otherwise. A count of zero or less returns
  ''' the input as is.
  ''' </summary>
  Public Shared Function fstrAdjustLineCount(ByVal strText As String, ByVal intLineCount As Integer, ByVal blnCutHeadSide As Boolean, ByVal blnWithBlankLine As Boolean, ByVal blnBlankWithHeadSide As Boolean) As String
    If intLineCount <= 0 Then
      Return strText
    End If

    Dim strOutput As String
    Dim strCol() As String
    ' CRLF is folded to CR before splitting on CR, so CRLF and a bare CR both end a line, while a
    ' bare LF does not split.
    Dim strBody As String = strText.Replace(vbCrLf, vbCr)
    strCol = strBody.Split(vbCr)
    strOutput = ""

    If strCol.Length >= intLineCount Then
      Dim intStartCount As Integer
      Dim intEndCount As Integer

      ' Example with lines a, b, c, d and a count of 2: head-side cutting takes indexes 2 to 3 (c
      ' and d), and tail-side cutting takes 0 to 1 (a and b).
      If blnCutHeadSide = True Then
        intStartCount = strCol.Length - intLineCount
        intEndCount = intStartCount + intLineCount - 1
      Else
        intStartCount = 0
        intEndCount = intLineCount - 1
      End If

      For i As Integer = intStartCount To intEndCount
        ' Lets pending window messages run between iterations so the UI stays responsive on long
        ' texts.
        Application.DoEvents()
        strOutput = strOutput & strCol(i) & vbCrLf
      Next

      ' Removes the CRLF appended after the last kept line; the output uses CRLF between lines
      ' whatever the input used.
      strOutput = strOutput.TrimEnd(vbLf)
      strOutput = strOutput.TrimEnd(vbCr)
    Else
      If blnWithBlankLine = True Then
        Dim strBlank As String = ""
        ' Adds one CRLF per missing line, so two lines padded to five get three CRLFs. The padding
        ' is joined to the original strText, not to the normalized copy.
        For i As Integer = 1 To intLineCount - strCol.Length
          Application.DoEvents()
          strBlank = strBlank & vbCrLf
        Next
        If blnBlankWithHeadSide = True Then
          strOutput = strBlank & strText
        Else
          strOutput = strText & strBlank
        End If
      Else
        strOutput = strText
      End If

    End If

    Return strOutput

  End Function

#End Region

#Region "ログファイル基本出力"
  ''' <summary>
  ''' ログ１行保存
  ''' </summary>
  ''' <param name="strFilename">書き込み先</param>
  ''' <param name="strMessage">書き込み内容</param>
  Public Shared Sub pWriteLog(ByVal strFilename As String, ByVal strMessage As String)
    pWriteLog(strFilename, strMessage, True, True, False)
  End Sub

  ''' <summary>
  ''' Same as the full form, with appending on, no error dialog and no line limit.
  ''' </summary>
  Public Shared Sub pWriteLog(ByVal strFilename As String, ByVal strMessage As String, ByVal blnWithDateTime As Boolean)
    pWriteLog(strFilename, strMessage, blnWithDateTime, True, False)
  End Sub

  Public Shared Sub pWriteLog(ByVal strFilename As String, ByVal strMessage As String, ByVal blnWithDateTime As Boolean, _
    ByVal blnAppend As Boolean, ByVal blnShowErrorMessage As Boolean, Optional ByVal strApplicationName As String = "", _
    Optional ByVal intMaximunLineCount As Integer = 0)

    ' An empty path skips logging without any error.
    If strFilename = "" Then
      Return
    End If

    Try
      Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
      Dim strWriteLine As String = ""

      If blnWithDateTime Then
        Dim dtNow As DateTime = Now
        ' The timestamp prefix uses the local clock in the format shown and is followed by two
        ' spaces before the message.
        strWriteLine = dtNow.ToString("yyyy/MM/dd - HH:mm:ss  ")
      End If

      strWriteLine = strWriteLine & strMessage

      ' Trimming happens only when appending to an existing file with a positive limit. The
      ' other path appends when blnAppend is True and starts the file afresh when it is False.
      If blnAppend AndAlso _
        intMaximunLineCount > 0 AndAlso _
        System.IO.File.Exists(strFilename) Then

        Dim aryLineText As New ArrayList

        Using sr As _
          New System.IO.StreamReader(strFilename, enc)
          Do Until sr.EndOfStream
            aryLineText.Add(sr.ReadLine())
          Loop
        End Using

        ' When the file already holds the limit, it is rewritten with its last intMaximunLineCount
        ' - 1 lines plus the new one, so it ends with exactly the limit. Example: with a limit of
        ' 3 and five lines read, indexes 3 and 4 are kept, then the new line is added, making
        ' three lines in all.
        If aryLineText.Count >= intMaximunLineCount Then

          Using sw As New System.IO.StreamWriter(strFilename, _
            False, enc)

            For i As Long = aryLineText.Count - intMaximunLineCount + 1 To _
              aryLineText.Count - 1
              sw.WriteLine(aryLineText(CInt(i)))
            Next
            sw.WriteLine(strWriteLine)

          End Using

        Else

          Using sw As New System.IO.StreamWriter(strFilename, _
            True, enc)
            sw.WriteLine(strWriteLine)
          End Using

        End If

      Else

        Using sw As New System.IO.StreamWriter(strFilename, _
            blnAppend, enc)
          sw.WriteLine(strWriteLine)
        End Using

      End If
    Catch ex As Exception
      ' Without blnShowErrorMessage every failure is swallowed and the caller gets no signal.
      If blnShowErrorMessage = True Then
        Dim strMsg As String = "pWriteLog Error : " & vbCrLf & _
          ex.Message
        MessageBox.Show(strMsg, strApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
      End If
    End Try

  End Sub

#End Region

#Region "文字列で読み込み"
  ''' <summary>
  ''' ファイルの中身を全件取得する
  ''' </summary>
  ''' <param name="blnTrimSpace">行頭、行末にある半角空白を削除する</param>
  ''' <param name="blnTrimCrLf">行頭、行末にある改行を削除する</param>
  Public Shared Function fstrGetTextBody(ByVal strFilename As String, ByVal ec As Encoding, _
    ByVal blnTrimSpace As Boolean, ByVal blnTrimCrLf As Boolean) As String

    ' Returns the whole file decoded with ec, or Nothing when the file is absent or reading fails.
    Try
      If System.IO.File.Exists(strFilename) = True Then
        Dim strBody As String

        Using sr As New System.IO.StreamReader(strFilename, ec)
          strBody = sr.ReadToEnd()
        End Using

        Dim blnLoop As Boolean = True
        ' Trimming repeats because each call strips only one kind of character, so a space behind
        ' a line break survives a pass. Example with both flags on "CR LF space x space CR LF":
        ' pass one leaves "LF space x space", pass two leaves "space x", and pass three leaves
        ' "x".
        Do
          If blnTrimSpace Then
            strBody = strBody.Trim(" ")
          End If

          If blnTrimCrLf Then
            strBody = strBody.Trim(vbLf)
            strBody = strBody.Trim(vbCr)
          End If

          ' The flag is reset to True and cleared again if any trimmable character remains at
          ' either end, which makes the loop run again.
          blnLoop = True

          If blnTrimSpace Then
            If strBody.StartsWith(" ") OrElse strBody.EndsWith(" ") Then
              blnLoop = False
            End If
          End If

          If blnLoop AndAlso blnTrimCrLf Then
            If strBody.StartsWith(vbCr) OrElse strBody.EndsWith(vbCr) Then
              blnLoop = False
            End If
            If strBody.StartsWith(vbLf) OrElse strBody.EndsWith(vbLf) Then
              blnLoop = False
            End If
          End If
        Loop Until blnLoop = True

        Return strBody
      Else
        Return Nothing
      End If
    Catch ex As Exception
      Return Nothing
    End Try

  End Function

  ''' <summary>
  ''' Resolves the code page number to an Encoding and delegates. An unknown number throws here,
  ''' outside the callee's error handling, so the exception reaches the caller.
  ''' </summary>
  Public Shared Function fstrGetTextBody(ByVal strFilename As String, ByVal intEncodeNum As Integer, _
    ByVal blnTrimSpace As Boolean, ByVal blnTrimCrLf As Boolean) As String

    Dim ec As Encoding = Encoding.GetEncoding(intEncodeNum)

    Return fstrGetTextBody(strFilename, ec, blnTrimSpace, blnTrimCrLf)
  End Function

  ''' <summary>
  ''' Guesses the text encoding of raw bytes in stages, each returning as soon as it decides:
  ''' control bytes suggesting binary data, pure 7-bit text, escape sequences, and then a
  ''' byte-pattern tally among three multibyte schemes. Returns Nothing for binary data or a tied
  ''' tally. An empty array returns ASCII because no stage finds anything.
  ''' </summary>
  Public Shared Function GetCode(ByVal bytes As Byte()) As Encoding
    Dim b1 As Byte
    Dim b2 As Byte
    Dim b3 As Byte
    Dim b4 As Byte
    Dim pos As Integer
    Dim isBinary As Boolean

    ' バイナリ判定
    Dim length As Integer = bytes.Length
    isBinary = False
    For pos = 0 To length - 1
      b1 = bytes(pos)
      ' Any byte 0x00 to 0x06, 0x7F or 0xFF marks the data as binary, but a zero byte followed by
      ' a byte up to 0x7F returns UTF-16 at once. Example: bytes 00 41 return Encoding.Unicode,
      ' while 41 00 ends with the zero byte and is treated as binary.
      If b1 <= &H6 OrElse b1 = &H7F OrElse b1 = &HFF Then
        isBinary = True
        If b1 = &H0 AndAlso pos < length - 1 AndAlso bytes(pos + 1) <= &H7F Then
          ' UTF-16
          Return Encoding.Unicode
        End If
      End If
    Next
    If isBinary Then
      Return Nothing
    End If

    ' jis
    Dim isAscii As Boolean = True
    For pos = 0 To length - 1
      b1 = bytes(pos)
      ' Data with no escape byte and no byte at or above 0x80 is treated as plain ASCII.
      If b1 = &H1B OrElse &H80 <= b1 Then
        isAscii = False
        Exit For
      End If
    Next
    If isAscii Then
      Return Encoding.ASCII
    End If

    ' Looks for an escape byte followed by one of the listed sequences, all of which map to code
    ' page 50220. An escape in the last two bytes is not examined, and an unmatched escape falls
    ' through to the tally.
    For pos = 0 To length - 3
      b1 = bytes(pos)
      b2 = bytes(pos + 1)
      b3 = bytes(pos + 2)

      If b1 = &H1B Then

        ' ESC $ @
        If b2 = &H24 AndAlso b3 = &H40 Then
          Return Encoding.GetEncoding(50220)
        End If

        ' ESC $ B
        If b2 = &H24 AndAlso b3 = &H42 Then
          Return Encoding.GetEncoding(50220)
        End If

        ' ESC ( B
        ' ESC ( J
        If b2 = &H28 AndAlso (b3 = &H42 OrElse b3 = &H4A) Then
          Return Encoding.GetEncoding(50220)
        End If

        ' ESC ( I
        If b2 = &H28 AndAlso b3 = &H49 Then
          Return Encoding.GetEncoding(50220)
        End If

        If pos < length - 3 Then
          b4 = bytes(pos + 3)

          ' ESC $ ( D
          If b2 = &H24 AndAlso b3 = &H28 AndAlso b4 = &H44 Then
            Return Encoding.GetEncoding(50220)
          End If

          ' ESC & @ ESC $ B
          If pos < length - 5 AndAlso b2 = &H26 AndAlso b3 = &H40 AndAlso b4 = &H1B AndAlso bytes(pos + 4) = &H24 AndAlso bytes(pos + 5) = &H42 Then
            Return Encoding.GetEncoding(50220)
          End If

        End If

      End If
    Next

    ' Each scheme scans the whole array on its own and scores two or three points for each byte
    ' pair or triple that fits its pattern, stepping past the matched bytes. Example: bytes 82 A0
    ' score 2 for sjis, while EUC and UTF-8 score 0 because 0x82 is outside their lead-byte
    ' ranges.
    Dim sjisCount As Integer = 0
    Dim eucCount As Integer = 0
    Dim utf8Count As Integer = 0

    ' shift_JIS
    For pos = 0 To length - 2
      b1 = bytes(pos)
      b2 = bytes(pos + 1)
      If (&H81 <= b1 AndAlso b1 <= &H9F) OrElse (&HE0 <= b1 AndAlso b1 <= &HFC) Then
        ' SJIS 1st
        If (&H40 <= b2 AndAlso b2 <= &H7E) OrElse (&H80 <= b2 AndAlso b2 <= &HFC) Then
          ' shift_JIS 2nd
          sjisCount += 2
          ' A change to the loop variable inside a For loop carries into the next iteration, so
          ' this skips the second byte of the pair.
          pos += 1
        End If
      End If
    Next

    ' EUC
    For pos = 0 To length - 2
      b1 = bytes(pos)
      b2 = bytes(pos + 1)
      If (&HA1 <= b1 AndAlso b1 <= &HFE AndAlso &HA1 <= b2 AndAlso b2 <= &HFE) OrElse (b1 = &H8E AndAlso &HA1 <= b2 AndAlso b2 <= &HDF) Then
        ' EUC 1Byte
        eucCount += 2
        pos += 1
      ElseIf pos < length - 2 AndAlso b1 = &H8F AndAlso &HA1 <= b2 AndAlso b2 <= &HFE Then
        ' EUC 2 Byte
        b3 = bytes(pos + 2)
        If &HA1 <= b3 AndAlso b3 <= &HFE Then
          ' EUC 2nd
          eucCount += 3
          pos += 2
        End If
      End If
    Next

    ' UTF8
    For pos = 0 To length - 2
      b1 = bytes(pos)
      b2 = bytes(pos + 1)
      If &HC0 <= b1 AndAlso b1 <= &HDF AndAlso &H80 <= b2 AndAlso b2 <= &HBF Then
        ' UTF8 2Byte?
        utf8Count += 2
        pos += 1
      ElseIf pos < length - 2 AndAlso &HE0 <= b1 AndAlso b1 <= &HEF AndAlso &H80 <= b2 AndAlso b2 <= &HBF Then
        ' UTF8 3Byte?
        b3 = bytes(pos + 2)
        If &H80 <= b3 AndAlso b3 <= &HBF Then
          utf8Count += 3
          pos += 2
        End If
      End If
    Next

    Debug.WriteLine(String.Format("sjis = {0}, euc = {1}, utf8 = {2}", sjisCount, eucCount, utf8Count))

    ' 一番得票が多いものを返す
    If eucCount > sjisCount AndAlso eucCount > utf8Count Then
      Return Encoding.GetEncoding(51932)
    End If
    If sjisCount > eucCount AndAlso sjisCount > utf8Count Then
      Return Encoding.GetEncoding(932)
    End If
    If utf8Count > eucCount AndAlso utf8Count > sjisCount Then
      Return Encoding.UTF8
    End If
    ' Reached when no count strictly beats both of the others, for example when all are zero or
    ' two tie for the top.
    Return Nothing
  End Function

#End Region

#Region "ランダムアクセステキストファイルの書込"
  ''' <summary>
  ''' Writes strValue as code page 932 text at the byte offset of 1-based record intRecordNum, while
  ''' letting other processes read and write the file. With blnNew the file is truncated first. Any
  ''' exception yields False.
  ''' </summary>
  Friend Shared Function fblnRndAscWrite(ByVal strFilename As String, ByVal strValue As String, ByVal intRecordNum As Integer, _
    ByVal intRecLen As Integer, Optional ByVal blnNew As Boolean = False) As Boolean

    Try
      '-------------------------------------
      '内容をランダムアクセスファイルに書き込む
      '-------------------------------------
      Dim fs As FileStream

      If blnNew Then
        fs = New FileStream(strFilename, FileMode.Create, FileAccess.Write, FileShare.ReadWrite)
      Else
        fs = New FileStream(strFilename, FileMode.OpenOrCreate, FileAccess.Write, FileShare.ReadWrite)
      End If

      Dim buf() As Char = strValue.ToCharArray

      ' An overlong value only produces a debug message; the write still goes ahead in full.
      If buf.Length > intRecLen Then
        Debug.WriteLine("buf.Length > intRecLen")
      End If

      Using sw As _
          New StreamWriter(fs, _
          System.Text.Encoding.GetEncoding(932))
        ' The seek happens before anything is flushed from the writer, so its buffered characters
        ' land at the record's offset.
        fs.Seek((intRecordNum - 1) * intRecLen, SeekOrigin.Begin)
        sw.Write(buf)
        sw.Flush()
      End Using

      fs.Close()

      Return True

    Catch ex As Exception
      Return False
    End Try

  End Function
#End Region

#Region "バイナリーライト"
  ''' <summary>
  ''' Writes strValue through a BinaryWriter, which stores a length prefix before the UTF-8
  ''' characters, at the offset of 1-based record intRecordNum; fstrRndBinRead reads it back from
  ''' the same offset. Errors while opening or seeking are not caught, and only a failed write
  ''' returns False.
  ''' </summary>
  Friend Shared Function fblnRndBinWrite(ByVal strFilename As String, ByVal strValue As String, ByVal intRecordNum As Integer, _
     ByVal intRecLen As Integer, Optional ByVal blnNew As Boolean = False) As Boolean

    Dim bw As BinaryWriter
    Dim fs As FileStream
    '-------------------------------------
    '内容をランダムアクセスファイルに書き込む
    '-------------------------------------
    If blnNew = True Then
      fs = New FileStream( _
      strFilename, FileMode.Create, FileAccess.Write, FileShare.ReadWrite, &H8)
    Else
      fs = New FileStream( _
      strFilename, FileMode.OpenOrCreate, FileAccess.Write, FileShare.ReadWrite, &H8)
    End If
    bw = New BinaryWriter(fs)
    ' Example: record 4 of 16-byte records starts at byte 16 * 3 = 48.
    bw.Seek(intRecLen * (intRecordNum - 1), SeekOrigin.Begin)
    Try
      bw.Write(strValue)
    Catch ex As Exception
      bw.Close()
      Return False
    End Try

    bw.Close()

    Return True

  End Function
#End Region

#Region "バイナリーリード"
  ''' <summary>
  ''' Reads the length-prefixed string at record intDataNum. Any failure, including a missing file,
  ''' returns an empty string.
  ''' </summary>
  Friend Shared Function fstrRndBinRead(ByVal strFilename As String, ByVal intDataNum As Integer, _
  ByVal intRecordLength As Integer) As String

    Try
      Dim fs As FileStream = New FileStream( _
       strFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, &H8)
      ' Closing the reader also closes fs.
      Using br As New BinaryReader(fs)
        fs.Seek((intDataNum - 1) * intRecordLength, SeekOrigin.Begin)
        Return br.ReadString
      End Using
    Catch Ex As Exception
      Return ""
    End Try
  End Function
#End Region

#Region "ランダムアクセスファイルI/O"
  ''' <summary>
  ''' Uses the Visual Basic runtime's numbered-file API: FreeFile picks an unused file number, and
  ''' the file opens in Random mode with intRecLength as the record size.
  ''' </summary>
  Friend Shared Sub prcRndAscWrite(ByVal strFilename As String, ByVal intRecLength As Integer, _
    ByVal intLocation As Integer, ByVal strValue As String)

    Dim filNumber As Integer
    filNumber = FreeFile()

    FileOpen(filNumber, strFilename, OpenMode.Random, _
      OpenAccess.ReadWrite, OpenShare.Shared, intRecLength)
    ' Record numbers start at 1. The file is closed even when the value does not fit the record.
    Try
      FilePut(filNumber, strValue, intLocation)
    Finally
      FileClose(filNumber)
    End Try

  End Sub

  ''' <summary>
  ''' Reads record intLocation through the same numbered-file API. The record length must match the
  ''' one given to prcRndAscWrite for the records to line up.
  ''' </summary>
  Friend Shared Function fncstrRndAscRead(ByVal strFilename As String, ByVal intRecLength As Integer, _
   ByVal intLocation As Integer) As String

    Dim filNumber As Integer
    Dim strValue As String

    filNumber = FreeFile()

    strValue = ""
    FileOpen(filNumber, strFilename, OpenMode.Random, _
      OpenAccess.ReadWrite, OpenShare.Shared, intRecLength)
    FileGet(filNumber, strValue, intLocation)
    FileClose(filNumber)

    Return strValue

  End Function
#End Region

#Region "テキストファイルライト"
  ''' <summary>
  ''' Writes one line in code page 932. With blnNew set to True the file is replaced; otherwise the
  ''' line is appended. Returns False on any exception.
  ''' </summary>
  Public Shared Function fblnWriteLog(ByVal strLogFilename As String, ByVal strWriteLine As String, _
  Optional ByVal blnNew As Boolean = False) As Boolean

    Try
      Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
      Using sw As _
        New System.IO.StreamWriter(strLogFilename, Not blnNew, enc)
        sw.WriteLine(strWriteLine)
      End Using
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

#End Region

#Region "ログ書き込み(エラーログ)"
  ''' <summary>
  ''' Adds an entry prefixed with a timestamp and a tab, then rewrites the file so it keeps at most
  ''' intErrLogLineNum non-empty lines. Returns False when the folder does not exist or anything
  ''' fails; the folder is not created.
  ''' </summary>
  Public Shared Function fblnWriteErrorLog(ByVal strFilename As String, ByVal strMsg As String, Optional ByVal intErrLogLineNum As Integer = 1000)

    Try
      strMsg = Format(Now, "yyyy/MM/dd HH:mm:ss") & vbTab & strMsg
      Dim strLogFolder As String = IO.Path.GetDirectoryName(strFilename)
      Dim i As Integer
      If System.IO.Directory.Exists(strLogFolder) Then
        '-----------------------------------------
        'ログファイルが存在していたらログファイルの内容をオープンする。
        Dim strErrLog() As String
        Dim intLogLineNum As Integer
        If System.IO.File.Exists(strFilename) Then
          Dim sr As New StreamReader(strFilename, System.Text.Encoding.GetEncoding(932))
          ' Splits on the LF, which ends a line written with CRLF or LF alone. An entry keeps
          ' any CR before it, which the Replace calls below strip.
          strErrLog = sr.ReadToEnd.Split(vbLf)
          sr.Close()
          sr = Nothing
          intLogLineNum = strErrLog.Length
        Else
          intLogLineNum = 0
        End If

        ' Grows the array by one slot for the new entry. When no file exists the array is still
        ' Nothing, and this creates a one-element array.
        ReDim Preserve strErrLog(0 To intLogLineNum)

        strErrLog(intLogLineNum) = strMsg
        Dim intStart As Integer = 0
        ' Keeps the last intErrLogLineNum slots, including the new entry. Example: with a limit of
        ' 1000 and 1200 entries read, the new entry goes to index 1200 and intStart = 1200 - 999 =
        ' 201, so indexes 201 to 1200 are written.
        If intLogLineNum > intErrLogLineNum - 1 Then
          intStart = intLogLineNum - (intErrLogLineNum - 1)
        Else
          intStart = 0
        End If
        '-----------------------------------------
        'ログに書き込む
        Dim sw As New StreamWriter(strFilename, False, _
        System.Text.Encoding.GetEncoding(932))
        For i = intStart To intLogLineNum
          strErrLog(i) = strErrLog(i).Replace(vbLf, "")
          strErrLog(i) = strErrLog(i).Replace(vbCr, "")
          ' Empty entries, such as the one after a final line break, still count toward the window
          ' but are dropped here, so the file can end up with fewer lines than the limit.
          If strErrLog(i) <> "" Then
            sw.WriteLine(strErrLog(i))
          End If
        Next
        sw.Close()
        sw = Nothing
      Else
        Return False
      End If
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function
#End Region


End Class
