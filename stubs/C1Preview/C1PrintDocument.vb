' ComponentOne のプレビュー部品 C1.C1Preview の代替 (stand-in): 文書・用紙設定・ページ・印刷。
' 本物は手に入らないため、呼び出し側が使うメンバーだけを持つ。Generate は Body を用紙の印刷範囲に
' 上から流し込んでページに分ける (Layout.vb)。印刷は System.Drawing.Printing.PrintDocument で行う。
Imports System.ComponentModel
Imports System.Drawing.Printing

Namespace C1.C1Preview

    Public Class C1PageSettings
        Public Property PaperKind As PaperKind = PaperKind.A4
        Public Property Landscape As Boolean = False
        Public Property TopMargin As Unit = New Unit("20mm")
        Public Property BottomMargin As Unit = New Unit("20mm")
        Public Property LeftMargin As Unit = New Unit("20mm")
        Public Property RightMargin As Unit = New Unit("20mm")

        ''' <summary>用紙の幅 (向きを考えた、mm)。</summary>
        Public ReadOnly Property Width() As Unit
            Get
                Dim sz As SizeF = PaperMm()
                Return New Unit(If(Landscape, sz.Height, sz.Width), UnitTypeEnum.Mm)
            End Get
        End Property

        ''' <summary>用紙の高さ (向きを考えた、mm)。</summary>
        Public ReadOnly Property Height() As Unit
            Get
                Dim sz As SizeF = PaperMm()
                Return New Unit(If(Landscape, sz.Width, sz.Height), UnitTypeEnum.Mm)
            End Get
        End Property

        ''' <summary>縦置きの用紙の寸法 (mm)。</summary>
        Friend Function PaperMm() As SizeF
            Select Case PaperKind
                Case PaperKind.A3 : Return New SizeF(297, 420)
                Case PaperKind.A4, PaperKind.A4Small : Return New SizeF(210, 297)
                Case PaperKind.A5 : Return New SizeF(148, 210)
                Case PaperKind.B4 : Return New SizeF(250, 353)
                Case PaperKind.B5 : Return New SizeF(182, 257)
                Case PaperKind.Letter : Return New SizeF(215.9!, 279.4!)
                ' Any paper kind not listed above is given A4 dimensions in this stub, while the
                ' library sizes each paper kind by its own dimensions.
                Case Else : Return New SizeF(210, 297)
            End Select
        End Function

        Friend Function Clone() As C1PageSettings
            Return DirectCast(MemberwiseClone(), C1PageSettings)
        End Function
    End Class

    Public Class PageLayout
        Public Property PageSettings As C1PageSettings
        Public Property PageHeader As RenderObject
        Public Property PageFooter As RenderObject
        ''' <summary>各ページの上に重ねて描くもの (ページ枠)。X, Y は用紙の左上から。</summary>
        Public Property Overlay As RenderObject

        Public Sub New()
            PageSettings = New C1PageSettings
        End Sub

        Public Sub New(ByVal pageSettings As C1PageSettings)
            Me.PageSettings = pageSettings
        End Sub

        Friend Function Clone() As PageLayout
            Return DirectCast(MemberwiseClone(), PageLayout)
        End Function
    End Class

    Public MustInherit Class LayoutChangeBase
        Public Property PageLayout As PageLayout

        Public MustOverride Function Clone() As LayoutChangeBase
    End Class

    ''' <summary>この位置で新しいページを始め、そこから PageLayout を使う。</summary>
    Public Class LayoutChangeNewPage
        Inherits LayoutChangeBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal pageLayout As PageLayout)
            Me.PageLayout = pageLayout
        End Sub

        ''' <summary>PageLayout も写す (写しのヘッダーを消しても元は変わらない)。</summary>
        Public Overrides Function Clone() As LayoutChangeBase
            Dim c As New LayoutChangeNewPage
            If PageLayout IsNot Nothing Then c.PageLayout = PageLayout.Clone()
            Return c
        End Function
    End Class

    ''' <summary>このオブジェクトが始まるページから、ページ番号に Value を足す。</summary>
    Public Class PageNumberingChange
        Friend Mode As PageNumberingChangeModeEnum
        Friend Value As Integer

        Public Sub New(ByVal mode As PageNumberingChangeModeEnum, ByVal value As Integer)
            Me.Mode = mode
            Me.Value = value
        End Sub
    End Class

    ''' <summary>Generate でできた 1 ページ。寸法はポイント、中身は描く順の部品。</summary>
    Public Class Page
        Friend WidthPt As Double
        Friend HeightPt As Double
        Friend Landscape As Boolean
        Friend PaperKind As PaperKind
        ''' <summary>表示するページ番号 (PageNumberingChange を反映)。</summary>
        Friend PageNo As Integer
        Friend Items As New List(Of PageItem)

        ''' <summary>ページの内容を g に描く。g の座標の 1 単位が 1 ポイント (PageUnit は Pixel にして変換で合わせる)、原点は用紙の左上。</summary>
        Friend Sub Draw(ByVal g As Graphics)
            For Each it As PageItem In Items
                it.Draw(g)
            Next
        End Sub

        ''' <summary>ページに書かれた文字 (描いた順)。</summary>
        Friend Function GetText() As String
            Dim sb As New Text.StringBuilder
            For Each it As PageItem In Items
                If TypeOf it Is TextItem Then sb.Append(DirectCast(it, TextItem).Text)
            Next
            Return sb.ToString()
        End Function
    End Class

    Public Class PageCollection
        Inherits ObjectModel.Collection(Of Page)
    End Class

    <DesignerCategory("Code")>
    Public Class C1PrintDocument
        Inherits Component
        Implements ISupportInitialize

        Private m_body As New RenderArea
        Private m_style As New Style
        Private m_pages As New PageCollection
        Private m_outlines As New OutlineNodeCollection
        Private m_printDoc As PrintDocument
        Private m_nPrintPage As Integer

        Public Property DefaultUnit As UnitTypeEnum = UnitTypeEnum.Point
        Public Property ResolvedUnit As UnitTypeEnum = UnitTypeEnum.Point
        Public Property PageLayout As PageLayout = New PageLayout
        Public Property TagOpenParen As String = "[["
        Public Property TagCloseParen As String = "]]"

        ''' <summary>Generate が終わった (プレビューの表示を更新する)。</summary>
        Friend Event Generated As EventHandler

        Public ReadOnly Property Body() As RenderArea
            Get
                Return m_body
            End Get
        End Property

        Public ReadOnly Property Style() As Style
            Get
                Return m_style
            End Get
        End Property

        Public ReadOnly Property Pages() As PageCollection
            Get
                Return m_pages
            End Get
        End Property

        Public ReadOnly Property Outlines() As OutlineNodeCollection
            Get
                Return m_outlines
            End Get
        End Property

        ''' <summary>生成したページを印刷する PrintDocument (PrintController などはここで変えられる)。</summary>
        Public ReadOnly Property PrintDocument() As PrintDocument
            Get
                If m_printDoc Is Nothing Then
                    m_printDoc = New PrintDocument
                    AddHandler m_printDoc.BeginPrint, AddressOf OnBeginPrint
                    AddHandler m_printDoc.QueryPageSettings, AddressOf OnQueryPageSettings
                    AddHandler m_printDoc.PrintPage, AddressOf OnPrintPage
                End If
                Return m_printDoc
            End Get
        End Property

        ''' <summary>本文・アウトライン・生成済みページを消す。</summary>
        Public Sub Clear()
            m_body.Children.Clear()
            m_outlines.Clear()
            m_pages.Clear()
        End Sub

        ''' <summary>Body をページに割り付ける。</summary>
        Public Sub Generate()
            Dim lay As New DocLayout(Me)
            lay.Run()
            RaiseEvent Generated(Me, EventArgs.Empty)
        End Sub

        ''' <summary>印刷ダイアログを出し、OK なら printerSettings のプリンターに生成済みのページを印刷する。</summary>
        Public Sub PrintDialog(ByVal printerSettings As PrinterSettings, ByVal pageSettings As PageSettings, ByVal bPrint As Boolean)
            Dim pd As PrintDocument = PrintDocument
            If printerSettings IsNot Nothing Then pd.PrinterSettings = printerSettings
            If pageSettings IsNot Nothing Then pd.DefaultPageSettings = pageSettings
            ShowPrintDialog(Nothing)
        End Sub

        ''' <summary>印刷ダイアログ (ページ範囲つき) を出し、OK なら印刷する。</summary>
        Friend Sub ShowPrintDialog(ByVal owner As IWin32Window)
            Dim pd As PrintDocument = PrintDocument
            Using dlg As New System.Windows.Forms.PrintDialog
                dlg.Document = pd
                dlg.AllowSomePages = True
                dlg.UseEXDialog = True
                pd.PrinterSettings.FromPage = 1
                pd.PrinterSettings.ToPage = Math.Max(1, m_pages.Count)
                pd.PrinterSettings.PrintRange = PrintRange.AllPages
                If dlg.ShowDialog(owner) = DialogResult.OK Then
                    pd.Print()
                End If
            End Using
        End Sub

        Private Sub OnBeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
            m_nPrintPage = 0
            With PrintDocument.PrinterSettings
                If .PrintRange = PrintRange.SomePages Then m_nPrintPage = Math.Max(0, .FromPage - 1)
            End With
        End Sub

        Private Sub OnQueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs)
            If m_nPrintPage < m_pages.Count Then
                Dim pg As Page = m_pages(m_nPrintPage)
                e.PageSettings.Landscape = pg.Landscape
                For Each ps As PaperSize In e.PageSettings.PrinterSettings.PaperSizes
                    If ps.Kind = pg.PaperKind Then
                        e.PageSettings.PaperSize = ps
                        Exit For
                    End If
                Next
            End If
        End Sub

        Private Sub OnPrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            Dim lastPage As Integer = m_pages.Count
            With PrintDocument.PrinterSettings
                If .PrintRange = PrintRange.SomePages Then lastPage = Math.Min(lastPage, .ToPage)
            End With
            If m_nPrintPage >= lastPage Then
                e.HasMorePages = False
                Return
            End If
            Dim g As Graphics = e.Graphics
            Dim st As Drawing2D.GraphicsState = g.Save()
            ' 原点は印刷可能範囲の左上なので、用紙の左上に戻す (HardMargin は 1/100 インチ)
            Dim hx As Single = 0, hy As Single = 0
            If Not PrintDocument.OriginAtMargins Then
                hx = e.PageSettings.HardMarginX / 100.0!
                hy = e.PageSettings.HardMarginY / 100.0!
            End If
            If TypeOf PrintDocument.PrintController Is PreviewPrintController Then
                ' 画像に描くとき: 画素単位で拡大する (Mono は画像の Graphics では PageUnit を文字に効かせない)
                g.PageUnit = GraphicsUnit.Pixel
                g.TranslateTransform(-hx * g.DpiX, -hy * g.DpiY)
                g.ScaleTransform(g.DpiX / 72.0!, g.DpiY / 72.0!)
            Else
                ' プリンター: ポイント単位 (Mono の PostScript 出力は拡大の変換をかけると文字を描かない)
                g.PageUnit = GraphicsUnit.Point
                g.TranslateTransform(-hx * 72.0!, -hy * 72.0!)
            End If
            m_pages(m_nPrintPage).Draw(g)
            g.Restore(st)
            m_nPrintPage += 1
            e.HasMorePages = m_nPrintPage < lastPage
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso m_printDoc IsNot Nothing Then m_printDoc.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
