''' <summary>
''' About dialog that fills its caption, labels and link from the caller's strings; OK closes it,
''' and clicking the link marks it visited and opens its stored target through the shell, showing
''' any failure in a message box.
''' </summary>
Public NotInheritable Class dlgAbout_v3

#Region " 初期化コード "

    ''' <summary>
    ''' Construct and initialize Me Form.
    ''' </summary>
    Public Sub New(ByVal SoftwareName As String, _
                   ByVal Version As String, _
                    ByVal CopyrightYear As String, _
                    Optional ByVal SupportURL As String = "http://mivarex.jp/")

        MyBase.New()
        ' Must run before the label assignments below, since it creates the controls they use.
        Me.InitializeComponent()

        Me.Text = SoftwareName & " - バージョン情報"
        lblName.Text = SoftwareName

        lblVersion.Text = "Version " & Version
        lblCopyright.Text = "Copyright(C) " & CopyrightYear & ", Mivarex-Hompo "

        llbURL.Text = SupportURL
        ' The click handler opens this link data, not the label's displayed text.
        llbURL.Links(0).LinkData = SupportURL

    End Sub

#End Region

    ''' <summary>
    ''' Close the Form.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Launch associated browser for the given URL.
    ''' </summary>
    Private Sub llbURL_LinkClicked(ByVal sender As Object, _
                                   ByVal e As LinkLabelLinkClickedEventArgs) Handles llbURL.LinkClicked
        Try
            llbURL.Links(llbURL.Links.IndexOf(e.Link)).Visited = True
            Dim Target As String = CStr(e.Link.LinkData)
            ' An empty target is skipped rather than passed to the shell.
            If Target <> String.Empty Then
                Process.Start(Target)
            End If
        Catch ex As Exception
            MessageBox.Show("llbURL_LinkClicked : " & ex.Message)
        End Try
    End Sub


End Class
