<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Preview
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Preview))
        Me.c1PrintDocument1 = New C1.C1Preview.C1PrintDocument()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.c1PrintPreviewControl1 = New C1.Win.C1Preview.C1PrintPreviewControl()
        Me.picTemp = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cmdDocuWorks = New System.Windows.Forms.Button()
        Me.cmdCover = New System.Windows.Forms.Button()
        Me.CmdToPrinter = New System.Windows.Forms.Button()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.CmdClose = New System.Windows.Forms.Button()
        Me.cmdVer = New System.Windows.Forms.Button()
        Me.cmdFormat = New System.Windows.Forms.Button()
        Me.cmdHTML = New System.Windows.Forms.Button()
        Me.cmdPDF = New System.Windows.Forms.Button()
        Me.cmdToExcel = New System.Windows.Forms.Button()
        Me.CmdToWord = New System.Windows.Forms.Button()
        Me.CmdSave = New System.Windows.Forms.Button()
        Me.CmdOpen = New System.Windows.Forms.Button()
        Me.dlgFileSave = New System.Windows.Forms.SaveFileDialog()
        Me.dlgFileOpen = New System.Windows.Forms.OpenFileDialog()
        Me.DialogPrn = New System.Windows.Forms.PrintDialog()
        CType(Me.c1PrintDocument1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.c1PrintPreviewControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.c1PrintPreviewControl1.PreviewPane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.c1PrintPreviewControl1.PreviewPane.SuspendLayout()
        Me.c1PrintPreviewControl1.SuspendLayout()
        CType(Me.picTemp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'c1PrintDocument1
        '
        Me.c1PrintDocument1.TagCloseParen = "]]"
        Me.c1PrintDocument1.TagOpenParen = "[["
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 32.97872!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 67.02128!))
        Me.TableLayoutPanel1.Controls.Add(Me.c1PrintPreviewControl1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.160142!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 94.83986!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(884, 562)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'c1PrintPreviewControl1
        '
        Me.c1PrintPreviewControl1.AvailablePreviewActions = CType(1937243928, C1.Win.C1Preview.C1PreviewActionFlags)
        Me.c1PrintPreviewControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1PrintPreviewControl1.ImageSet = C1.Win.C1Preview.ImageSetEnum.Color
        Me.c1PrintPreviewControl1.Location = New System.Drawing.Point(3, 31)
        Me.c1PrintPreviewControl1.Name = "c1PrintPreviewControl1"
        '
        '
        '
        Me.c1PrintPreviewControl1.PreviewOutlineView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1PrintPreviewControl1.PreviewOutlineView.Location = New System.Drawing.Point(0, 0)
        Me.c1PrintPreviewControl1.PreviewOutlineView.Name = "OutlineView"
        Me.c1PrintPreviewControl1.PreviewOutlineView.Size = New System.Drawing.Size(165, 427)
        Me.c1PrintPreviewControl1.PreviewOutlineView.TabIndex = 0
        '
        '
        '
        Me.c1PrintPreviewControl1.PreviewPane.Controls.Add(Me.picTemp)
        Me.c1PrintPreviewControl1.PreviewPane.Document = Me.c1PrintDocument1
        Me.c1PrintPreviewControl1.PreviewPane.IntegrateExternalTools = True
        Me.c1PrintPreviewControl1.PreviewPane.TabIndex = 0
        Me.c1PrintPreviewControl1.PreviewPane.ZoomMode = C1.Win.C1Preview.ZoomModeEnum.Custom
        '
        '
        '
        Me.c1PrintPreviewControl1.PreviewTextSearchPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.c1PrintPreviewControl1.PreviewTextSearchPanel.Location = New System.Drawing.Point(530, 0)
        Me.c1PrintPreviewControl1.PreviewTextSearchPanel.MinimumSize = New System.Drawing.Size(200, 240)
        Me.c1PrintPreviewControl1.PreviewTextSearchPanel.Name = "PreviewTextSearchPanel"
        Me.c1PrintPreviewControl1.PreviewTextSearchPanel.Size = New System.Drawing.Size(200, 453)
        Me.c1PrintPreviewControl1.PreviewTextSearchPanel.TabIndex = 0
        Me.c1PrintPreviewControl1.PreviewTextSearchPanel.Visible = False
        '
        '
        '
        Me.c1PrintPreviewControl1.PreviewThumbnailView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1PrintPreviewControl1.PreviewThumbnailView.Location = New System.Drawing.Point(0, 0)
        Me.c1PrintPreviewControl1.PreviewThumbnailView.Name = "ThumbnailView"
        Me.c1PrintPreviewControl1.PreviewThumbnailView.Size = New System.Drawing.Size(165, 455)
        Me.c1PrintPreviewControl1.PreviewThumbnailView.TabIndex = 0
        Me.c1PrintPreviewControl1.PreviewThumbnailView.UseImageAsThumbnail = False
        Me.c1PrintPreviewControl1.Size = New System.Drawing.Size(878, 528)
        Me.c1PrintPreviewControl1.TabIndex = 4
        Me.c1PrintPreviewControl1.Text = "c1PrintPreviewControl1"
        Me.c1PrintPreviewControl1.ToolBars.File.Open.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.File.Open.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.File.Open.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.File.Open.Name = "btnFileOpen"
        Me.c1PrintPreviewControl1.ToolBars.File.Open.Size = New System.Drawing.Size(32, 22)
        Me.c1PrintPreviewControl1.ToolBars.File.Open.Tag = "C1PreviewActionEnum.FileOpen"
        Me.c1PrintPreviewControl1.ToolBars.File.Open.ToolTipText = "ファイルを開く"
        Me.c1PrintPreviewControl1.ToolBars.File.Open.Visible = False
        Me.c1PrintPreviewControl1.ToolBars.File.PageSetup.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.File.PageSetup.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.File.PageSetup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.File.PageSetup.Name = "btnPageSetup"
        Me.c1PrintPreviewControl1.ToolBars.File.PageSetup.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.File.PageSetup.Tag = "C1PreviewActionEnum.PageSetup"
        Me.c1PrintPreviewControl1.ToolBars.File.PageSetup.ToolTipText = "ページ設定"
        Me.c1PrintPreviewControl1.ToolBars.File.PageSetup.Visible = False
        Me.c1PrintPreviewControl1.ToolBars.File.Print.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.File.Print.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.File.Print.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.File.Print.Name = "btnPrint"
        Me.c1PrintPreviewControl1.ToolBars.File.Print.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.File.Print.Tag = "C1PreviewActionEnum.Print"
        Me.c1PrintPreviewControl1.ToolBars.File.Print.ToolTipText = "印刷"
        Me.c1PrintPreviewControl1.ToolBars.File.Reflow.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.File.Reflow.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.File.Reflow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.File.Reflow.Name = "btnReflow"
        Me.c1PrintPreviewControl1.ToolBars.File.Reflow.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.File.Reflow.Tag = "C1PreviewActionEnum.Reflow"
        Me.c1PrintPreviewControl1.ToolBars.File.Reflow.ToolTipText = "リフロー"
        Me.c1PrintPreviewControl1.ToolBars.File.Save.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.File.Save.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.File.Save.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.File.Save.Name = "btnFileSave"
        Me.c1PrintPreviewControl1.ToolBars.File.Save.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.File.Save.Tag = "C1PreviewActionEnum.FileSave"
        Me.c1PrintPreviewControl1.ToolBars.File.Save.ToolTipText = "ファイルの保存"
        Me.c1PrintPreviewControl1.ToolBars.File.Save.Visible = False
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoFirst.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Navigation.GoFirst.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoFirst.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoFirst.Name = "btnGoFirst"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoFirst.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoFirst.Tag = "C1PreviewActionEnum.GoFirst"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoFirst.ToolTipText = "最初のページへ移動"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoLast.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Navigation.GoLast.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoLast.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoLast.Name = "btnGoLast"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoLast.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoLast.Tag = "C1PreviewActionEnum.GoLast"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoLast.ToolTipText = "最後のページへ移動"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoNext.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Navigation.GoNext.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoNext.Name = "btnGoNext"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoNext.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoNext.Tag = "C1PreviewActionEnum.GoNext"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoNext.ToolTipText = "次のページへ移動"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoPrev.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Navigation.GoPrev.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoPrev.Name = "btnGoPrev"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoPrev.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoPrev.Tag = "C1PreviewActionEnum.GoPrev"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.GoPrev.ToolTipText = "前のページへ移動"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.HistoryNext.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Navigation.HistoryNext.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Navigation.HistoryNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Navigation.HistoryNext.Name = "btnHistoryNext"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.HistoryNext.Size = New System.Drawing.Size(32, 22)
        Me.c1PrintPreviewControl1.ToolBars.Navigation.HistoryNext.Tag = "C1PreviewActionEnum.HistoryNext"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.HistoryNext.ToolTipText = "次の画面"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.HistoryPrev.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Navigation.HistoryPrev.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Navigation.HistoryPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Navigation.HistoryPrev.Name = "btnHistoryPrev"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.HistoryPrev.Size = New System.Drawing.Size(32, 22)
        Me.c1PrintPreviewControl1.ToolBars.Navigation.HistoryPrev.Tag = "C1PreviewActionEnum.HistoryPrev"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.HistoryPrev.ToolTipText = "前の画面"
        Me.c1PrintPreviewControl1.ToolBars.Navigation.ToolTipPageNo = Nothing
        Me.c1PrintPreviewControl1.ToolBars.Page.Continuous.Checked = True
        Me.c1PrintPreviewControl1.ToolBars.Page.Continuous.CheckState = System.Windows.Forms.CheckState.Checked
        Me.c1PrintPreviewControl1.ToolBars.Page.Continuous.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Page.Continuous.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Page.Continuous.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Page.Continuous.Name = "btnPageContinuous"
        Me.c1PrintPreviewControl1.ToolBars.Page.Continuous.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.Page.Continuous.Tag = "C1PreviewActionEnum.PageContinuous"
        Me.c1PrintPreviewControl1.ToolBars.Page.Continuous.ToolTipText = "連続ページ"
        Me.c1PrintPreviewControl1.ToolBars.Page.Facing.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Page.Facing.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Page.Facing.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Page.Facing.Name = "btnPageFacing"
        Me.c1PrintPreviewControl1.ToolBars.Page.Facing.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.Page.Facing.Tag = "C1PreviewActionEnum.PageFacing"
        Me.c1PrintPreviewControl1.ToolBars.Page.Facing.ToolTipText = "見開きページ"
        Me.c1PrintPreviewControl1.ToolBars.Page.FacingContinuous.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Page.FacingContinuous.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Page.FacingContinuous.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Page.FacingContinuous.Name = "btnPageFacingContinuous"
        Me.c1PrintPreviewControl1.ToolBars.Page.FacingContinuous.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.Page.FacingContinuous.Tag = "C1PreviewActionEnum.PageFacingContinuous"
        Me.c1PrintPreviewControl1.ToolBars.Page.FacingContinuous.ToolTipText = "連続見開きページ"
        Me.c1PrintPreviewControl1.ToolBars.Page.Single.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Page.Single.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Page.Single.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Page.Single.Name = "btnPageSingle"
        Me.c1PrintPreviewControl1.ToolBars.Page.Single.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.Page.Single.Tag = "C1PreviewActionEnum.PageSingle"
        Me.c1PrintPreviewControl1.ToolBars.Page.Single.ToolTipText = "単一ページ"
        Me.c1PrintPreviewControl1.ToolBars.Text.Find.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Text.Find.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Text.Find.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Text.Find.Name = "btnFind"
        Me.c1PrintPreviewControl1.ToolBars.Text.Find.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.Text.Find.Tag = "C1PreviewActionEnum.Find"
        Me.c1PrintPreviewControl1.ToolBars.Text.Find.ToolTipText = "テキストの検索"
        Me.c1PrintPreviewControl1.ToolBars.Text.Hand.Checked = True
        Me.c1PrintPreviewControl1.ToolBars.Text.Hand.CheckState = System.Windows.Forms.CheckState.Checked
        Me.c1PrintPreviewControl1.ToolBars.Text.Hand.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Text.Hand.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Text.Hand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Text.Hand.Name = "btnHandTool"
        Me.c1PrintPreviewControl1.ToolBars.Text.Hand.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.Text.Hand.Tag = "C1PreviewActionEnum.HandTool"
        Me.c1PrintPreviewControl1.ToolBars.Text.Hand.ToolTipText = "ハンドツール"
        Me.c1PrintPreviewControl1.ToolBars.Text.SelectText.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Text.SelectText.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Text.SelectText.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Text.SelectText.Name = "btnSelectTextTool"
        Me.c1PrintPreviewControl1.ToolBars.Text.SelectText.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.Text.SelectText.Tag = "C1PreviewActionEnum.SelectTextTool"
        Me.c1PrintPreviewControl1.ToolBars.Text.SelectText.ToolTipText = "テキスト選択ツール"
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ToolTipZoomFactor = Nothing
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomIn.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Zoom.ZoomIn.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomIn.Name = "btnZoomIn"
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomIn.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomIn.Tag = "C1PreviewActionEnum.ZoomIn"
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomIn.ToolTipText = "ズームイン"
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomOut.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Zoom.ZoomOut.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomOut.Name = "btnZoomOut"
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomOut.Size = New System.Drawing.Size(23, 22)
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomOut.Tag = "C1PreviewActionEnum.ZoomOut"
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomOut.ToolTipText = "ズームアウト"
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomInTool, Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomOutTool})
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomTool.Image = CType(resources.GetObject("c1PrintPreviewControl1.ToolBars.Zoom.ZoomTool.Image"), System.Drawing.Image)
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomTool.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomTool.Name = "btnZoomTool"
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomTool.Size = New System.Drawing.Size(32, 22)
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomTool.Tag = "C1PreviewActionEnum.ZoomInTool"
        Me.c1PrintPreviewControl1.ToolBars.Zoom.ZoomTool.ToolTipText = "ズームインツール"
        '
        'picTemp
        '
        Me.picTemp.BackColor = System.Drawing.Color.White
        Me.picTemp.Location = New System.Drawing.Point(60, 150)
        Me.picTemp.Name = "picTemp"
        Me.picTemp.Size = New System.Drawing.Size(600, 300)
        Me.picTemp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picTemp.TabIndex = 4
        Me.picTemp.TabStop = False
        Me.picTemp.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.cmdDocuWorks)
        Me.Panel1.Controls.Add(Me.cmdCover)
        Me.Panel1.Controls.Add(Me.CmdToPrinter)
        Me.Panel1.Controls.Add(Me.cmdEdit)
        Me.Panel1.Controls.Add(Me.CmdClose)
        Me.Panel1.Controls.Add(Me.cmdVer)
        Me.Panel1.Controls.Add(Me.cmdFormat)
        Me.Panel1.Controls.Add(Me.cmdHTML)
        Me.Panel1.Controls.Add(Me.cmdPDF)
        Me.Panel1.Controls.Add(Me.cmdToExcel)
        Me.Panel1.Controls.Add(Me.CmdToWord)
        Me.Panel1.Controls.Add(Me.CmdSave)
        Me.Panel1.Controls.Add(Me.CmdOpen)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(878, 22)
        Me.Panel1.TabIndex = 5
        '
        'cmdDocuWorks
        '
        Me.cmdDocuWorks.Enabled = False
        Me.cmdDocuWorks.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdDocuWorks.Location = New System.Drawing.Point(393, -1)
        Me.cmdDocuWorks.Name = "cmdDocuWorks"
        Me.cmdDocuWorks.Size = New System.Drawing.Size(71, 23)
        Me.cmdDocuWorks.TabIndex = 11
        Me.cmdDocuWorks.Text = "DocuWorks"
        Me.cmdDocuWorks.UseVisualStyleBackColor = True
        Me.cmdDocuWorks.Visible = False
        '
        'cmdCover
        '
        Me.cmdCover.Enabled = False
        Me.cmdCover.Location = New System.Drawing.Point(579, -1)
        Me.cmdCover.Name = "cmdCover"
        Me.cmdCover.Size = New System.Drawing.Size(50, 23)
        Me.cmdCover.TabIndex = 10
        Me.cmdCover.Text = "表紙"
        Me.cmdCover.UseVisualStyleBackColor = True
        Me.cmdCover.Visible = False
        '
        'CmdToPrinter
        '
        Me.CmdToPrinter.Enabled = False
        Me.CmdToPrinter.Location = New System.Drawing.Point(3, -1)
        Me.CmdToPrinter.Name = "CmdToPrinter"
        Me.CmdToPrinter.Size = New System.Drawing.Size(50, 23)
        Me.CmdToPrinter.TabIndex = 3
        Me.CmdToPrinter.Text = "印刷"
        Me.CmdToPrinter.UseVisualStyleBackColor = True
        '
        'cmdEdit
        '
        Me.cmdEdit.Enabled = False
        Me.cmdEdit.Location = New System.Drawing.Point(470, -1)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(50, 23)
        Me.cmdEdit.TabIndex = 9
        Me.cmdEdit.Text = "編集"
        Me.cmdEdit.UseVisualStyleBackColor = True
        '
        'CmdClose
        '
        Me.CmdClose.Location = New System.Drawing.Point(635, -1)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(50, 23)
        Me.CmdClose.TabIndex = 8
        Me.CmdClose.Text = "閉じる"
        Me.CmdClose.UseVisualStyleBackColor = True
        '
        'cmdVer
        '
        Me.cmdVer.Location = New System.Drawing.Point(691, -1)
        Me.cmdVer.Name = "cmdVer"
        Me.cmdVer.Size = New System.Drawing.Size(90, 23)
        Me.cmdVer.TabIndex = 7
        Me.cmdVer.Text = "バージョン情報"
        Me.cmdVer.UseVisualStyleBackColor = True
        '
        'cmdFormat
        '
        Me.cmdFormat.Location = New System.Drawing.Point(523, -1)
        Me.cmdFormat.Name = "cmdFormat"
        Me.cmdFormat.Size = New System.Drawing.Size(50, 23)
        Me.cmdFormat.TabIndex = 6
        Me.cmdFormat.Text = "書式"
        Me.cmdFormat.UseVisualStyleBackColor = True
        '
        'cmdHTML
        '
        Me.cmdHTML.Enabled = False
        Me.cmdHTML.Location = New System.Drawing.Point(337, 0)
        Me.cmdHTML.Name = "cmdHTML"
        Me.cmdHTML.Size = New System.Drawing.Size(50, 23)
        Me.cmdHTML.TabIndex = 5
        Me.cmdHTML.Text = "HTML"
        Me.cmdHTML.UseVisualStyleBackColor = True
        '
        'cmdPDF
        '
        Me.cmdPDF.Enabled = False
        Me.cmdPDF.Location = New System.Drawing.Point(281, 0)
        Me.cmdPDF.Name = "cmdPDF"
        Me.cmdPDF.Size = New System.Drawing.Size(50, 23)
        Me.cmdPDF.TabIndex = 4
        Me.cmdPDF.Text = "PDF"
        Me.cmdPDF.UseVisualStyleBackColor = True
        '
        'cmdToExcel
        '
        Me.cmdToExcel.Enabled = False
        Me.cmdToExcel.Location = New System.Drawing.Point(225, 0)
        Me.cmdToExcel.Name = "cmdToExcel"
        Me.cmdToExcel.Size = New System.Drawing.Size(50, 23)
        Me.cmdToExcel.TabIndex = 3
        Me.cmdToExcel.Text = "Excel"
        Me.cmdToExcel.UseVisualStyleBackColor = True
        '
        'CmdToWord
        '
        Me.CmdToWord.Enabled = False
        Me.CmdToWord.Location = New System.Drawing.Point(169, 0)
        Me.CmdToWord.Name = "CmdToWord"
        Me.CmdToWord.Size = New System.Drawing.Size(50, 23)
        Me.CmdToWord.TabIndex = 2
        Me.CmdToWord.Text = "Word"
        Me.CmdToWord.UseVisualStyleBackColor = True
        '
        'CmdSave
        '
        Me.CmdSave.Location = New System.Drawing.Point(112, -1)
        Me.CmdSave.Name = "CmdSave"
        Me.CmdSave.Size = New System.Drawing.Size(50, 23)
        Me.CmdSave.TabIndex = 1
        Me.CmdSave.Text = "保存"
        Me.CmdSave.UseVisualStyleBackColor = True
        '
        'CmdOpen
        '
        Me.CmdOpen.Location = New System.Drawing.Point(56, -1)
        Me.CmdOpen.Name = "CmdOpen"
        Me.CmdOpen.Size = New System.Drawing.Size(50, 23)
        Me.CmdOpen.TabIndex = 0
        Me.CmdOpen.Text = "開く"
        Me.CmdOpen.UseVisualStyleBackColor = True
        '
        'dlgFileOpen
        '
        Me.dlgFileOpen.FileName = "OpenFileDialog1"
        '
        'DialogPrn
        '
        Me.DialogPrn.UseEXDialog = True
        '
        'Preview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(884, 562)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Preview"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = PRVWINDOW_CAP
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.c1PrintDocument1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.c1PrintPreviewControl1.PreviewPane, System.ComponentModel.ISupportInitialize).EndInit()
        Me.c1PrintPreviewControl1.PreviewPane.ResumeLayout(False)
        CType(Me.c1PrintPreviewControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.c1PrintPreviewControl1.ResumeLayout(False)
        Me.c1PrintPreviewControl1.PerformLayout()
        CType(Me.picTemp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents c1PrintPreviewControl1 As C1.Win.C1Preview.C1PrintPreviewControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CmdSave As System.Windows.Forms.Button
    Friend WithEvents CmdOpen As System.Windows.Forms.Button
    Friend WithEvents cmdVer As System.Windows.Forms.Button
    Friend WithEvents cmdFormat As System.Windows.Forms.Button
    Friend WithEvents cmdHTML As System.Windows.Forms.Button
    Friend WithEvents cmdPDF As System.Windows.Forms.Button
    Friend WithEvents cmdToExcel As System.Windows.Forms.Button
    Friend WithEvents CmdToWord As System.Windows.Forms.Button
    Friend WithEvents CmdClose As System.Windows.Forms.Button
    Friend WithEvents picTemp As System.Windows.Forms.PictureBox
    Friend WithEvents dlgFileSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents dlgFileOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents DialogPrn As System.Windows.Forms.PrintDialog
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents CmdToPrinter As System.Windows.Forms.Button
    Public WithEvents c1PrintDocument1 As C1.C1Preview.C1PrintDocument
    Friend WithEvents cmdCover As System.Windows.Forms.Button
    Friend WithEvents cmdDocuWorks As System.Windows.Forms.Button
End Class
