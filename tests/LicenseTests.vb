Imports mivarex.fenlario_lm

Public Class LicenseTests
    Implements IDisposable

    ''' <summary>
    ''' Each test works on its own copy of LicenseManager.exe in a fresh folder and reads back what
    ''' the copy wrote to LicenseManager.log beside it.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath, "mivarex-lm-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly manager As String = Path.Combine(dir, "LicenseManager.exe")
    Private ReadOnly log As String = Path.Combine(dir, "LicenseManager.log")

    Public Sub New()
        Directory.CreateDirectory(dir)
        File.Copy(Path.Combine(AppContext.BaseDirectory, "LicenseManager.exe"), manager)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>The manager's log once it holds count lines, waiting for them.</summary>
    Private Function Logged(ByVal count As Integer) As String()
        ' Splits the log on LF and waits until there are more than count pieces. The last piece,
        ' the text after the final LF, is dropped, so a log of "A" LF with count 1 gives {"A"}.
        Dim lines() As String = {}
        WaitFor(Function()
                    If File.Exists(log) Then lines = File.ReadAllText(log).Split({vbLf}, StringSplitOptions.None)
                    Return lines.Length > count
                End Function)
        Return lines.Take(lines.Length - 1).ToArray
    End Function

    ''' <summary>
    ''' The command that the defaults of fenmActivation_lm produce for device DEV1 and software 7.
    ''' </summary>
    Private Const Activation As String =
        "CMD=ACT&DEV_ID=DEV1&SW_ID=7&ITVL=12&TERM=14&TRIAL=0&NRO=0&LAUNCH=True&LOG=True&FB_ASW=True&ERR_MSG=True"

    <Fact>
    Public Sub ActivationIsRefusedByTheManager()
        Assert.Equal(_lmResult.NotActivate, fenmActivation_lm(manager, "DEV1", 7, "ソフト"))
        Assert.Equal({Activation}, Logged(1))
        ' lm_launch also opens the manager with no arguments.
        Assert.Equal(_lmResult.NotActivate, fenmActivation_lm(manager, "DEV1", 7, "ソフト", lm_launch:=True))
        ' The launch with no arguments logs an empty line after the second command.
        Assert.Equal({Activation, Activation, ""}, Logged(3))
    End Sub

    <Fact>
    Public Sub TheManagerMustBeThereAndMatchItsMd5()
        ' A hash that does not match the manager stops the call before the manager runs: it shows
        ' one message box, in the form caption|text, and no log is written.
        Dim boxes = Answer(DialogResult.OK, Sub() Assert.Equal(_lmResult.NotActivate, fenmActivation_lm(manager, "DEV1", 7, "ソフト", New String("0"c, 32))))
        Assert.Equal("ソフト|認証に失敗しました。" & vbCrLf & vbCrLf & "LicenseManangerのバージョンが異なります。", Assert.Single(boxes))
        Assert.False(File.Exists(log))
        Dim md5 As String = fenlario.fstrMd5File(manager, False)
        ' The hash is matched in either case. The positional arguments land as ITVL=6, TRIAL=1,
        ' TERM=30 and NRO=1 for _lmResult_noRegist.Activate, and the four flags as False.
        Assert.Equal(_lmResult.NotActivate, fenmActivation_lm(manager, "DEV1", 7, "ソフト", md5.ToUpper, 6, 1, 30, _lmResult_noRegist.Activate, False, False, False, False))
        Assert.Equal({"CMD=ACT&DEV_ID=DEV1&SW_ID=7&ITVL=6&TERM=30&TRIAL=1&NRO=1&LAUNCH=False&LOG=False&FB_ASW=False&ERR_MSG=False"}, Logged(1))
        Assert.Equal(_lmResult.NotActivate, fenmActivation_lm(manager, "DEV1", 7, "ソフト", md5.ToLower))
        Assert.Equal(Activation, Logged(2).Last)
        ' A missing manager is also reported in a message box.
        boxes = Answer(DialogResult.OK, Sub() Assert.Equal(_lmResult.NotActivate, fenmActivation_lm(Path.Combine(dir, "none.exe"), "DEV1", 7, "ソフト")))
        Assert.Equal("ソフト|認証に失敗しました。" & vbCrLf & vbCrLf & "LicenseManagerが存在しません。", Assert.Single(boxes))
    End Sub

    <Fact>
    Public Sub CommandsAreHandedToTheManager()
        ' Each command reaches the manager as one query string of name=value pairs joined by &, in
        ' the order shown.
        pPublishKey_lm(manager, "DEV1", 7, "Taro", "taro@example.jp", "U1", "KEY-1")
        Assert.Equal({"CMD=SEND_KEY&DEV_ID=DEV1&SW_ID=7&TO_NAME=Taro&ML_TO=taro@example.jp&USER_ID=U1&L_KEY=KEY-1"}, Logged(1))
        pShowFeedbackDialog_lm(manager, "DEV1", 7)
        Assert.Equal("CMD=FB_MSG&DEV_ID=DEV1&SW_ID=7", Logged(2).Last)
        pShowFeedbackAnswer_lm(manager, "DEV1", 7)
        Assert.Equal("CMD=FB_ASW&DEV_ID=DEV1&SW_ID=7", Logged(3).Last)
        pAccessLog_lm(manager, "DEV1", 7)
        Assert.Equal("CMD=ACCESS_LOG&DEV_ID=DEV1&SW_ID=7", Logged(4).Last)
    End Sub

End Class
