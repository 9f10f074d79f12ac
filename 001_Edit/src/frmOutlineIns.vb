Option Strict Off
Option Explicit On
''' <summary>
''' 見出しの挿入：見出し文字列とレベルを入力する
''' </summary>
Friend Class frmOutlineIns

    Private m_nEndState As Short    '0:Cancel 1:OK
    Private m_strText As String
    Private m_nLevel As Short

    '** 終了ステータス　**
    Public ReadOnly Property EndState() As Short
        Get
            EndState = m_nEndState
        End Get
    End Property

    '** 見出し文字列　**
    Public ReadOnly Property ResText() As String
        Get
            ResText = m_strText
        End Get
    End Property

    '** 見出しレベル　**
    Public ReadOnly Property ResLevel() As Short
        Get
            ResLevel = m_nLevel
        End Get
    End Property

    ''' <summary>
    ''' Hiding leaves m_nEndState at the 0 set in Load, so EndState reports Cancel, and ResText and
    ''' ResLevel keep their defaults of "" and 1.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The text and level are stored before DialogResult is set, because setting DialogResult
    ''' closes a modal dialog and the caller then reads ResText and ResLevel.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        m_strText = txtText.Text
        m_nLevel = udLevel.Value
        m_nEndState = 1
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Load runs once per form instance, so these defaults hold only for its first showing.
    ''' </summary>
    Private Sub frmOutlineIns_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        m_nEndState = 0
        m_strText = ""
        m_nLevel = 1
    End Sub

End Class
