' ComponentOne のプレビュー部品 C1.Win.C1Preview (C1PrintPreviewControl) の代替 (stand-in)。
' 本物は手に入らないため、Preview.Designer / Preview が使うメンバーだけを持つ、素朴なプレビュー画面:
' ツールバー (ボタンの絵はフォームのリソースから設定される)、左にサムネイル (ページ一覧) とアウトラインのタブ、
' 右に生成済みのページを 1 枚ずつ描く PreviewPane (検索欄は置き場だけ)。印刷ボタンは印刷ダイアログを出して
' C1PrintDocument.PrintDocument (System.Drawing.Printing) で生成済みのページを印刷する。
Imports System.ComponentModel
Imports C1.C1Preview

Namespace C1.Win.C1Preview

    <Flags()>
    Public Enum C1PreviewActionFlags As Integer
        None = 0
    End Enum

    Public Enum ImageSetEnum
        Color
    End Enum

    Public Enum ZoomModeEnum
        ''' <summary>
        ''' Only Custom exists in this stub. C1PreviewPane never reads ZoomMode: it starts fitted to
        ''' the page width and changes scale only through ZoomBy. The real enum has further modes,
        ''' such as whole page and actual size, and the real pane scales by them.
        ''' </summary>
        Custom
    End Enum

    '--- ツールバー --------------------------------------------------------------

    Public Class FileToolBar
        ''' <summary>
        ''' Open, Save and PageSetup get no click handler in C1PrintPreviewControl, so clicking them
        ''' does nothing in this stub. In the real preview toolbar these buttons carry out their
        ''' actions.
        ''' </summary>
        Public ReadOnly Property Open As New ToolStripButton("開く")
        Public ReadOnly Property PageSetup As New ToolStripButton("ページ設定")
        Public ReadOnly Property Print As New ToolStripButton("印刷")
        Public ReadOnly Property Reflow As New ToolStripButton("再表示")
        Public ReadOnly Property Save As New ToolStripButton("保存")
    End Class

    Public Class NavigationToolBar
        Public ReadOnly Property GoFirst As New ToolStripButton("|<")
        Public ReadOnly Property GoPrev As New ToolStripButton("<")
        Public ReadOnly Property GoNext As New ToolStripButton(">")
        Public ReadOnly Property GoLast As New ToolStripButton(">|")
        ''' <summary>
        ''' Both history buttons start disabled, and nothing here enables them or handles their
        ''' clicks.
        ''' </summary>
        Public ReadOnly Property HistoryPrev As New ToolStripButton("戻る") With {.Enabled = False}
        Public ReadOnly Property HistoryNext As New ToolStripButton("進む") With {.Enabled = False}
        Public Property ToolTipPageNo As String
        Friend ReadOnly PageNo As New ToolStripLabel("0 / 0")
    End Class

    Public Class PageToolBar
        ''' <summary>
        ''' None of these view buttons has a click handler. C1PreviewPane always shows one page at a
        ''' time, unlike the real control, which switches to continuous or facing layouts.
        ''' </summary>
        Public ReadOnly Property Continuous As New ToolStripButton("連続")
        Public ReadOnly Property Facing As New ToolStripButton("見開き")
        Public ReadOnly Property FacingContinuous As New ToolStripButton("見開き連続")
        Public ReadOnly Property [Single] As New ToolStripButton("単一")
    End Class

    Public Class TextToolBar
        ''' <summary>
        ''' These text tools have no click handlers. The search panel they would open stays hidden
        ''' and empty.
        ''' </summary>
        Public ReadOnly Property Find As New ToolStripButton("検索")
        Public ReadOnly Property Hand As New ToolStripButton("手のひら")
        Public ReadOnly Property SelectText As New ToolStripButton("テキスト選択")
    End Class

    Public Class ZoomToolBar
        Public ReadOnly Property ZoomIn As New ToolStripButton("拡大")
        Public ReadOnly Property ZoomOut As New ToolStripButton("縮小")
        Public ReadOnly Property ZoomTool As New ToolStripSplitButton("ズーム")
        Public ReadOnly Property ZoomInTool As New ToolStripMenuItem("拡大")
        Public ReadOnly Property ZoomOutTool As New ToolStripMenuItem("縮小")
        Public Property ToolTipZoomFactor As String
    End Class

    Public Class PreviewToolBars
        Public ReadOnly Property File As New FileToolBar
        Public ReadOnly Property Navigation As New NavigationToolBar
        Public ReadOnly Property Page As New PageToolBar
        Public ReadOnly Property Text As New TextToolBar
        Public ReadOnly Property Zoom As New ZoomToolBar
    End Class

    '--- 部品 -----------------------------------------------------------------

    ''' <summary>アウトライン (しおり) の木。ノードを選ぶとそのページへ移る。</summary>
    Public Class C1PreviewOutlineView
        Inherits TreeView

        Private m_bExpand As Boolean

        Public Property ExpandTree() As Boolean
            Get
                Return m_bExpand
            End Get
            Set(ByVal value As Boolean)
                m_bExpand = value
                If value Then ExpandAll()
            End Set
        End Property
    End Class

    ''' <summary>ページの一覧。選ぶとそのページへ移る。</summary>
    Public Class C1PreviewThumbnailView
        Inherits ListBox

        ''' <summary>
        ''' UseImageAsThumbnail is never read in this stub. The list always holds plain text
        ''' entries, one per page, rather than page images as in the real thumbnail view.
        ''' </summary>
        Public Property UseImageAsThumbnail As Boolean
    End Class

    ''' <summary>生成済みのページを 1 枚ずつ描く面。</summary>
    Public Class C1PreviewPane
        Inherits ScrollableControl
        Implements ISupportInitialize

        Private m_doc As C1PrintDocument
        Private m_nPage As Integer
        Private m_dZoom As Double = 0   ' 1 ポイントあたりの画素。0 は幅に合わせる

        Friend Event PageChanged As EventHandler
        Friend Event DocumentGenerated As EventHandler

        ''' <summary>
        ''' IntegrateExternalTools is stored but not used anywhere in this stub.
        ''' </summary>
        Public Property IntegrateExternalTools As Boolean
        Public Property ZoomMode As ZoomModeEnum = ZoomModeEnum.Custom

        Public Sub New()
            DoubleBuffered = True
            AutoScroll = True
            BackColor = SystemColors.AppWorkspace
        End Sub

        Public Property Document() As C1PrintDocument
            Get
                Return m_doc
            End Get
            Set(ByVal value As C1PrintDocument)
                If m_doc IsNot Nothing Then RemoveHandler m_doc.Generated, AddressOf OnGenerated
                m_doc = value
                If m_doc IsNot Nothing Then AddHandler m_doc.Generated, AddressOf OnGenerated
                UpdatePreview()
            End Set
        End Property

        Private Sub OnGenerated(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent DocumentGenerated(Me, EventArgs.Empty)
            UpdatePreview()
        End Sub

        ''' <summary>文書の生成結果を描き直す。</summary>
        Public Sub UpdatePreview()
            If PageCount = 0 Then m_nPage = 0 Else m_nPage = Math.Min(m_nPage, PageCount - 1)
            UpdateScrollSize()
            Invalidate()
            RaiseEvent PageChanged(Me, EventArgs.Empty)
        End Sub

        Friend ReadOnly Property PageCount() As Integer
            Get
                If m_doc Is Nothing Then Return 0
                Return m_doc.Pages.Count
            End Get
        End Property

        ''' <summary>表示中のページ (0 から)。</summary>
        Friend Property PageIndex() As Integer
            Get
                Return m_nPage
            End Get
            Set(ByVal value As Integer)
                If PageCount = 0 Then Return
                m_nPage = Math.Max(0, Math.Min(value, PageCount - 1))
                AutoScrollPosition = New Point(0, 0)
                UpdateScrollSize()
                Invalidate()
                RaiseEvent PageChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Friend Sub ZoomBy(ByVal factor As Double)
            m_dZoom = CurrentZoom() * factor
            UpdateScrollSize()
            Invalidate()
        End Sub

        Private Function CurrentPage() As Global.C1.C1Preview.Page
            If PageCount = 0 Then Return Nothing
            Return m_doc.Pages(m_nPage)
        End Function

        Private Function CurrentZoom() As Double
            If m_dZoom > 0 Then Return m_dZoom
            Dim pg As Global.C1.C1Preview.Page = CurrentPage()
            If pg Is Nothing Then Return 1
            Return Math.Max(0.1, (ClientSize.Width - 40 - SystemInformation.VerticalScrollBarWidth) / pg.WidthPt)
        End Function

        Private Sub UpdateScrollSize()
            Dim pg As Global.C1.C1Preview.Page = CurrentPage()
            If pg Is Nothing Then
                AutoScrollMinSize = Size.Empty
            Else
                Dim z As Double = CurrentZoom()
                AutoScrollMinSize = New Size(CInt(pg.WidthPt * z) + 40, CInt(pg.HeightPt * z) + 40)
            End If
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            UpdateScrollSize()
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim pg As Global.C1.C1Preview.Page = CurrentPage()
            If pg Is Nothing Then Return
            Dim z As Double = CurrentZoom()
            Dim w As Integer = CInt(pg.WidthPt * z)
            Dim h As Integer = CInt(pg.HeightPt * z)
            Dim x0 As Integer = Math.Max(20, (ClientSize.Width - w) \ 2) + AutoScrollPosition.X
            Dim y0 As Integer = 20 + AutoScrollPosition.Y
            Dim g As Graphics = e.Graphics
            g.FillRectangle(Brushes.DimGray, x0 + 4, y0 + 4, w, h)
            g.FillRectangle(Brushes.White, x0, y0, w, h)
            Dim st As Drawing2D.GraphicsState = g.Save()
            g.SetClip(New Rectangle(x0, y0, w, h))
            g.PageUnit = GraphicsUnit.Pixel
            g.TranslateTransform(x0, y0)
            g.ScaleTransform(CSng(z), CSng(z))
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            pg.Draw(g)
            g.Restore(st)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    '--- 本体 -----------------------------------------------------------------

    <DesignerCategory("Code")>
    Public Class C1PrintPreviewControl
        Inherits Control
        Implements ISupportInitialize

        Private m_toolStrip As New ToolStrip
        Private m_tbs As New PreviewToolBars
        Private m_pane As New C1PreviewPane
        Private m_nav As New TabControl
        Private m_outline As New C1PreviewOutlineView
        Private m_thumb As New C1PreviewThumbnailView
        Private m_search As New Panel
        Private m_bNoNavEvents As Boolean

        ''' <summary>
        ''' AvailablePreviewActions is stored but never read in this stub, so every toolbar button
        ''' stays shown whatever flags are set. The real control uses this property to decide which
        ''' preview actions are offered. The stub's C1PreviewActionFlags also has only None, while
        ''' the real enum has one flag per action.
        ''' </summary>
        Public Property AvailablePreviewActions As C1PreviewActionFlags
        Public Property ImageSet As ImageSetEnum = ImageSetEnum.Color

        Public Sub New()
            With m_tbs
                m_toolStrip.Items.AddRange(New ToolStripItem() {
                    .File.Open, .File.Save, .File.Print, .File.PageSetup, .File.Reflow, New ToolStripSeparator(),
                    .Navigation.GoFirst, .Navigation.GoPrev, .Navigation.PageNo, .Navigation.GoNext, .Navigation.GoLast,
                    .Navigation.HistoryPrev, .Navigation.HistoryNext, New ToolStripSeparator(),
                    .Page.Single, .Page.Continuous, .Page.Facing, .Page.FacingContinuous, New ToolStripSeparator(),
                    .Text.Hand, .Text.SelectText, .Text.Find, New ToolStripSeparator(),
                    .Zoom.ZoomOut, .Zoom.ZoomIn, .Zoom.ZoomTool})
                AddHandler .File.Print.Click, Sub() If m_pane.Document IsNot Nothing Then m_pane.Document.ShowPrintDialog(FindForm())
                AddHandler .File.Reflow.Click, Sub() If m_pane.Document IsNot Nothing Then m_pane.Document.Generate()
                AddHandler .Navigation.GoFirst.Click, Sub() m_pane.PageIndex = 0
                AddHandler .Navigation.GoPrev.Click, Sub() m_pane.PageIndex = m_pane.PageIndex - 1
                AddHandler .Navigation.GoNext.Click, Sub() m_pane.PageIndex = m_pane.PageIndex + 1
                AddHandler .Navigation.GoLast.Click, Sub() m_pane.PageIndex = m_pane.PageCount - 1
                AddHandler .Zoom.ZoomIn.Click, Sub() m_pane.ZoomBy(1.25)
                AddHandler .Zoom.ZoomInTool.Click, Sub() m_pane.ZoomBy(1.25)
                AddHandler .Zoom.ZoomTool.ButtonClick, Sub() m_pane.ZoomBy(1.25)
                AddHandler .Zoom.ZoomOut.Click, Sub() m_pane.ZoomBy(0.8)
                AddHandler .Zoom.ZoomOutTool.Click, Sub() m_pane.ZoomBy(0.8)
            End With

            Dim tpThumb As New TabPage("ページ")
            Dim tpOutline As New TabPage("アウトライン")
            m_thumb.Dock = DockStyle.Fill
            m_outline.Dock = DockStyle.Fill
            tpThumb.Controls.Add(m_thumb)
            tpOutline.Controls.Add(m_outline)
            m_nav.TabPages.Add(tpThumb)
            m_nav.TabPages.Add(tpOutline)
            m_nav.Dock = DockStyle.Left
            m_nav.Width = 180

            m_pane.Dock = DockStyle.Fill
            m_search.Dock = DockStyle.Right
            m_search.Visible = False
            m_toolStrip.Dock = DockStyle.Top
            Controls.Add(m_pane)
            Controls.Add(m_search)
            Controls.Add(m_nav)
            Controls.Add(m_toolStrip)

            AddHandler m_pane.PageChanged, AddressOf OnPageChanged
            AddHandler m_pane.DocumentGenerated, AddressOf OnDocumentGenerated
            AddHandler m_thumb.SelectedIndexChanged, Sub() If Not m_bNoNavEvents AndAlso m_thumb.SelectedIndex >= 0 Then m_pane.PageIndex = m_thumb.SelectedIndex
            AddHandler m_outline.AfterSelect, AddressOf OnOutlineSelect
        End Sub

        Public ReadOnly Property ToolBars() As PreviewToolBars
            Get
                Return m_tbs
            End Get
        End Property

        Public ReadOnly Property PreviewPane() As C1PreviewPane
            Get
                Return m_pane
            End Get
        End Property

        Public ReadOnly Property PreviewNavigationPanel() As TabControl
            Get
                Return m_nav
            End Get
        End Property

        Public ReadOnly Property PreviewOutlineView() As C1PreviewOutlineView
            Get
                Return m_outline
            End Get
        End Property

        Public ReadOnly Property PreviewThumbnailView() As C1PreviewThumbnailView
            Get
                Return m_thumb
            End Get
        End Property

        Public ReadOnly Property PreviewTextSearchPanel() As Panel
            Get
                Return m_search
            End Get
        End Property

        Private Sub OnPageChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim n As Integer = m_pane.PageCount
            With m_tbs.Navigation
                .PageNo.Text = If(n = 0, 0, m_pane.PageIndex + 1).ToString() & " / " & n.ToString()
                .GoFirst.Enabled = m_pane.PageIndex > 0
                .GoPrev.Enabled = m_pane.PageIndex > 0
                .GoNext.Enabled = m_pane.PageIndex < n - 1
                .GoLast.Enabled = m_pane.PageIndex < n - 1
            End With
            m_bNoNavEvents = True
            If m_pane.PageIndex < m_thumb.Items.Count Then m_thumb.SelectedIndex = m_pane.PageIndex
            m_bNoNavEvents = False
        End Sub

        ''' <summary>ページ一覧とアウトラインを作り直す。</summary>
        Private Sub OnDocumentGenerated(ByVal sender As Object, ByVal e As EventArgs)
            Dim doc As C1PrintDocument = m_pane.Document
            m_bNoNavEvents = True
            m_thumb.Items.Clear()
            For i As Integer = 0 To doc.Pages.Count - 1
                m_thumb.Items.Add("ページ " & (i + 1).ToString())
            Next
            m_outline.Nodes.Clear()
            AddOutlineNodes(m_outline.Nodes, doc.Outlines)
            If m_outline.ExpandTree Then m_outline.ExpandAll()
            m_bNoNavEvents = False
        End Sub

        Private Sub AddOutlineNodes(ByVal nodes As TreeNodeCollection, ByVal src As OutlineNodeCollection)
            For Each on1 As OutlineNode In src
                Dim tn As TreeNode = nodes.Add(on1.Caption)
                tn.Tag = on1.Target
                AddOutlineNodes(tn.Nodes, on1.Children)
            Next
        End Sub

        Private Sub OnOutlineSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
            If m_bNoNavEvents Then Return
            Dim pt As ParagraphText = TryCast(e.Node.Tag, ParagraphText)
            If pt IsNot Nothing AndAlso pt.PageIndex >= 0 Then m_pane.PageIndex = pt.PageIndex
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>絵の設定されたボタンは絵だけにする (文字は ToolTipText に出る)。無地の絵なら文字だけにする。</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            For Each it As ToolStripItem In m_toolStrip.Items
                If it.Image Is Nothing Then Continue For
                it.DisplayStyle = If(IsPlain(it.Image), ToolStripItemDisplayStyle.Text, ToolStripItemDisplayStyle.Image)
            Next
        End Sub

        Private Shared Function IsPlain(ByVal img As Image) As Boolean
            Dim bmp As New Bitmap(img)
            Dim c0 As Color = bmp.GetPixel(0, 0)
            For y As Integer = 0 To bmp.Height - 1
                For x As Integer = 0 To bmp.Width - 1
                    If bmp.GetPixel(x, y) <> c0 Then Return False
                Next
            Next
            Return True
        End Function
    End Class

End Namespace
