<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmImgIns
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form は Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents CmdOk As System.Windows.Forms.Button
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	Public WithEvents cmbPos As System.Windows.Forms.ComboBox
	Public WithEvents cmbScale As System.Windows.Forms.ComboBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents fraOpt As System.Windows.Forms.GroupBox
	Public WithEvents cmdRef As System.Windows.Forms.Button
    Public cdlImg As System.Windows.Forms.OpenFileDialog
	Public WithEvents txtImgFileName As System.Windows.Forms.TextBox
    Public WithEvents imgPreview As System.Windows.Forms.PictureBox
    Public WithEvents lblFileName As System.Windows.Forms.Label
    'メモ:  以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cdlImg = New System.Windows.Forms.OpenFileDialog()
		Me.CmdOk = New System.Windows.Forms.Button()
		Me.CmdCancel = New System.Windows.Forms.Button()
		Me.fraOpt = New System.Windows.Forms.GroupBox()
		Me.cmbPos = New System.Windows.Forms.ComboBox()
		Me.cmbScale = New System.Windows.Forms.ComboBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.cmdRef = New System.Windows.Forms.Button()
		Me.txtImgFileName = New System.Windows.Forms.TextBox()
		Me.imgPreview = New System.Windows.Forms.PictureBox()
		Me.lblFileName = New System.Windows.Forms.Label()
		Me.lnSep = New System.Windows.Forms.Label()
		Me.fraOpt.SuspendLayout()
		CType(Me.imgPreview, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'CmdOk
		'
		Me.CmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.CmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdOk.Location = New System.Drawing.Point(352, 176)
		Me.CmdOk.Name = "CmdOk"
		Me.CmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdOk.Size = New System.Drawing.Size(73, 23)
		Me.CmdOk.TabIndex = 8
		Me.CmdOk.Text = "O K"
		Me.CmdOk.UseVisualStyleBackColor = False
		'
		'CmdCancel
		'
		Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdCancel.Location = New System.Drawing.Point(433, 176)
		Me.CmdCancel.Name = "CmdCancel"
		Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdCancel.Size = New System.Drawing.Size(73, 23)
		Me.CmdCancel.TabIndex = 9
		Me.CmdCancel.Text = "ｷｬﾝｾﾙ"
		Me.CmdCancel.UseVisualStyleBackColor = False
		'
		'fraOpt
		'
		Me.fraOpt.BackColor = System.Drawing.SystemColors.Control
		Me.fraOpt.Controls.Add(Me.cmbPos)
		Me.fraOpt.Controls.Add(Me.cmbScale)
		Me.fraOpt.Controls.Add(Me.Label2)
		Me.fraOpt.Controls.Add(Me.Label1)
		Me.fraOpt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraOpt.Location = New System.Drawing.Point(10, 54)
		Me.fraOpt.Name = "fraOpt"
		Me.fraOpt.Padding = New System.Windows.Forms.Padding(0)
		Me.fraOpt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraOpt.Size = New System.Drawing.Size(275, 103)
		Me.fraOpt.TabIndex = 3
		Me.fraOpt.TabStop = False
		Me.fraOpt.Text = "オプション"
		'
		'cmbPos
		'
		Me.cmbPos.BackColor = System.Drawing.SystemColors.Window
		Me.cmbPos.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbPos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbPos.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbPos.Items.AddRange(New Object() {"左寄せ", "中央", "右寄せ"})
		Me.cmbPos.Location = New System.Drawing.Point(164, 60)
		Me.cmbPos.Name = "cmbPos"
		Me.cmbPos.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbPos.Size = New System.Drawing.Size(65, 20)
		Me.cmbPos.TabIndex = 7
		'
		'cmbScale
		'
		Me.cmbScale.BackColor = System.Drawing.SystemColors.Window
		Me.cmbScale.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbScale.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbScale.Items.AddRange(New Object() {"25%", "50%", "75%", "100%"})
		Me.cmbScale.Location = New System.Drawing.Point(164, 26)
		Me.cmbScale.Name = "cmbScale"
		Me.cmbScale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbScale.Size = New System.Drawing.Size(65, 20)
		Me.cmbScale.TabIndex = 5
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(28, 64)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(104, 12)
		Me.Label2.TabIndex = 6
		Me.Label2.Text = "水平方向の位置(&P):"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(28, 30)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(127, 12)
		Me.Label1.TabIndex = 4
		Me.Label1.Text = "用紙幅に対する大きさ(&S):"
		'
		'cmdRef
		'
		Me.cmdRef.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRef.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRef.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRef.Location = New System.Drawing.Point(306, 24)
		Me.cmdRef.Name = "cmdRef"
		Me.cmdRef.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRef.Size = New System.Drawing.Size(37, 19)
		Me.cmdRef.TabIndex = 2
		Me.cmdRef.TabStop = False
		Me.cmdRef.Text = "参照"
		Me.cmdRef.UseVisualStyleBackColor = False
		'
		'txtImgFileName
		'
		Me.txtImgFileName.AcceptsReturn = True
		Me.txtImgFileName.BackColor = System.Drawing.SystemColors.Window
		Me.txtImgFileName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtImgFileName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtImgFileName.Location = New System.Drawing.Point(10, 24)
		Me.txtImgFileName.MaxLength = 0
		Me.txtImgFileName.Name = "txtImgFileName"
		Me.txtImgFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtImgFileName.Size = New System.Drawing.Size(295, 19)
		Me.txtImgFileName.TabIndex = 1
		'
		'imgPreview
		'
		Me.imgPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.imgPreview.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgPreview.Location = New System.Drawing.Point(358, 10)
		Me.imgPreview.Name = "imgPreview"
		Me.imgPreview.Size = New System.Drawing.Size(147, 147)
		Me.imgPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.imgPreview.TabIndex = 10
		Me.imgPreview.TabStop = False
		'
		'lblFileName
		'
		Me.lblFileName.AutoSize = True
		Me.lblFileName.BackColor = System.Drawing.SystemColors.Control
		Me.lblFileName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFileName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFileName.Location = New System.Drawing.Point(10, 10)
		Me.lblFileName.Name = "lblFileName"
		Me.lblFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFileName.Size = New System.Drawing.Size(68, 12)
		Me.lblFileName.TabIndex = 0
		Me.lblFileName.Text = "ファイル名(&F):"
		'
		'lnSep
		'
		Me.lnSep.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lnSep.Location = New System.Drawing.Point(16, 166)
		Me.lnSep.Name = "lnSep"
		Me.lnSep.Size = New System.Drawing.Size(491, 2)
		Me.lnSep.TabIndex = 19
		'
		'frmImgIns
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.CmdCancel
		Me.ClientSize = New System.Drawing.Size(516, 207)
		Me.ControlBox = False
		Me.Controls.Add(Me.lnSep)
		Me.Controls.Add(Me.CmdOk)
		Me.Controls.Add(Me.CmdCancel)
		Me.Controls.Add(Me.fraOpt)
		Me.Controls.Add(Me.cmdRef)
		Me.Controls.Add(Me.txtImgFileName)
		Me.Controls.Add(Me.imgPreview)
		Me.Controls.Add(Me.lblFileName)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Location = New System.Drawing.Point(3, 21)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmImgIns"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "図の挿入"
		Me.fraOpt.ResumeLayout(False)
		Me.fraOpt.PerformLayout()
		CType(Me.imgPreview, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Friend WithEvents lnSep As System.Windows.Forms.Label
#End Region 
End Class
