'*************************************************************************************************
'   Stand-in (代替) for the Windows DLL functions that ImportLib declared:
'   user32 SendMessage and SetWindowPos, kernel32 GetShortPathName and GetPrivateProfileString.
'   Those DLLs do not exist on this machine, so each function here does the same work with
'   .NET / Mono means. Compiled into PrinterLib as part of its module ImportLib.
'   ・SendMessage: performs each rich edit message the editor sends, on the RichTextBox whose
'     handle is given. Mono's RichTextBox keeps line breaks as they were read ("\r\n" counts two
'     positions, as in its SelectionStart), so every position here is a position in .Text, and a
'     line ends at "\n"; a selection's end is SelectionStart + SelectedText.Length (Mono's
'     SelectionLength counts too much across line breaks). Lines are the text's own lines (the
'     editor sets RightMargin wide, so it does not wrap). Mono's own undo/redo corrupts multi-line text, so undo and redo are kept
'     here: the text and selection are recorded whenever a message finds the text changed.
'   ・SetWindowPos: makes the palette stay on top (TopMost).
'   ・GetShortPathName: there are no 8.3 names here; the short name of a path is the path.
'   ・GetPrivateProfileString: reads the INI file ([section] key=value lines, Shift_JIS).
'     Windows looks for a file name without a folder in the Windows folder; this machine has
'     none, so the name is taken as given, i.e. relative to the current folder.
'*************************************************************************************************
Imports System.IO
Imports System.Text

Partial Public Module ImportLib

    '--- 番号でだけ送られるメッセージ
    Private Const WM_GETTEXTLENGTH As Integer = &HE
    Private Const WM_CUT As Integer = &H300
    Private Const WM_COPY As Integer = &H301
    Private Const WM_PASTE As Integer = &H302
    Private Const EM_GETLINECOUNT As Integer = &HBA
    Private Const EM_EXLINEFROMCHAR As Integer = &H436
    Private Const EM_FINDTEXT As Integer = &H438
    Private Const FR_MATCHCASE As Integer = &H4

    ''' <summary>
    ''' Undo history of one box: states before each recorded change, and states undone.
    ''' </summary>
    Private Class EditHistory
        Public strLast As String
        Public crLast As CHARRANGE
        Public stkUndo As New Stack(Of KeyValuePair(Of String, CHARRANGE))
        Public stkRedo As New Stack(Of KeyValuePair(Of String, CHARRANGE))
    End Class

    Private m_History As New Dictionary(Of RichTextBox, EditHistory)

    Public Function SendMessage(ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        Dim rtb As RichTextBox
        Dim hist As EditHistory
        Dim nLine As Integer
        Dim cr As CHARRANGE

        rtb = GetBox(hWnd)
        If rtb Is Nothing Then Return 0
        hist = GetHistory(rtb)
        With rtb
            Select Case wMsg
                Case EM_GETMODIFY
                    Return If(.Modified, 1, 0)
                Case EM_SETMODIFY
                    .Modified = (wParam <> 0)
                Case EM_GETLINECOUNT
                    Return LineStarts(.Text).Count
                Case WM_GETTEXTLENGTH
                    Return .TextLength
                Case EM_LINEINDEX
                    ' -1 is the caret's line.
                    nLine = If(wParam = -1, LineFromChar(.Text, .SelectionStart), wParam)
                    If nLine < 0 Or nLine >= LineStarts(.Text).Count Then Return -1
                    Return LineStarts(.Text)(nLine)
                Case EM_LINEFROMCHAR
                    ' -1 is the line where the selection starts.
                    Return LineFromChar(.Text, If(wParam = -1, .SelectionStart, wParam))
                Case EM_EXLINEFROMCHAR
                    Return LineFromChar(.Text, lParam)
                Case EM_LINELENGTH
                    If wParam = -1 Then
                        ' The characters left unselected on the lines the selection touches;
                        ' with no selection, the length of the caret's line.
                        nLine = LineFromChar(.Text, .SelectionStart + .SelectedText.Length)
                        Return .SelectionStart - LineStarts(.Text)(LineFromChar(.Text, .SelectionStart)) +
                            LineStarts(.Text)(nLine) + LineLength(.Text, nLine) - (.SelectionStart + .SelectedText.Length)
                    End If
                    Return LineLength(.Text, LineFromChar(.Text, wParam))
                Case WM_CUT
                    .Cut()
                Case WM_COPY
                    .Copy()
                Case WM_PASTE
                    ' The plain text: the RTF that Mono puts on the clipboard garbles Japanese.
                    .Paste(DataFormats.GetFormat(DataFormats.UnicodeText))
                Case EM_CANPASTE
                    Return If(.CanPaste(DataFormats.GetFormat(DataFormats.Text)), 1, 0)
                Case EM_CANUNDO
                    Return If(hist.stkUndo.Count > 0, 1, 0)
                Case EM_CANREDO
                    Return If(hist.stkRedo.Count > 0, 1, 0)
                Case EM_UNDO
                    If hist.stkUndo.Count = 0 Then Return 0
                    hist.stkRedo.Push(New KeyValuePair(Of String, CHARRANGE)(.Text, hist.crLast))
                    RestoreState(rtb, hist, hist.stkUndo.Pop())
                    Return 1
                Case EM_REDO
                    If hist.stkRedo.Count = 0 Then Return 0
                    hist.stkUndo.Push(New KeyValuePair(Of String, CHARRANGE)(.Text, hist.crLast))
                    RestoreState(rtb, hist, hist.stkRedo.Pop())
                    Return 1
            End Select
        End With
        Return 0
    End Function

    Public Function SendMessage(ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As CHARRANGE) As Integer
        Dim rtb As RichTextBox
        Dim nMin As Integer
        Dim nMax As Integer

        rtb = GetBox(hWnd)
        If rtb Is Nothing Then Return 0
        GetHistory(rtb)
        With rtb
            Select Case wMsg
                Case EM_EXGETSEL
                    lParam.cpMin = .SelectionStart
                    lParam.cpMax = .SelectionStart + .SelectedText.Length
                Case EM_EXSETSEL
                    ' cpMax -1 or past the end means the end of the text.
                    nMax = If(lParam.cpMax < 0 Or lParam.cpMax > .TextLength, .TextLength, lParam.cpMax)
                    nMin = Math.Max(0, Math.Min(lParam.cpMin, nMax))
                    .Select(nMin, nMax - nMin)
                    Return nMax
            End Select
        End With
        Return 0
    End Function

    Public Function SendMessage(ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As String) As Integer
        Dim rtb As RichTextBox

        rtb = GetBox(hWnd)
        If rtb Is Nothing Then Return 0
        GetHistory(rtb)
        If wMsg = EM_GETSELTEXT Then
            ' A rich edit box ends each line with a single CR.
            lParam = rtb.SelectedText.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
            Return lParam.Length
        End If
        Return 0
    End Function

    Public Function SendMessage(ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As FINDTEXT) As Integer
        Dim rtb As RichTextBox
        Dim nMax As Integer
        Dim cmp As StringComparison

        rtb = GetBox(hWnd)
        If rtb Is Nothing Then Return 0
        GetHistory(rtb)
        If wMsg = EM_FINDTEXT Then
            ' Looks forward from chrg.cpMin for a match lying wholly before chrg.cpMax (-1: the
            ' end); case is ignored unless wParam has FR_MATCHCASE. Gives the match's position or
            ' -1, and leaves the selection alone.
            With rtb
                nMax = If(lParam.chrg.cpMax < 0 Or lParam.chrg.cpMax > .TextLength, .TextLength, lParam.chrg.cpMax)
                If lParam.chrg.cpMin < 0 Or lParam.chrg.cpMin > nMax Then Return -1
                cmp = If((wParam And FR_MATCHCASE) <> 0, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
                Return .Text.IndexOf(lParam.strText, lParam.chrg.cpMin, nMax - lParam.chrg.cpMin, cmp)
            End With
        End If
        Return 0
    End Function

    Public Function SetWindowPos(ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
        Dim frm As Form

        frm = TryCast(Control.FromHandle(New IntPtr(hWnd)), Form)
        If frm Is Nothing Then Return 0
        frm.TopMost = True
        Return 1
    End Function

    Public Function GetShortPathName(ByVal lpszLongPath As String, ByVal lpszShortPath As StringBuilder, ByVal cchBuffer As Integer) As Integer
        ' 0 when the path does not exist; the needed size when the buffer is too small.
        If Not (File.Exists(lpszLongPath) Or Directory.Exists(lpszLongPath)) Then Return 0
        If lpszLongPath.Length >= cchBuffer Then Return lpszLongPath.Length + 1
        lpszShortPath.Clear()
        lpszShortPath.Append(lpszLongPath)
        Return lpszLongPath.Length
    End Function

    Public Function GetPrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Dim strLine As String
        Dim strValue As String
        Dim bSection As Boolean
        Dim nPos As Integer

        strValue = lpDefault
        If File.Exists(lpFileName) Then
            For Each strLine In File.ReadAllLines(lpFileName, Encoding.GetEncoding("Shift_JIS"))
                strLine = strLine.Trim()
                If strLine.StartsWith("[") And strLine.EndsWith("]") Then
                    bSection = String.Equals(strLine.Substring(1, strLine.Length - 2).Trim(), lpApplicationName, StringComparison.OrdinalIgnoreCase)
                ElseIf bSection Then
                    nPos = strLine.IndexOf("=")
                    If nPos > 0 AndAlso String.Equals(strLine.Substring(0, nPos).Trim(), lpKeyName, StringComparison.OrdinalIgnoreCase) Then
                        strValue = strLine.Substring(nPos + 1).Trim()
                        ' A value in quotes is given without them.
                        If strValue.Length >= 2 And strValue.StartsWith("""") And strValue.EndsWith("""") Then
                            strValue = strValue.Substring(1, strValue.Length - 2)
                        End If
                        Exit For
                    End If
                End If
            Next
        End If
        ' At most nSize - 1 characters, as the buffer also holds the terminating null.
        If strValue.Length > nSize - 1 Then strValue = strValue.Substring(0, nSize - 1)
        lpReturnedString.Clear()
        lpReturnedString.Append(strValue)
        Return strValue.Length
    End Function

    '------------------------------------------------------------
    '   以下 SendMessage の下請け
    '------------------------------------------------------------

    ''' <summary>
    ''' The RichTextBox whose handle hWnd is (handles here fit in 32 bits), or Nothing.
    ''' </summary>
    Private Function GetBox(ByVal hWnd As Integer) As RichTextBox
        Return TryCast(Control.FromHandle(New IntPtr(hWnd)), RichTextBox)
    End Function

    ''' <summary>
    ''' The box's history, first recording the state last seen when the text has changed since.
    ''' </summary>
    Private Function GetHistory(ByVal rtb As RichTextBox) As EditHistory
        Dim hist As EditHistory = Nothing

        If Not m_History.TryGetValue(rtb, hist) Then
            hist = New EditHistory
            hist.strLast = rtb.Text
            m_History.Add(rtb, hist)
            AddHandler rtb.Disposed, Sub(sender As Object, e As EventArgs) m_History.Remove(DirectCast(sender, RichTextBox))
        ElseIf rtb.Text <> hist.strLast Then
            hist.stkUndo.Push(New KeyValuePair(Of String, CHARRANGE)(hist.strLast, hist.crLast))
            hist.stkRedo.Clear()
            hist.strLast = rtb.Text
        End If
        hist.crLast.cpMin = rtb.SelectionStart
        hist.crLast.cpMax = rtb.SelectionStart + rtb.SelectedText.Length
        Return hist
    End Function

    ''' <summary>
    ''' Puts a recorded text and selection back and marks the box modified.
    ''' </summary>
    Private Sub RestoreState(ByVal rtb As RichTextBox, ByVal hist As EditHistory, ByVal state As KeyValuePair(Of String, CHARRANGE))
        ' strLast is set first, so messages sent from TextChanged do not record this as an edit.
        hist.strLast = state.Key
        rtb.Text = state.Key
        rtb.Select(state.Value.cpMin, state.Value.cpMax - state.Value.cpMin)
        hist.crLast = state.Value
        rtb.Modified = True
    End Sub

    ''' <summary>
    ''' Start positions of the lines; a line ends at "\n" ("\r\n" included).
    ''' </summary>
    Private Function LineStarts(ByVal strText As String) As List(Of Integer)
        Dim lst As New List(Of Integer)
        Dim i As Integer

        lst.Add(0)
        For i = 0 To strText.Length - 1
            If strText.Chars(i) = vbLf Then lst.Add(i + 1)
        Next
        Return lst
    End Function

    Private Function LineFromChar(ByVal strText As String, ByVal nChar As Integer) As Integer
        Dim lst As List(Of Integer) = LineStarts(strText)
        Dim i As Integer

        For i = lst.Count - 1 To 1 Step -1
            If lst(i) <= nChar Then Return i
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Length of line nLine without its line break.
    ''' </summary>
    Private Function LineLength(ByVal strText As String, ByVal nLine As Integer) As Integer
        Dim lst As List(Of Integer) = LineStarts(strText)
        Dim nEnd As Integer

        If nLine + 1 < lst.Count Then
            nEnd = lst(nLine + 1) - 1
            If nEnd > lst(nLine) AndAlso strText.Chars(nEnd - 1) = vbCr Then nEnd = nEnd - 1
        Else
            nEnd = strText.Length
        End If
        Return nEnd - lst(nLine)
    End Function

End Module
