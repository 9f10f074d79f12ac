' ComponentOne のプレビュー部品 C1.C1Preview の代替 (stand-in): スタイル。
' 本物は手に入らないため、呼び出し側が設定・参照するものだけを持つ。
' フォント・行間・寄せ・折り返しなどは設定されていなければ親 (入れ物のスタイル、最後は文書のスタイル) から受け継ぐ。
Namespace C1.C1Preview

    ''' <summary>上下左右の余白 (Spacing, Padding)。</summary>
    Public Class Offsets
        Public Property Top As Unit
        Public Property Bottom As Unit
        Public Property Left As Unit
        Public Property Right As Unit
    End Class

    Public Class ImageAlignDef
        Public Property KeepAspectRatio As Boolean = True
    End Class

    Public Class Style
        Friend Parent As Style

        Private m_font As Font
        Private m_dLineSpacing As Double?
        Private m_eAlignH As AlignHorzEnum?
        Private m_eAlignV As AlignVertEnum?
        Private m_bTrailing As Boolean?
        Private m_bWordWrap As Boolean?
        Private m_bUnderline As Boolean?

        Private Shared s_defFont As Font

        Public Property Spacing As New Offsets
        Public Property Padding As New Offsets
        Public Property ShapeLine As LineDef
        Public Property FlowAlign As FlowAlignEnum = FlowAlignEnum.Near
        Public Property ImageAlign As New ImageAlignDef
        Public Property GridLines As IGridLines = New LineSet
        Public Property Borders As IBorders = New LineSet

        Public Property Font() As Font
            Get
                If m_font IsNot Nothing Then Return m_font
                If Parent IsNot Nothing Then Return Parent.Font
                If s_defFont Is Nothing Then s_defFont = New Font(FontFamily.GenericSerif, 10.0!)
                Return s_defFont
            End Get
            Set(ByVal value As Font)
                m_font = value
            End Set
        End Property

        ''' <summary>行間 (フォントの高さに対する百分率)。</summary>
        Public Property LineSpacing() As Double
            Get
                If m_dLineSpacing.HasValue Then Return m_dLineSpacing.Value
                If Parent IsNot Nothing Then Return Parent.LineSpacing
                Return 100
            End Get
            Set(ByVal value As Double)
                m_dLineSpacing = value
            End Set
        End Property

        Public Property TextAlignHorz() As AlignHorzEnum
            Get
                If m_eAlignH.HasValue Then Return m_eAlignH.Value
                If Parent IsNot Nothing Then Return Parent.TextAlignHorz
                Return AlignHorzEnum.Left
            End Get
            Set(ByVal value As AlignHorzEnum)
                m_eAlignH = value
            End Set
        End Property

        Public Property TextAlignVert() As AlignVertEnum
            Get
                If m_eAlignV.HasValue Then Return m_eAlignV.Value
                If Parent IsNot Nothing Then Return Parent.TextAlignVert
                Return AlignVertEnum.Top
            End Get
            Set(ByVal value As AlignVertEnum)
                m_eAlignV = value
            End Set
        End Property

        Public Property MeasureTrailingSpaces() As Boolean
            Get
                If m_bTrailing.HasValue Then Return m_bTrailing.Value
                If Parent IsNot Nothing Then Return Parent.MeasureTrailingSpaces
                Return True
            End Get
            Set(ByVal value As Boolean)
                m_bTrailing = value
            End Set
        End Property

        Public Property WordWrap() As Boolean
            Get
                If m_bWordWrap.HasValue Then Return m_bWordWrap.Value
                If Parent IsNot Nothing Then Return Parent.WordWrap
                Return True
            End Get
            Set(ByVal value As Boolean)
                m_bWordWrap = value
            End Set
        End Property

        Public Property FontUnderline() As Boolean
            Get
                If m_bUnderline.HasValue Then Return m_bUnderline.Value
                If Parent IsNot Nothing Then Return Parent.FontUnderline
                Return False
            End Get
            Set(ByVal value As Boolean)
                m_bUnderline = value
            End Set
        End Property

        Friend ReadOnly Property Grid() As LineSet
            Get
                Return DirectCast(GridLines, LineSet)
            End Get
        End Property

        Friend ReadOnly Property Border() As LineSet
            Get
                Return DirectCast(Borders, LineSet)
            End Get
        End Property
    End Class

End Namespace
