Imports System
Imports System.Threading
Imports System.Windows.Forms
Imports System.IO

Public Class fenlario_lm
    ''' <summary>
    ''' License level decoded from the second digit of the manager's exit code; fenmActivation_lm
    ''' never returns Free, because it turns a decoded 0 into NoKey.
    ''' </summary>
    Public Enum _lmResult
        NotActivate = -1
        Free = 0
        Trial = 1
        Personal = 2
        Standard = 3
        Professional = 4
        Premium = 5
        Enterprise = 6
        NoKey = 9
    End Enum
    ''' <summary>
    ''' Sent to the manager as the NRO argument of the activation command.
    ''' </summary>
    Public Enum _lmResult_noRegist
        NotActivate = 0
        Activate = 1
    End Enum

    ''' <summary>
    ''' Runs the license manager with an ACT command, waits for it to finish and maps its exit code
    ''' to a license level. A missing executable, an MD5 mismatch or a malformed exit code each show
    ''' an error box titled sw_name and return NotActivate.
    ''' </summary>
    Public Shared Function fenmActivation_lm(ByVal lm_path As String _
                        , ByVal dev_id As String _
                        , ByVal sw_id As Integer _
                        , ByVal sw_name As String _
                        , Optional ByVal lm_md5 As String = "" _
                        , Optional ByVal itvl As Integer = 12 _
                        , Optional ByVal trial As Integer = 0 _
                        , Optional ByVal term As Integer = 14 _
                        , Optional ByVal nro As fenlario_lm._lmResult_noRegist = _lmResult_noRegist.NotActivate _
                        , Optional ByVal launch_count As Boolean = True _
                        , Optional ByVal log As Boolean = True _
                        , Optional ByVal fb_asw As Boolean = True _
                        , Optional ByVal err_msg As Boolean = True _
                        , Optional ByVal lm_launch As Boolean = False _
                        ) As _lmResult

        Dim msg As String = ""
        Dim prc_return As Integer

        If _
            File.Exists(lm_path) = False Then

            msg = "認証に失敗しました。" + vbCrLf + vbCrLf + "LicenseManagerが存在しません。"
            MessageBox.Show(msg, sw_name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return _lmResult.NotActivate
        End If


        ' An empty lm_md5 skips this check; otherwise the file's hash and the expected hash are
        ' compared ignoring case.
        If lm_md5 <> "" AndAlso _
           fenlario.fstrMd5File(lm_path, False).ToUpper <> lm_md5.ToUpper Then

            msg = "認証に失敗しました。" + vbCrLf + vbCrLf + "LicenseManangerのバージョンが異なります。"
            MessageBox.Show(msg, sw_name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return _lmResult.NotActivate
        End If

        ' Arguments form one string of KEY=value pairs joined by &. Values are appended as they
        ' stand, so the Boolean options appear as True or False.
        msg = "CMD=ACT"
        msg += "&DEV_ID=" + dev_id
        msg += "&SW_ID=" & sw_id
        msg += "&ITVL=" & itvl
        msg += "&TERM=" & term
        msg += "&TRIAL=" & trial
        msg += "&NRO=" & nro
        msg += "&LAUNCH=" & launch_count
        msg += "&LOG=" & log
        msg += "&FB_ASW=" & fb_asw
        msg += "&ERR_MSG=" & err_msg

        ' Blocks the calling thread, the UI thread for a form caller, until the manager process
        ' exits.
        Dim prc As Process = Process.Start(lm_path, msg)
        prc.WaitForExit()
        prc_return = prc.ExitCode
        prc.Close()
        prc.Dispose()

        Dim ret As _lmResult = _lmResult.NotActivate
        Dim s_retkey As Integer = -1
        Dim i_retnum As Integer = -1
        Dim i_restdays As Integer = -1
        If prc_return > 0 Then
            Dim ret_str As String = prc_return.ToString

            ' Only a positive, 10-digit exit code is accepted. Digit 1 is skipped, digit 2 is the
            ' level, digits 3-6 and digit 7 are read separately, and digits 8-10 are the remaining
            ' days. For example, 1312340045 gives Standard (3), 1234, 0 and 45 days.
            If ret_str.Length = 10 AndAlso IsNumeric(ret_str) = True Then
                ' Mid is 1-based, and each substring is converted to a number implicitly.
                ret = Mid(ret_str, 2, 1)
                i_retnum = Mid(ret_str, 3, 4)
                s_retkey = Mid(ret_str, 7, 1)
                i_restdays = Mid(ret_str, 8, 3)
                ' A level digit of 0 is reported as NoKey, not Free.
                If ret = _lmResult.Free Then ret = _lmResult.NoKey

            Else
                msg = "認証に失敗しました。" + vbCrLf + vbCrLf + "不正なExitCodeです。"
                MessageBox.Show(msg, sw_name, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return _lmResult.NotActivate
            End If

        ElseIf lm_launch Then
            Shell(lm_path, AppWinStyle.NormalFocus)
            Return _lmResult.NotActivate
        Else
            Return _lmResult.NotActivate
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Starts the manager minimized with a SEND_KEY command carrying the recipient, user and key
    ''' values. It returns at once, without waiting or checking any result.
    ''' </summary>
    Public Shared Sub pPublishKey_lm(ByVal lm_path As String _
                    , ByVal dev_id As String _
                    , ByVal sw_id As Integer _
                    , ByVal to_name As String _
                    , ByVal to_mailaddress As String _
                    , ByVal user_id As String _
                    , ByVal license_key As String _
                    )

        Dim cmd As String = "CMD=SEND_KEY"
        cmd += "&DEV_ID=" + dev_id
        cmd += "&SW_ID=" & sw_id
        cmd += "&TO_NAME=" + to_name
        cmd += "&ML_TO=" + to_mailaddress
        cmd += "&USER_ID=" + user_id
        cmd += "&L_KEY=" + license_key

        Shell(lm_path + " " + cmd, AppWinStyle.MinimizedFocus)
    End Sub

    ''' <summary>
    ''' Opens the manager with an FB_MSG command in the same fire-and-forget way as pPublishKey_lm.
    ''' </summary>
    Public Shared Sub pShowFeedbackDialog_lm(ByVal lm_path As String _
                     , ByVal dev_id As String _
                     , ByVal sw_id As Integer _
                     )

        Dim cmd As String = "CMD=FB_MSG"
        cmd += "&DEV_ID=" + dev_id
        cmd += "&SW_ID=" & sw_id

        Shell(lm_path + " " + cmd, AppWinStyle.MinimizedFocus)
    End Sub

    ''' <summary>
    ''' Builds an FB_ASW command and launches it on a new thread, so the caller never waits on the
    ''' launch.
    ''' </summary>
    Public Shared Sub pShowFeedbackAnswer_lm(ByVal lm_path As String _
                            , ByVal dev_id As String _
                            , ByVal sw_id As Integer _
                            )

        Dim cmd As String = "CMD=FB_ASW"
        cmd += "&DEV_ID=" + dev_id
        cmd += "&SW_ID=" & sw_id

        Dim path_name As String = lm_path + " " + cmd

        Dim cThread As New Thread(AddressOf pShowFeedbackAnswer)
        cThread.Start(path_name)

    End Sub

    ''' <summary>
    ''' Swallows every exception, because an unhandled one on this worker thread would end the whole
    ''' process.
    ''' </summary>
    Private Shared Sub pShowFeedbackAnswer(ByVal path_name As String)
        Try
            Shell(path_name, AppWinStyle.MinimizedFocus)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sends an ACCESS_LOG command using the same worker-thread launch as pShowFeedbackAnswer_lm.
    ''' </summary>
    Public Shared Sub pAccessLog_lm(ByVal lm_path As String _
                           , ByVal dev_id As String _
                           , ByVal sw_id As Integer _
                           )

        Dim cmd As String = "CMD=ACCESS_LOG"
        cmd += "&DEV_ID=" + dev_id
        cmd += "&SW_ID=" & sw_id

        Dim path_name As String = lm_path + " " + cmd

        Dim cThread As New Thread(AddressOf pSetAccesslog)
        cThread.Start(path_name)

    End Sub

    ''' <summary>
    ''' Ignores launch failures, so logging can never crash the application.
    ''' </summary>
    Private Shared Sub pSetAccesslog(ByVal path_name As String)
        Try
            Shell(path_name, AppWinStyle.MinimizedFocus)
        Catch ex As Exception
        End Try
    End Sub
End Class
