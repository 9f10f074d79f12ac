' ComponentOne のプレビュー部品 C1.C1Preview の代替 (stand-in): ページ割り付け (Generate の中身) とページの部品。
' 本物の描画エンジンは手に入らないため、素朴に書いたもの:
' 本文の各オブジェクトを印刷範囲 (用紙 − 余白 − ヘッダー・フッター、横向きは縦横を入れ替え) の幅で
' 「切れ目のない横一列の帯」(段落の 1 行、表の 1 行、画像 1 枚) に分け、帯を上から順に積み、
' 収まらなければ・改ページ指定があれば次のページへ送る。文字は System.Drawing でスタイルのフォントで測る。
' 座標はすべてポイント (1/72 インチ)、原点は用紙の左上。
Imports System.Drawing.Printing

Namespace C1.C1Preview

    '--- ページの部品 ------------------------------------------------------------

    Friend MustInherit Class PageItem
        Public X, Y As Double

        Public MustOverride Sub Draw(ByVal g As Graphics)

        Public Overridable Function Moved(ByVal dx As Double, ByVal dy As Double) As PageItem
            Dim c As PageItem = DirectCast(MemberwiseClone(), PageItem)
            c.X += dx
            c.Y += dy
            Return c
        End Function
    End Class

    ''' <summary>文字列。(X, Y) は文字の箱の左上。</summary>
    Friend Class TextItem
        Inherits PageItem
        Public Text As String
        Public Font As Font

        Public Sub New(ByVal text As String, ByVal font As Font, ByVal x As Double, ByVal y As Double)
            Me.Text = text
            Me.Font = font
            Me.X = x
            Me.Y = y
        End Sub

        ''' <summary>g の 1 単位が 1 ポイントなので、同じ大きさを「単位 = 1」のフォントで描く (書体・大きさ・スタイルごとに 1 つ)。</summary>
        Private Shared s_worldFonts As New Dictionary(Of String, Font)

        Public Overrides Sub Draw(ByVal g As Graphics)
            If String.IsNullOrEmpty(Text) Then Return
            Dim wf As Font = Nothing
            Dim key As String = DocLayout.FontKey(Font)
            If Not s_worldFonts.TryGetValue(key, wf) Then
                wf = New Font(Font.FontFamily, Font.SizeInPoints, Font.Style, GraphicsUnit.Pixel)
                s_worldFonts(key) = wf
            End If
            Using sf As StringFormat = DocLayout.NewFormat()
                ' Every character is drawn with a black brush, whatever colour the style sets;
                ' C1PrintDocument draws text in the style's text colour.
                g.DrawString(Text, wf, Brushes.Black, CSng(X), CSng(Y), sf)
            End Using
        End Sub
    End Class

    ''' <summary>目次のページ番号 (割り付けの最後に飛び先のページ番号が入り、右端 X + W に寄せる)。</summary>
    Friend Class TocNumberItem
        Inherits TextItem
        Public Target As ParagraphText
        Public W As Double

        Public Sub New(ByVal target As ParagraphText, ByVal font As Font, ByVal x As Double, ByVal y As Double, ByVal w As Double)
            MyBase.New("", font, x, y)
            Me.Target = target
            Me.W = w
        End Sub
    End Class

    Friend Class LineItem
        Inherits PageItem
        Public X2, Y2, Width As Double
        Public Color As Color

        Public Sub New(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal ld As LineDef)
            X = x1 : Y = y1 : Me.X2 = x2 : Me.Y2 = y2
            Width = ld.WidthPt
            Color = ld.Color
        End Sub

        Public Overrides Function Moved(ByVal dx As Double, ByVal dy As Double) As PageItem
            Dim c As LineItem = DirectCast(MyBase.Moved(dx, dy), LineItem)
            c.X2 += dx
            c.Y2 += dy
            Return c
        End Function

        Public Overrides Sub Draw(ByVal g As Graphics)
            Using p As New Pen(Color, CSng(Width))
                g.DrawLine(p, CSng(X), CSng(Y), CSng(X2), CSng(Y2))
            End Using
        End Sub
    End Class

    Friend Class ImageItem
        Inherits PageItem
        Public Image As Image
        Public W, H As Double

        Public Overrides Sub Draw(ByVal g As Graphics)
            g.DrawImage(Image, CSng(X), CSng(Y), CSng(W), CSng(H))
        End Sub
    End Class

    '--- 割り付け ----------------------------------------------------------------

    ''' <summary>段落の 1 行分の文字の箱 (ポイント、帯の上端から)。</summary>
    Friend Class LineInfo
        Public Para As RenderParagraph
        Public FirstChar As Integer
        Public Rects As New List(Of RectangleD)

        Public Function Moved(ByVal dx As Double, ByVal dy As Double) As LineInfo
            Dim c As New LineInfo With {.Para = Para, .FirstChar = FirstChar}
            For Each r As RectangleD In Rects
                c.Rects.Add(New RectangleD(r.X + dx, r.Y + dy, r.Width, r.Height))
            Next
            Return c
        End Function
    End Class

    Friend Enum SliceKind
        Content
        Spacer
        PageBreak
    End Enum

    ''' <summary>ページをまたがない一続きの帯。中身の Y は帯の上端から、X は用紙の左端から。</summary>
    Friend Class Slice
        Public Kind As SliceKind = SliceKind.Content
        Public Height As Double
        Public Items As New List(Of PageItem)
        Public Lines As New List(Of LineInfo)
        Public Anchors As New List(Of ParagraphText)
        ''' <summary>0 より大きければ、ここから始まる続けて置きたいまとまりの高さ。</summary>
        Public KeepHeight As Double
        ''' <summary>Nothing でなければ、ページの頭から AbsY の位置に置き、流れは進めない。</summary>
        Public AbsY As Double?
        ''' <summary>この帯でページが替わったとき、先に繰り返す表の見出し行。</summary>
        Public HeaderRows As List(Of Slice)

        ''' <summary>src の中身を (dx, dy) ずらして加える。</summary>
        Public Sub Append(ByVal src As Slice, ByVal dx As Double, ByVal dy As Double)
            For Each it As PageItem In src.Items
                Items.Add(it.Moved(dx, dy))
            Next
            For Each li As LineInfo In src.Lines
                Lines.Add(li.Moved(dx, dy))
            Next
            Anchors.AddRange(src.Anchors)
        End Sub
    End Class

    Friend Class DocLayout
        Private Const CELL_PAD As Double = 1.5

        Private Shared s_g As Graphics
        Private Shared s_widths As New Dictionary(Of String, Double)
        Private Shared s_smallFonts As New Dictionary(Of String, Font)

        Private m_doc As C1PrintDocument
        Private m_docUnit As UnitTypeEnum
        Private m_layout As PageLayout
        Private m_page As Page
        Private m_bPageUsed As Boolean
        Private m_dY As Double
        Private m_dTop, m_dBottom, m_dLeft, m_dRight As Double
        Private m_nOffset As Integer
        Private m_nPendingNumbering As Integer?
        Private m_layouts As New List(Of PageLayout)

        Public Sub New(ByVal doc As C1PrintDocument)
            m_doc = doc
            m_docUnit = doc.DefaultUnit
        End Sub

        Friend Shared Function NewFormat() As StringFormat
            Dim sf As StringFormat = DirectCast(StringFormat.GenericTypographic.Clone(), StringFormat)
            sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
            Return sf
        End Function

        Private Shared Function MeasureG() As Graphics
            If s_g Is Nothing Then
                s_g = Graphics.FromImage(New Bitmap(1, 1))
                s_g.PageUnit = GraphicsUnit.Pixel
            End If
            Return s_g
        End Function

        ''' <summary>1 文字の幅 (ポイント)。</summary>
        Private Shared Function CharWidth(ByVal ch As Char, ByVal f As Font) As Double
            Dim key As String = FontKey(f) & "|" & ch
            Dim w As Double
            If Not s_widths.TryGetValue(key, w) Then
                ' 画素で、100 ポイントの同じ書体で測って縮める (Mono は PageUnit によらず画素の整数で返すため)
                Dim g As Graphics = MeasureG()
                Using sf As StringFormat = NewFormat(), big As New Font(f.FontFamily, 100.0!, f.Style, GraphicsUnit.Point)
                    w = g.MeasureString(ch.ToString(), big, New PointF(0, 0), sf).Width * 72.0# / g.DpiX * f.SizeInPoints / 100.0#
                End Using
                s_widths(key) = w
            End If
            Return w
        End Function

        Private Shared Function FontHeight(ByVal f As Font) As Double
            Return f.GetHeight(72.0!)
        End Function

        Private Shared Function Ascent(ByVal f As Font) As Double
            Dim ff As FontFamily = f.FontFamily
            Return f.SizeInPoints * ff.GetCellAscent(f.Style) / ff.GetEmHeight(f.Style)
        End Function

        Friend Shared Function FontKey(ByVal f As Font) As String
            Return f.Name & "|" & f.SizeInPoints.ToString() & "|" & CInt(f.Style).ToString()
        End Function

        ''' <summary>上付き・下付きの小さいフォント。</summary>
        Private Shared Function SmallFont(ByVal f As Font) As Font
            Dim sf As Font = Nothing
            Dim key As String = FontKey(f)
            If Not s_smallFonts.TryGetValue(key, sf) Then
                sf = New Font(f.FontFamily, f.SizeInPoints * 0.6!, f.Style, GraphicsUnit.Point)
                s_smallFonts(key) = sf
            End If
            Return sf
        End Function

        ''' <summary>Body をページに割り付け、文書の Pages を作り直す。</summary>
        Public Sub Run()
            m_doc.Pages.Clear()
            m_layout = m_doc.PageLayout
            m_doc.Body.Style.Parent = m_doc.Style
            NewPage()
            For Each ro As RenderObject In m_doc.Body.Children
                If ro.LayoutChangeBefore IsNot Nothing Then ApplyLayoutChange(ro.LayoutChangeBefore)
                If ro.PageNumberingChange IsNot Nothing Then m_nPendingNumbering = ro.PageNumberingChange.Value
                Dim sl As New List(Of Slice)
                Flow(ro, m_doc.Body.Style, m_dLeft, m_dRight - m_dLeft, sl)
                Place(sl)
                If ro.LayoutChangeAfter IsNot Nothing Then ApplyLayoutChange(ro.LayoutChangeAfter)
            Next
            ' 最後の改ページでできた空のページは残さない
            If Not m_bPageUsed AndAlso m_doc.Pages.Count > 1 Then
                m_doc.Pages.RemoveAt(m_doc.Pages.Count - 1)
                m_layouts.RemoveAt(m_layouts.Count - 1)
            End If
            Finish()
        End Sub

        Private Sub ApplyLayoutChange(ByVal lc As LayoutChangeBase)
            If lc.PageLayout IsNot Nothing Then m_layout = lc.PageLayout
            If m_bPageUsed Then
                NewPage()
            Else
                m_doc.Pages.RemoveAt(m_doc.Pages.Count - 1)
                m_layouts.RemoveAt(m_layouts.Count - 1)
                NewPage()
            End If
        End Sub

        Private Function PageSettingsOf(ByVal pl As PageLayout) As C1PageSettings
            If pl Is Nothing OrElse pl.PageSettings Is Nothing Then Return New C1PageSettings
            Return pl.PageSettings
        End Function

        Private Function Pt(ByVal u As Unit, ByVal whole As Double, ByVal autoValue As Double) As Double
            Return u.ToPoints(m_docUnit, whole, 12, autoValue)
        End Function

        Private Sub NewPage()
            Dim ps As C1PageSettings = PageSettingsOf(m_layout)
            Dim pg As New Page
            pg.WidthPt = ps.Width.ConvertUnit(UnitTypeEnum.Point)
            pg.HeightPt = ps.Height.ConvertUnit(UnitTypeEnum.Point)
            pg.Landscape = ps.Landscape
            pg.PaperKind = ps.PaperKind
            pg.PageNo = m_doc.Pages.Count + 1 + m_nOffset
            m_doc.Pages.Add(pg)
            m_layouts.Add(m_layout)
            m_page = pg
            m_bPageUsed = False
            m_dLeft = Pt(ps.LeftMargin, pg.WidthPt, 0)
            m_dRight = pg.WidthPt - Pt(ps.RightMargin, pg.WidthPt, 0)
            m_dTop = Pt(ps.TopMargin, pg.HeightPt, 0) + HeaderHeight(m_layout.PageHeader, "")
            m_dBottom = pg.HeightPt - Pt(ps.BottomMargin, pg.HeightPt, 0) - HeaderHeight(m_layout.PageFooter, "")
            m_dY = m_dTop
        End Sub

        Private Function HeaderHeight(ByVal hf As RenderObject, ByVal pageNo As String) As Double
            If hf Is Nothing Then Return 0
            Dim sl As Slice = FlowHeader(hf, pageNo, 0, m_dRight - m_dLeft)
            Return sl.Height
        End Function

        ''' <summary>ヘッダー・フッターを 1 つの帯にする ("[[PageNo]]" はページ番号に置き換える)。</summary>
        Private Function FlowHeader(ByVal hf As RenderObject, ByVal pageNo As String, ByVal x As Double, ByVal w As Double) As Slice
            Dim sl As New List(Of Slice)
            hf.Style.Parent = m_doc.Style
            Dim rt As RenderText = TryCast(hf, RenderText)
            If rt IsNot Nothing Then
                ' Only the PageNo tag is replaced, and only when the header or footer is a
                ' RenderText, so other page tags such as PageCount remain as literal text here,
                ' whereas C1PrintDocument also resolves PageCount.
                Dim s As String = If(rt.Text, "").Replace(m_doc.TagOpenParen & "PageNo" & m_doc.TagCloseParen, pageNo)
                FlowParagraph(Nothing, {New ParagraphText(s)}, hf.Style, x, w, sl)
            Else
                Flow(hf, m_doc.Style, x, w, sl)
            End If
            Return Merge(sl)
        End Function

        ''' <summary>帯をつなげて 1 つの帯にする。</summary>
        Private Shared Function Merge(ByVal sl As List(Of Slice)) As Slice
            Dim m As New Slice
            For Each s As Slice In sl
                If s.Kind = SliceKind.PageBreak Then Continue For
                If s.AbsY.HasValue Then
                    m.Append(s, 0, s.AbsY.Value)
                    Continue For
                End If
                m.Append(s, 0, m.Height)
                m.Height += s.Height
            Next
            Return m
        End Function

        '--- ページに置く ---

        Private Sub Place(ByVal sl As List(Of Slice))
            For Each s As Slice In sl
                Select Case s.Kind
                    Case SliceKind.PageBreak
                        If m_bPageUsed Then NewPage()
                    Case SliceKind.Spacer
                        If m_bPageUsed Then m_dY = Math.Min(m_dY + s.Height, m_dBottom)
                    Case Else
                        If s.AbsY.HasValue Then
                            PutSlice(s, m_dTop + s.AbsY.Value)
                            Continue For
                        End If
                        Dim need As Double = Math.Max(s.Height, s.KeepHeight)
                        If s.KeepHeight > m_dBottom - m_dTop Then need = s.Height
                        If m_bPageUsed AndAlso m_dY + need > m_dBottom + 0.01 Then
                            NewPage()
                            If s.HeaderRows IsNot Nothing Then
                                For Each h As Slice In s.HeaderRows
                                    PutSlice(h, m_dY)
                                    m_dY += h.Height
                                Next
                            End If
                        End If
                        PutSlice(s, m_dY)
                        m_dY += s.Height
                End Select
            Next
        End Sub

        Private Sub PutSlice(ByVal s As Slice, ByVal y As Double)
            Dim idx As Integer = m_doc.Pages.Count - 1
            If m_nPendingNumbering.HasValue Then
                m_nOffset += m_nPendingNumbering.Value
                m_nPendingNumbering = Nothing
                m_page.PageNo = idx + 1 + m_nOffset
            End If
            m_bPageUsed = True
            For Each it As PageItem In s.Items
                m_page.Items.Add(it.Moved(0, y))
            Next
            For Each pt As ParagraphText In s.Anchors
                If pt.PageIndex < 0 Then pt.PageIndex = idx
            Next
            Dim k As Double = Unit.PointsOf(1, m_doc.ResolvedUnit)
            For Each li As LineInfo In s.Lines
                Dim frag As RenderParagraphFragment = Nothing
                Dim fl As List(Of RenderFragment) = li.Para.Fragments
                If fl.Count > 0 AndAlso fl(fl.Count - 1).PageIndex = idx Then
                    frag = DirectCast(fl(fl.Count - 1), RenderParagraphFragment)
                Else
                    frag = New RenderParagraphFragment With {.PageIndex = idx, .FirstChar = li.FirstChar}
                    fl.Add(frag)
                End If
                For Each r As RectangleD In li.Rects
                    Dim rr As New RectangleD(r.X / k, (r.Y + y) / k, r.Width / k, r.Height / k)
                    If frag.CharRects.Count = 0 Then
                        frag.m_bounds = rr
                    Else
                        Dim b As RectangleD = frag.m_bounds
                        Dim l As Double = Math.Min(b.X, rr.X), t As Double = Math.Min(b.Y, rr.Y)
                        frag.m_bounds = New RectangleD(l, t, Math.Max(b.X + b.Width, rr.X + rr.Width) - l, Math.Max(b.Bottom, rr.Bottom) - t)
                    End If
                    frag.CharRects.Add(rr)
                Next
            Next
        End Sub

        ''' <summary>ページ番号が決まってから、ヘッダー・フッター・ページ枠・目次のページ番号を入れる。</summary>
        Private Sub Finish()
            For i As Integer = 0 To m_doc.Pages.Count - 1
                Dim pg As Page = m_doc.Pages(i)
                Dim pl As PageLayout = m_layouts(i)
                Dim ps As C1PageSettings = PageSettingsOf(pl)
                Dim l As Double = Pt(ps.LeftMargin, pg.WidthPt, 0)
                Dim r As Double = pg.WidthPt - Pt(ps.RightMargin, pg.WidthPt, 0)
                Dim t As Double = Pt(ps.TopMargin, pg.HeightPt, 0)
                Dim b As Double = pg.HeightPt - Pt(ps.BottomMargin, pg.HeightPt, 0)
                If pl.PageHeader IsNot Nothing Then
                    Dim h As Slice = FlowHeader(pl.PageHeader, pg.PageNo.ToString(), l, r - l)
                    For Each it As PageItem In h.Items
                        pg.Items.Add(it.Moved(0, t))
                    Next
                End If
                If pl.PageFooter IsNot Nothing Then
                    Dim f As Slice = FlowHeader(pl.PageFooter, pg.PageNo.ToString(), l, r - l)
                    For Each it As PageItem In f.Items
                        pg.Items.Add(it.Moved(0, b - f.Height))
                    Next
                End If
                If pl.Overlay IsNot Nothing Then
                    ' ページ枠: X, Y は用紙の左上から、幅・高さの百分率は右・下の余白までに対して
                    Dim ov As RenderObject = pl.Overlay
                    Dim ox As Double = Pt(ov.X, pg.WidthPt, l)
                    Dim oy As Double = Pt(ov.Y, pg.HeightPt, t)
                    Dim ow As Double = Pt(ov.Width, r - ox, r - ox)
                    Dim oh As Double = Pt(ov.Height, b - oy, b - oy)
                    AddBorders(pg.Items, ov.Style.Border, ox, oy, ow, oh)
                End If
                For Each it As PageItem In pg.Items
                    Dim tn As TocNumberItem = TryCast(it, TocNumberItem)
                    If tn IsNot Nothing AndAlso tn.Target IsNot Nothing AndAlso tn.Target.PageIndex >= 0 Then
                        tn.Text = m_doc.Pages(tn.Target.PageIndex).PageNo.ToString()
                        Dim tw As Double = 0
                        For Each ch As Char In tn.Text
                            tw += CharWidth(ch, tn.Font)
                        Next
                        tn.X += tn.W - tw
                        tn.W = 0
                    End If
                Next
            Next
        End Sub

        Private Shared Sub AddBorders(ByVal items As List(Of PageItem), ByVal ls As LineSet, ByVal x As Double, ByVal y As Double, ByVal w As Double, ByVal h As Double)
            If HasLine(ls.TopLine) Then items.Add(New LineItem(x, y, x + w, y, ls.TopLine))
            If HasLine(ls.BottomLine) Then items.Add(New LineItem(x, y + h, x + w, y + h, ls.BottomLine))
            If HasLine(ls.LeftLine) Then items.Add(New LineItem(x, y, x, y + h, ls.LeftLine))
            If HasLine(ls.RightLine) Then items.Add(New LineItem(x + w, y, x + w, y + h, ls.RightLine))
        End Sub

        Private Shared Function HasLine(ByVal ld As LineDef) As Boolean
            Return ld IsNot Nothing AndAlso ld.WidthPt > 0
        End Function

        '--- 帯に分ける ---

        ''' <summary>ro を幅 w (左端 x) で帯に分けて sl に加える。bInRow: 横並びの中 (w がそのまま ro の幅)。</summary>
        Private Sub Flow(ByVal ro As RenderObject, ByVal parent As Style, ByVal x As Double, ByVal w As Double, ByVal sl As List(Of Slice), Optional ByVal bInRow As Boolean = False)
            ro.Style.Parent = parent
            ro.Fragments.Clear()
            Dim lh As Double = FontHeight(ro.Style.Font)

            If ro.BreakBefore = BreakEnum.Page Then sl.Add(New Slice With {.Kind = SliceKind.PageBreak})
            Dim sp As Double = ro.Style.Spacing.Top.ToPoints(m_docUnit, w, lh, 0)
            If sp <> 0 Then sl.Add(New Slice With {.Kind = SliceKind.Spacer, .Height = sp})

            Dim ow As Double = If(bInRow, w, ro.Width.ToPoints(m_docUnit, w, lh, w))
            Dim own As New List(Of Slice)
            If TypeOf ro Is RenderTable Then
                FlowTable(DirectCast(ro, RenderTable), x, w, own)
            ElseIf TypeOf ro Is RenderImage Then
                FlowImage(DirectCast(ro, RenderImage), x, w, own, bInRow)
            ElseIf TypeOf ro Is RenderTocItem Then
                FlowTocItem(DirectCast(ro, RenderTocItem), x, w, own)
            ElseIf TypeOf ro Is RenderParagraph Then
                Dim rp As RenderParagraph = DirectCast(ro, RenderParagraph)
                FlowParagraph(rp, rp.Content, rp.Style, x, ow, own)
            ElseIf TypeOf ro Is RenderText Then
                FlowParagraph(Nothing, {New ParagraphText(DirectCast(ro, RenderText).Text)}, ro.Style, x, ow, own)
            ElseIf ro.Stacking = StackingRulesEnum.BlockLeftToRight Then
                ' 子を左から右へ並べる (行頭図)
                Dim row As New Slice
                Dim cx As Double = x
                For Each c As RenderObject In ro.Children
                    Dim csl As New List(Of Slice)
                    Dim cw As Double = c.Width.ToPoints(m_docUnit, ow, lh, ow - (cx - x))
                    Flow(c, ro.Style, cx, cw, csl, True)
                    Dim m As Slice = Merge(csl)
                    row.Append(m, 0, 0)
                    row.Height = Math.Max(row.Height, m.Height)
                    cx += cw
                Next
                own.Add(row)
            Else
                If TypeOf ro Is RenderToc Then
                    With DirectCast(ro, RenderToc)
                        m_tocIndent = .LevelSpacing.ToPoints(m_docUnit, ow, lh, 18)
                        m_bTocNumbers = .ShowPageNumbers
                        m_cFill = .FillChar
                    End With
                End If
                For Each c As RenderObject In ro.Children
                    Flow(c, ro.Style, x, ow, own)
                Next
            End If

            If Not ro.Y.IsAuto Then
                ' 位置指定 (表紙): ページの印刷範囲の上端から
                Dim m As Slice = Merge(own)
                m.AbsY = ro.Y.ToPoints(m_docUnit, m_dBottom - m_dTop, lh, 0)
                own.Clear()
                own.Add(m)
            ElseIf (ro.SplitVertBehavior And SplitBehaviorEnum.SplitIfLarge) <> 0 Then
                ' 改ページ禁止: 1 ページに収まるなら分けずに次のページへ送る
                Dim total As Double = 0
                Dim first As Slice = Nothing
                For Each s As Slice In own
                    If s.Kind = SliceKind.PageBreak Then Exit For
                    If s.Kind = SliceKind.Content AndAlso first Is Nothing Then first = s
                    total += s.Height
                Next
                If first IsNot Nothing Then first.KeepHeight = total
            End If
            sl.AddRange(own)

            sp = ro.Style.Spacing.Bottom.ToPoints(m_docUnit, w, lh, 0)
            If sp <> 0 Then sl.Add(New Slice With {.Kind = SliceKind.Spacer, .Height = sp})
            If ro.BreakAfter = BreakEnum.Page Then sl.Add(New Slice With {.Kind = SliceKind.PageBreak})
        End Sub

        Private Structure CharBox
            Public Ch As Char
            Public Font As Font
            Public Run As Integer
            Public W As Double
            Public Shift As Double
            Public Underline As Boolean
        End Structure

        ''' <summary>段落を行に分け、1 行ごとに帯にする。rp が Nothing でなければ文字の箱を断片に残す。</summary>
        Private Sub FlowParagraph(ByVal rp As RenderParagraph, ByVal content As IEnumerable(Of ParagraphObject), ByVal st As Style, ByVal x As Double, ByVal w As Double, ByVal sl As List(Of Slice))
            Dim chars As New List(Of CharBox)
            Dim anchorsAt As New Dictionary(Of Integer, List(Of ParagraphText))
            Dim run As Integer = 0
            For Each po As ParagraphObject In content
                po.Style.Parent = st
                po.PageIndex = -1
                Dim s As String = po.TextOf()
                Dim f As Font = po.Style.Font
                Dim shift As Double = 0
                Dim pos As TextPositionEnum = TextPositionEnum.Normal
                If TypeOf po Is ParagraphText Then pos = DirectCast(po, ParagraphText).Position
                If pos <> TextPositionEnum.Normal Then
                    shift = If(pos = TextPositionEnum.Superscript, -f.SizeInPoints * 0.35, f.SizeInPoints * 0.15)
                    f = SmallFont(f)
                End If
                If TypeOf po Is ParagraphText Then
                    If Not anchorsAt.ContainsKey(chars.Count) Then anchorsAt(chars.Count) = New List(Of ParagraphText)
                    anchorsAt(chars.Count).Add(DirectCast(po, ParagraphText))
                End If
                Dim ul As Boolean = po.Style.FontUnderline
                For Each ch As Char In s
                    Dim cw As Double = 0
                    If ch <> vbCr AndAlso ch <> vbLf Then cw = CharWidth(ch, f)
                    chars.Add(New CharBox With {.Ch = ch, .Font = f, .Run = run, .W = cw, .Shift = shift, .Underline = ul})
                Next
                run += 1
            Next

            ' 行に分ける: 改行文字で、また (WordWrap なら) 幅を超えたところで
            Dim padL As Double = st.Padding.Left.ToPoints(m_docUnit, w, 12, 0)
            Dim padR As Double = st.Padding.Right.ToPoints(m_docUnit, w, 12, 0)
            Dim avail As Double = w - padL - padR
            Dim wrap As Boolean = st.WordWrap
            Dim lines As New List(Of Integer())   ' {開始, 終了 (含まない)}
            Dim start As Integer = 0
            Dim cur As Double = 0
            Dim i As Integer = 0
            While i < chars.Count
                Dim c As CharBox = chars(i)
                If c.Ch = vbLf Then
                    lines.Add({start, i + 1})
                    start = i + 1
                    cur = 0
                ElseIf wrap AndAlso i > start AndAlso cur + c.W > avail AndAlso "　 、。，．）」』".IndexOf(c.Ch) < 0 Then
                    Dim brk As Integer = i
                    ' 英数字の語の途中なら直前の空白で切る
                    If AscW(c.Ch) < &H3000 AndAlso c.Ch <> " "c Then
                        For j As Integer = i - 1 To start + 1 Step -1
                            If chars(j).Ch = " "c Then
                                brk = j + 1
                                Exit For
                            End If
                            If AscW(chars(j).Ch) >= &H3000 Then Exit For
                        Next
                    End If
                    lines.Add({start, brk})
                    start = brk
                    cur = 0
                    i = brk
                    Continue While
                Else
                    cur += c.W
                End If
                i += 1
            End While
            If start < chars.Count OrElse lines.Count = 0 Then lines.Add({start, chars.Count})

            Dim baseFont As Font = st.Font
            Dim ls As Double = st.LineSpacing / 100.0#
            For Each ln As Integer() In lines
                Dim s As New Slice
                Dim maxH As Double = 0, maxA As Double = 0, lw As Double = 0
                For k As Integer = ln(0) To ln(1) - 1
                    maxH = Math.Max(maxH, FontHeight(chars(k).Font))
                    maxA = Math.Max(maxA, Ascent(chars(k).Font))
                    lw += chars(k).W
                Next
                If maxH = 0 Then
                    maxH = FontHeight(baseFont)
                    maxA = Ascent(baseFont)
                End If
                s.Height = maxH * ls
                Dim cx As Double = x + padL
                Select Case st.TextAlignHorz
                    Case AlignHorzEnum.Center : cx += (avail - lw) / 2
                    Case AlignHorzEnum.Right : cx += avail - lw
                End Select
                Dim li As New LineInfo With {.Para = rp, .FirstChar = ln(0)}
                Dim k2 As Integer = ln(0)
                While k2 < ln(1)
                    ' 同じ書式の文字の並び。1 文字ずつ測った位置に描く (描くときの字幅が測った幅と違っても重ならない)
                    Dim k3 As Integer = k2
                    Dim cb As CharBox = chars(k2)
                    Dim runX As Double = cx
                    Dim ty As Double = maxA - Ascent(cb.Font) + cb.Shift
                    While k3 < ln(1) AndAlso chars(k3).Run = chars(k2).Run
                        If anchorsAt.ContainsKey(k3) Then s.Anchors.AddRange(anchorsAt(k3))
                        Dim c As CharBox = chars(k3)
                        li.Rects.Add(New RectangleD(cx, 0, c.W, s.Height))
                        If c.Ch <> vbCr AndAlso c.Ch <> vbLf Then s.Items.Add(New TextItem(c.Ch, c.Font, cx, ty))
                        cx += c.W
                        k3 += 1
                    End While
                    If cx > runX Then
                        If cb.Underline Then
                            Dim uy As Double = maxA + cb.Shift + cb.Font.SizeInPoints * 0.1
                            ' Underlines are likewise always black here, not in the text colour
                            ' that C1PrintDocument would use for underlined text.
                            s.Items.Add(New LineItem(runX, uy, cx, uy, New LineDef(New Unit(cb.Font.SizeInPoints * 0.06, UnitTypeEnum.Point), Color.Black)))
                        End If
                    End If
                    k2 = k3
                End While
                If rp IsNot Nothing Then s.Lines.Add(li)
                sl.Add(s)
            Next
            ' 空の ParagraphText (目印だけ) も最初の行に付ける
            For Each kv As KeyValuePair(Of Integer, List(Of ParagraphText)) In anchorsAt
                If kv.Key >= chars.Count Then sl(sl.Count - 1).Anchors.AddRange(kv.Value)
            Next
        End Sub

        ''' <summary>画像: 幅は Width (百分率は入れ物の幅に対して; 0 や自動なら画像の大きさ)、高さは縦横比から。</summary>
        Private Sub FlowImage(ByVal ri As RenderImage, ByVal x As Double, ByVal w As Double, ByVal sl As List(Of Slice), ByVal bInRow As Boolean)
            Dim img As Image = ri.Image
            If img Is Nothing OrElse img.Width = 0 Then Return
            Dim natW As Double = img.Width / CDbl(If(img.HorizontalResolution > 0, img.HorizontalResolution, 96)) * 72
            Dim natH As Double = img.Height / CDbl(If(img.VerticalResolution > 0, img.VerticalResolution, 96)) * 72
            Dim iw As Double = ri.Width.ToPoints(m_docUnit, w, 12, natW)
            If iw <= 0 Then iw = natW
            If bInRow Then iw = w
            iw = Math.Min(iw, w)
            Dim ih As Double = iw * natH / natW
            Dim maxH As Double = m_dBottom - m_dTop
            If ih > maxH Then
                iw = iw * maxH / ih
                ih = maxH
            End If
            Dim ix As Double = x
            If Not bInRow Then
                Select Case ri.Style.FlowAlign
                    Case FlowAlignEnum.Center : ix += (w - iw) / 2
                    Case FlowAlignEnum.Far : ix += w - iw
                End Select
            End If
            Dim s As New Slice With {.Height = ih}
            s.Items.Add(New ImageItem With {.Image = img, .X = ix, .Y = 0, .W = iw, .H = ih})
            sl.Add(s)
        End Sub

        ''' <summary>目次の 1 項目: 字下げした見出し、埋め文字、右寄せのページ番号。</summary>
        Private Sub FlowTocItem(ByVal ti As RenderTocItem, ByVal x As Double, ByVal w As Double, ByVal sl As List(Of Slice))
            Dim f As Font = ti.Style.Font
            Dim indent As Double = m_tocIndent * Math.Max(0, ti.Level - 1)
            Dim h As Double = FontHeight(f) * ti.Style.LineSpacing / 100.0#
            Dim s As New Slice With {.Height = h}
            Dim a As Double = 0
            s.Items.Add(New TextItem(ti.Caption, f, x + indent, a))
            If m_bTocNumbers Then
                Dim capW As Double = 0
                For Each ch As Char In ti.Caption
                    capW += CharWidth(ch, f)
                Next
                Dim numW As Double = CharWidth("0"c, f) * 4
                Dim fillW As Double = CharWidth(m_cFill, f)
                Dim fx As Double = x + indent + capW + fillW / 2
                Dim sb As New Text.StringBuilder
                If fillW > 0 Then
                    While fx + fillW * (sb.Length + 1) < x + w - numW
                        sb.Append(m_cFill)
                    End While
                End If
                If sb.Length > 0 Then s.Items.Add(New TextItem(sb.ToString(), f, fx, a))
                s.Items.Add(New TocNumberItem(ti.Target, f, x + w - numW, a, numW))
            End If
            sl.Add(s)
        End Sub

        ' 割り付け中の目次 (RenderToc) の設定
        Private m_tocIndent As Double = 18
        Private m_bTocNumbers As Boolean = True
        Private m_cFill As Char = "."c

        ''' <summary>表: 1 行 (行をまたぐセルがあればそのまとまり) ごとに帯にする。</summary>
        Private Sub FlowTable(ByVal rt As RenderTable, ByVal x As Double, ByVal w As Double, ByVal sl As List(Of Slice))
            Dim nRows As Integer = rt.Rows.Count
            Dim nCols As Integer = rt.Cols.Count
            If nRows = 0 OrElse nCols = 0 Then Return
            Dim lh As Double = FontHeight(rt.Style.Font)
            Dim x0 As Double = x + rt.Style.Padding.Left.ToPoints(m_docUnit, w, lh, 0)
            Dim tw As Double = rt.Width.ToPoints(m_docUnit, w, lh, w - (x0 - x))

            ' 列の幅: 指定が無い列は残りを等分
            Dim cw(nCols - 1) As Double
            Dim fixedW As Double = 0
            Dim nAuto As Integer = 0
            For c As Integer = 0 To nCols - 1
                If rt.Cols(c).Width.IsAuto Then
                    nAuto += 1
                Else
                    cw(c) = rt.Cols(c).Width.ToPoints(m_docUnit, tw, lh, 0)
                    fixedW += cw(c)
                End If
            Next
            For c As Integer = 0 To nCols - 1
                If rt.Cols(c).Width.IsAuto Then cw(c) = Math.Max(0, tw - fixedW) / nAuto
            Next
            Dim cx(nCols) As Double
            cx(0) = x0
            For c As Integer = 0 To nCols - 1
                cx(c + 1) = cx(c) + cw(c)
            Next

            ' 結合で隠れるセルと、各セルの中身
            Dim owner(nRows - 1, nCols - 1) As Boolean
            Dim hidden(nRows - 1, nCols - 1) As Boolean
            Dim contents(nRows - 1, nCols - 1) As Slice
            Dim rowH(nRows - 1) As Double
            For r As Integer = 0 To nRows - 1
                rowH(r) = rt.Rows(r).Height.ToPoints(m_docUnit, 0, lh, 0)
            Next
            For r As Integer = 0 To nRows - 1
                For c As Integer = 0 To nCols - 1
                    If hidden(r, c) Then Continue For
                    Dim cell As TableCell = rt.Cells.Find(r, c)
                    If cell Is Nothing Then Continue For
                    cell.Style.Parent = rt.Style
                    Dim sr As Integer = Math.Max(1, Math.Min(cell.SpanRows, nRows - r))
                    Dim sc As Integer = Math.Max(1, Math.Min(cell.SpanCols, nCols - c))
                    For rr As Integer = r To r + sr - 1
                        For cc As Integer = c To c + sc - 1
                            If rr <> r OrElse cc <> c Then hidden(rr, cc) = True
                        Next
                    Next
                    owner(r, c) = True
                    Dim content As New Slice
                    If cell.RenderObject IsNot Nothing Then
                        Dim csl As New List(Of Slice)
                        Flow(cell.RenderObject, cell.Style, cx(c) + CELL_PAD, cx(c + sc) - cx(c) - 2 * CELL_PAD, csl)
                        content = Merge(csl)
                    End If
                    contents(r, c) = content
                    If sr = 1 AndAlso rt.Rows(r).Height.IsAuto Then rowH(r) = Math.Max(rowH(r), content.Height + 2 * CELL_PAD)
                Next
            Next
            For r As Integer = 0 To nRows - 1
                If rowH(r) = 0 Then rowH(r) = lh + 2 * CELL_PAD
            Next
            ' 行をまたぐセルが収まるよう最後の行を広げる
            For r As Integer = 0 To nRows - 1
                For c As Integer = 0 To nCols - 1
                    If Not owner(r, c) Then Continue For
                    Dim sr As Integer = Math.Max(1, Math.Min(rt.Cells.Find(r, c).SpanRows, nRows - r))
                    If sr = 1 Then Continue For
                    Dim sum As Double = 0
                    For rr As Integer = r To r + sr - 1
                        sum += rowH(rr)
                    Next
                    Dim need As Double = contents(r, c).Height + 2 * CELL_PAD
                    If need > sum Then rowH(r + sr - 1) += need - sum
                Next
            Next

            ' 繰り返す見出し行
            Dim hdrStart As Integer = -1, hdrEnd As Integer = -1
            For Each g As TableVectorGroup In rt.RowGroups.Groups
                If g.Header = TableHeaderEnum.All AndAlso g.Count > 0 Then
                    hdrStart = g.Start
                    hdrEnd = Math.Min(nRows - 1, g.Start + g.Count - 1)
                End If
            Next
            Dim headers As New List(Of Slice)

            Dim r0 As Integer = 0
            While r0 < nRows
                ' 行をまたぐセルでつながる行をひとまとめに
                Dim r1 As Integer = r0
                Dim rr As Integer = r0
                While rr <= r1
                    For c As Integer = 0 To nCols - 1
                        If owner(rr, c) Then r1 = Math.Max(r1, rr + Math.Max(1, Math.Min(rt.Cells.Find(rr, c).SpanRows, nRows - rr)) - 1)
                    Next
                    rr += 1
                End While
                Dim s As New Slice
                Dim top(r1 - r0 + 1) As Double
                For r As Integer = r0 To r1
                    top(r - r0 + 1) = top(r - r0) + rowH(r)
                Next
                s.Height = top(r1 - r0 + 1)
                For r As Integer = r0 To r1
                    For c As Integer = 0 To nCols - 1
                        If Not owner(r, c) Then Continue For
                        Dim cell As TableCell = rt.Cells.Find(r, c)
                        Dim sr As Integer = Math.Max(1, Math.Min(cell.SpanRows, nRows - r))
                        Dim sc As Integer = Math.Max(1, Math.Min(cell.SpanCols, nCols - c))
                        Dim yT As Double = top(r - r0)
                        Dim yB As Double = top(r - r0 + sr)
                        Dim content As Slice = contents(r, c)
                        Dim dy As Double = yT + CELL_PAD
                        Dim va As AlignVertEnum = cell.Style.TextAlignVert
                        If cell.RenderObject IsNot Nothing Then va = cell.RenderObject.Style.TextAlignVert
                        Select Case va
                            Case AlignVertEnum.Center : dy = yT + (yB - yT - content.Height) / 2
                            Case AlignVertEnum.Bottom : dy = yB - CELL_PAD - content.Height
                        End Select
                        s.Append(content, 0, dy)
                        Dim gl As LineSet = cell.Style.Grid
                        Dim xl As Double = cx(c), xr As Double = cx(c + sc)
                        If HasLine(gl.TopLine) Then s.Items.Add(New LineItem(xl, yT, xr, yT, gl.TopLine))
                        If HasLine(gl.BottomLine) Then s.Items.Add(New LineItem(xl, yB, xr, yB, gl.BottomLine))
                        If HasLine(gl.LeftLine) Then s.Items.Add(New LineItem(xl, yT, xl, yB, gl.LeftLine))
                        If HasLine(gl.RightLine) Then s.Items.Add(New LineItem(xr, yT, xr, yB, gl.RightLine))
                    Next
                Next
                If r0 >= hdrStart AndAlso r1 <= hdrEnd Then
                    headers.Add(s)
                ElseIf r0 > hdrEnd AndAlso headers.Count > 0 Then
                    s.HeaderRows = headers
                End If
                sl.Add(s)
                r0 = r1 + 1
            End While
        End Sub

    End Class

End Namespace
