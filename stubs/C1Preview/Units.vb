' ComponentOne のプレビュー部品 C1.C1Preview (文書モデル・レイアウト) の代替 (stand-in)。
' 本物の描画エンジンはここでは手に入らないため、呼び出し側 (pModuleX, Module1, Preview) が使う
' メンバーだけを、呼び出し側から読み取った意味で書いたもの。単位・矩形・罫線・列挙型。
' 内部のレイアウトはすべてポイント (1/72 インチ) で行う。
Namespace C1.C1Preview

    Public Enum UnitTypeEnum
        Point
        Inch
        Mm
        Pixel
        Line
    End Enum

    Public Enum AlignHorzEnum
        Left
        Center
        Right
    End Enum

    Public Enum AlignVertEnum
        Top
        Center
        Bottom
    End Enum

    Public Enum TextPositionEnum
        Normal
        Superscript
        Subscript
    End Enum

    Public Enum BreakEnum
        None
        Page
    End Enum

    ''' <summary>SplitIfLarge: 1 ページに収まるなら分割せずに次のページへ送る。</summary>
    <Flags()>
    Public Enum SplitBehaviorEnum
        SplitIfNeeded = 1
        SplitIfLarge = 2
    End Enum

    Public Enum FlowAlignEnum
        Near
        Center
        Far
    End Enum

    Public Enum TableHeaderEnum
        None
        All
    End Enum

    Public Enum TableFooterEnum
        None
    End Enum

    Public Enum StackingRulesEnum
        BlockTopToBottom
        BlockLeftToRight
    End Enum

    Public Enum PageNumberingChangeModeEnum
        ContinueNumber
    End Enum

    ''' <summary>
    ''' 長さ。単位付き ("15mm", New Unit(2, Inch))、百分率 ("95%")、単位なしの数値 (文書の DefaultUnit) のいずれか。
    ''' 既定値 (何も設定していない) は「自動」。
    ''' </summary>
    Public Structure Unit
        Private Const KIND_AUTO As Integer = 0
        Private Const KIND_ABS As Integer = 1
        Private Const KIND_PCT As Integer = 2
        Private Const KIND_DOC As Integer = 3

        Private m_dValue As Double
        Private m_eType As UnitTypeEnum
        Private m_nKind As Integer

        Public Sub New(ByVal value As Double, ByVal unitType As UnitTypeEnum)
            m_dValue = value
            m_eType = unitType
            m_nKind = KIND_ABS
        End Sub

        Public Sub New(ByVal s As String)
            Dim t As String = s.Trim().ToLowerInvariant()
            Dim num As String = t
            m_nKind = KIND_ABS
            m_eType = UnitTypeEnum.Point
            If t.EndsWith("%") Then
                m_nKind = KIND_PCT
                num = t.Substring(0, t.Length - 1)
            ElseIf t.EndsWith("mm") Then
                m_eType = UnitTypeEnum.Mm
                num = t.Substring(0, t.Length - 2)
            ElseIf t.EndsWith("in") Then
                m_eType = UnitTypeEnum.Inch
                num = t.Substring(0, t.Length - 2)
            ElseIf t.EndsWith("pt") Then
                m_eType = UnitTypeEnum.Point
                num = t.Substring(0, t.Length - 2)
            ElseIf t.EndsWith("px") Then
                m_eType = UnitTypeEnum.Pixel
                num = t.Substring(0, t.Length - 2)
            ElseIf t.EndsWith("ln") Then
                m_eType = UnitTypeEnum.Line
                num = t.Substring(0, t.Length - 2)
            Else
                m_nKind = KIND_DOC
            End If
            m_dValue = Double.Parse(num.Trim(), Globalization.CultureInfo.InvariantCulture)
        End Sub

        Public ReadOnly Property Value() As Double
            Get
                Return m_dValue
            End Get
        End Property

        ''' <summary>この長さを別の単位で表した数値 (Line は 1 行 = 1/6 インチとして)。</summary>
        Public Function ConvertUnit(ByVal unitType As UnitTypeEnum) As Double
            Return PointsOf(m_dValue, m_eType) / PointsOf(1, unitType)
        End Function

        Public Shared Widening Operator CType(ByVal s As String) As Unit
            Return New Unit(s)
        End Operator

        Public Shared Widening Operator CType(ByVal d As Double) As Unit
            Dim u As New Unit(d, UnitTypeEnum.Point)
            u.m_nKind = KIND_DOC
            Return u
        End Operator

        Friend ReadOnly Property IsAuto() As Boolean
            Get
                Return m_nKind = KIND_AUTO
            End Get
        End Property

        Friend Shared Function PointsOf(ByVal v As Double, ByVal t As UnitTypeEnum) As Double
            Select Case t
                Case UnitTypeEnum.Inch : Return v * 72.0#
                Case UnitTypeEnum.Mm : Return v * 72.0# / 25.4#
                Case UnitTypeEnum.Pixel : Return v * 72.0# / 96.0#
                Case UnitTypeEnum.Line : Return v * 12.0#
                Case Else : Return v
            End Select
        End Function

        ''' <summary>
        ''' ポイントに直す。百分率は whole (ポイント) に対する割合、Line は lineHeight (ポイント)、
        ''' 単位なしの数値は文書の DefaultUnit。自動のときは autoValue。
        ''' </summary>
        Friend Function ToPoints(ByVal docUnit As UnitTypeEnum, ByVal whole As Double, ByVal lineHeight As Double, ByVal autoValue As Double) As Double
            Select Case m_nKind
                Case KIND_AUTO : Return autoValue
                Case KIND_PCT : Return whole * m_dValue / 100.0#
                Case KIND_DOC : Return PointsOf(m_dValue, docUnit)
                Case Else
                    If m_eType = UnitTypeEnum.Line Then Return m_dValue * lineHeight
                    Return PointsOf(m_dValue, m_eType)
            End Select
        End Function
    End Structure

    ''' <summary>Double の矩形 (文書の ResolvedUnit)。</summary>
    Public Structure RectangleD
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Width As Double
        Public ReadOnly Property Height As Double

        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double)
            Me.X = x : Me.Y = y : Me.Width = width : Me.Height = height
        End Sub

        Public ReadOnly Property Top() As Double
            Get
                Return Y
            End Get
        End Property
        Public ReadOnly Property Bottom() As Double
            Get
                Return Y + Height
            End Get
        End Property
    End Structure

    ''' <summary>線の太さと色。Empty は線なし。</summary>
    Public Class LineDef
        Private m_uWidth As Unit
        Private m_color As Color

        Public Sub New(ByVal width As Unit, ByVal color As Color)
            m_uWidth = width
            m_color = color
        End Sub

        Public Shared ReadOnly Property Empty() As LineDef
            Get
                Return New LineDef(New Unit(0, UnitTypeEnum.Point), Color.Empty)
            End Get
        End Property

        Public Shared ReadOnly Property [Default]() As LineDef
            Get
                Return New LineDef(New Unit(0.5, UnitTypeEnum.Point), Color.Black)
            End Get
        End Property

        Friend ReadOnly Property Color() As Color
            Get
                Return m_color
            End Get
        End Property

        ''' <summary>太さ (ポイント)。0 なら線なし。</summary>
        Friend ReadOnly Property WidthPt() As Double
            Get
                If m_color.IsEmpty Then Return 0
                Return m_uWidth.ToPoints(UnitTypeEnum.Point, 0, 12, 0)
            End Get
        End Property
    End Class

    Public Interface IBorders
        Property Top() As LineDef
        Property Bottom() As LineDef
        Property Left() As LineDef
        Property Right() As LineDef
        Property All() As LineDef
    End Interface

    Public Interface IGridLines
        Property Top() As LineDef
        Property Bottom() As LineDef
        Property Left() As LineDef
        Property Right() As LineDef
        Property Vert() As LineDef
        Property All() As LineDef
    End Interface

    ''' <summary>四辺 (と内側の縦線) の線。設定されていない辺は Nothing。</summary>
    Friend Class LineSet
        Implements IBorders, IGridLines

        Public TopLine, BottomLine, LeftLine, RightLine, VertLine As LineDef

        Public Property Top() As LineDef Implements IBorders.Top, IGridLines.Top
            Get
                Return TopLine
            End Get
            Set(ByVal value As LineDef)
                TopLine = value
            End Set
        End Property
        Public Property Bottom() As LineDef Implements IBorders.Bottom, IGridLines.Bottom
            Get
                Return BottomLine
            End Get
            Set(ByVal value As LineDef)
                BottomLine = value
            End Set
        End Property
        Public Property Left() As LineDef Implements IBorders.Left, IGridLines.Left
            Get
                Return LeftLine
            End Get
            Set(ByVal value As LineDef)
                LeftLine = value
            End Set
        End Property
        Public Property Right() As LineDef Implements IBorders.Right, IGridLines.Right
            Get
                Return RightLine
            End Get
            Set(ByVal value As LineDef)
                RightLine = value
            End Set
        End Property
        Public Property Vert() As LineDef Implements IGridLines.Vert
            Get
                Return VertLine
            End Get
            Set(ByVal value As LineDef)
                VertLine = value
            End Set
        End Property
        Public Property All() As LineDef Implements IBorders.All, IGridLines.All
            Get
                Return TopLine
            End Get
            Set(ByVal value As LineDef)
                TopLine = value : BottomLine = value : LeftLine = value : RightLine = value : VertLine = value
            End Set
        End Property
    End Class

End Namespace
