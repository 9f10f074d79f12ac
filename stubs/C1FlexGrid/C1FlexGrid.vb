' ComponentOne の表グリッド C1.Win.C1FlexGrid.C1FlexGrid の代替 (stand-in)。製品はこの機械に無いため、
' Edit の frmEdit (画像一覧 vsfGrap) と frmTable (表の五つのグリッド) が呼ぶ部品だけを、呼び出し側から
' 読み取って WinForms で書いたもの。
' - セル: SetData/GetData、SetCellStyle (frmTable.ConvAlign の配置コード)、SetCellImage、Clear。
' - 結合: MergedRanges に範囲がある行では、隣り合う同じ (空でない) 値のセルを一つのセルとして描く
'   (frmTable は結合の先頭セルの範囲を登録し、続くセルに先頭セルの値を入れる)。
' - 描画: 自前のビットマップに描き、その後セルごとに OwnerDrawCell を起こす。ハンドラは
'   e.Graphics.GetHdc を Integer にして ImportLib の GDI 関数に渡すので (64 ビット Mono では下位
'   32 ビットだけが残る)、セルごとに Graphics を作り、その間だけ AppDomain のデータ "HDC"
'   (Hashtable: Integer の hDC → Graphics) に登録する。ImportLib.Gdi がそれを引いて線を描く。
'   結合の範囲は一つのセルとして、先頭の行・列と範囲の矩形で一度だけ起こす。
' - 選択: マウス (ドラッグ・Shift)、矢印キー。編集: 文字キーかダブルクリックで TextBox、Enter で確定、Esc で取消。
Imports System.ComponentModel

Namespace C1.Win.C1FlexGrid

    ''' <summary>
    ''' Only None exists here, and the grid never lets the user resize rows or columns. C1FlexGrid's
    ''' enum also has values that allow column and row resizing.
    ''' </summary>
    Public Enum AllowResizingEnum
        None
    End Enum

    ''' <summary>セルの範囲。r1/c1 が起点 (カーソル)、r2/c2 が終点。値で比較される。</summary>
    Public Structure CellRange
        Public r1 As Integer
        Public c1 As Integer
        Public r2 As Integer
        Public c2 As Integer
        Friend m_Grid As C1FlexGrid

        Friend Sub New(ByVal grid As C1FlexGrid, ByVal nR1 As Integer, ByVal nC1 As Integer, ByVal nR2 As Integer, ByVal nC2 As Integer)
            m_Grid = grid : r1 = nR1 : c1 = nC1 : r2 = nR2 : c2 = nC2
        End Sub
        Public ReadOnly Property TopRow() As Integer
            Get
                Return Math.Min(r1, r2)
            End Get
        End Property
        Public ReadOnly Property BottomRow() As Integer
            Get
                Return Math.Max(r1, r2)
            End Get
        End Property
        Public ReadOnly Property LeftCol() As Integer
            Get
                Return Math.Min(c1, c2)
            End Get
        End Property
        Public ReadOnly Property RightCol() As Integer
            Get
                Return Math.Max(c1, c2)
            End Get
        End Property
        Public ReadOnly Property IsValid() As Boolean
            Get
                Return m_Grid IsNot Nothing AndAlso TopRow >= 0 AndAlso LeftCol >= 0 AndAlso
                    BottomRow < m_Grid.Rows.Count AndAlso RightCol < m_Grid.Cols.Count
            End Get
        End Property
    End Structure

    ''' <summary>行または列の並び。大きさ -1 は DefaultSize を使う。</summary>
    Public MustInherit Class RowColCollection
        Friend m_Grid As C1FlexGrid
        Friend m_Sizes As New List(Of Integer)
        Private m_nFixed As Integer
        Private m_nDefault As Integer

        Friend Sub New(ByVal grid As C1FlexGrid, ByVal nDefault As Integer)
            m_Grid = grid : m_nDefault = nDefault
        End Sub
        Public Property Count() As Integer
            Get
                Return m_Sizes.Count
            End Get
            Set(ByVal value As Integer)
                Do While m_Sizes.Count < value
                    m_Sizes.Add(-1)
                Loop
                If m_Sizes.Count > value Then m_Sizes.RemoveRange(value, m_Sizes.Count - value)
                m_Grid.OnLayoutChanged()
            End Set
        End Property
        Public Property Fixed() As Integer
            Get
                Return m_nFixed
            End Get
            Set(ByVal value As Integer)
                m_nFixed = value
                m_Grid.OnLayoutChanged()
            End Set
        End Property
        Public Property DefaultSize() As Integer
            Get
                Return m_nDefault
            End Get
            Set(ByVal value As Integer)
                m_nDefault = value
                m_Grid.OnLayoutChanged()
            End Set
        End Property
        Friend Function SizeOf(ByVal i As Integer) As Integer
            Return If(m_Sizes(i) < 0, m_nDefault, m_Sizes(i))
        End Function
        Friend Sub SetSize(ByVal i As Integer, ByVal value As Integer)
            m_Sizes(i) = value
            m_Grid.OnLayoutChanged()
        End Sub
        ''' <summary>i 番目の始まりの位置 (0 番目の始まりが 0)。</summary>
        Friend Function Pos(ByVal i As Integer) As Integer
            Dim n As Integer, nPos As Integer = 0
            For n = 0 To Math.Min(i, m_Sizes.Count) - 1
                nPos += SizeOf(n)
            Next
            Return nPos
        End Function
    End Class

    Public Class RowCollection
        Inherits RowColCollection
        Friend Sub New(ByVal grid As C1FlexGrid)
            MyBase.New(grid, 18)
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
                Return New Row(Me, index)
            End Get
        End Property
    End Class

    Public Class ColumnCollection
        Inherits RowColCollection
        Friend Sub New(ByVal grid As C1FlexGrid)
            MyBase.New(grid, 64)
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return New Column(Me, index)
            End Get
        End Property
    End Class

    Public Class Row
        Private m_Coll As RowColCollection, m_nIndex As Integer
        Friend Sub New(ByVal coll As RowColCollection, ByVal index As Integer)
            m_Coll = coll : m_nIndex = index
        End Sub
        Public Property Height() As Integer
            Get
                Return m_Coll.SizeOf(m_nIndex)
            End Get
            Set(ByVal value As Integer)
                m_Coll.SetSize(m_nIndex, value)
            End Set
        End Property
    End Class

    Public Class Column
        Private m_Coll As RowColCollection, m_nIndex As Integer
        Friend Sub New(ByVal coll As RowColCollection, ByVal index As Integer)
            m_Coll = coll : m_nIndex = index
        End Sub
        Public Property Width() As Integer
            Get
                Return m_Coll.SizeOf(m_nIndex)
            End Get
            Set(ByVal value As Integer)
                m_Coll.SetSize(m_nIndex, value)
            End Set
        End Property
    End Class

    Public Class RowColEventArgs
        Inherits EventArgs
        Private m_nRow As Integer, m_nCol As Integer
        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            m_nRow = row : m_nCol = col
        End Sub
        Public ReadOnly Property Row() As Integer
            Get
                Return m_nRow
            End Get
        End Property
        Public ReadOnly Property Col() As Integer
            Get
                Return m_nCol
            End Get
        End Property
    End Class

    ''' <summary>
    ''' This class has no members. In C1FlexGrid, RangeEventArgs carries the old and new selection
    ''' ranges, so AfterSelChange handlers here cannot tell what changed.
    ''' </summary>
    Public Class RangeEventArgs
        Inherits EventArgs
    End Class

    Public Class OwnerDrawCellEventArgs
        Inherits EventArgs
        Private m_Graphics As Graphics, m_nRow As Integer, m_nCol As Integer, m_Bounds As Rectangle
        Public Sub New(ByVal g As Graphics, ByVal row As Integer, ByVal col As Integer, ByVal bounds As Rectangle)
            m_Graphics = g : m_nRow = row : m_nCol = col : m_Bounds = bounds
        End Sub
        Public ReadOnly Property Graphics() As Graphics
            Get
                Return m_Graphics
            End Get
        End Property
        Public ReadOnly Property Row() As Integer
            Get
                Return m_nRow
            End Get
        End Property
        Public ReadOnly Property Col() As Integer
            Get
                Return m_nCol
            End Get
        End Property
        ''' <summary>セルの矩形 (Right・Bottom は隣のセルの Left・Top と同じ)。</summary>
        Public ReadOnly Property Bounds() As Rectangle
            Get
                Return m_Bounds
            End Get
        End Property
    End Class

    Public Class C1FlexGrid
        Inherits ScrollableControl
        Implements ISupportInitialize

        Private Class CellData
            Public Data As Object
            Public Style As Short = -1
            Public Image As Image
        End Class

        Private m_Cells As New Dictionary(Of Point, CellData)   ' キーは (列, 行)
        Private m_Rows As RowCollection
        Private m_Cols As ColumnCollection
        Private m_Merged As New List(Of CellRange)
        Private m_nRow As Integer = -1, m_nCol As Integer = -1, m_nRowSel As Integer = -1, m_nColSel As Integer = -1
        Private m_bRedraw As Boolean = True
        Private m_bDrag As Boolean
        Private m_Editor As TextBox
        Private m_bEditing As Boolean

        Public Event AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event CellChanged(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event SelChange(ByVal sender As Object, ByVal e As EventArgs)
        Public Event AfterSelChange(ByVal sender As Object, ByVal e As RangeEventArgs)
        Public Event OwnerDrawCell(ByVal sender As Object, ByVal e As OwnerDrawCellEventArgs)

        Public Sub New()
            m_Rows = New RowCollection(Me)
            m_Cols = New ColumnCollection(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.Selectable Or ControlStyles.ResizeRedraw, True)
            BackColor = SystemColors.Window
            AutoScroll = True
        End Sub

        ''' <summary>
        ''' Both initialization methods have empty bodies, so rows, columns and layout take effect
        ''' as each property is set.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        '---------------- 並び・属性 ----------------
        Public ReadOnly Property Rows() As RowCollection
            Get
                Return m_Rows
            End Get
        End Property
        Public ReadOnly Property Cols() As ColumnCollection
            Get
                Return m_Cols
            End Get
        End Property
        Public ReadOnly Property MergedRanges() As List(Of CellRange)
            Get
                Return m_Merged
            End Get
        End Property
        Public Property AllowResizing As AllowResizingEnum
        Public Property AutoResize As Boolean
        ''' <summary>持っておくだけ (列は Cols で決まる)。</summary>
        Public Property ColumnInfo As String
        Public Property Redraw() As Boolean
            Get
                Return m_bRedraw
            End Get
            Set(ByVal value As Boolean)
                m_bRedraw = value
                If value Then Invalidate()
            End Set
        End Property

        '---------------- カーソルと選択 ----------------
        Public Property Row() As Integer
            Get
                Return m_nRow
            End Get
            Set(ByVal value As Integer)
                SetSel(value, m_nCol, value, m_nCol, False)
            End Set
        End Property
        Public Property Col() As Integer
            Get
                Return m_nCol
            End Get
            Set(ByVal value As Integer)
                SetSel(m_nRow, value, m_nRow, value, False)
            End Set
        End Property
        Public Property RowSel() As Integer
            Get
                Return m_nRowSel
            End Get
            Set(ByVal value As Integer)
                SetSel(m_nRow, m_nCol, value, m_nColSel, False)
            End Set
        End Property
        Public Property ColSel() As Integer
            Get
                Return m_nColSel
            End Get
            Set(ByVal value As Integer)
                SetSel(m_nRow, m_nCol, m_nRowSel, value, False)
            End Set
        End Property
        Public ReadOnly Property Selection() As CellRange
            Get
                Return New CellRange(Me, m_nRow, m_nCol, m_nRowSel, m_nColSel)
            End Get
        End Property

        ''' <summary>選択を変える。bEvents のとき (画面の操作) は SelChange と AfterSelChange を起こす。</summary>
        Private Sub SetSel(ByVal r As Integer, ByVal c As Integer, ByVal rs As Integer, ByVal cs As Integer, ByVal bEvents As Boolean)
            If r = m_nRow And c = m_nCol And rs = m_nRowSel And cs = m_nColSel Then Exit Sub
            m_nRow = r : m_nCol = c : m_nRowSel = rs : m_nColSel = cs
            Invalidate()
            If bEvents Then
                RaiseEvent SelChange(Me, EventArgs.Empty)
                RaiseEvent AfterSelChange(Me, New RangeEventArgs())
            End If
        End Sub

        ''' <summary>行数・列数・大きさが変わった: 選択を収め、スクロール範囲を直して描き直す。</summary>
        Friend Sub OnLayoutChanged()
            Dim r As Integer = FitIndex(m_nRow, m_Rows), c As Integer = FitIndex(m_nCol, m_Cols)
            If r <> m_nRow Or c <> m_nCol Or FitIndex(m_nRowSel, m_Rows) <> m_nRowSel Or FitIndex(m_nColSel, m_Cols) <> m_nColSel Then
                EndEdit(False)
                SetSel(r, c, r, c, False)
            End If
            AutoScrollMinSize = New Size(m_Cols.Pos(m_Cols.Count) + 1, m_Rows.Pos(m_Rows.Count) + 1)
            Invalidate()
        End Sub
        Private Function FitIndex(ByVal i As Integer, ByVal coll As RowColCollection) As Integer
            If coll.Count <= coll.Fixed Then Return -1
            Return Math.Min(Math.Max(i, coll.Fixed), coll.Count - 1)
        End Function

        '---------------- セル ----------------
        Private Function Cell(ByVal row As Integer, ByVal col As Integer, ByVal bCreate As Boolean) As CellData
            Dim cd As CellData = Nothing
            If Not m_Cells.TryGetValue(New Point(col, row), cd) And bCreate Then
                cd = New CellData()
                m_Cells(New Point(col, row)) = cd
            End If
            Return cd
        End Function
        Public Function GetData(ByVal row As Integer, ByVal col As Integer) As Object
            Dim cd As CellData = Cell(row, col, False)
            Return If(cd Is Nothing, Nothing, cd.Data)
        End Function
        Public Sub SetData(ByVal row As Integer, ByVal col As Integer, ByVal value As Object)
            Cell(row, col, True).Data = value
            Invalidate()
        End Sub
        ''' <summary>nStyle は frmTable.ConvAlign の配置コード (0-2 左、3-5 中央、6-8 右、それぞれ上・中・下。11 は中央下)。</summary>
        Public Sub SetCellStyle(ByVal row As Integer, ByVal col As Integer, ByVal nStyle As Short)
            Cell(row, col, True).Style = nStyle
            Invalidate()
        End Sub
        Public Sub SetCellImage(ByVal row As Integer, ByVal col As Integer, ByVal img As Image)
            Cell(row, col, True).Image = img
            Invalidate()
        End Sub
        Public Function GetCellRange(ByVal row As Integer, ByVal col As Integer) As CellRange
            Return New CellRange(Me, row, col, row, col)
        End Function
        ''' <summary>値・配置・画像・結合を消す (行数・列数はそのまま)。</summary>
        Public Sub Clear()
            EndEdit(False)
            m_Cells.Clear()
            m_Merged.Clear()
            Invalidate()
        End Sub

        ''' <summary>セルが描かれる範囲: MergedRanges に範囲がある行では、同じ (空でない) 値が続く隣のセルまで。</summary>
        Private Function DrawnRange(ByVal r As Integer, ByVal c As Integer) As CellRange
            Dim c1 As Integer = c, c2 As Integer = c
            Dim s As String = Convert.ToString(GetData(r, c))
            ' A registered range only marks its rows here. Equal neighbouring values are then
            ' joined even beyond the range's columns, and a range whose cells differ is not
            ' joined. C1FlexGrid with custom merging joins exactly the registered cells.
            If s <> "" AndAlso m_Merged.Exists(Function(m) m.TopRow <= r And r <= m.BottomRow) Then
                Do While c1 - 1 >= m_Cols.Fixed AndAlso Convert.ToString(GetData(r, c1 - 1)) = s
                    c1 -= 1
                Loop
                Do While c2 + 1 < m_Cols.Count AndAlso Convert.ToString(GetData(r, c2 + 1)) = s
                    c2 += 1
                Loop
            End If
            Return New CellRange(Me, r, c1, r, c2)
        End Function
        ''' <summary>範囲の矩形 (画面の座標)。</summary>
        Private Function RangeRect(ByVal rng As CellRange) As Rectangle
            Dim x As Integer = m_Cols.Pos(rng.LeftCol), y As Integer = m_Rows.Pos(rng.TopRow)
            Return New Rectangle(x + AutoScrollPosition.X, y + AutoScrollPosition.Y,
                                 m_Cols.Pos(rng.RightCol + 1) - x, m_Rows.Pos(rng.BottomRow + 1) - y)
        End Function
        Private Function HitTest(ByVal pt As Point, ByRef r As Integer, ByRef c As Integer) As Boolean
            r = Locate(m_Rows, pt.Y - AutoScrollPosition.Y)
            c = Locate(m_Cols, pt.X - AutoScrollPosition.X)
            Return r >= m_Rows.Fixed And c >= m_Cols.Fixed
        End Function
        Private Function Locate(ByVal coll As RowColCollection, ByVal nPos As Integer) As Integer
            Dim i As Integer, nEnd As Integer = 0
            For i = 0 To coll.Count - 1
                nEnd += coll.SizeOf(i)
                If nPos < nEnd Then Return If(nPos >= 0, i, -1)
            Next
            Return -1
        End Function

        '---------------- 描画 ----------------
        Protected Overrides Sub OnScroll(ByVal se As ScrollEventArgs)
            MyBase.OnScroll(se)
            EndEdit(True)
            Invalidate()
        End Sub

        ''' <summary>描くセルの並び (結合の範囲は一つ)、行ごとに左から。</summary>
        Private Function DrawnRanges() As List(Of CellRange)
            Dim lst As New List(Of CellRange), r As Integer, c As Integer
            For r = 0 To m_Rows.Count - 1
                c = 0
                Do While c < m_Cols.Count
                    lst.Add(DrawnRange(r, c))
                    c = lst(lst.Count - 1).RightCol + 1
                Loop
            Next
            Return lst
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If Not m_bRedraw Then Exit Sub
            Dim rc As Rectangle, bSel As Boolean, cd As CellData
            Dim sel As CellRange = Selection
            Dim ranges As List(Of CellRange) = DrawnRanges()
            Dim bmp As New Bitmap(Math.Max(1, ClientSize.Width), Math.Max(1, ClientSize.Height))
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(BackColor)
                For Each rng As CellRange In ranges
                    rc = RangeRect(rng)
                    cd = Cell(rng.r1, rng.LeftCol, False)
                    bSel = sel.IsValid AndAlso rng.r1 >= sel.TopRow And rng.r1 <= sel.BottomRow And rng.RightCol >= sel.LeftCol And rng.LeftCol <= sel.RightCol
                    If rng.r1 < m_Rows.Fixed Or rng.LeftCol < m_Cols.Fixed Then
                        g.FillRectangle(SystemBrushes.Control, rc)
                    ElseIf bSel And Not (sel.TopRow = sel.BottomRow And sel.LeftCol = sel.RightCol) Then
                        g.FillRectangle(Brushes.LightSteelBlue, rc)
                    End If
                    If cd IsNot Nothing Then DrawContent(g, cd, rc)
                Next
                ' 格子は埋めた後に描く (各セルの Right・Bottom に。罫線はこの上に重なる)
                For Each rng As CellRange In ranges
                    rc = RangeRect(rng)
                    g.DrawLine(Pens.LightGray, rc.Right, rc.Top, rc.Right, rc.Bottom)
                    g.DrawLine(Pens.LightGray, rc.Left, rc.Bottom, rc.Right, rc.Bottom)
                Next
                If sel.IsValid Then
                    rc = RangeRect(DrawnRange(m_nRow, m_nCol))
                    g.DrawRectangle(If(Focused Or m_bEditing, Pens.RoyalBlue, Pens.Gray), rc.X + 1, rc.Y + 1, rc.Width - 2, rc.Height - 2)
                End If
            End Using
            ' 結合の範囲は一つのセルとして (先頭の行・列と範囲の矩形で) 一度だけ
            For Each rng As CellRange In ranges
                rc = RangeRect(rng)
                ' The event is raised for every visible cell after its content and grid lines are
                ' already on the bitmap, so a handler can only draw on top. C1FlexGrid raises
                ' OwnerDrawCell only when DrawMode is OwnerDraw, and before the cell is drawn.
                If rc.IntersectsWith(e.ClipRectangle) Then RaiseOwnerDrawCell(bmp, rng.r1, rng.LeftCol, rc)
            Next
            e.Graphics.DrawImageUnscaled(bmp, 0, 0)
            bmp.Dispose()
        End Sub

        Private Sub DrawContent(ByVal g As Graphics, ByVal cd As CellData, ByVal rc As Rectangle)
            Dim nStyle As Integer = If(cd.Style = 11, 5, cd.Style)
            g.SetClip(rc)
            If cd.Image IsNot Nothing Then
                g.DrawImage(cd.Image, rc.X + (rc.Width - cd.Image.Width) \ 2, rc.Y + (rc.Height - cd.Image.Height) \ 2, cd.Image.Width, cd.Image.Height)
            End If
            If cd.Data IsNot Nothing Then
                Using sf As New StringFormat(StringFormatFlags.NoWrap)
                    If nStyle < 0 Or nStyle > 8 Then nStyle = 1                ' 既定は左・中
                    sf.Alignment = CType(nStyle \ 3, StringAlignment)           ' 左 Near・中央 Center・右 Far
                    sf.LineAlignment = CType(nStyle Mod 3, StringAlignment)     ' 上 Near・中 Center・下 Far
                    g.DrawString(cd.Data.ToString(), Font, SystemBrushes.WindowText, New RectangleF(rc.X + 2, rc.Y + 1, rc.Width - 4, rc.Height - 2), sf)
                End Using
            End If
            g.ResetClip()
        End Sub

        ''' <summary>
        ''' このセルだけの Graphics を作って OwnerDrawCell に渡す。ハンドラが GetHdc して Integer にする値を
        ''' 先に求め (GetHdc は同じ Graphics に同じ値を返す)、その間だけ AppDomain のデータ "HDC" の表に登録する。
        ''' GetHdc したままの Graphics は描けず捨てられないので、後で ReleaseHdc する (済んでいれば例外を無視)。
        ''' </summary>
        Private Sub RaiseOwnerDrawCell(ByVal bmp As Bitmap, ByVal r As Integer, ByVal c As Integer, ByVal rc As Rectangle)
            Dim tbl As Hashtable = TryCast(AppDomain.CurrentDomain.GetData("HDC"), Hashtable)
            If tbl Is Nothing Then
                tbl = New Hashtable()
                AppDomain.CurrentDomain.SetData("HDC", tbl)
            End If
            Using g As Graphics = Graphics.FromImage(bmp)
                Dim h As IntPtr = g.GetHdc()
                Dim hDC As Integer = h                  ' ハンドラと同じ Integer への変換
                g.ReleaseHdc(h)
                tbl(hDC) = g
                Try
                    RaiseEvent OwnerDrawCell(Me, New OwnerDrawCellEventArgs(g, r, c, rc))
                Finally
                    tbl.Remove(hDC)
                    Try
                        g.ReleaseHdc()
                    Catch ex As Exception
                    End Try
                End Try
            End Using
        End Sub

        '---------------- マウス・キー ----------------
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Dim r As Integer, c As Integer, rng As CellRange
            EndEdit(True)
            If Not Focused Then Focus()
            If HitTest(e.Location, r, c) Then
                rng = DrawnRange(r, c)
                If (ModifierKeys And Keys.Shift) = Keys.Shift And m_nRow >= 0 Then
                    SetSel(m_nRow, m_nCol, r, If(c >= m_nCol, rng.RightCol, rng.LeftCol), True)
                Else
                    SetSel(r, rng.LeftCol, r, rng.RightCol, True)
                End If
                m_bDrag = (e.Button = MouseButtons.Left)
            End If
            MyBase.OnMouseDown(e)
        End Sub
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            Dim r As Integer, c As Integer, rng As CellRange
            If m_bDrag AndAlso e.Button = MouseButtons.Left AndAlso HitTest(e.Location, r, c) Then
                rng = DrawnRange(r, c)
                SetSel(m_nRow, m_nCol, r, If(c >= m_nCol, rng.RightCol, rng.LeftCol), True)
            End If
            MyBase.OnMouseMove(e)
        End Sub
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            m_bDrag = False
            MyBase.OnMouseUp(e)
        End Sub
        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            BeginEdit(Nothing)
        End Sub
        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub
        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function
        ''' <summary>矢印でカーソルを動かす (結合セルは一つとして飛ぶ)。Shift のときは選択の終点を動かす。</summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Dim dr As Integer = 0, dc As Integer = 0, r As Integer, c As Integer, rng As CellRange
            MyBase.OnKeyDown(e)
            Select Case e.KeyCode
                Case Keys.Left : dc = -1
                Case Keys.Right : dc = 1
                Case Keys.Up : dr = -1
                Case Keys.Down : dr = 1
                Case Keys.F2 : BeginEdit(Nothing)
            End Select
            If (dr = 0 And dc = 0) Or m_nRow < 0 Then Exit Sub
            e.Handled = True
            If e.Shift Then
                SetSel(m_nRow, m_nCol, FitIndex(m_nRowSel + dr, m_Rows), FitIndex(m_nColSel + dc, m_Cols), True)
            Else
                rng = DrawnRange(m_nRow, m_nCol)
                r = FitIndex(If(dr < 0, m_nRow - 1, If(dr > 0, m_nRow + 1, m_nRow)), m_Rows)
                c = FitIndex(If(dc < 0, rng.LeftCol - 1, If(dc > 0, rng.RightCol + 1, m_nCol)), m_Cols)
                rng = DrawnRange(r, c)
                SetSel(r, rng.LeftCol, r, rng.RightCol, True)
            End If
        End Sub
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
                BeginEdit(e.KeyChar.ToString())
            End If
        End Sub

        '---------------- 編集 ----------------
        ''' <summary>カーソルのセル (結合ならその範囲) に TextBox を出す。sText が Nothing なら今の値から。</summary>
        Private Sub BeginEdit(ByVal sText As String)
            If m_bEditing Or m_nRow < m_Rows.Fixed Or m_nCol < m_Cols.Fixed Then Exit Sub
            If m_Editor IsNot Nothing Then m_Editor.Dispose()      ' 毎回新しい TextBox (Mono では隠した後の入力が入らない)
            m_Editor = New TextBox()
            m_Editor.BorderStyle = BorderStyle.None
            m_Editor.Visible = False
            Controls.Add(m_Editor)
            AddHandler m_Editor.PreviewKeyDown, Sub(s As Object, ke As PreviewKeyDownEventArgs)
                                                    If ke.KeyCode = Keys.Enter Or ke.KeyCode = Keys.Escape Then ke.IsInputKey = True
                                                End Sub
            AddHandler m_Editor.KeyDown, Sub(s As Object, ke As KeyEventArgs)
                                             If ke.KeyCode = Keys.Enter Or ke.KeyCode = Keys.Escape Then
                                                 ke.Handled = True
                                                 ke.SuppressKeyPress = True
                                                 EndEdit(ke.KeyCode = Keys.Enter)
                                                 Focus()
                                             End If
                                         End Sub
            AddHandler m_Editor.LostFocus, Sub(s As Object, ev As EventArgs) EndEdit(True)
            Dim rc As Rectangle = RangeRect(DrawnRange(m_nRow, m_nCol))
            m_bEditing = True
            m_Editor.Font = Font
            m_Editor.Text = If(sText, Convert.ToString(GetData(m_nRow, m_nCol)))
            m_Editor.SetBounds(rc.X + 1, rc.Y + 1, Math.Max(rc.Width - 1, 8), Math.Max(rc.Height - 1, 8))
            m_Editor.Visible = True
            m_Editor.Focus()
            m_Editor.SelectionStart = m_Editor.Text.Length
        End Sub
        ''' <summary>
        ''' 編集を終える。bCommit なら値を入れ (結合の範囲なら範囲の全セルに)、AfterEdit を、値が変わったときは
        ''' CellChanged も起こす。
        ''' </summary>
        Private Sub EndEdit(ByVal bCommit As Boolean)
            If Not m_bEditing Then Exit Sub
            m_bEditing = False
            Dim r As Integer = m_nRow, c As Integer, rng As CellRange = DrawnRange(m_nRow, m_nCol)
            Dim sOld As String = Convert.ToString(GetData(m_nRow, m_nCol))
            m_Editor.Visible = False
            If Not bCommit Then Exit Sub
            For c = rng.LeftCol To rng.RightCol
                SetData(r, c, m_Editor.Text)
            Next
            RaiseEvent AfterEdit(Me, New RowColEventArgs(r, rng.LeftCol))
            ' CellChanged is raised only when an edit is committed with different text, and
            ' SetData never raises it. C1FlexGrid also raises CellChanged when code changes a
            ' cell's data.
            If sOld <> m_Editor.Text Then RaiseEvent CellChanged(Me, New RowColEventArgs(r, rng.LeftCol))
        End Sub

    End Class

End Namespace
