<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgAbout_v3
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgAbout_v3))
        Me.OK_Button = New System.Windows.Forms.Button
        Me.pbxLogo = New System.Windows.Forms.PictureBox
        Me.llbURL = New System.Windows.Forms.LinkLabel
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        CType(Me.pbxLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(303, 134)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(5)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(76, 23)
        Me.OK_Button.TabIndex = 5
        Me.OK_Button.Text = "OK"
        '
        'pbxLogo
        '
        Me.pbxLogo.BackColor = System.Drawing.Color.White
        Me.pbxLogo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbxLogo.Image = CType(resources.GetObject("pbxLogo.Image"), System.Drawing.Image)
        Me.pbxLogo.Location = New System.Drawing.Point(303, 15)
        Me.pbxLogo.Margin = New System.Windows.Forms.Padding(5)
        Me.pbxLogo.Name = "pbxLogo"
        Me.pbxLogo.Size = New System.Drawing.Size(76, 76)
        Me.pbxLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxLogo.TabIndex = 5
        Me.pbxLogo.TabStop = False
        '
        'llbURL
        '
        Me.llbURL.Location = New System.Drawing.Point(15, 93)
        Me.llbURL.Margin = New System.Windows.Forms.Padding(5)
        Me.llbURL.Name = "llbURL"
        Me.llbURL.Size = New System.Drawing.Size(278, 16)
        Me.llbURL.TabIndex = 4
        Me.llbURL.TabStop = True
        Me.llbURL.Text = "http://mivarex.jp"
        '
        'lblCopyright
        '
        Me.lblCopyright.Location = New System.Drawing.Point(15, 67)
        Me.lblCopyright.Margin = New System.Windows.Forms.Padding(5)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(278, 16)
        Me.lblCopyright.TabIndex = 2
        Me.lblCopyright.Text = "Copyright"
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(15, 41)
        Me.lblVersion.Margin = New System.Windows.Forms.Padding(5)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(278, 16)
        Me.lblVersion.TabIndex = 1
        Me.lblVersion.Text = "Version"
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(15, 15)
        Me.lblName.Margin = New System.Windows.Forms.Padding(5)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(278, 16)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "ApplicationName"
        '
        'dlgAbout_v3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(394, 172)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.pbxLogo)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblCopyright)
        Me.Controls.Add(Me.llbURL)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgAbout_v3"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dlgAbout"
        CType(Me.pbxLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents pbxLogo As System.Windows.Forms.PictureBox
    Friend WithEvents llbURL As System.Windows.Forms.LinkLabel
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label

End Class
