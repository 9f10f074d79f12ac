<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditTool
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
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
	Public WithEvents cmdBr As System.Windows.Forms.Button
	Public WithEvents cmdIndent As System.Windows.Forms.Button
	Public WithEvents cmdPre As System.Windows.Forms.Button
	Public WithEvents cmdProtect As System.Windows.Forms.Button
	Public WithEvents cmdRp As System.Windows.Forms.Button
	Public WithEvents cmdMath As System.Windows.Forms.Button
	Public WithEvents cmdImage As System.Windows.Forms.Button
	Public WithEvents cmdTable As System.Windows.Forms.Button
	Public WithEvents cmdOutline As System.Windows.Forms.Button
	Public WithEvents picChr As System.Windows.Forms.PictureBox
	Public WithEvents cmdChr As System.Windows.Forms.Button
	Public WithEvents cmdRedo As System.Windows.Forms.Button
	Public WithEvents cmdUndo As System.Windows.Forms.Button
	Public WithEvents cmdFind As System.Windows.Forms.Button
	Public WithEvents cmdPaste As System.Windows.Forms.Button
	Public WithEvents cmdCopy As System.Windows.Forms.Button
	Public WithEvents cmdCut As System.Windows.Forms.Button
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'変更するには、Windows フォーム デザイナを使用します。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditTool))
		Me.cmdRedo = New System.Windows.Forms.Button()
		Me.cmdUndo = New System.Windows.Forms.Button()
		Me.cmdFind = New System.Windows.Forms.Button()
		Me.cmdPaste = New System.Windows.Forms.Button()
		Me.cmdCopy = New System.Windows.Forms.Button()
		Me.cmdCut = New System.Windows.Forms.Button()
		Me.cmdBr = New System.Windows.Forms.Button()
		Me.cmdIndent = New System.Windows.Forms.Button()
		Me.cmdPre = New System.Windows.Forms.Button()
		Me.cmdProtect = New System.Windows.Forms.Button()
		Me.cmdRp = New System.Windows.Forms.Button()
		Me.cmdMath = New System.Windows.Forms.Button()
		Me.cmdImage = New System.Windows.Forms.Button()
		Me.cmdTable = New System.Windows.Forms.Button()
		Me.cmdOutline = New System.Windows.Forms.Button()
		Me.picChr = New System.Windows.Forms.PictureBox()
		Me.cmdChr = New System.Windows.Forms.Button()
		Me.Line1 = New System.Windows.Forms.Label()
		Me.mnuChr = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.mnuSup = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuSub = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuUdl = New System.Windows.Forms.ToolStripMenuItem()
		CType(Me.picChr, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.mnuChr.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdRedo
		'
		Me.cmdRedo.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRedo.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRedo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRedo.Image = CType(resources.GetObject("cmdRedo.Image"), System.Drawing.Image)
		Me.cmdRedo.Location = New System.Drawing.Point(133, 3)
		Me.cmdRedo.Name = "cmdRedo"
		Me.cmdRedo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRedo.Size = New System.Drawing.Size(25, 25)
		Me.cmdRedo.TabIndex = 5
		Me.cmdRedo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdRedo.UseVisualStyleBackColor = False
		'
		'cmdUndo
		'
		Me.cmdUndo.BackColor = System.Drawing.SystemColors.Control
		Me.cmdUndo.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdUndo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdUndo.Image = CType(resources.GetObject("cmdUndo.Image"), System.Drawing.Image)
		Me.cmdUndo.Location = New System.Drawing.Point(108, 3)
		Me.cmdUndo.Name = "cmdUndo"
		Me.cmdUndo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdUndo.Size = New System.Drawing.Size(25, 25)
		Me.cmdUndo.TabIndex = 4
		Me.cmdUndo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdUndo.UseVisualStyleBackColor = False
		'
		'cmdFind
		'
		Me.cmdFind.BackColor = System.Drawing.SystemColors.Control
		Me.cmdFind.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdFind.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdFind.Image = CType(resources.GetObject("cmdFind.Image"), System.Drawing.Image)
		Me.cmdFind.Location = New System.Drawing.Point(79, 3)
		Me.cmdFind.Name = "cmdFind"
		Me.cmdFind.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdFind.Size = New System.Drawing.Size(25, 25)
		Me.cmdFind.TabIndex = 3
		Me.cmdFind.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdFind.UseVisualStyleBackColor = False
		'
		'cmdPaste
		'
		Me.cmdPaste.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPaste.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPaste.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPaste.Image = CType(resources.GetObject("cmdPaste.Image"), System.Drawing.Image)
		Me.cmdPaste.Location = New System.Drawing.Point(54, 3)
		Me.cmdPaste.Name = "cmdPaste"
		Me.cmdPaste.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPaste.Size = New System.Drawing.Size(25, 25)
		Me.cmdPaste.TabIndex = 2
		Me.cmdPaste.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdPaste.UseVisualStyleBackColor = False
		'
		'cmdCopy
		'
		Me.cmdCopy.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCopy.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCopy.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCopy.Image = CType(resources.GetObject("cmdCopy.Image"), System.Drawing.Image)
		Me.cmdCopy.Location = New System.Drawing.Point(29, 3)
		Me.cmdCopy.Name = "cmdCopy"
		Me.cmdCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCopy.Size = New System.Drawing.Size(25, 25)
		Me.cmdCopy.TabIndex = 1
		Me.cmdCopy.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdCopy.UseVisualStyleBackColor = False
		'
		'cmdCut
		'
		Me.cmdCut.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCut.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCut.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCut.Image = CType(resources.GetObject("cmdCut.Image"), System.Drawing.Image)
		Me.cmdCut.Location = New System.Drawing.Point(4, 3)
		Me.cmdCut.Name = "cmdCut"
		Me.cmdCut.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCut.Size = New System.Drawing.Size(25, 25)
		Me.cmdCut.TabIndex = 0
		Me.cmdCut.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdCut.UseVisualStyleBackColor = False
		'
		'cmdBr
		'
		Me.cmdBr.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBr.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBr.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBr.Location = New System.Drawing.Point(3, 88)
		Me.cmdBr.Name = "cmdBr"
		Me.cmdBr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBr.Size = New System.Drawing.Size(154, 25)
		Me.cmdBr.TabIndex = 9
		Me.cmdBr.Text = "改行の挿入"
		Me.cmdBr.UseVisualStyleBackColor = False
		'
		'cmdIndent
		'
		Me.cmdIndent.BackColor = System.Drawing.SystemColors.Control
		Me.cmdIndent.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdIndent.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdIndent.Location = New System.Drawing.Point(3, 63)
		Me.cmdIndent.Name = "cmdIndent"
		Me.cmdIndent.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdIndent.Size = New System.Drawing.Size(154, 25)
		Me.cmdIndent.TabIndex = 8
		Me.cmdIndent.Text = "左インデントの挿入"
		Me.cmdIndent.UseVisualStyleBackColor = False
		'
		'cmdPre
		'
		Me.cmdPre.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPre.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPre.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPre.Location = New System.Drawing.Point(3, 263)
		Me.cmdPre.Name = "cmdPre"
		Me.cmdPre.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPre.Size = New System.Drawing.Size(154, 25)
		Me.cmdPre.TabIndex = 16
		Me.cmdPre.Text = "整形済みブロックの挿入"
		Me.cmdPre.UseVisualStyleBackColor = False
		'
		'cmdProtect
		'
		Me.cmdProtect.BackColor = System.Drawing.SystemColors.Control
		Me.cmdProtect.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdProtect.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdProtect.Location = New System.Drawing.Point(3, 238)
		Me.cmdProtect.Name = "cmdProtect"
		Me.cmdProtect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdProtect.Size = New System.Drawing.Size(154, 25)
		Me.cmdProtect.TabIndex = 15
		Me.cmdProtect.Text = "改ﾍﾟｰｼﾞﾞ禁止ﾌﾞﾛｯｸの挿入"
		Me.cmdProtect.UseVisualStyleBackColor = False
		'
		'cmdRp
		'
		Me.cmdRp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRp.Location = New System.Drawing.Point(3, 213)
		Me.cmdRp.Name = "cmdRp"
		Me.cmdRp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRp.Size = New System.Drawing.Size(154, 25)
		Me.cmdRp.TabIndex = 14
		Me.cmdRp.Text = "改ページの挿入"
		Me.cmdRp.UseVisualStyleBackColor = False
		'
		'cmdMath
		'
		Me.cmdMath.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMath.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMath.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMath.Location = New System.Drawing.Point(3, 188)
		Me.cmdMath.Name = "cmdMath"
		Me.cmdMath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMath.Size = New System.Drawing.Size(154, 25)
		Me.cmdMath.TabIndex = 13
		Me.cmdMath.Text = "分数式の挿入"
		Me.cmdMath.UseVisualStyleBackColor = False
		'
		'cmdImage
		'
		Me.cmdImage.BackColor = System.Drawing.SystemColors.Control
		Me.cmdImage.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdImage.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdImage.Location = New System.Drawing.Point(3, 163)
		Me.cmdImage.Name = "cmdImage"
		Me.cmdImage.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdImage.Size = New System.Drawing.Size(154, 25)
		Me.cmdImage.TabIndex = 12
		Me.cmdImage.Text = "図の挿入"
		Me.cmdImage.UseVisualStyleBackColor = False
		'
		'cmdTable
		'
		Me.cmdTable.BackColor = System.Drawing.SystemColors.Control
		Me.cmdTable.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdTable.Location = New System.Drawing.Point(3, 138)
		Me.cmdTable.Name = "cmdTable"
		Me.cmdTable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTable.Size = New System.Drawing.Size(154, 25)
		Me.cmdTable.TabIndex = 11
		Me.cmdTable.Text = "表の挿入"
		Me.cmdTable.UseVisualStyleBackColor = False
		'
		'cmdOutline
		'
		Me.cmdOutline.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOutline.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOutline.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOutline.Location = New System.Drawing.Point(3, 113)
		Me.cmdOutline.Name = "cmdOutline"
		Me.cmdOutline.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOutline.Size = New System.Drawing.Size(154, 25)
		Me.cmdOutline.TabIndex = 10
		Me.cmdOutline.Text = "見出しの挿入"
		Me.cmdOutline.UseVisualStyleBackColor = False
		'
		'picChr
		'
		Me.picChr.BackColor = System.Drawing.SystemColors.Control
		Me.picChr.Cursor = System.Windows.Forms.Cursors.Default
		Me.picChr.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picChr.Image = CType(resources.GetObject("picChr.Image"), System.Drawing.Image)
		Me.picChr.Location = New System.Drawing.Point(146, 74)
		Me.picChr.Name = "picChr"
		Me.picChr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picChr.Size = New System.Drawing.Size(5, 9)
		Me.picChr.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picChr.TabIndex = 7
		Me.picChr.TabStop = False
		'
		'cmdChr
		'
		Me.cmdChr.BackColor = System.Drawing.SystemColors.Control
		Me.cmdChr.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdChr.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdChr.Location = New System.Drawing.Point(3, 38)
		Me.cmdChr.Name = "cmdChr"
		Me.cmdChr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdChr.Size = New System.Drawing.Size(154, 25)
		Me.cmdChr.TabIndex = 6
		Me.cmdChr.Text = "文字飾り挿入"
		Me.cmdChr.UseVisualStyleBackColor = False
		'
		'Line1
		'
		Me.Line1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Line1.Location = New System.Drawing.Point(8, 33)
		Me.Line1.Name = "Line1"
		Me.Line1.Size = New System.Drawing.Size(149, 2)
		Me.Line1.TabIndex = 18
		'
		'mnuChr
		'
		Me.mnuChr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSup, Me.mnuSub, Me.mnuUdl})
		Me.mnuChr.Name = "ContextMenuStrip1"
		Me.mnuChr.Size = New System.Drawing.Size(181, 70)
		Me.mnuChr.Text = "文字装飾"
		'
		'mnuSup
		'
		Me.mnuSup.Name = "mnuSup"
		Me.mnuSup.Size = New System.Drawing.Size(180, 22)
		Me.mnuSup.Text = "<sup> 上付き文字"
		'
		'mnuSub
		'
		Me.mnuSub.Name = "mnuSub"
		Me.mnuSub.Size = New System.Drawing.Size(180, 22)
		Me.mnuSub.Text = "<sub> 下付き文字"
		'
		'mnuUdl
		'
		Me.mnuUdl.Name = "mnuUdl"
		Me.mnuUdl.Size = New System.Drawing.Size(180, 22)
		Me.mnuUdl.Text = "<udl> 下線"
		'
		'frmEditTool
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(162, 294)
		Me.ControlBox = False
		Me.Controls.Add(Me.Line1)
		Me.Controls.Add(Me.cmdBr)
		Me.Controls.Add(Me.cmdIndent)
		Me.Controls.Add(Me.cmdPre)
		Me.Controls.Add(Me.cmdProtect)
		Me.Controls.Add(Me.cmdRp)
		Me.Controls.Add(Me.cmdMath)
		Me.Controls.Add(Me.cmdImage)
		Me.Controls.Add(Me.cmdTable)
		Me.Controls.Add(Me.cmdOutline)
		Me.Controls.Add(Me.picChr)
		Me.Controls.Add(Me.cmdChr)
		Me.Controls.Add(Me.cmdRedo)
		Me.Controls.Add(Me.cmdUndo)
		Me.Controls.Add(Me.cmdFind)
		Me.Controls.Add(Me.cmdPaste)
		Me.Controls.Add(Me.cmdCopy)
		Me.Controls.Add(Me.cmdCut)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Location = New System.Drawing.Point(3, 21)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmEditTool"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.Text = "編集ツール"
		CType(Me.picChr, System.ComponentModel.ISupportInitialize).EndInit()
		Me.mnuChr.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents Line1 As System.Windows.Forms.Label
	Friend WithEvents mnuChr As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents mnuSup As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnuSub As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnuUdl As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
