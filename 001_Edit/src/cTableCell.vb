' Holds the settings of one table cell: its text, an alignment, four border line styles, a width
' and a merge count. Each is a private field behind a get/set property that stores and returns the
' value unchanged, with no checks. New calls Class_Initialize_Renamed to set the defaults.
' HAlignText is the only derived value: it reduces the combined alignment to a horizontal keyword.
Option Strict Off
Option Explicit On
Friend Class CTableCell

    '	項目					型			内容
    'Value としての文字列	As String	文書として使用する文字列を記憶します。
    'Align としての ENUM_Align	As long		文字列の左右寄せを記憶します。

    Private m_strValue As String
    ''' <summary>
    ''' One enum value carries both the horizontal and the vertical position; HAlignText reads only
    ''' the horizontal part.
    ''' </summary>
    Private m_nAlign As ENUM_CELLALIGN

    'ボーダー情報
    Private m_uLine As ENUM_LINESTYLE
    ''' <summary>
    ''' Four border styles, each read and written only through its like-named property; all start as
    ''' LSTYLE_NONE.
    ''' </summary>
    Private m_bLine As ENUM_LINESTYLE
    Private m_lLine As ENUM_LINESTYLE
    Private m_rLine As ENUM_LINESTYLE
    ''' <summary>
    ''' Starts at 10; the shown code sets no unit or lower bound, so zero or negative widths are
    ''' stored as given.
    ''' </summary>
    Private m_fColWidth As Double

    ''' <summary>
    ''' Called only from New, so every instance starts with empty text, centre-middle alignment, no
    ''' borders, width 10 and a merge count of 0.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        m_strValue = ""
        m_nAlign = ENUM_CELLALIGN.CELLALIGN_CENTER_MIDDLE
        m_uLine = ENUM_LINESTYLE.LSTYLE_NONE
        m_bLine = ENUM_LINESTYLE.LSTYLE_NONE
        m_lLine = ENUM_LINESTYLE.LSTYLE_NONE
        m_rLine = ENUM_LINESTYLE.LSTYLE_NONE
        m_fColWidth = 10
        ' The field is declared further down, which is allowed because class fields exist before
        ' the constructor body runs.
        m_MeargeCols = 0
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Public Property Value() As String
        Get
            Value = m_strValue
        End Get
        Set(ByVal Value As String)
            m_strValue = Value
        End Set
    End Property

    Public Property Align() As Global.Edit.mdlTableDef.ENUM_CELLALIGN
        Get
            Align = m_nAlign
        End Get
        Set(ByVal Value As Global.Edit.mdlTableDef.ENUM_CELLALIGN)
            m_nAlign = Value
        End Set
    End Property

    ''' <summary>
    ''' For example, CELLALIGN_RIGHT_BOTTOM gives "RIGHT" and CELLALIGN_CENTER_TOP gives "CENTER";
    ''' the vertical part is dropped.
    ''' </summary>
    Public ReadOnly Property HAlignText() As String
        Get
            Select Case m_nAlign
                Case ENUM_CELLALIGN.CELLALIGN_LEFT_TOP, ENUM_CELLALIGN.CELLALIGN_LEFT_BOTTOM, ENUM_CELLALIGN.CELLALIGN_LEFT_MIDDLE
                    HAlignText = "LEFT"

                Case ENUM_CELLALIGN.CELLALIGN_CENTER_TOP, ENUM_CELLALIGN.CELLALIGN_CENTER_BOTTOM, ENUM_CELLALIGN.CELLALIGN_CENTER_MIDDLE
                    HAlignText = "CENTER"

                Case ENUM_CELLALIGN.CELLALIGN_RIGHT_TOP, ENUM_CELLALIGN.CELLALIGN_RIGHT_BOTTOM, ENUM_CELLALIGN.CELLALIGN_RIGHT_MIDDLE
                    HAlignText = "RIGHT"

                ' Any alignment value not listed above gives an empty string rather than an error.
                Case Else
                    HAlignText = ""
            End Select
        End Get
    End Property

    Public Property uLine() As Global.Edit.mdlTableDef.ENUM_LINESTYLE
        Get
            uLine = m_uLine
        End Get
        Set(ByVal Value As Global.Edit.mdlTableDef.ENUM_LINESTYLE)
            m_uLine = Value
        End Set
    End Property

    Public Property bLine() As Global.Edit.mdlTableDef.ENUM_LINESTYLE
        Get
            bLine = m_bLine
        End Get
        Set(ByVal Value As Global.Edit.mdlTableDef.ENUM_LINESTYLE)
            m_bLine = Value
        End Set
    End Property

    Public Property lLine() As Global.Edit.mdlTableDef.ENUM_LINESTYLE
        Get
            lLine = m_lLine
        End Get
        Set(ByVal Value As Global.Edit.mdlTableDef.ENUM_LINESTYLE)
            m_lLine = Value
        End Set
    End Property

    Public Property rLine() As Global.Edit.mdlTableDef.ENUM_LINESTYLE
        Get
            rLine = m_rLine
        End Get
        Set(ByVal Value As Global.Edit.mdlTableDef.ENUM_LINESTYLE)
            m_rLine = Value
        End Set
    End Property

    Public Property Width() As Double
        Get
            Width = m_fColWidth
        End Get
        Set(ByVal Value As Double)
            m_fColWidth = Value
        End Set
    End Property

    Private m_MeargeCols As Integer
    ''' <summary>
    ''' Any Integer is accepted, including negatives, since the setter does no range check.
    ''' </summary>
    Public Property MeargeCols() As Integer
        Get
            MeargeCols = m_MeargeCols
        End Get
        Set(ByVal Value As Integer)
            m_MeargeCols = Value
        End Set
    End Property
End Class
