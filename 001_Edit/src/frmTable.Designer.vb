<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTable
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso Not components Is Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Friend WithEvents tbTable As System.Windows.Forms.ToolStrip
	Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents pnlOHtittle As System.Windows.Forms.Panel
	Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
	Friend WithEvents vsfOutHeader As C1.Win.C1FlexGrid.C1FlexGrid
	Friend WithEvents 列幅 As System.Windows.Forms.ToolStripButton
	Friend WithEvents COLINS As System.Windows.Forms.ToolStripButton
	Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
	Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
	Friend WithEvents COLDEL As System.Windows.Forms.ToolStripButton
	Friend WithEvents ROWINS As System.Windows.Forms.ToolStripButton
	Friend WithEvents ROWDEL As System.Windows.Forms.ToolStripButton
	Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents MERGE As System.Windows.Forms.ToolStripButton
	Friend WithEvents マージ解除 As System.Windows.Forms.ToolStripButton
	Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents 枠なし As System.Windows.Forms.ToolStripButton
	Friend WithEvents 上下罫線 As System.Windows.Forms.ToolStripButton
	Friend WithEvents 左罫線 As System.Windows.Forms.ToolStripButton
	Friend WithEvents 右罫線 As System.Windows.Forms.ToolStripButton
	Friend WithEvents 格子 As System.Windows.Forms.ToolStripButton
	Friend WithEvents 外枠 As System.Windows.Forms.ToolStripButton
	Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents tLEFT As System.Windows.Forms.ToolStripButton
	Friend WithEvents tCENTER As System.Windows.Forms.ToolStripButton
	Friend WithEvents tRIGHT As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents pnlHtittle As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip3 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton18 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents vsfHeader As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents pnlLoop As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip4 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton19 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents vsfLoop As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents pnlFotter As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip5 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton20 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents vsfFotter As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents pnlOutFotter As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip6 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton21 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel5 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents vsfOutFotter As C1.Win.C1FlexGrid.C1FlexGrid
	Friend WithEvents 下罫線 As System.Windows.Forms.ToolStripButton

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTable))
		Me.tbTable = New System.Windows.Forms.ToolStrip()
		Me.列幅 = New System.Windows.Forms.ToolStripButton()
		Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
		Me.COLINS = New System.Windows.Forms.ToolStripButton()
		Me.COLDEL = New System.Windows.Forms.ToolStripButton()
		Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
		Me.ROWINS = New System.Windows.Forms.ToolStripButton()
		Me.ROWDEL = New System.Windows.Forms.ToolStripButton()
		Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
		Me.MERGE = New System.Windows.Forms.ToolStripButton()
		Me.マージ解除 = New System.Windows.Forms.ToolStripButton()
		Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
		Me.枠なし = New System.Windows.Forms.ToolStripButton()
		Me.上下罫線 = New System.Windows.Forms.ToolStripButton()
		Me.下罫線 = New System.Windows.Forms.ToolStripButton()
		Me.左罫線 = New System.Windows.Forms.ToolStripButton()
		Me.右罫線 = New System.Windows.Forms.ToolStripButton()
		Me.格子 = New System.Windows.Forms.ToolStripButton()
		Me.外枠 = New System.Windows.Forms.ToolStripButton()
		Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
		Me.tLEFT = New System.Windows.Forms.ToolStripButton()
		Me.tCENTER = New System.Windows.Forms.ToolStripButton()
		Me.tRIGHT = New System.Windows.Forms.ToolStripButton()
		Me.pnlOHtittle = New System.Windows.Forms.Panel()
		Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
		Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
		Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
		Me.vsfOutHeader = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.cmdOk = New System.Windows.Forms.Button()
		Me.pnlHtittle = New System.Windows.Forms.Panel()
		Me.ToolStrip3 = New System.Windows.Forms.ToolStrip()
		Me.ToolStripButton18 = New System.Windows.Forms.ToolStripButton()
		Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
		Me.vsfHeader = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.pnlLoop = New System.Windows.Forms.Panel()
		Me.ToolStrip4 = New System.Windows.Forms.ToolStrip()
		Me.ToolStripButton19 = New System.Windows.Forms.ToolStripButton()
		Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
		Me.vsfLoop = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.pnlFotter = New System.Windows.Forms.Panel()
		Me.ToolStrip5 = New System.Windows.Forms.ToolStrip()
		Me.ToolStripButton20 = New System.Windows.Forms.ToolStripButton()
		Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
		Me.vsfFotter = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.pnlOutFotter = New System.Windows.Forms.Panel()
		Me.ToolStrip6 = New System.Windows.Forms.ToolStrip()
		Me.ToolStripButton21 = New System.Windows.Forms.ToolStripButton()
		Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel()
		Me.vsfOutFotter = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.tbTable.SuspendLayout()
		Me.pnlOHtittle.SuspendLayout()
		Me.ToolStrip2.SuspendLayout()
		CType(Me.vsfOutHeader, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlHtittle.SuspendLayout()
		Me.ToolStrip3.SuspendLayout()
		CType(Me.vsfHeader, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlLoop.SuspendLayout()
		Me.ToolStrip4.SuspendLayout()
		CType(Me.vsfLoop, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlFotter.SuspendLayout()
		Me.ToolStrip5.SuspendLayout()
		CType(Me.vsfFotter, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlOutFotter.SuspendLayout()
		Me.ToolStrip6.SuspendLayout()
		CType(Me.vsfOutFotter, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'tbTable
		'
		Me.tbTable.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.列幅, Me.toolStripSeparator, Me.COLINS, Me.COLDEL, Me.toolStripSeparator1, Me.ROWINS, Me.ROWDEL, Me.ToolStripSeparator2, Me.MERGE, Me.マージ解除, Me.ToolStripSeparator3, Me.枠なし, Me.上下罫線, Me.下罫線, Me.左罫線, Me.右罫線, Me.格子, Me.外枠, Me.ToolStripSeparator4, Me.tLEFT, Me.tCENTER, Me.tRIGHT})
		Me.tbTable.Location = New System.Drawing.Point(0, 0)
		Me.tbTable.Name = "tbTable"
		Me.tbTable.Size = New System.Drawing.Size(632, 25)
		Me.tbTable.TabIndex = 0
		Me.tbTable.Text = "ToolStrip1"
		'
		'列幅
		'
		Me.列幅.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.列幅.Image = CType(resources.GetObject("列幅.Image"), System.Drawing.Image)
		Me.列幅.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.列幅.Name = "列幅"
		Me.列幅.Size = New System.Drawing.Size(23, 22)
		Me.列幅.Text = "列幅変更"
		'
		'toolStripSeparator
		'
		Me.toolStripSeparator.Name = "toolStripSeparator"
		Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
		'
		'COLINS
		'
		Me.COLINS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.COLINS.Image = CType(resources.GetObject("COLINS.Image"), System.Drawing.Image)
		Me.COLINS.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.COLINS.Name = "COLINS"
		Me.COLINS.Size = New System.Drawing.Size(23, 22)
		Me.COLINS.Text = "列の挿入"
		'
		'COLDEL
		'
		Me.COLDEL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.COLDEL.Image = CType(resources.GetObject("COLDEL.Image"), System.Drawing.Image)
		Me.COLDEL.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.COLDEL.Name = "COLDEL"
		Me.COLDEL.Size = New System.Drawing.Size(23, 22)
		Me.COLDEL.Text = "列の削除"
		'
		'toolStripSeparator1
		'
		Me.toolStripSeparator1.Name = "toolStripSeparator1"
		Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 25)
		'
		'ROWINS
		'
		Me.ROWINS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.ROWINS.Image = CType(resources.GetObject("ROWINS.Image"), System.Drawing.Image)
		Me.ROWINS.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.ROWINS.Name = "ROWINS"
		Me.ROWINS.Size = New System.Drawing.Size(23, 22)
		Me.ROWINS.Text = "行の挿入"
		'
		'ROWDEL
		'
		Me.ROWDEL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.ROWDEL.Image = CType(resources.GetObject("ROWDEL.Image"), System.Drawing.Image)
		Me.ROWDEL.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.ROWDEL.Name = "ROWDEL"
		Me.ROWDEL.Size = New System.Drawing.Size(23, 22)
		Me.ROWDEL.Text = "行の削除"
		'
		'ToolStripSeparator2
		'
		Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
		Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
		'
		'MERGE
		'
		Me.MERGE.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.MERGE.Image = CType(resources.GetObject("MERGE.Image"), System.Drawing.Image)
		Me.MERGE.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.MERGE.Name = "MERGE"
		Me.MERGE.Size = New System.Drawing.Size(23, 22)
		Me.MERGE.Text = "列の結合"
		'
		'マージ解除
		'
		Me.マージ解除.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.マージ解除.Image = CType(resources.GetObject("マージ解除.Image"), System.Drawing.Image)
		Me.マージ解除.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.マージ解除.Name = "マージ解除"
		Me.マージ解除.Size = New System.Drawing.Size(23, 22)
		Me.マージ解除.Text = "列の結合解除"
		'
		'ToolStripSeparator3
		'
		Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
		Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
		'
		'枠なし
		'
		Me.枠なし.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.枠なし.Image = CType(resources.GetObject("枠なし.Image"), System.Drawing.Image)
		Me.枠なし.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.枠なし.Name = "枠なし"
		Me.枠なし.Size = New System.Drawing.Size(23, 22)
		Me.枠なし.Text = "枠線無"
		'
		'上下罫線
		'
		Me.上下罫線.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.上下罫線.Image = CType(resources.GetObject("上下罫線.Image"), System.Drawing.Image)
		Me.上下罫線.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.上下罫線.Name = "上下罫線"
		Me.上下罫線.Size = New System.Drawing.Size(23, 22)
		Me.上下罫線.Text = "上下罫線"
		'
		'下罫線
		'
		Me.下罫線.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.下罫線.Image = CType(resources.GetObject("下罫線.Image"), System.Drawing.Image)
		Me.下罫線.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.下罫線.Name = "下罫線"
		Me.下罫線.Size = New System.Drawing.Size(23, 22)
		Me.下罫線.Text = "下罫線"
		'
		'左罫線
		'
		Me.左罫線.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.左罫線.Image = CType(resources.GetObject("左罫線.Image"), System.Drawing.Image)
		Me.左罫線.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.左罫線.Name = "左罫線"
		Me.左罫線.Size = New System.Drawing.Size(23, 22)
		Me.左罫線.Text = "左罫線"
		'
		'右罫線
		'
		Me.右罫線.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.右罫線.Image = CType(resources.GetObject("右罫線.Image"), System.Drawing.Image)
		Me.右罫線.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.右罫線.Name = "右罫線"
		Me.右罫線.Size = New System.Drawing.Size(23, 22)
		Me.右罫線.Text = "右罫線"
		'
		'格子
		'
		Me.格子.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.格子.Image = CType(resources.GetObject("格子.Image"), System.Drawing.Image)
		Me.格子.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.格子.Name = "格子"
		Me.格子.Size = New System.Drawing.Size(23, 22)
		Me.格子.Text = "格子"
		'
		'外枠
		'
		Me.外枠.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.外枠.Image = CType(resources.GetObject("外枠.Image"), System.Drawing.Image)
		Me.外枠.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.外枠.Name = "外枠"
		Me.外枠.Size = New System.Drawing.Size(23, 22)
		Me.外枠.Text = "外枠"
		'
		'ToolStripSeparator4
		'
		Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
		Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
		'
		'tLEFT
		'
		Me.tLEFT.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tLEFT.Image = CType(resources.GetObject("tLEFT.Image"), System.Drawing.Image)
		Me.tLEFT.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tLEFT.Name = "tLEFT"
		Me.tLEFT.Size = New System.Drawing.Size(23, 22)
		Me.tLEFT.Text = "左揃え"
		'
		'tCENTER
		'
		Me.tCENTER.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tCENTER.Image = CType(resources.GetObject("tCENTER.Image"), System.Drawing.Image)
		Me.tCENTER.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tCENTER.Name = "tCENTER"
		Me.tCENTER.Size = New System.Drawing.Size(23, 22)
		Me.tCENTER.Text = "中央揃え"
		'
		'tRIGHT
		'
		Me.tRIGHT.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tRIGHT.Image = CType(resources.GetObject("tRIGHT.Image"), System.Drawing.Image)
		Me.tRIGHT.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tRIGHT.Name = "tRIGHT"
		Me.tRIGHT.Size = New System.Drawing.Size(23, 22)
		Me.tRIGHT.Text = "右揃え"
		'
		'pnlOHtittle
		'
		Me.pnlOHtittle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pnlOHtittle.Controls.Add(Me.ToolStrip2)
		Me.pnlOHtittle.Controls.Add(Me.vsfOutHeader)
		Me.pnlOHtittle.Location = New System.Drawing.Point(0, 25)
		Me.pnlOHtittle.Name = "pnlOHtittle"
		Me.pnlOHtittle.Size = New System.Drawing.Size(636, 89)
		Me.pnlOHtittle.TabIndex = 1
		'
		'ToolStrip2
		'
		Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
		Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton3, Me.ToolStripLabel1})
		Me.ToolStrip2.Location = New System.Drawing.Point(0, 3)
		Me.ToolStrip2.Name = "ToolStrip2"
		Me.ToolStrip2.Size = New System.Drawing.Size(139, 25)
		Me.ToolStrip2.TabIndex = 2
		Me.ToolStrip2.Text = "表外のヘッダー部"
		'
		'ToolStripButton3
		'
		Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
		Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.ToolStripButton3.Name = "ToolStripButton3"
		Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
		Me.ToolStripButton3.Text = "ToolStripButton3"
		'
		'ToolStripLabel1
		'
		Me.ToolStripLabel1.Name = "ToolStripLabel1"
		Me.ToolStripLabel1.Size = New System.Drawing.Size(104, 22)
		Me.ToolStripLabel1.Text = "表外のヘッダー部"
		'
		'vsfOutHeader
		'
		Me.vsfOutHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.vsfOutHeader.ColumnInfo = "0,0,0,0,0,90,Columns:"
		Me.vsfOutHeader.Location = New System.Drawing.Point(0, 31)
		Me.vsfOutHeader.Name = "vsfOutHeader"
		Me.vsfOutHeader.Rows.Count = 0
		Me.vsfOutHeader.Rows.DefaultSize = 18
		Me.vsfOutHeader.Rows.Fixed = 0
		Me.vsfOutHeader.Size = New System.Drawing.Size(636, 59)
		Me.vsfOutHeader.TabIndex = 1
		'
		'cmdOk
		'
		Me.cmdOk.Location = New System.Drawing.Point(459, 2)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.Size = New System.Drawing.Size(75, 23)
		Me.cmdOk.TabIndex = 3
		Me.cmdOk.Text = "編集終了"
		Me.cmdOk.UseVisualStyleBackColor = True
		'
		'pnlHtittle
		'
		Me.pnlHtittle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pnlHtittle.Controls.Add(Me.ToolStrip3)
		Me.pnlHtittle.Controls.Add(Me.vsfHeader)
		Me.pnlHtittle.Location = New System.Drawing.Point(0, 114)
		Me.pnlHtittle.Name = "pnlHtittle"
		Me.pnlHtittle.Size = New System.Drawing.Size(636, 106)
		Me.pnlHtittle.TabIndex = 4
		'
		'ToolStrip3
		'
		Me.ToolStrip3.Dock = System.Windows.Forms.DockStyle.None
		Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton18, Me.ToolStripLabel2})
		Me.ToolStrip3.Location = New System.Drawing.Point(0, 3)
		Me.ToolStrip3.Name = "ToolStrip3"
		Me.ToolStrip3.Size = New System.Drawing.Size(103, 25)
		Me.ToolStrip3.TabIndex = 2
		Me.ToolStrip3.Text = "表外のヘッダー部"
		'
		'ToolStripButton18
		'
		Me.ToolStripButton18.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.ToolStripButton18.Image = CType(resources.GetObject("ToolStripButton18.Image"), System.Drawing.Image)
		Me.ToolStripButton18.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.ToolStripButton18.Name = "ToolStripButton18"
		Me.ToolStripButton18.Size = New System.Drawing.Size(23, 22)
		Me.ToolStripButton18.Text = "ToolStripButton3"
		'
		'ToolStripLabel2
		'
		Me.ToolStripLabel2.Name = "ToolStripLabel2"
		Me.ToolStripLabel2.Size = New System.Drawing.Size(68, 22)
		Me.ToolStripLabel2.Text = "ヘッダー部"
		'
		'vsfHeader
		'
		Me.vsfHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.vsfHeader.ColumnInfo = "0,0,0,0,0,90,Columns:"
		Me.vsfHeader.Location = New System.Drawing.Point(0, 31)
		Me.vsfHeader.Name = "vsfHeader"
		Me.vsfHeader.Rows.Count = 0
		Me.vsfHeader.Rows.DefaultSize = 18
		Me.vsfHeader.Rows.Fixed = 0
		Me.vsfHeader.Size = New System.Drawing.Size(636, 77)
		Me.vsfHeader.TabIndex = 1
		'
		'pnlLoop
		'
		Me.pnlLoop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pnlLoop.Controls.Add(Me.ToolStrip4)
		Me.pnlLoop.Controls.Add(Me.vsfLoop)
		Me.pnlLoop.Location = New System.Drawing.Point(0, 219)
		Me.pnlLoop.Name = "pnlLoop"
		Me.pnlLoop.Size = New System.Drawing.Size(636, 213)
		Me.pnlLoop.TabIndex = 5
		'
		'ToolStrip4
		'
		Me.ToolStrip4.Dock = System.Windows.Forms.DockStyle.None
		Me.ToolStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton19, Me.ToolStripLabel3})
		Me.ToolStrip4.Location = New System.Drawing.Point(0, 3)
		Me.ToolStrip4.Name = "ToolStrip4"
		Me.ToolStrip4.Size = New System.Drawing.Size(91, 25)
		Me.ToolStrip4.TabIndex = 2
		Me.ToolStrip4.Text = "表外のヘッダー部"
		'
		'ToolStripButton19
		'
		Me.ToolStripButton19.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.ToolStripButton19.Image = CType(resources.GetObject("ToolStripButton19.Image"), System.Drawing.Image)
		Me.ToolStripButton19.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.ToolStripButton19.Name = "ToolStripButton19"
		Me.ToolStripButton19.Size = New System.Drawing.Size(23, 22)
		Me.ToolStripButton19.Text = "ToolStripButton3"
		'
		'ToolStripLabel3
		'
		Me.ToolStripLabel3.Name = "ToolStripLabel3"
		Me.ToolStripLabel3.Size = New System.Drawing.Size(56, 22)
		Me.ToolStripLabel3.Text = "ループ部"
		'
		'vsfLoop
		'
		Me.vsfLoop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.vsfLoop.ColumnInfo = "0,0,0,0,0,90,Columns:"
		Me.vsfLoop.Location = New System.Drawing.Point(0, 31)
		Me.vsfLoop.Name = "vsfLoop"
		Me.vsfLoop.Rows.Count = 0
		Me.vsfLoop.Rows.DefaultSize = 18
		Me.vsfLoop.Rows.Fixed = 0
		Me.vsfLoop.Size = New System.Drawing.Size(636, 185)
		Me.vsfLoop.TabIndex = 1
		'
		'pnlFotter
		'
		Me.pnlFotter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pnlFotter.Controls.Add(Me.ToolStrip5)
		Me.pnlFotter.Controls.Add(Me.vsfFotter)
		Me.pnlFotter.Location = New System.Drawing.Point(0, 435)
		Me.pnlFotter.Name = "pnlFotter"
		Me.pnlFotter.Size = New System.Drawing.Size(636, 105)
		Me.pnlFotter.TabIndex = 6
		'
		'ToolStrip5
		'
		Me.ToolStrip5.Dock = System.Windows.Forms.DockStyle.None
		Me.ToolStrip5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton20, Me.ToolStripLabel4})
		Me.ToolStrip5.Location = New System.Drawing.Point(0, 3)
		Me.ToolStrip5.Name = "ToolStrip5"
		Me.ToolStrip5.Size = New System.Drawing.Size(103, 25)
		Me.ToolStrip5.TabIndex = 2
		Me.ToolStrip5.Text = "表外のヘッダー部"
		'
		'ToolStripButton20
		'
		Me.ToolStripButton20.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.ToolStripButton20.Image = CType(resources.GetObject("ToolStripButton20.Image"), System.Drawing.Image)
		Me.ToolStripButton20.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.ToolStripButton20.Name = "ToolStripButton20"
		Me.ToolStripButton20.Size = New System.Drawing.Size(23, 22)
		Me.ToolStripButton20.Text = "ToolStripButton3"
		'
		'ToolStripLabel4
		'
		Me.ToolStripLabel4.Name = "ToolStripLabel4"
		Me.ToolStripLabel4.Size = New System.Drawing.Size(68, 22)
		Me.ToolStripLabel4.Text = "フッター部"
		'
		'vsfFotter
		'
		Me.vsfFotter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.vsfFotter.ColumnInfo = "0,0,0,0,0,90,Columns:"
		Me.vsfFotter.Location = New System.Drawing.Point(0, 31)
		Me.vsfFotter.Name = "vsfFotter"
		Me.vsfFotter.Rows.Count = 0
		Me.vsfFotter.Rows.DefaultSize = 18
		Me.vsfFotter.Rows.Fixed = 0
		Me.vsfFotter.Size = New System.Drawing.Size(636, 77)
		Me.vsfFotter.TabIndex = 1
		'
		'pnlOutFotter
		'
		Me.pnlOutFotter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pnlOutFotter.Controls.Add(Me.ToolStrip6)
		Me.pnlOutFotter.Controls.Add(Me.vsfOutFotter)
		Me.pnlOutFotter.Location = New System.Drawing.Point(0, 541)
		Me.pnlOutFotter.Name = "pnlOutFotter"
		Me.pnlOutFotter.Size = New System.Drawing.Size(636, 87)
		Me.pnlOutFotter.TabIndex = 7
		'
		'ToolStrip6
		'
		Me.ToolStrip6.Dock = System.Windows.Forms.DockStyle.None
		Me.ToolStrip6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton21, Me.ToolStripLabel5})
		Me.ToolStrip6.Location = New System.Drawing.Point(0, 3)
		Me.ToolStrip6.Name = "ToolStrip6"
		Me.ToolStrip6.Size = New System.Drawing.Size(139, 25)
		Me.ToolStrip6.TabIndex = 2
		Me.ToolStrip6.Text = "表外のヘッダー部"
		'
		'ToolStripButton21
		'
		Me.ToolStripButton21.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.ToolStripButton21.Image = CType(resources.GetObject("ToolStripButton21.Image"), System.Drawing.Image)
		Me.ToolStripButton21.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.ToolStripButton21.Name = "ToolStripButton21"
		Me.ToolStripButton21.Size = New System.Drawing.Size(23, 22)
		Me.ToolStripButton21.Text = "ToolStripButton3"
		'
		'ToolStripLabel5
		'
		Me.ToolStripLabel5.Name = "ToolStripLabel5"
		Me.ToolStripLabel5.Size = New System.Drawing.Size(104, 22)
		Me.ToolStripLabel5.Text = "表外のヘッダー部"
		'
		'vsfOutFotter
		'
		Me.vsfOutFotter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.vsfOutFotter.ColumnInfo = "0,0,0,0,0,90,Columns:"
		Me.vsfOutFotter.Location = New System.Drawing.Point(0, 31)
		Me.vsfOutFotter.Name = "vsfOutFotter"
		Me.vsfOutFotter.Rows.Count = 0
		Me.vsfOutFotter.Rows.DefaultSize = 18
		Me.vsfOutFotter.Rows.Fixed = 0
		Me.vsfOutFotter.Size = New System.Drawing.Size(636, 59)
		Me.vsfOutFotter.TabIndex = 1
		'
		'frmTable
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(632, 628)
		Me.ControlBox = False
		Me.Controls.Add(Me.pnlOutFotter)
		Me.Controls.Add(Me.pnlFotter)
		Me.Controls.Add(Me.pnlLoop)
		Me.Controls.Add(Me.pnlHtittle)
		Me.Controls.Add(Me.cmdOk)
		Me.Controls.Add(Me.pnlOHtittle)
		Me.Controls.Add(Me.tbTable)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
		Me.Name = "frmTable"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "表の編集"
		Me.tbTable.ResumeLayout(False)
		Me.tbTable.PerformLayout()
		Me.pnlOHtittle.ResumeLayout(False)
		Me.pnlOHtittle.PerformLayout()
		Me.ToolStrip2.ResumeLayout(False)
		Me.ToolStrip2.PerformLayout()
		CType(Me.vsfOutHeader, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnlHtittle.ResumeLayout(False)
		Me.pnlHtittle.PerformLayout()
		Me.ToolStrip3.ResumeLayout(False)
		Me.ToolStrip3.PerformLayout()
		CType(Me.vsfHeader, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnlLoop.ResumeLayout(False)
		Me.pnlLoop.PerformLayout()
		Me.ToolStrip4.ResumeLayout(False)
		Me.ToolStrip4.PerformLayout()
		CType(Me.vsfLoop, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnlFotter.ResumeLayout(False)
		Me.pnlFotter.PerformLayout()
		Me.ToolStrip5.ResumeLayout(False)
		Me.ToolStrip5.PerformLayout()
		CType(Me.vsfFotter, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnlOutFotter.ResumeLayout(False)
		Me.pnlOutFotter.PerformLayout()
		Me.ToolStrip6.ResumeLayout(False)
		Me.ToolStrip6.PerformLayout()
		CType(Me.vsfOutFotter, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region
End Class
