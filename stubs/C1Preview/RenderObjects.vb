' ComponentOne のプレビュー部品 C1.C1Preview の代替 (stand-in): 文書の木 (描画オブジェクト)。
' 本物は手に入らないため、呼び出し側 (pModuleX, Module1, Preview) が組み立てる形だけを持つ。
' 配置は C1PrintDocument.Generate (Layout.vb) が行う。
Imports System.Collections.ObjectModel

Namespace C1.C1Preview

    Public Class RenderObject
        Private m_style As New Style
        Private m_children As New RenderObjectCollection
        Private m_fragments As New List(Of RenderFragment)

        Public Property Name As String = ""
        Public Property Width As Unit
        Public Property Height As Unit
        Public Property X As Unit
        Public Property Y As Unit
        Public Property BreakBefore As BreakEnum = BreakEnum.None
        Public Property BreakAfter As BreakEnum = BreakEnum.None
        Public Property SplitVertBehavior As SplitBehaviorEnum = SplitBehaviorEnum.SplitIfNeeded
        Public Property Stacking As StackingRulesEnum = StackingRulesEnum.BlockTopToBottom
        Public Property LayoutChangeBefore As LayoutChangeBase
        Public Property LayoutChangeAfter As LayoutChangeBase
        Public Property PageNumberingChange As PageNumberingChange

        Public ReadOnly Property Style() As Style
            Get
                Return m_style
            End Get
        End Property

        Public ReadOnly Property Children() As RenderObjectCollection
            Get
                Return m_children
            End Get
        End Property

        ''' <summary>Generate 後、この オブジェクトが載ったページごとの断片。</summary>
        Public ReadOnly Property Fragments() As List(Of RenderFragment)
            Get
                Return m_fragments
            End Get
        End Property
    End Class

    Public Class RenderObjectCollection
        Inherits Collection(Of RenderObject)

        ''' <summary>Name で探す。無ければ Nothing。</summary>
        Default Public Overloads ReadOnly Property Item(ByVal name As String) As RenderObject
            Get
                For Each ro As RenderObject In Me
                    If ro.Name = name Then Return ro
                Next
                Return Nothing
            End Get
        End Property
    End Class

    Public Class RenderArea
        Inherits RenderObject
    End Class

    ''' <summary>1 行の文字列 (ページヘッダー・フッター、見出し)。</summary>
    Public Class RenderText
        Inherits RenderObject

        Public Property Text As String

        Public Sub New(ByVal text As String)
            Me.Text = text
        End Sub
    End Class

    Public Class RenderParagraph
        Inherits RenderObject

        Private m_content As New ParagraphObjectCollection

        Public ReadOnly Property Content() As ParagraphObjectCollection
            Get
                Return m_content
            End Get
        End Property

        ''' <summary>Content のすべての文字数。</summary>
        Public ReadOnly Property TextLength() As Integer
            Get
                Dim n As Integer = 0
                For Each po As ParagraphObject In m_content
                    n += po.TextOf().Length
                Next
                Return n
            End Get
        End Property
    End Class

    Public Class RenderImage
        Inherits RenderObject

        Public Property Image As Image

        Public Sub New()
        End Sub

        Public Sub New(ByVal image As Image)
            Me.Image = image
        End Sub
    End Class

    Public Class ParagraphObject
        Private m_style As New Style
        ''' <summary>Generate 後、この文字列が始まるページ (0 から、-1 は未配置)。</summary>
        Friend PageIndex As Integer = -1

        Public ReadOnly Property Style() As Style
            Get
                Return m_style
            End Get
        End Property

        Friend Overridable Function TextOf() As String
            Return ""
        End Function
    End Class

    Public Class ParagraphText
        Inherits ParagraphObject

        Public Property Text As String = ""
        Friend Position As TextPositionEnum = TextPositionEnum.Normal

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String)
            Me.Text = text
        End Sub

        Public Sub New(ByVal text As String, ByVal textPosition As TextPositionEnum)
            Me.Text = text
            Position = textPosition
        End Sub

        Friend Overrides Function TextOf() As String
            If Text Is Nothing Then Return ""
            Return Text
        End Function
    End Class

    Public Class ParagraphObjectCollection
        Inherits Collection(Of ParagraphObject)
    End Class

    ''' <summary>Generate が作る、1 ページ分の断片。Bounds はページ上の位置 (文書の ResolvedUnit)。</summary>
    Public Class RenderFragment
        Friend m_bounds As RectangleD
        Friend PageIndex As Integer

        Public ReadOnly Property Bounds() As RectangleD
            Get
                Return m_bounds
            End Get
        End Property
    End Class

    Public Class RenderParagraphFragment
        Inherits RenderFragment

        ''' <summary>段落の何文字目から始まるか。</summary>
        Friend FirstChar As Integer
        Friend CharRects As New List(Of RectangleD)

        ''' <summary>段落の index 文字目 (0 から) の文字の箱。この断片に無い文字は空の矩形。</summary>
        Public Function GetCharRect(ByVal index As Integer) As RectangleD
            Dim i As Integer = index - FirstChar
            If i < 0 OrElse i >= CharRects.Count Then Return New RectangleD()
            Return CharRects(i)
        End Function
    End Class

    '--- 表 -------------------------------------------------------------------

    Public Class TableCell
        Private m_style As New Style

        Public Property SpanCols As Integer = 1
        Public Property SpanRows As Integer = 1
        Public Property RenderObject As RenderObject

        Public ReadOnly Property Style() As Style
            Get
                Return m_style
            End Get
        End Property
    End Class

    Public Class TableCellCollection
        Private m_owner As RenderTable
        Private m_cells As New Dictionary(Of Long, TableCell)

        Friend Sub New(ByVal owner As RenderTable)
            m_owner = owner
        End Sub

        ''' <summary>無いセルは作る。行数・列数も広がる。</summary>
        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal col As Integer) As TableCell
            Get
                Dim key As Long = CLng(row) * 100000L + col
                Dim c As TableCell = Nothing
                If Not m_cells.TryGetValue(key, c) Then
                    c = New TableCell
                    m_cells(key) = c
                    If m_owner.Rows.Count <= row Then m_owner.Rows.Count = row + 1
                    If m_owner.Cols.Count <= col Then m_owner.Cols.Count = col + 1
                End If
                Return c
            End Get
        End Property

        Friend Function Find(ByVal row As Integer, ByVal col As Integer) As TableCell
            Dim c As TableCell = Nothing
            m_cells.TryGetValue(CLng(row) * 100000L + col, c)
            Return c
        End Function
    End Class

    Public Class TableRow
        Public Property Height As Unit
    End Class

    Public Class TableCol
        Public Property Width As Unit
    End Class

    Public Class TableRowCollection
        Private m_list As New List(Of TableRow)

        Public Property Count() As Integer
            Get
                Return m_list.Count
            End Get
            Set(ByVal value As Integer)
                While m_list.Count < value
                    m_list.Add(New TableRow)
                End While
                If m_list.Count > value Then m_list.RemoveRange(value, m_list.Count - value)
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As TableRow
            Get
                If index >= m_list.Count Then Count = index + 1
                Return m_list(index)
            End Get
        End Property
    End Class

    Public Class TableColCollection
        Private m_list As New List(Of TableCol)

        Public Property Count() As Integer
            Get
                Return m_list.Count
            End Get
            Set(ByVal value As Integer)
                While m_list.Count < value
                    m_list.Add(New TableCol)
                End While
                If m_list.Count > value Then m_list.RemoveRange(value, m_list.Count - value)
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As TableCol
            Get
                If index >= m_list.Count Then Count = index + 1
                Return m_list(index)
            End Get
        End Property
    End Class

    ''' <summary>連続する行のまとまり。Header = All の行は表がページをまたぐと次のページの頭に繰り返す。</summary>
    Public Class TableVectorGroup
        Private m_style As New Style
        Friend Start As Integer
        Friend Count As Integer

        Public Property Header As TableHeaderEnum = TableHeaderEnum.None
        Public Property Footer As TableFooterEnum = TableFooterEnum.None

        Public ReadOnly Property Style() As Style
            Get
                Return m_style
            End Get
        End Property
    End Class

    Public Class TableVectorGroupCollection
        Friend Groups As New List(Of TableVectorGroup)

        Default Public ReadOnly Property Item(ByVal start As Integer, ByVal count As Integer) As TableVectorGroup
            Get
                For Each g As TableVectorGroup In Groups
                    If g.Start = start AndAlso g.Count = count Then Return g
                Next
                Dim ng As New TableVectorGroup With {.Start = start, .Count = count}
                Groups.Add(ng)
                Return ng
            End Get
        End Property
    End Class

    Public Class RenderTable
        Inherits RenderObject

        Private m_rows As New TableRowCollection
        Private m_cols As New TableColCollection
        Private m_cells As TableCellCollection
        Private m_groups As New TableVectorGroupCollection

        Public Sub New()
            m_cells = New TableCellCollection(Me)
        End Sub

        Public ReadOnly Property Cells() As TableCellCollection
            Get
                Return m_cells
            End Get
        End Property
        Public ReadOnly Property Rows() As TableRowCollection
            Get
                Return m_rows
            End Get
        End Property
        Public ReadOnly Property Cols() As TableColCollection
            Get
                Return m_cols
            End Get
        End Property
        Public ReadOnly Property RowGroups() As TableVectorGroupCollection
            Get
                Return m_groups
            End Get
        End Property
    End Class

    '--- 目次 -----------------------------------------------------------------

    ''' <summary>目次の 1 項目: 見出しの文字列、飛び先 (本文の ParagraphText)、階層。</summary>
    Public Class RenderTocItem
        Inherits RenderParagraph

        Friend Target As ParagraphText
        Friend Level As Integer
        Friend Caption As String

        Friend Sub New(ByVal caption As String, ByVal target As ParagraphText, ByVal level As Integer)
            Me.Caption = caption
            Me.Target = target
            Me.Level = level
        End Sub
    End Class

    Public Class RenderToc
        Inherits RenderArea

        Public Property FillChar As Char = "."c
        Public Property LevelSpacing As Unit = New Unit(0.25, UnitTypeEnum.Inch)
        Public Property ShowPageNumbers As Boolean = True

        Public Function AddItem(ByVal text As String, ByVal target As ParagraphText, ByVal level As Integer) As RenderTocItem
            Dim it As New RenderTocItem(text, target, level)
            Children.Add(it)
            Return it
        End Function
    End Class

    '--- アウトライン (しおり) --------------------------------------------------

    Public Class OutlineNode
        Private m_children As New OutlineNodeCollection

        Public Property Caption As String
        Friend Target As ParagraphText

        Public ReadOnly Property Children() As OutlineNodeCollection
            Get
                Return m_children
            End Get
        End Property
    End Class

    Public Class OutlineNodeCollection
        Inherits Collection(Of OutlineNode)

        Public Overloads Function Add(ByVal caption As String, ByVal target As ParagraphText) As OutlineNode
            Dim n As New OutlineNode With {.Caption = caption, .Target = target}
            Add(n)
            Return n
        End Function
    End Class

End Namespace
