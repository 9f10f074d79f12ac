<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFind
#Region "Windows フォーム デザイナによって生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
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
	Public WithEvents chkCase As System.Windows.Forms.CheckBox
	Public WithEvents chkWord As System.Windows.Forms.CheckBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdFind As System.Windows.Forms.Button
	Public WithEvents cmbText As System.Windows.Forms.ComboBox
	Public WithEvents lblText As System.Windows.Forms.Label
	'メモ:以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。 
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFind))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.chkCase = New System.Windows.Forms.CheckBox()
		Me.chkWord = New System.Windows.Forms.CheckBox()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdFind = New System.Windows.Forms.Button()
		Me.cmbText = New System.Windows.Forms.ComboBox()
		Me.lblText = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Text = "検索"
		Me.ClientSize = New System.Drawing.Size(461, 110)
		Me.Location = New System.Drawing.Point(3, 21)
		Me.ControlBox = False
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmFind"
		Me.chkCase.Text = "大文字と小文字を区別する(&C)"
		Me.chkCase.Size = New System.Drawing.Size(177, 15)
		Me.chkCase.Location = New System.Drawing.Point(10, 74)
		Me.chkCase.TabIndex = 5
		Me.chkCase.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.chkCase.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.chkCase.BackColor = System.Drawing.SystemColors.Control
		Me.chkCase.CausesValidation = True
		Me.chkCase.Enabled = True
		Me.chkCase.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCase.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCase.Appearance = System.Windows.Forms.Appearance.Normal
		Me.chkCase.TabStop = True
		Me.chkCase.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me.chkCase.Visible = True
		Me.chkCase.Name = "chkCase"
		Me.chkWord.Text = "単語単位で検索する(&W)"
		Me.chkWord.Size = New System.Drawing.Size(177, 15)
		Me.chkWord.Location = New System.Drawing.Point(10, 52)
		Me.chkWord.TabIndex = 4
		Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.chkWord.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.chkWord.BackColor = System.Drawing.SystemColors.Control
		Me.chkWord.CausesValidation = True
		Me.chkWord.Enabled = True
		Me.chkWord.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkWord.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkWord.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkWord.Appearance = System.Windows.Forms.Appearance.Normal
		Me.chkWord.TabStop = True
		Me.chkWord.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me.chkWord.Visible = True
		Me.chkWord.Name = "chkWord"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdCancel.Text = "キャンセル"
		Me.cmdCancel.Size = New System.Drawing.Size(85, 21)
		Me.cmdCancel.Location = New System.Drawing.Point(366, 40)
		Me.cmdCancel.TabIndex = 3
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = True
		Me.cmdCancel.Enabled = True
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.TabStop = True
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdFind.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdFind.Text = "次を検索(&F)"
		Me.AcceptButton = Me.cmdFind
		Me.cmdFind.Size = New System.Drawing.Size(85, 21)
		Me.cmdFind.Location = New System.Drawing.Point(366, 14)
		Me.cmdFind.TabIndex = 2
		Me.cmdFind.BackColor = System.Drawing.SystemColors.Control
		Me.cmdFind.CausesValidation = True
		Me.cmdFind.Enabled = True
		Me.cmdFind.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdFind.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdFind.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdFind.TabStop = True
		Me.cmdFind.Name = "cmdFind"
		Me.cmbText.Size = New System.Drawing.Size(263, 20)
		Me.cmbText.Location = New System.Drawing.Point(94, 14)
		Me.cmbText.TabIndex = 1
		Me.cmbText.BackColor = System.Drawing.SystemColors.Window
		Me.cmbText.CausesValidation = True
		Me.cmbText.Enabled = True
		Me.cmbText.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbText.IntegralHeight = True
		Me.cmbText.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbText.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbText.Sorted = False
		Me.cmbText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
		Me.cmbText.TabStop = True
		Me.cmbText.Visible = True
		Me.cmbText.Name = "cmbText"
		Me.lblText.Text = "検索文字列(&N): "
		Me.lblText.Size = New System.Drawing.Size(82, 12)
		Me.lblText.Location = New System.Drawing.Point(10, 18)
		Me.lblText.TabIndex = 0
		Me.lblText.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblText.BackColor = System.Drawing.SystemColors.Control
		Me.lblText.Enabled = True
		Me.lblText.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblText.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblText.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblText.UseMnemonic = True
		Me.lblText.Visible = True
		Me.lblText.AutoSize = True
		Me.lblText.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblText.Name = "lblText"
		Me.Controls.Add(chkCase)
		Me.Controls.Add(chkWord)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdFind)
		Me.Controls.Add(cmbText)
		Me.Controls.Add(lblText)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
