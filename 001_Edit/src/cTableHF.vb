' Holds the text and alignment of a table header or footer entry, with the same HAlignText mapping
' as the cell class but without borders, width or merging. The default alignment is left-middle,
' not centre-middle.
Option Strict Off
Option Explicit On
Friend Class CTableHF

    '項目					型			内容
    'Value としての文字列	As String	文書として使用する文字列を記憶します。
    'Align としての ENUM_Align	As long		文字列の左右寄せを記憶します。

    Private m_strValue As String
    Private m_nAlign As ENUM_CELLALIGN

    ''' <summary>
    ''' Runs from New, so a new entry has empty text and CELLALIGN_LEFT_MIDDLE alignment.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        m_strValue = ""
        m_nAlign = ENUM_CELLALIGN.CELLALIGN_LEFT_MIDDLE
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
    ''' For example, CELLALIGN_LEFT_TOP gives "LEFT"; a value outside the listed cases gives "".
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

                Case Else
                    HAlignText = ""
            End Select
        End Get
    End Property
End Class
