<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmTableInit
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents fraRows As System.Windows.Forms.GroupBox
	Public WithEvents lblCols As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container()
Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
Me.CmdOk = New System.Windows.Forms.Button()
Me.CmdCancel = New System.Windows.Forms.Button()
Me.fraRows = New System.Windows.Forms.GroupBox()
Me.Label3 = New System.Windows.Forms.Label()
Me.Label2 = New System.Windows.Forms.Label()
Me.Label1 = New System.Windows.Forms.Label()
Me.lblCols = New System.Windows.Forms.Label()
Me.udCOls = New System.Windows.Forms.NumericUpDown()
Me.udRowF = New System.Windows.Forms.NumericUpDown()
Me.udRowL = New System.Windows.Forms.NumericUpDown()
Me.udRowH = New System.Windows.Forms.NumericUpDown()
Me.fraRows.SuspendLayout()
CType(Me.udCOls, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.udRowF, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.udRowL, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.udRowH, System.ComponentModel.ISupportInitialize).BeginInit()
Me.SuspendLayout()
'
'CmdOk
'
Me.CmdOk.BackColor = System.Drawing.SystemColors.Control
Me.CmdOk.Cursor = System.Windows.Forms.Cursors.Default
Me.CmdOk.ForeColor = System.Drawing.SystemColors.ControlText
Me.CmdOk.Location = New System.Drawing.Point(158, 142)
Me.CmdOk.Name = "CmdOk"
Me.CmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.CmdOk.Size = New System.Drawing.Size(73, 21)
Me.CmdOk.TabIndex = 14
Me.CmdOk.Text = "O K"
Me.CmdOk.UseVisualStyleBackColor = False
'
'CmdCancel
'
Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
Me.CmdCancel.Location = New System.Drawing.Point(239, 142)
Me.CmdCancel.Name = "CmdCancel"
Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.CmdCancel.Size = New System.Drawing.Size(73, 21)
Me.CmdCancel.TabIndex = 13
Me.CmdCancel.Text = "ｷｬﾝｾﾙ"
Me.CmdCancel.UseVisualStyleBackColor = False
'
'fraRows
'
Me.fraRows.BackColor = System.Drawing.SystemColors.Control
Me.fraRows.Controls.Add(Me.udRowH)
Me.fraRows.Controls.Add(Me.udRowL)
Me.fraRows.Controls.Add(Me.udRowF)
Me.fraRows.Controls.Add(Me.Label3)
Me.fraRows.Controls.Add(Me.Label2)
Me.fraRows.Controls.Add(Me.Label1)
Me.fraRows.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraRows.Location = New System.Drawing.Point(12, 16)
Me.fraRows.Name = "fraRows"
Me.fraRows.Padding = New System.Windows.Forms.Padding(0)
Me.fraRows.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.fraRows.Size = New System.Drawing.Size(172, 107)
Me.fraRows.TabIndex = 0
Me.fraRows.TabStop = False
Me.fraRows.Text = "各部の行数"
'
'Label3
'
Me.Label3.AutoSize = True
Me.Label3.BackColor = System.Drawing.SystemColors.Control
Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label3.Location = New System.Drawing.Point(18, 76)
Me.Label3.Name = "Label3"
Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label3.Size = New System.Drawing.Size(55, 12)
Me.Label3.TabIndex = 7
Me.Label3.Text = "フッター(&F):"
'
'Label2
'
Me.Label2.AutoSize = True
Me.Label2.BackColor = System.Drawing.SystemColors.Control
Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label2.Location = New System.Drawing.Point(18, 48)
Me.Label2.Name = "Label2"
Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label2.Size = New System.Drawing.Size(50, 12)
Me.Label2.TabIndex = 4
Me.Label2.Text = "ループ(&L):"
'
'Label1
'
Me.Label1.AutoSize = True
Me.Label1.BackColor = System.Drawing.SystemColors.Control
Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label1.Location = New System.Drawing.Point(18, 22)
Me.Label1.Name = "Label1"
Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label1.Size = New System.Drawing.Size(59, 12)
Me.Label1.TabIndex = 1
Me.Label1.Text = "ヘッダー(&H):"
'
'lblCols
'
Me.lblCols.AutoSize = True
Me.lblCols.BackColor = System.Drawing.SystemColors.Control
Me.lblCols.Cursor = System.Windows.Forms.Cursors.Default
Me.lblCols.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblCols.Location = New System.Drawing.Point(202, 36)
Me.lblCols.Name = "lblCols"
Me.lblCols.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblCols.Size = New System.Drawing.Size(47, 12)
Me.lblCols.TabIndex = 10
Me.lblCols.Text = "列数(&C):"
'
'udCOls
'
Me.udCOls.Location = New System.Drawing.Point(250, 33)
Me.udCOls.Name = "udCOls"
Me.udCOls.Size = New System.Drawing.Size(62, 19)
Me.udCOls.TabIndex = 15
'
'udRowF
'
Me.udRowF.Location = New System.Drawing.Point(85, 74)
Me.udRowF.Name = "udRowF"
Me.udRowF.Size = New System.Drawing.Size(62, 19)
Me.udRowF.TabIndex = 16
'
'udRowL
'
Me.udRowL.Location = New System.Drawing.Point(85, 46)
Me.udRowL.Name = "udRowL"
Me.udRowL.Size = New System.Drawing.Size(62, 19)
Me.udRowL.TabIndex = 17
'
'udRowH
'
Me.udRowH.Location = New System.Drawing.Point(85, 20)
Me.udRowH.Name = "udRowH"
Me.udRowH.Size = New System.Drawing.Size(62, 19)
Me.udRowH.TabIndex = 18
'
'frmTableInit
'
Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.BackColor = System.Drawing.SystemColors.Control
Me.CancelButton = Me.CmdCancel
Me.ClientSize = New System.Drawing.Size(325, 171)
Me.ControlBox = False
Me.Controls.Add(Me.udCOls)
Me.Controls.Add(Me.CmdOk)
Me.Controls.Add(Me.CmdCancel)
Me.Controls.Add(Me.fraRows)
Me.Controls.Add(Me.lblCols)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
Me.Location = New System.Drawing.Point(3, 21)
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.Name = "frmTableInit"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.ShowInTaskbar = False
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
Me.Text = "表の挿入"
Me.fraRows.ResumeLayout(False)
Me.fraRows.PerformLayout()
CType(Me.udCOls, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.udRowF, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.udRowL, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.udRowH, System.ComponentModel.ISupportInitialize).EndInit()
Me.ResumeLayout(False)
Me.PerformLayout()

End Sub
	Friend WithEvents udRowH As System.Windows.Forms.NumericUpDown
	Friend WithEvents udRowL As System.Windows.Forms.NumericUpDown
	Friend WithEvents udRowF As System.Windows.Forms.NumericUpDown
	Friend WithEvents udCOls As System.Windows.Forms.NumericUpDown
#End Region 
End Class
