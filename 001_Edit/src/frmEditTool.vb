' A floating edit toolbar that performs no edits itself: each button or menu item raises an
' argument-free event, and the owning editor form handles it. UpdateWindow asks a RichTextBox,
' through Win32 messages, which clipboard and undo actions are currently possible, and enables the
' matching buttons. The caller has to set m_CallerHandle before the form loads, and should call
' UpdateWindow again whenever the selection, clipboard or undo history changes.
Option Strict Off
Option Explicit On
Friend Class frmEditTool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Window handle of the owner, read only in the Load handler; if it is not set before loading,
    ''' IntPtr.Zero is passed instead.
    ''' </summary>
    Public m_CallerHandle As IntPtr

    ''' <summary>
    ''' None of these events carry arguments, so subscribers must read the caret, selection or other
    ''' state from their own editor.
    ''' </summary>
    Event OnCut()
    Event OnCopy()
    Event OnPaste()
    Event OnFind()
    Event OnUndo()
    Event OnRedo()
    Event InsSuper()
    Event InsSub()
    Event InsUnderLine()
    Event InsIndent()
    Event InsOutline()
    Event InsTable()
    Event InsImg()
    Event InsBR()
    Event InsMath()
    Event InsRP()
    Event InsProtect()
    Event InsPre()

    Public Sub UpdateWindow(ByRef RtbObj As System.Windows.Forms.RichTextBox)
        Dim cr As ImportLib.CHARRANGE
        Dim ret As Integer
        ' EM_EXGETSEL writes the current selection into cr, which the call receives by reference.
        ret = ImportLib.SendMessage(RtbObj.Handle.ToInt32, ImportLib.EM_EXGETSEL, Nothing, cr)
        ' An equal start and end means only a caret with no selection, for example 5 and 5, so
        ' there is nothing to cut or copy.
        If cr.cpMin = cr.cpMax Then
            cmdCut.Enabled = False
            cmdCopy.Enabled = False
        Else
            cmdCut.Enabled = True
            cmdCopy.Enabled = True
        End If
        ' A nonzero reply means the clipboard holds a format the box can accept; Option Strict Off
        ' lets the Integer act as the If condition.
        ret = ImportLib.SendMessage(RtbObj.Handle.ToInt32, ImportLib.EM_CANPASTE, Nothing, 0)
        If ret Then
            cmdPaste.Enabled = True
        Else
            cmdPaste.Enabled = False
        End If
        ' Find is enabled on every call, regardless of the box's state.
        cmdFind.Enabled = True
        ret = ImportLib.SendMessage(RtbObj.Handle.ToInt32, ImportLib.EM_CANUNDO, Nothing, 0)
        If ret Then
            cmdUndo.Enabled = True
        Else
            cmdUndo.Enabled = False
        End If
        ret = ImportLib.SendMessage(RtbObj.Handle.ToInt32, ImportLib.EM_CANREDO, Nothing, 0)
        If ret Then
            cmdRedo.Enabled = True
        Else
            cmdRedo.Enabled = False
        End If
    End Sub

    Private Sub cmdIndent_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIndent.Click
        RaiseEvent InsIndent()
    End Sub

    Private Sub cmdOutline_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOutline.Click
        RaiseEvent InsOutline()
    End Sub

    Private Sub cmdPre_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPre.Click
        RaiseEvent InsPre()
    End Sub

    Private Sub cmdProtect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdProtect.Click
        RaiseEvent InsProtect()
    End Sub

    Private Sub cmdRp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRp.Click
        RaiseEvent InsRP()
    End Sub

    Private Sub cmdTable_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTable.Click
        RaiseEvent InsTable()
    End Sub

    Private Sub frmEditTool_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The caller's handle is passed as the window to position this one after, with zero
        ' coordinates and size; the flag value controls which of these arguments take effect.
        ImportLib.SetWindowPos(Me.Handle.ToInt32, m_CallerHandle.ToInt32, 0, 0, 0, 0, 67)
    End Sub

    Private Sub cmdBr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBr.Click
        RaiseEvent InsBR()
    End Sub

    Private Sub cmdChr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChr.Click
        ' The menu opens at the button's centre; with Option Strict Off, Width / 2 is a Double
        ' that is rounded to an Integer, so a width of 25 gives 12.5, which rounds to 12.
        mnuChr.Show(cmdChr, New Point((cmdChr.Width / 2), cmdChr.Height / 2))
    End Sub

    Private Sub cmdImage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdImage.Click
        RaiseEvent InsImg()
    End Sub

    Private Sub cmdMath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMath.Click
        RaiseEvent InsMath()
    End Sub

    Private Sub cmdCut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCut.Click
        RaiseEvent OnCut()
    End Sub

    Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
        RaiseEvent OnCopy()
    End Sub

    Private Sub cmdPaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPaste.Click
        RaiseEvent OnPaste()
    End Sub

    Private Sub cmdFind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFind.Click
        RaiseEvent OnFind()
    End Sub

    Private Sub cmdUndo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUndo.Click
        RaiseEvent OnUndo()
    End Sub

    Private Sub cmdRedo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRedo.Click
        RaiseEvent OnRedo()
    End Sub

    ''' <summary>
    ''' Subscript, superscript and underline are reached only through the mnuChr menu items, not
    ''' through toolbar buttons.
    ''' </summary>
    Public Sub mnuSub_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSub.Click
        RaiseEvent InsSub()
    End Sub

    Public Sub mnuSup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSup.Click
        RaiseEvent InsSuper()
    End Sub

    Public Sub mnuUdl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuUdl.Click
        RaiseEvent InsUnderLine()
    End Sub
End Class
