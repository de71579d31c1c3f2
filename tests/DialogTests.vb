''' <summary>
''' Runs the About box and the overwrite confirmation with no user: each dialog is shown, its
''' labels, tags and colours are read, and its buttons are pressed in code. Any message box a dialog
''' raises is answered through Answer, which takes the reply to give and the action to run; the
''' tests expect one "caption|text" entry back for each box. WaitFor polls until a file made by the
''' link's target appears. Each test gets a temporary folder with from and to subfolders, made in
''' the constructor and deleted in Dispose. Pair fills both subfolders with a file of the same name.
''' </summary>
Public Class DialogTests
    Implements IDisposable

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath, "mivarex-dlg-" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(dir, "from"))
        Directory.CreateDirectory(Path.Combine(dir, "to"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' LinkLabel's OnLinkClicked is protected, so it is called through reflection on the dialog's
    ''' llbURL, with its first link. This raises LinkClicked as a real click would.
    ''' </summary>
    Private Shared Sub ClickLink(ByVal dlg As dlgAbout_v3)
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(dlg.llbURL, {New LinkLabelLinkClickedEventArgs(dlg.llbURL.Links(0))})
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramAndClosesOnOk()
        ' The name, version, year and link given here reappear in the title, the labels and the
        ' link checked below.
        Using dlg As New dlgAbout_v3("テスト", "1.2.3", "2026", "http://127.0.0.1:9/support")
            dlg.Show()
            Assert.Equal("テスト - バージョン情報", dlg.Text)
            Assert.Equal("テスト", dlg.lblName.Text)
            Assert.Equal("Version 1.2.3", dlg.lblVersion.Text)
            ' The expected text ends in a space, so a trimmed label would fail this check.
            Assert.Equal("Copyright(C) 2026, Mivarex-Hompo ", dlg.lblCopyright.Text)
            Assert.Equal("http://127.0.0.1:9/support", dlg.llbURL.Text)
            Assert.Equal("http://127.0.0.1:9/support", dlg.llbURL.Links(0).LinkData)
            Assert.NotNull(dlg.pbxLogo.Image)
            ' Mono here finds no handler for a URL, so Process.Start throws and the box tells of it.
            Dim seen = Answer(DialogResult.OK, Sub() ClickLink(dlg))
            ' The box's text starts with the handler's name, and the link is still marked visited
            ' although starting it failed.
            Assert.StartsWith("|llbURL_LinkClicked : ", Assert.Single(seen))
            Assert.True(dlg.llbURL.Links(0).Visited)
            ' A program as the link's target shows that the target is what Process.Start gets.
            Dim opener As String = Path.Combine(dir, "open.sh")
            ' The script's only effect is to create a file named opened in the test folder;
            ' WaitFor then watches for that file.
            File.WriteAllText(opener, "#!/bin/sh" & vbLf & "touch " & dir & "/opened" & vbLf)
            ' The last argument True makes Shell wait for chmod, so the script is executable
            ' before the click.
            Shell("chmod +x " & opener, AppWinStyle.Hide, True)
            dlg.llbURL.Links(0).LinkData = opener
            ' A start that succeeds raises no message box.
            Assert.Empty(Answer(DialogResult.OK, Sub() ClickLink(dlg)))
            Assert.True(WaitFor(Function() File.Exists(Path.Combine(dir, "opened"))))
            File.Delete(Path.Combine(dir, "opened"))
            ' Empty link data raises no box either and runs nothing; the short wait confirms that
            ' opened never appears.
            dlg.llbURL.Links(0).LinkData = ""
            Assert.Empty(Answer(DialogResult.OK, Sub() ClickLink(dlg)))
            Assert.False(WaitFor(Function() File.Exists(Path.Combine(dir, "opened")), 500))
            dlg.OK_Button.PerformClick()
            Assert.False(dlg.Visible)
        End Using
    End Sub

    ''' <summary>
    ''' Sets both last-write times to the same moment, so that time never differs within a pair;
    ''' only the contents, and with them the size and hash, set the pair apart.
    ''' </summary>
    Private Function Pair(ByVal fromText As String, ByVal toText As String, Optional ByVal name As String = "a.txt") As String()
        Dim files() As String = {Path.Combine(dir, "from", name), Path.Combine(dir, "to", name)}
        File.WriteAllText(files(0), fromText)
        File.WriteAllText(files(1), toText)
        File.SetLastWriteTime(files(0), New Date(2026, 1, 2, 3, 4, 5))
        File.SetLastWriteTime(files(1), New Date(2026, 1, 2, 3, 4, 5))
        Return files
    End Function

    ''' <summary>
    ''' Shows the dialog modelessly and lets close act on it. It then checks that the form is hidden
    ''' and returns the dialog, so its results can be read after closing.
    ''' </summary>
    Private Shared Function Closed(ByVal dlg As dlgVerifyOverWrite, ByVal close As Action(Of dlgVerifyOverWrite)) As dlgVerifyOverWrite
        dlg.Show()
        close(dlg)
        Assert.False(dlg.Visible)
        Return dlg
    End Function

    <Fact>
    Public Sub OverwriteShowsBothFilesAndMarksWhatDiffers()
        ' Both files are 1,536 bytes, shown as 1.5 KB since 1536 / 1024 = 1.5. Only the contents
        ' differ, so the hash rows turn red while the size and last-write rows keep their colour.
        Dim files = Pair(New String("x"c, 1536), New String("y"c, 1536))
        Using dlg As New dlgVerifyOverWrite("ソフト", files(0), files(1))
            Assert.Equal("ソフト ／ ファイルの上書きの確認", dlg.Text)
            Assert.Equal("a.txt", dlg.lblFrom11.Text)
            ' The folder labels keep the full directory in Tag.
            Assert.Equal(Path.Combine(dir, "from"), dlg.lblFrom12.Tag)
            Assert.Equal(Path.Combine(dir, "to"), dlg.lblTo12.Tag)
            Assert.Equal("1.5 KB （1,536 バイト）", dlg.lblFrom13.Text)
            Assert.Equal("2026年01月02日 03:04:05", dlg.lblTo15.Text)
            ' The creation time is whatever the file system recorded, so it is read back here
            ' instead of being fixed.
            Assert.Equal(File.GetCreationTime(files(0)).ToString("yyyy年MM月dd日 HH:mm:ss"), dlg.lblFrom14.Text)
            Using md5 = Security.Cryptography.MD5.Create()
                ' The hash label holds the lower-case hex MD5 of the file's bytes, rebuilt here
                ' with BitConverter.
                Assert.Equal(BitConverter.ToString(md5.ComputeHash(File.ReadAllBytes(files(1)))).Replace("-", "").ToLower, dlg.lblTo16.Text)
            End Using
            Assert.Equal(Color.Red, dlg.lblFrom16.ForeColor)
            Assert.Equal(Color.Red, dlg.lblTo16.ForeColor)
            Assert.NotEqual(Color.Red, dlg.lblFrom13.ForeColor)
            Assert.NotEqual(Color.Red, dlg.lblTo15.ForeColor)
            Assert.NotNull(dlg.pbxIcon.Image)
        End Using
        ' A 2-byte source against a 10-byte target: under 1,024 the size stays in bytes, and the
        ' differing size turns the target's size row red.
        files = Pair("12", "1234567890")
        Using dlg As New dlgVerifyOverWrite("", files(0), files(1))
            Assert.Equal("2 B （2 バイト）", dlg.lblFrom13.Text)
            Assert.Equal(Color.Red, dlg.lblTo13.ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub OverwriteAnswersFollowTheButtonAndTheBox()
        Dim files = Pair("a", "b")
        ' Yes sets OverWrite, and with the box left unticked ShowVerifyMessage stays True.
        Dim yes = Closed(New dlgVerifyOverWrite("", files(0), files(1), False), Sub(d) d.btnYes.PerformClick())
        Assert.True(yes.OverWrite)
        Assert.True(yes.ShowVerifyMessage)
        Dim no = Closed(New dlgVerifyOverWrite("", files(0), files(1)), Sub(d) d.btnNo.PerformClick())
        Assert.False(no.OverWrite)
        ' Closing without a button leaves OverWrite False and ignores the ticked box, so
        ' ShowVerifyMessage stays True.
        Dim other = Closed(New dlgVerifyOverWrite("", files(0), files(1)),
                           Sub(d)
                               d.chkNoNextMessage.Checked = True
                               d.Close()
                           End Sub)
        Assert.False(other.OverWrite)
        Assert.True(other.ShowVerifyMessage)
        ' ShowVerifyMessage turns off only when Yes is pressed with the box ticked.
        Dim quiet = Closed(New dlgVerifyOverWrite("", files(0), files(1)),
                           Sub(d)
                               d.chkNoNextMessage.Checked = True
                               d.btnYes.PerformClick()
                           End Sub)
        Assert.True(quiet.OverWrite)
        Assert.False(quiet.ShowVerifyMessage)
    End Sub

    <Fact>
    Public Sub OverwriteConditionsComeBackAndHidingThemAsks()
        Dim files = Pair("a", "b")
        Dim dlg = Closed(New dlgVerifyOverWrite("", files(0), files(1), True, True, False, True, True),
                         Sub(d)
                             Assert.True(d.chkCreateTime.Checked)
                             Assert.True(d.pnlOption.Enabled)
                             Assert.Equal(0, d.btnOption.ImageIndex)
                             ' Every condition box lies above the buttons' panel, in the client area.
                             For Each chk As CheckBox In {d.chkCreateTime, d.chkLastWrite, d.chkHash}
                                 Dim box As Rectangle = d.RectangleToClient(chk.RectangleToScreen(chk.ClientRectangle))
                                 Assert.True(box.Top >= 0 AndAlso box.Bottom <= d.pnlBottom.Top, chk.Text & " " & box.ToString)
                             Next
                             ' The bottom panel ends exactly at the foot of the client area.
                             Assert.Equal(d.ClientSize.Height, d.pnlBottom.Bottom)
                             ' The boxes are changed before the cancel, so the results read after
                             ' closing show them as left here.
                             d.chkHash.Checked = False
                             d.chkLastWrite.Checked = True
                             ' Cancel keeps the options shown and the conditions ticked.
                             Assert.Equal("ファイルの上書きの確認|オプションを非表示にすると、上書き条件は全て無効になります。",
                                          Assert.Single(Answer(DialogResult.Cancel, Sub() d.btnOption.PerformClick())))
                             Assert.True(d.pnlOption.Enabled)
                             Assert.True(d.chkCreateTime.Checked)
                             Assert.True(d.ShowOption)
                             ' A second cancelled hide asks again, so the refusal is not
                             ' remembered.
                             Assert.Single(Answer(DialogResult.Cancel, Sub() d.btnOption.PerformClick()))
                             Assert.True(d.ShowOption)
                             d.btnNo.PerformClick()
                         End Sub)
        ' The results follow the boxes at the moment of closing, even though No was pressed.
        Assert.True(dlg.RewriteNewCreateTime)
        Assert.True(dlg.RewriteNewLastWriteTime)
        Assert.False(dlg.RewriteNotSameHash)

        dlg = Closed(New dlgVerifyOverWrite("", files(0), files(1), True, True, False, False, True),
                     Sub(d)
                         ' With conditions ticked, hiding asks first; answering OK disables the
                         ' panel and switches the button to image 1.
                         Assert.Single(Answer(DialogResult.OK, Sub() d.btnOption.PerformClick()))
                         Assert.False(d.pnlOption.Enabled)
                         Assert.Equal(1, d.btnOption.ImageIndex)
                         ' With nothing ticked, showing and hiding again asks nothing.
                         d.btnOption.PerformClick()
                         Assert.Empty(Answer(DialogResult.OK, Sub() d.btnOption.PerformClick()))
                         d.btnYes.PerformClick()
                     End Sub)
        ' After the accepted hide, RewriteNewCreateTime and ShowOption both read False.
        Assert.False(dlg.RewriteNewCreateTime)
        Assert.False(dlg.ShowOption)
    End Sub

    <Fact>
    Public Sub OverwriteShortensLongNamesByBytes()
        Dim name As String = "とても長い日本語のファイル名の例を作ってみました.txt"   ' 52 bytes
        Dim files = Pair("a", "b", name)
        Using dlg As New dlgVerifyOverWrite("", files(0), files(1))
            Assert.Equal(name, dlg.lblFrom11.Tag)
            ' Only whole characters are kept before the …: 21 two-byte characters, 42 bytes. The
            ' full name stays in Tag.
            Assert.Equal("とても長い日本語のファイル名の例を作ってみ…", dlg.lblFrom11.Text)
        End Using
        name = "あ" & New String("b"c, 42) & "あ"   ' 46 bytes: the last character would be cut in half
        files = Pair("a", "b", name)
        Using dlg As New dlgVerifyOverWrite("", files(0), files(1))
            ' あ and 41 b's, 43 bytes, come before the …, so one b is dropped along with the final
            ' あ.
            Assert.Equal("あ" & New String("b"c, 41) & "…", dlg.lblTo11.Text)
        End Using
    End Sub

End Class
