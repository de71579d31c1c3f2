''' <summary>
''' Shows a source file and a destination file side by side so the user can decide whether to
''' overwrite the destination, and returns that choice and the option flags through read-only
''' properties. The constructor fills each row from FileInfo, the associated icons and fenlario's
''' size and MD5 helpers. It turns rows that differ red, and shortens long names and folders while
''' keeping the full text in Tag for the hover tooltips. The three condition check boxes, the option
''' panel code and the closing handler all write the same Boolean fields, so the property values are
''' final only after FormClosing has run.
''' </summary>
Public Class dlgVerifyOverWrite

    '変数
    Private strFromFile As String   'コピーするファイル
    Private strToFile As String     '上書きするファイル
    Private blnVerifyMessage As Boolean 'メッセージを再表示するかどうか
    Private blnOverWrite As Boolean '上書きするかどうか
    ''' <summary>
    ''' The three condition flags start from the constructor arguments, then follow the check boxes
    ''' through their CheckedChanged handlers and FormClosing.
    ''' </summary>
    Private blnNotSameHash As Boolean '上書き条件・ハッシュ値が異なる場合（オプション）
    Private blnNewCreateTime As Boolean '上書き条件・作成日時が新しい場合（オプション）
    Private blnNewLastWriteTime As Boolean '上書き条件・更新日時が新しい場合（オプション）
    ''' <summary>
    ''' Flipped by btnOption_Click and set back to True by pShowOption when the user cancels hiding
    ''' the options.
    ''' </summary>
    Private blnShowOption As Boolean
    ''' <summary>
    ''' Multiplied by each ScaleControl height factor; for example, a factor of 1.25 makes the shown
    ''' height 575 and the hidden height 450.
    ''' </summary>
    Private sngScale As Single = 1 'フォームの拡大率（高さ）

    ''' <summary>
    ''' Assigned only in FormClosing, so it reads False until the form has closed.
    ''' </summary>
    Public ReadOnly Property ShowVerifyMessage() As Boolean
        Get
            Return blnVerifyMessage
        End Get
    End Property

    ''' <summary>
    ''' Holds the constructor's OverWrite argument until a button click or FormClosing replaces it.
    ''' </summary>
    Public ReadOnly Property OverWrite() As Boolean
        Get
            Return blnOverWrite
        End Get
    End Property

    Public ReadOnly Property ShowOption() As Boolean
        Get
            Return blnShowOption
        End Get
    End Property

    Public ReadOnly Property RewriteNewCreateTime() As Boolean
        Get
            Return blnNewCreateTime
        End Get
    End Property

    Public ReadOnly Property RewriteNewLastWriteTime() As Boolean
        Get
            Return blnNewLastWriteTime
        End Get
    End Property

    Public ReadOnly Property RewriteNotSameHash() As Boolean
        Get
            Return blnNotSameHash
        End Get
    End Property

    '//------------------------------------------------------------------------
    '//コンストラクタ
    '//------------------------------------------------------------------------
    Public Sub New( _
            ByVal SoftwareName As String, _
            ByVal FromFile As String, _
            ByVal ToFile As String, _
        Optional ByVal OverWrite As Boolean = True, _
        Optional ByVal NewCreateTime As Boolean = False, _
        Optional ByVal NewLastWriteTime As Boolean = False, _
        Optional ByVal NotSameHash As Boolean = False, _
        Optional ByVal ShowOption As Boolean = False)

        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        Dim objIcon As Icon
        Dim fiFrom, fiTo As System.IO.FileInfo
        Dim intLabelMaxlength As Integer

        'メンバー変数に入れとく
        strFromFile = FromFile
        strToFile = ToFile
        blnOverWrite = OverWrite
        blnNewCreateTime = NewCreateTime
        blnNewLastWriteTime = NewLastWriteTime
        blnNotSameHash = NotSameHash
        blnShowOption = ShowOption

        'タイトルバーにソフトウェア名を表示
        If SoftwareName <> "" Then
            '任意のソフトウェア名を指定した場合
            Me.Text = SoftwareName & " ／ ファイルの上書きの確認"
        End If

        'アイコンの設定
        objIcon = System.Drawing.Icon.ExtractAssociatedIcon(strFromFile)
        ' ExtractAssociatedIcon fails unless the path names an existing file, so both paths must
        ' exist before any label is filled. The bitmap copy is kept and the icon is disposed.
        pbxIconFrom.Image = objIcon.ToBitmap
        objIcon.Dispose()
        objIcon = System.Drawing.Icon.ExtractAssociatedIcon(strToFile)
        pbxIconTo.Image = objIcon.ToBitmap
        objIcon.Dispose()

        'インスタンス生成
        fiFrom = New System.IO.FileInfo(strFromFile)
        fiTo = New System.IO.FileInfo(strToFile)

        'ファイル情報の設定
        'フロム
        lblFrom11.Text = fiFrom.Name
        lblFrom12.Text = fiFrom.DirectoryName
        ' The scaled size text from fenlario is followed by the exact byte count with thousands
        ' separators, for example 1,234,567 バイト.
        lblFrom13.Text = fenlario.fstrGetFileSize(strFromFile, fenlario._FileSizeUnit.Auto, True, 1024.0!) _
            & " （" & fiFrom.Length.ToString("#,##0") & " バイト）"
        ' Times are shown to the second, so pChangeLabelColor sees a difference only at that
        ' resolution.
        lblFrom14.Text = fiFrom.CreationTime.ToString("yyyy年MM月dd日 HH:mm:ss")
        lblFrom15.Text = fiFrom.LastWriteTime.ToString("yyyy年MM月dd日 HH:mm:ss")
        ' Row 16 compares this MD5 text between source and destination.
        lblFrom16.Text = fenlario.fstrMd5File(strFromFile, False)
        'トゥ
        lblTo11.Text = fiTo.Name
        lblTo12.Text = fiTo.DirectoryName
        lblTo13.Text = fenlario.fstrGetFileSize(strToFile, fenlario._FileSizeUnit.Auto, True, 1024.0!) _
            & " （" & fiTo.Length.ToString("#,##0") & " バイト）"
        lblTo14.Text = fiTo.CreationTime.ToString("yyyy年MM月dd日 HH:mm:ss")
        lblTo15.Text = fiTo.LastWriteTime.ToString("yyyy年MM月dd日 HH:mm:ss")
        lblTo16.Text = fenlario.fstrMd5File(strToFile, False)

        'ラベルの色を変更
        pChangeLabelColor(lblFrom13, lblTo13)
        pChangeLabelColor(lblFrom14, lblTo14)
        pChangeLabelColor(lblFrom15, lblTo15)
        pChangeLabelColor(lblFrom16, lblTo16)

        'オプションはデフォルトを反映
        pShowOption(blnShowOption)
        ' pShowOption runs before the check boxes take the constructor values, so any hide prompt
        ' it raises sees their earlier state. Setting the boxes here also fires their
        ' CheckedChanged handlers, which write the same values back.
        chkCreateTime.Checked = blnNewCreateTime
        chkLastWrite.Checked = blnNewLastWriteTime
        chkHash.Checked = blnNotSameHash

        '最大長さは45バイト固定で（UEXでも）
        intLabelMaxlength = 45

        'ラベルの最大長さをチェック
        pLabelLength(lblFrom11, intLabelMaxlength)
        pLabelLength(lblFrom12, intLabelMaxlength)
        pLabelLength(lblTo11, intLabelMaxlength)
        pLabelLength(lblTo12, intLabelMaxlength)


    End Sub


    '/// <summary>
    '/// ラベルの文字数が指定文字数を超える場合は省略
    '/// Tagプロパティに元の文字列を入れておく
    '/// </summary>
    Private Sub pLabelLength(ByVal objLabel As Label, ByVal intLength As Integer)

        Dim intLen As Integer

        ' Measures the text with fenlario.LenB, passing 932, and compares the result with the byte
        ' limit the constructor passes in.
        intLen = CInt(fenlario.LenB(objLabel.Text, 932))

        ' Text of exactly the limit is also cut. With a limit of 45, a 45-byte or 50-byte name
        ' keeps the MidB result from position 1 for 43 bytes, followed by the ellipsis.
        If intLen >= intLength Then

            'Tagプロパティに元の文字を入れる
            objLabel.Tag = objLabel.Text

            '指定バイト数で切り捨て
            objLabel.Text = fenlario.MidB(objLabel.Text, 1, intLength - 2, 932) & "…"

        End If
    End Sub

    '///	<summary>
    '///	ラベルの色を変更
    '///	</summary>
    '///	<param name="Label1"></param>
    '///	<param name="Label2"></param>
    Private Sub pChangeLabelColor(ByVal Label1 As Label, ByVal Label2 As Label)

        ' Compares the displayed strings, not the underlying values. When they differ, both labels
        ' turn red; equal rows keep their designer color.
        If Label1.Text <> Label2.Text Then
            'ラベルの文字列に差があれば、赤字になる
            Label1.ForeColor = Color.Red
            Label2.ForeColor = Color.Red
        End If


    End Sub

    '///	<summary>
    '///	ウィンドウが閉じる時の処理
    '///	</summary>
    '///	<param name="sender"></param>
    '///	<param name="e"></param>
    Private Sub dlgVerifyOverWrite_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        '再度メッセージを表示するかどうか
        Me.blnVerifyMessage = Not Me.chkNoNextMessage.Checked

        'オプション
        blnNewCreateTime = chkCreateTime.Checked
        blnNewLastWriteTime = chkLastWrite.Checked
        blnNotSameHash = chkHash.Checked

        'EnterキーでYesボタンがクリックされたようになる件
        If btnYes.Tag = btnNo.Tag Then
            ' btnYes_Click and btnNo_Click each set one tag True and the other False. If the tags
            ' still match, neither handler ran, so the close counts as declining and the prompt
            ' stays enabled even if its skip box was ticked.
            blnOverWrite = False
            blnVerifyMessage = True
        End If

    End Sub

    ''' <summary>
    ''' Toggles the flag first; pShowOption may set it back to True if the user cancels hiding.
    ''' </summary>
    Private Sub btnOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOption.Click
        blnShowOption = Not blnShowOption
        pShowOption(blnShowOption)
    End Sub


    '///	<summary>
    '///	上書きボタンの処理
    '///	</summary>
    '///	<param name="sender"></param>
    '///	<param name="e"></param>
    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click

        ' The tags record which button closed the form, so FormClosing can tell a button close
        ' from any other way of closing.
        Me.blnOverWrite = True

        'EnterキーでYesが反応する件
        btnYes.Tag = True
        btnNo.Tag = False

        '閉じる
        Me.Close()

    End Sub

    '///	<summary>
    '///	上書きキャンセルボタンの処理
    '///	</summary>
    '///	<param name="sender"></param>
    '///	<param name="e"></param>
    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click

        Me.blnOverWrite = False

        'EnterキーでYesが反応する件
        btnYes.Tag = False
        btnNo.Tag = True

        '閉じる
        Me.Close()

    End Sub

    ''' <summary>
    ''' Keeps the flag in step with the box, including when pShowOption clears it.
    ''' </summary>
    Private Sub chkCreateTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCreateTime.CheckedChanged
        blnNewCreateTime = chkCreateTime.Checked
    End Sub

    Private Sub chkLastWrite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLastWrite.CheckedChanged
        blnNewLastWriteTime = chkLastWrite.Checked
    End Sub

    Private Sub chkHash_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHash.CheckedChanged
        blnNotSameHash = chkHash.Checked
    End Sub

    ' Keeps the form's scaling for its font, so the heights that pShowOption sets follow it.
    Protected Overrides Sub ScaleControl(ByVal factor As SizeF, ByVal specified As BoundsSpecified)
        sngScale *= factor.Height
        MyBase.ScaleControl(factor, specified)
    End Sub

    '/// <summary>
    '/// オプション欄の表示・非表示
    '/// </summary>
    Private Sub pShowOption(ByVal blnShow As Boolean)

        Dim result As DialogResult

        ' Heights 460 and 360 are unscaled and multiplied by sngScale, so both states follow the
        ' form's font scaling.
        If blnShow Then
            '高さ変更　460
            Me.Height = CInt(460 * sngScale)
            'ボタンの画像切り替え
            btnOption.ImageIndex = 0
            '有効状態
            pnlOption.Enabled = True
        Else
            ' Hiding with any condition ticked asks for confirmation first, with Cancel as the
            ' default button. Hiding with none ticked simply collapses the panel.
            If chkCreateTime.Checked OrElse chkLastWrite.Checked OrElse chkHash.Checked Then

                Dim str As String = "オプションを非表示にすると、上書き条件は全て無効になります。"

                result = MessageBox.Show(str, Me.Text, MessageBoxButtons.OKCancel, _
                    MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)

                Select Case result
                    ' Clearing the boxes fires their CheckedChanged handlers, so all three
                    ' condition flags become False before the panel collapses.
                    Case Windows.Forms.DialogResult.OK
                        'はいの場合チェックを外す
                        chkCreateTime.Checked = False
                        chkLastWrite.Checked = False
                        chkHash.Checked = False

                        '高さ変更
                        Me.Height = CInt(360 * sngScale)
                        'ボタンの画像切り替え
                        btnOption.ImageIndex = 1
                        '無効状態
                        pnlOption.Enabled = False
                    Case Windows.Forms.DialogResult.Cancel
                        ' The options stay shown, so the flag that btnOption_Click flipped is set back.
                        blnShowOption = True
                End Select

            Else
                '高さ変更
                Me.Height = CInt(360 * sngScale)
                'ボタンの画像切り替え
                btnOption.ImageIndex = 1
                '無効状態
                pnlOption.Enabled = False
            End If

        End If
    End Sub

    Private Sub btnOption_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOption.MouseHover

        Dim strToolTip As String = ""

        ' The tooltip describes what the next click on the option button will do.
        If blnShowOption Then
            strToolTip = "「上書き条件」を無効にします。"
        Else
            strToolTip = "「上書き条件」を有効にします。"
        End If

        ToolTip.Show(strToolTip, Me.btnOption, 2000)
    End Sub

    Private Sub lblFrom11_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblFrom11.MouseHover
        With lblFrom11
            ' Only pLabelLength sets Tag, and only when it shortened the text, so the full name
            ' appears for truncated labels alone.
            If .Tag <> "" Then
                ToolTip.Show(CStr(.Tag), lblFrom11, 2000)
            End If
        End With
    End Sub

    Private Sub lblFrom12_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblFrom12.MouseHover
        With lblFrom12
            ' Same rule as the source name label, applied to the source folder.
            If .Tag <> "" Then
                ToolTip.Show(CStr(.Tag), lblFrom12, 2000)
            End If
        End With
    End Sub

    Private Sub lblTo11_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblTo11.MouseHover
        With lblTo11
            ' Same rule, applied to the destination name.
            If .Tag <> "" Then
                ToolTip.Show(CStr(.Tag), lblTo11, 2000)
            End If
        End With
    End Sub

    Private Sub lblTo12_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblTo12.MouseHover
        With lblTo12
            ' Same rule, applied to the destination folder.
            If .Tag <> "" Then
                ToolTip.Show(CStr(.Tag), lblTo12, 2000)
            End If
        End With
    End Sub
End Class
