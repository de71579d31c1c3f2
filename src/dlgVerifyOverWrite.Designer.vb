<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgVerifyOverWrite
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgVerifyOverWrite))
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnOption = New System.Windows.Forms.Button
        Me.ilstButton = New System.Windows.Forms.ImageList(Me.components)
        Me.chkNoNextMessage = New System.Windows.Forms.CheckBox
        Me.btnNo = New System.Windows.Forms.Button
        Me.btnYes = New System.Windows.Forms.Button
        Me.pnlFrom = New System.Windows.Forms.Panel
        Me.lblFrom06 = New System.Windows.Forms.Label
        Me.lblFrom03 = New System.Windows.Forms.Label
        Me.lblFrom05 = New System.Windows.Forms.Label
        Me.lblFrom04 = New System.Windows.Forms.Label
        Me.lblFrom02 = New System.Windows.Forms.Label
        Me.lblFrom01 = New System.Windows.Forms.Label
        Me.lblFrom16 = New System.Windows.Forms.Label
        Me.lblFrom13 = New System.Windows.Forms.Label
        Me.lblFrom15 = New System.Windows.Forms.Label
        Me.lblFrom14 = New System.Windows.Forms.Label
        Me.lblFrom12 = New System.Windows.Forms.Label
        Me.lblFrom11 = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.pbxIconFrom = New System.Windows.Forms.PictureBox
        Me.pnlTo = New System.Windows.Forms.Panel
        Me.lblTo06 = New System.Windows.Forms.Label
        Me.lblTo03 = New System.Windows.Forms.Label
        Me.pbxIconTo = New System.Windows.Forms.PictureBox
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblTo05 = New System.Windows.Forms.Label
        Me.lblTo04 = New System.Windows.Forms.Label
        Me.lblTo02 = New System.Windows.Forms.Label
        Me.lblTo01 = New System.Windows.Forms.Label
        Me.lblTo16 = New System.Windows.Forms.Label
        Me.lblTo13 = New System.Windows.Forms.Label
        Me.lblTo15 = New System.Windows.Forms.Label
        Me.lblTo14 = New System.Windows.Forms.Label
        Me.lblTo12 = New System.Windows.Forms.Label
        Me.lblTo11 = New System.Windows.Forms.Label
        Me.pbxIcon = New System.Windows.Forms.PictureBox
        Me.lblMessage = New System.Windows.Forms.Label
        Me.pnlOption = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkHash = New System.Windows.Forms.CheckBox
        Me.chkLastWrite = New System.Windows.Forms.CheckBox
        Me.chkCreateTime = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlBottom.SuspendLayout()
        Me.pnlFrom.SuspendLayout()
        CType(Me.pbxIconFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTo.SuspendLayout()
        CType(Me.pbxIconTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOption.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnOption)
        Me.pnlBottom.Controls.Add(Me.chkNoNextMessage)
        Me.pnlBottom.Controls.Add(Me.btnNo)
        Me.pnlBottom.Controls.Add(Me.btnYes)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 385)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Padding = New System.Windows.Forms.Padding(7)
        Me.pnlBottom.Size = New System.Drawing.Size(474, 43)
        Me.pnlBottom.TabIndex = 0
        '
        'btnOption
        '
        Me.btnOption.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOption.ImageIndex = 0
        Me.btnOption.ImageList = Me.ilstButton
        Me.btnOption.Location = New System.Drawing.Point(439, 10)
        Me.btnOption.Name = "btnOption"
        Me.btnOption.Padding = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.btnOption.Size = New System.Drawing.Size(23, 23)
        Me.btnOption.TabIndex = 2
        Me.btnOption.UseVisualStyleBackColor = True
        '
        'ilstButton
        '
        Me.ilstButton.ImageStream = CType(resources.GetObject("ilstButton.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilstButton.TransparentColor = System.Drawing.Color.Transparent
        Me.ilstButton.Images.SetKeyName(0, "arrow_u.png")
        Me.ilstButton.Images.SetKeyName(1, "arrow_d.png")
        '
        'chkNoNextMessage
        '
        Me.chkNoNextMessage.AutoSize = True
        Me.chkNoNextMessage.Location = New System.Drawing.Point(12, 14)
        Me.chkNoNextMessage.Name = "chkNoNextMessage"
        Me.chkNoNextMessage.Size = New System.Drawing.Size(119, 16)
        Me.chkNoNextMessage.TabIndex = 3
        Me.chkNoNextMessage.Text = "次回から表示しない"
        Me.chkNoNextMessage.UseVisualStyleBackColor = True
        '
        'btnNo
        '
        Me.btnNo.Location = New System.Drawing.Point(358, 10)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(75, 23)
        Me.btnNo.TabIndex = 1
        Me.btnNo.Text = "いいえ"
        Me.btnNo.UseVisualStyleBackColor = True
        '
        'btnYes
        '
        Me.btnYes.Location = New System.Drawing.Point(277, 10)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(75, 23)
        Me.btnYes.TabIndex = 0
        Me.btnYes.Text = "はい"
        Me.btnYes.UseVisualStyleBackColor = True
        '
        'pnlFrom
        '
        Me.pnlFrom.Controls.Add(Me.lblFrom06)
        Me.pnlFrom.Controls.Add(Me.lblFrom03)
        Me.pnlFrom.Controls.Add(Me.lblFrom05)
        Me.pnlFrom.Controls.Add(Me.lblFrom04)
        Me.pnlFrom.Controls.Add(Me.lblFrom02)
        Me.pnlFrom.Controls.Add(Me.lblFrom01)
        Me.pnlFrom.Controls.Add(Me.lblFrom16)
        Me.pnlFrom.Controls.Add(Me.lblFrom13)
        Me.pnlFrom.Controls.Add(Me.lblFrom15)
        Me.pnlFrom.Controls.Add(Me.lblFrom14)
        Me.pnlFrom.Controls.Add(Me.lblFrom12)
        Me.pnlFrom.Controls.Add(Me.lblFrom11)
        Me.pnlFrom.Controls.Add(Me.lblFrom)
        Me.pnlFrom.Controls.Add(Me.pbxIconFrom)
        Me.pnlFrom.Location = New System.Drawing.Point(12, 170)
        Me.pnlFrom.Name = "pnlFrom"
        Me.pnlFrom.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlFrom.Size = New System.Drawing.Size(450, 114)
        Me.pnlFrom.TabIndex = 20
        '
        'lblFrom06
        '
        Me.lblFrom06.AutoSize = True
        Me.lblFrom06.Location = New System.Drawing.Point(90, 96)
        Me.lblFrom06.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblFrom06.Name = "lblFrom06"
        Me.lblFrom06.Size = New System.Drawing.Size(75, 12)
        Me.lblFrom06.TabIndex = 35
        Me.lblFrom06.Text = "ハッシュ（MD5）"
        '
        'lblFrom03
        '
        Me.lblFrom03.AutoSize = True
        Me.lblFrom03.Location = New System.Drawing.Point(90, 42)
        Me.lblFrom03.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblFrom03.Name = "lblFrom03"
        Me.lblFrom03.Size = New System.Drawing.Size(34, 12)
        Me.lblFrom03.TabIndex = 34
        Me.lblFrom03.Text = "サイズ"
        '
        'lblFrom05
        '
        Me.lblFrom05.AutoSize = True
        Me.lblFrom05.Location = New System.Drawing.Point(90, 78)
        Me.lblFrom05.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblFrom05.Name = "lblFrom05"
        Me.lblFrom05.Size = New System.Drawing.Size(53, 12)
        Me.lblFrom05.TabIndex = 33
        Me.lblFrom05.Text = "更新日時"
        '
        'lblFrom04
        '
        Me.lblFrom04.AutoSize = True
        Me.lblFrom04.Location = New System.Drawing.Point(90, 60)
        Me.lblFrom04.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblFrom04.Name = "lblFrom04"
        Me.lblFrom04.Size = New System.Drawing.Size(53, 12)
        Me.lblFrom04.TabIndex = 32
        Me.lblFrom04.Text = "作成日時"
        '
        'lblFrom02
        '
        Me.lblFrom02.AutoSize = True
        Me.lblFrom02.Location = New System.Drawing.Point(90, 24)
        Me.lblFrom02.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblFrom02.Name = "lblFrom02"
        Me.lblFrom02.Size = New System.Drawing.Size(52, 12)
        Me.lblFrom02.TabIndex = 31
        Me.lblFrom02.Text = "フォルダ名"
        '
        'lblFrom01
        '
        Me.lblFrom01.AutoSize = True
        Me.lblFrom01.Location = New System.Drawing.Point(90, 6)
        Me.lblFrom01.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblFrom01.Name = "lblFrom01"
        Me.lblFrom01.Size = New System.Drawing.Size(51, 12)
        Me.lblFrom01.TabIndex = 30
        Me.lblFrom01.Text = "ファイル名"
        '
        'lblFrom16
        '
        Me.lblFrom16.AutoSize = True
        Me.lblFrom16.Location = New System.Drawing.Point(170, 96)
        Me.lblFrom16.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblFrom16.Name = "lblFrom16"
        Me.lblFrom16.Size = New System.Drawing.Size(75, 12)
        Me.lblFrom16.TabIndex = 29
        Me.lblFrom16.Text = "ハッシュ（MD5）"
        '
        'lblFrom13
        '
        Me.lblFrom13.AutoSize = True
        Me.lblFrom13.Location = New System.Drawing.Point(170, 42)
        Me.lblFrom13.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblFrom13.Name = "lblFrom13"
        Me.lblFrom13.Size = New System.Drawing.Size(34, 12)
        Me.lblFrom13.TabIndex = 28
        Me.lblFrom13.Text = "サイズ"
        '
        'lblFrom15
        '
        Me.lblFrom15.AutoSize = True
        Me.lblFrom15.Location = New System.Drawing.Point(170, 78)
        Me.lblFrom15.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblFrom15.Name = "lblFrom15"
        Me.lblFrom15.Size = New System.Drawing.Size(53, 12)
        Me.lblFrom15.TabIndex = 27
        Me.lblFrom15.Text = "更新日時"
        '
        'lblFrom14
        '
        Me.lblFrom14.AutoSize = True
        Me.lblFrom14.Location = New System.Drawing.Point(170, 60)
        Me.lblFrom14.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblFrom14.Name = "lblFrom14"
        Me.lblFrom14.Size = New System.Drawing.Size(53, 12)
        Me.lblFrom14.TabIndex = 26
        Me.lblFrom14.Text = "作成日時"
        '
        'lblFrom12
        '
        Me.lblFrom12.AutoSize = True
        Me.lblFrom12.Location = New System.Drawing.Point(170, 24)
        Me.lblFrom12.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblFrom12.Name = "lblFrom12"
        Me.lblFrom12.Size = New System.Drawing.Size(52, 12)
        Me.lblFrom12.TabIndex = 25
        Me.lblFrom12.Text = "フォルダ名"
        '
        'lblFrom11
        '
        Me.lblFrom11.AutoSize = True
        Me.lblFrom11.Location = New System.Drawing.Point(170, 6)
        Me.lblFrom11.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblFrom11.Name = "lblFrom11"
        Me.lblFrom11.Size = New System.Drawing.Size(51, 12)
        Me.lblFrom11.TabIndex = 24
        Me.lblFrom11.Text = "ファイル名"
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Location = New System.Drawing.Point(3, 6)
        Me.lblFrom.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(70, 12)
        Me.lblFrom.TabIndex = 6
        Me.lblFrom.Text = "新しいファイル"
        '
        'pbxIconFrom
        '
        Me.pbxIconFrom.InitialImage = Nothing
        Me.pbxIconFrom.Location = New System.Drawing.Point(15, 33)
        Me.pbxIconFrom.Margin = New System.Windows.Forms.Padding(12)
        Me.pbxIconFrom.Name = "pbxIconFrom"
        Me.pbxIconFrom.Size = New System.Drawing.Size(32, 32)
        Me.pbxIconFrom.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbxIconFrom.TabIndex = 10
        Me.pbxIconFrom.TabStop = False
        '
        'pnlTo
        '
        Me.pnlTo.Controls.Add(Me.lblTo06)
        Me.pnlTo.Controls.Add(Me.lblTo03)
        Me.pnlTo.Controls.Add(Me.pbxIconTo)
        Me.pnlTo.Controls.Add(Me.lblTo)
        Me.pnlTo.Controls.Add(Me.lblTo05)
        Me.pnlTo.Controls.Add(Me.lblTo04)
        Me.pnlTo.Controls.Add(Me.lblTo02)
        Me.pnlTo.Controls.Add(Me.lblTo01)
        Me.pnlTo.Controls.Add(Me.lblTo16)
        Me.pnlTo.Controls.Add(Me.lblTo13)
        Me.pnlTo.Controls.Add(Me.lblTo15)
        Me.pnlTo.Controls.Add(Me.lblTo14)
        Me.pnlTo.Controls.Add(Me.lblTo12)
        Me.pnlTo.Controls.Add(Me.lblTo11)
        Me.pnlTo.Location = New System.Drawing.Point(12, 50)
        Me.pnlTo.Name = "pnlTo"
        Me.pnlTo.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlTo.Size = New System.Drawing.Size(450, 114)
        Me.pnlTo.TabIndex = 2
        '
        'lblTo06
        '
        Me.lblTo06.AutoSize = True
        Me.lblTo06.Location = New System.Drawing.Point(90, 96)
        Me.lblTo06.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblTo06.Name = "lblTo06"
        Me.lblTo06.Size = New System.Drawing.Size(75, 12)
        Me.lblTo06.TabIndex = 23
        Me.lblTo06.Text = "ハッシュ（MD5）"
        '
        'lblTo03
        '
        Me.lblTo03.AutoSize = True
        Me.lblTo03.Location = New System.Drawing.Point(90, 42)
        Me.lblTo03.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblTo03.Name = "lblTo03"
        Me.lblTo03.Size = New System.Drawing.Size(34, 12)
        Me.lblTo03.TabIndex = 22
        Me.lblTo03.Text = "サイズ"
        '
        'pbxIconTo
        '
        Me.pbxIconTo.InitialImage = Nothing
        Me.pbxIconTo.Location = New System.Drawing.Point(15, 33)
        Me.pbxIconTo.Margin = New System.Windows.Forms.Padding(12)
        Me.pbxIconTo.Name = "pbxIconTo"
        Me.pbxIconTo.Size = New System.Drawing.Size(32, 32)
        Me.pbxIconTo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbxIconTo.TabIndex = 9
        Me.pbxIconTo.TabStop = False
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.Location = New System.Drawing.Point(3, 6)
        Me.lblTo.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(73, 12)
        Me.lblTo.TabIndex = 7
        Me.lblTo.Text = "現在のファイル"
        '
        'lblTo05
        '
        Me.lblTo05.AutoSize = True
        Me.lblTo05.Location = New System.Drawing.Point(90, 78)
        Me.lblTo05.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblTo05.Name = "lblTo05"
        Me.lblTo05.Size = New System.Drawing.Size(53, 12)
        Me.lblTo05.TabIndex = 21
        Me.lblTo05.Text = "更新日時"
        '
        'lblTo04
        '
        Me.lblTo04.AutoSize = True
        Me.lblTo04.Location = New System.Drawing.Point(90, 60)
        Me.lblTo04.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblTo04.Name = "lblTo04"
        Me.lblTo04.Size = New System.Drawing.Size(53, 12)
        Me.lblTo04.TabIndex = 20
        Me.lblTo04.Text = "作成日時"
        '
        'lblTo02
        '
        Me.lblTo02.AutoSize = True
        Me.lblTo02.Location = New System.Drawing.Point(90, 24)
        Me.lblTo02.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblTo02.Name = "lblTo02"
        Me.lblTo02.Size = New System.Drawing.Size(52, 12)
        Me.lblTo02.TabIndex = 19
        Me.lblTo02.Text = "フォルダ名"
        '
        'lblTo01
        '
        Me.lblTo01.AutoSize = True
        Me.lblTo01.Location = New System.Drawing.Point(90, 6)
        Me.lblTo01.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblTo01.Name = "lblTo01"
        Me.lblTo01.Size = New System.Drawing.Size(51, 12)
        Me.lblTo01.TabIndex = 18
        Me.lblTo01.Text = "ファイル名"
        '
        'lblTo16
        '
        Me.lblTo16.AutoSize = True
        Me.lblTo16.Location = New System.Drawing.Point(170, 96)
        Me.lblTo16.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblTo16.Name = "lblTo16"
        Me.lblTo16.Size = New System.Drawing.Size(75, 12)
        Me.lblTo16.TabIndex = 17
        Me.lblTo16.Text = "ハッシュ（MD5）"
        '
        'lblTo13
        '
        Me.lblTo13.AutoSize = True
        Me.lblTo13.Location = New System.Drawing.Point(170, 42)
        Me.lblTo13.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblTo13.Name = "lblTo13"
        Me.lblTo13.Size = New System.Drawing.Size(34, 12)
        Me.lblTo13.TabIndex = 16
        Me.lblTo13.Text = "サイズ"
        '
        'lblTo15
        '
        Me.lblTo15.AutoSize = True
        Me.lblTo15.Location = New System.Drawing.Point(170, 78)
        Me.lblTo15.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblTo15.Name = "lblTo15"
        Me.lblTo15.Size = New System.Drawing.Size(53, 12)
        Me.lblTo15.TabIndex = 15
        Me.lblTo15.Text = "更新日時"
        '
        'lblTo14
        '
        Me.lblTo14.AutoSize = True
        Me.lblTo14.Location = New System.Drawing.Point(170, 60)
        Me.lblTo14.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblTo14.Name = "lblTo14"
        Me.lblTo14.Size = New System.Drawing.Size(53, 12)
        Me.lblTo14.TabIndex = 14
        Me.lblTo14.Text = "作成日時"
        '
        'lblTo12
        '
        Me.lblTo12.AutoSize = True
        Me.lblTo12.Location = New System.Drawing.Point(170, 24)
        Me.lblTo12.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblTo12.Name = "lblTo12"
        Me.lblTo12.Size = New System.Drawing.Size(52, 12)
        Me.lblTo12.TabIndex = 13
        Me.lblTo12.Text = "フォルダ名"
        '
        'lblTo11
        '
        Me.lblTo11.AutoSize = True
        Me.lblTo11.Location = New System.Drawing.Point(170, 6)
        Me.lblTo11.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lblTo11.Name = "lblTo11"
        Me.lblTo11.Size = New System.Drawing.Size(51, 12)
        Me.lblTo11.TabIndex = 12
        Me.lblTo11.Text = "ファイル名"
        '
        'pbxIcon
        '
        Me.pbxIcon.Image = CType(resources.GetObject("pbxIcon.Image"), System.Drawing.Image)
        Me.pbxIcon.InitialImage = Nothing
        Me.pbxIcon.Location = New System.Drawing.Point(12, 12)
        Me.pbxIcon.Name = "pbxIcon"
        Me.pbxIcon.Size = New System.Drawing.Size(32, 32)
        Me.pbxIcon.TabIndex = 18
        Me.pbxIcon.TabStop = False
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Location = New System.Drawing.Point(57, 12)
        Me.lblMessage.Margin = New System.Windows.Forms.Padding(10, 3, 10, 3)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(244, 12)
        Me.lblMessage.TabIndex = 17
        Me.lblMessage.Text = "このフォルダには、既に同名のファイルが存在します。"
        '
        'pnlOption
        '
        Me.pnlOption.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlOption.Controls.Add(Me.Label1)
        Me.pnlOption.Controls.Add(Me.chkHash)
        Me.pnlOption.Controls.Add(Me.chkLastWrite)
        Me.pnlOption.Controls.Add(Me.chkCreateTime)
        Me.pnlOption.Location = New System.Drawing.Point(12, 290)
        Me.pnlOption.Name = "pnlOption"
        Me.pnlOption.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlOption.Size = New System.Drawing.Size(450, 94)
        Me.pnlOption.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "上書き条件（AND）"
        '
        'chkHash
        '
        Me.chkHash.AutoSize = True
        Me.chkHash.Location = New System.Drawing.Point(15, 68)
        Me.chkHash.Name = "chkHash"
        Me.chkHash.Size = New System.Drawing.Size(124, 16)
        Me.chkHash.TabIndex = 2
        Me.chkHash.Text = "ハッシュが異なる場合"
        Me.chkHash.UseVisualStyleBackColor = True
        '
        'chkLastWrite
        '
        Me.chkLastWrite.AutoSize = True
        Me.chkLastWrite.Location = New System.Drawing.Point(15, 46)
        Me.chkLastWrite.Name = "chkLastWrite"
        Me.chkLastWrite.Size = New System.Drawing.Size(186, 16)
        Me.chkLastWrite.TabIndex = 1
        Me.chkLastWrite.Text = "更新日時が新しいまたは同じ場合"
        Me.chkLastWrite.UseVisualStyleBackColor = True
        '
        'chkCreateTime
        '
        Me.chkCreateTime.AutoSize = True
        Me.chkCreateTime.Location = New System.Drawing.Point(15, 24)
        Me.chkCreateTime.Name = "chkCreateTime"
        Me.chkCreateTime.Size = New System.Drawing.Size(176, 16)
        Me.chkCreateTime.TabIndex = 0
        Me.chkCreateTime.Text = "作成日時が新しいまた同じ場合"
        Me.chkCreateTime.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(57, 30)
        Me.Label2.Margin = New System.Windows.Forms.Padding(10, 3, 10, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(239, 12)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "現在のファイルに新しいファイルを上書きしますか？"
        '
        'dlgVerifyOverWrite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(474, 428)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlFrom)
        Me.Controls.Add(Me.pnlTo)
        Me.Controls.Add(Me.pbxIcon)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.pnlOption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgVerifyOverWrite"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ファイルの上書きの確認"
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        Me.pnlFrom.ResumeLayout(False)
        Me.pnlFrom.PerformLayout()
        CType(Me.pbxIconFrom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTo.ResumeLayout(False)
        Me.pnlTo.PerformLayout()
        CType(Me.pbxIconTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOption.ResumeLayout(False)
        Me.pnlOption.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnNo As System.Windows.Forms.Button
    Friend WithEvents btnYes As System.Windows.Forms.Button
    Friend WithEvents chkNoNextMessage As System.Windows.Forms.CheckBox
    Friend WithEvents pnlFrom As System.Windows.Forms.Panel
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents pbxIconFrom As System.Windows.Forms.PictureBox
    Friend WithEvents pnlTo As System.Windows.Forms.Panel
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblTo11 As System.Windows.Forms.Label
    Friend WithEvents pbxIconTo As System.Windows.Forms.PictureBox
    Friend WithEvents pbxIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lblTo15 As System.Windows.Forms.Label
    Friend WithEvents lblTo14 As System.Windows.Forms.Label
    Friend WithEvents lblTo12 As System.Windows.Forms.Label
    Friend WithEvents lblTo06 As System.Windows.Forms.Label
    Friend WithEvents lblTo03 As System.Windows.Forms.Label
    Friend WithEvents lblTo05 As System.Windows.Forms.Label
    Friend WithEvents lblTo04 As System.Windows.Forms.Label
    Friend WithEvents lblTo02 As System.Windows.Forms.Label
    Friend WithEvents lblTo01 As System.Windows.Forms.Label
    Friend WithEvents lblTo16 As System.Windows.Forms.Label
    Friend WithEvents lblTo13 As System.Windows.Forms.Label
    Friend WithEvents lblFrom06 As System.Windows.Forms.Label
    Friend WithEvents lblFrom03 As System.Windows.Forms.Label
    Friend WithEvents lblFrom05 As System.Windows.Forms.Label
    Friend WithEvents lblFrom04 As System.Windows.Forms.Label
    Friend WithEvents lblFrom02 As System.Windows.Forms.Label
    Friend WithEvents lblFrom01 As System.Windows.Forms.Label
    Friend WithEvents lblFrom16 As System.Windows.Forms.Label
    Friend WithEvents lblFrom13 As System.Windows.Forms.Label
    Friend WithEvents lblFrom15 As System.Windows.Forms.Label
    Friend WithEvents lblFrom14 As System.Windows.Forms.Label
    Friend WithEvents lblFrom12 As System.Windows.Forms.Label
    Friend WithEvents lblFrom11 As System.Windows.Forms.Label
    Friend WithEvents chkCreateTime As System.Windows.Forms.CheckBox
    Friend WithEvents pnlOption As System.Windows.Forms.Panel
    Friend WithEvents chkHash As System.Windows.Forms.CheckBox
    Friend WithEvents chkLastWrite As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnOption As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ilstButton As System.Windows.Forms.ImageList
End Class
