' Dialog for entering a whole-number column width. The caller sets ColWid, which also fills the
' text box, then shows the form and reads ColWid and EndState afterwards. EndState is set to 1
' only when OK parses the text; Cancel only hides the form.
Option Strict Off
Option Explicit On
Friend Class frmColWid

    Private m_nColWid As Integer
    Public Property ColWid() As Integer
        Get
            ColWid = m_nColWid
        End Get
        Set(ByVal Value As Integer)
            m_nColWid = Value
            ' Option Strict Off lets the Integer be assigned to Text through implicit conversion.
            txtWid.Text = m_nColWid
        End Set
    End Property


    Private m_nEndState As Short
    Public ReadOnly Property EndState() As Short
        Get
            EndState = m_nEndState
        End Get
    End Property


    ''' <summary>
    ''' Neither field changes here, so the caller keeps seeing the earlier ColWid and EndState.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        Me.Hide()
    End Sub

    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        ' An empty box or a number too large for an Integer is not taken, and the dialog stays open.
        If Not Integer.TryParse(txtWid.Text, m_nColWid) Then Exit Sub
        ' When TryParse fails it also sets m_nColWid to 0 before the sub exits.
        m_nEndState = 1
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub txtWid_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtWid.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' For example, typing "7" passes unchanged, while "a" becomes 0; Backspace is let through
        ' so the user can delete digits.
        If (KeyAscii < Asc("0") Or Asc("9") < KeyAscii) And KeyAscii <> Keys.Back Then
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        ' Marking the event handled stops the rejected key from reaching the text box.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

End Class
