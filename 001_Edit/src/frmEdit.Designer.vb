<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEdit
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "

	'Form は dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(disposing As Boolean)
		Try
			If disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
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
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEdit))
		Me.pnlImage = New System.Windows.Forms.Panel()
		Me.tlbGrp = New System.Windows.Forms.ToolStrip()
		Me.RENEWAL = New System.Windows.Forms.ToolStripButton()
		Me.vsfGrap = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.PnlEdit = New System.Windows.Forms.Panel()
		Me.rtbEdit = New System.Windows.Forms.RichTextBox()
		Me.pnlTree = New System.Windows.Forms.Panel()
		Me.tvOutline = New System.Windows.Forms.TreeView()
		Me.dlgFileOpen = New System.Windows.Forms.OpenFileDialog()
		Me.dlgFileSave = New System.Windows.Forms.SaveFileDialog()
		Me.cbEdit = New System.Windows.Forms.MenuStrip()
		Me.cdmOpen = New System.Windows.Forms.ToolStripMenuItem()
		Me.cmdSave = New System.Windows.Forms.ToolStripMenuItem()
		Me.cmdHelp = New System.Windows.Forms.ToolStripMenuItem()
		Me.cmdClose = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuExp = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.エクスポートToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.pnlImage.SuspendLayout()
		Me.tlbGrp.SuspendLayout()
		CType(Me.vsfGrap, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.PnlEdit.SuspendLayout()
		Me.pnlTree.SuspendLayout()
		Me.cbEdit.SuspendLayout()
		Me.mnuExp.SuspendLayout()
		Me.SuspendLayout()
		'
		'pnlImage
		'
		Me.pnlImage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pnlImage.Controls.Add(Me.tlbGrp)
		Me.pnlImage.Controls.Add(Me.vsfGrap)
		Me.pnlImage.Location = New System.Drawing.Point(421, 33)
		Me.pnlImage.Name = "pnlImage"
		Me.pnlImage.Size = New System.Drawing.Size(138, 342)
		Me.pnlImage.TabIndex = 8
		'
		'tlbGrp
		'
		Me.tlbGrp.Dock = System.Windows.Forms.DockStyle.None
		Me.tlbGrp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RENEWAL})
		Me.tlbGrp.Location = New System.Drawing.Point(0, 0)
		Me.tlbGrp.Name = "tlbGrp"
		Me.tlbGrp.Size = New System.Drawing.Size(63, 25)
		Me.tlbGrp.TabIndex = 15
		Me.tlbGrp.Text = "更新"
		'
		'RENEWAL
		'
		Me.RENEWAL.Image = CType(resources.GetObject("RENEWAL.Image"), System.Drawing.Image)
		Me.RENEWAL.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.RENEWAL.Name = "RENEWAL"
		Me.RENEWAL.Size = New System.Drawing.Size(51, 22)
		Me.RENEWAL.Text = "更新"
		'
		'vsfGrap
		'
		Me.vsfGrap.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.vsfGrap.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.vsfGrap.AutoResize = True
		Me.vsfGrap.ColumnInfo = resources.GetString("vsfGrap.ColumnInfo")
		Me.vsfGrap.Location = New System.Drawing.Point(0, 28)
		Me.vsfGrap.Name = "vsfGrap"
		Me.vsfGrap.Rows.Count = 1
		Me.vsfGrap.Rows.DefaultSize = 18
		Me.vsfGrap.Rows.Fixed = 0
		Me.vsfGrap.Size = New System.Drawing.Size(138, 314)
		Me.vsfGrap.TabIndex = 4
		'
		'PnlEdit
		'
		Me.PnlEdit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.PnlEdit.Controls.Add(Me.rtbEdit)
		Me.PnlEdit.Location = New System.Drawing.Point(153, 32)
		Me.PnlEdit.Name = "PnlEdit"
		Me.PnlEdit.Size = New System.Drawing.Size(265, 343)
		Me.PnlEdit.TabIndex = 9
		'
		'rtbEdit
		'
		Me.rtbEdit.Dock = System.Windows.Forms.DockStyle.Fill
		Me.rtbEdit.Location = New System.Drawing.Point(0, 0)
		Me.rtbEdit.Name = "rtbEdit"
		Me.rtbEdit.Size = New System.Drawing.Size(265, 343)
		Me.rtbEdit.TabIndex = 8
		Me.rtbEdit.Text = ""
		Me.rtbEdit.WordWrap = False
		'
		'pnlTree
		'
		Me.pnlTree.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.pnlTree.Controls.Add(Me.tvOutline)
		Me.pnlTree.Location = New System.Drawing.Point(0, 31)
		Me.pnlTree.Name = "pnlTree"
		Me.pnlTree.Size = New System.Drawing.Size(149, 344)
		Me.pnlTree.TabIndex = 11
		'
		'tvOutline
		'
		Me.tvOutline.Dock = System.Windows.Forms.DockStyle.Fill
		Me.tvOutline.Location = New System.Drawing.Point(0, 0)
		Me.tvOutline.Name = "tvOutline"
		Me.tvOutline.Size = New System.Drawing.Size(149, 344)
		Me.tvOutline.TabIndex = 0
		'
		'dlgFileOpen
		'
        Me.dlgFileOpen.FileName = "OpenFileDialog1"
		'
		'cbEdit
		'
		Me.cbEdit.BackColor = System.Drawing.SystemColors.Control
		Me.cbEdit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cdmOpen, Me.cmdSave, Me.cmdHelp, Me.cmdClose})
		Me.cbEdit.Location = New System.Drawing.Point(0, 0)
		Me.cbEdit.Name = "cbEdit"
		Me.cbEdit.Size = New System.Drawing.Size(559, 24)
		Me.cbEdit.TabIndex = 12
		Me.cbEdit.Text = "MenuStrip1"
		'
		'cdmOpen
		'
		Me.cdmOpen.Name = "cdmOpen"
		Me.cdmOpen.Size = New System.Drawing.Size(56, 20)
		Me.cdmOpen.Text = "開く(&O)"
		Me.cdmOpen.Visible = False
		'
		'cmdSave
		'
		Me.cmdSave.Name = "cmdSave"
		Me.cmdSave.Size = New System.Drawing.Size(61, 20)
		Me.cmdSave.Text = "保存(&S)"
		Me.cmdSave.Visible = False
		'
		'cmdHelp
		'
		Me.cmdHelp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.Size = New System.Drawing.Size(67, 20)
		Me.cmdHelp.Text = "ヘルプ(&H)"
		'
		'cmdClose
		'
		Me.cmdClose.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.Size = New System.Drawing.Size(84, 20)
		Me.cmdClose.Text = "編集終了(&E)"
		'
		'mnuExp
		'
		Me.mnuExp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.エクスポートToolStripMenuItem})
		Me.mnuExp.Name = "mnuExp"
		Me.mnuExp.Size = New System.Drawing.Size(153, 48)
		'
		'エクスポートToolStripMenuItem
		'
		Me.エクスポートToolStripMenuItem.Name = "エクスポートToolStripMenuItem"
		Me.エクスポートToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
		Me.エクスポートToolStripMenuItem.Text = "エクスポート..."
		'
		'frmEdit
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(559, 371)
		Me.Controls.Add(Me.pnlTree)
		Me.Controls.Add(Me.PnlEdit)
		Me.Controls.Add(Me.pnlImage)
		Me.Controls.Add(Me.cbEdit)
		Me.MainMenuStrip = Me.cbEdit
		Me.Name = "frmEdit"
		Me.Text = "編集"
		Me.pnlImage.ResumeLayout(False)
		Me.pnlImage.PerformLayout()
		Me.tlbGrp.ResumeLayout(False)
		Me.tlbGrp.PerformLayout()
		CType(Me.vsfGrap, System.ComponentModel.ISupportInitialize).EndInit()
		Me.PnlEdit.ResumeLayout(False)
		Me.pnlTree.ResumeLayout(False)
		Me.cbEdit.ResumeLayout(False)
		Me.cbEdit.PerformLayout()
		Me.mnuExp.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents pnlImage As System.Windows.Forms.Panel
	Friend WithEvents vsfGrap As C1.Win.C1FlexGrid.C1FlexGrid
	Friend WithEvents PnlEdit As System.Windows.Forms.Panel
	Friend WithEvents rtbEdit As System.Windows.Forms.RichTextBox
	Friend WithEvents pnlTree As System.Windows.Forms.Panel
	Friend WithEvents tvOutline As System.Windows.Forms.TreeView
	Friend WithEvents dlgFileOpen As System.Windows.Forms.OpenFileDialog
	Friend WithEvents dlgFileSave As System.Windows.Forms.SaveFileDialog
	Friend WithEvents cbEdit As System.Windows.Forms.MenuStrip
	Friend WithEvents cdmOpen As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents cmdSave As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents cmdHelp As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents cmdClose As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents tlbGrp As System.Windows.Forms.ToolStrip
    Friend WithEvents RENEWAL As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuExp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents エクスポートToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
