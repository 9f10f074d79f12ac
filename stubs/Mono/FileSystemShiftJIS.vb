'*************************************************************************************************
'   Stand-in (代替) for Microsoft.VisualBasic's sequential file functions FreeFile, FileOpen,
'   FileClose, LineInput, Input, PrintLine and EOF, as Printer uses them. On the Japanese Windows
'   the program was written for they read and write the system code page 932 (Shift_JIS), the
'   encoding of the print files and of the editor (Edit reads and writes them as shift_jis).
'   Under Mono the runtime's FileOpen reads every Input file as UTF-8 and writes Output files in the
'   code page of the current culture, so Japanese text is lost. Compiled into Printer, so that its
'   calls find these first. Only Input and Output modes; numbers are printed as the runtime prints
'   them (" 5 ", "-3 "), lines end with CR LF, Input reads one comma- or line-delimited field.
'*************************************************************************************************
Imports System.IO
Imports System.Text

Module FileSystemShiftJIS

    Private ReadOnly m_Enc As Encoding = Encoding.GetEncoding(932)
    Private ReadOnly m_Readers As New Dictionary(Of Integer, StreamReader)
    Private ReadOnly m_Writers As New Dictionary(Of Integer, StreamWriter)
    ' Input で読み残した行の残り（行末まで読んだら Nothing）
    Private ReadOnly m_Rest As New Dictionary(Of Integer, String)

    Public Function FreeFile() As Integer
        Dim n As Integer = 1
        While m_Readers.ContainsKey(n) OrElse m_Writers.ContainsKey(n)
            n = n + 1
        End While
        Return n
    End Function

    Public Sub FileOpen(ByVal FileNumber As Integer, ByVal FileName As String, ByVal Mode As OpenMode)
        If Mode = OpenMode.Input Then
            m_Readers.Add(FileNumber, New StreamReader(FileName, m_Enc, False))
            m_Rest(FileNumber) = Nothing
        ElseIf Mode = OpenMode.Output Then
            m_Writers.Add(FileNumber, New StreamWriter(FileName, False, m_Enc))
            m_Writers(FileNumber).NewLine = vbCrLf
        Else
            Throw New NotSupportedException("OpenMode " & Mode.ToString)
        End If
    End Sub

    Public Sub FileClose(ByVal ParamArray FileNumbers() As Integer)
        For Each n As Integer In FileNumbers
            If m_Readers.ContainsKey(n) Then
                m_Readers(n).Close()
                m_Readers.Remove(n)
                m_Rest.Remove(n)
            End If
            If m_Writers.ContainsKey(n) Then
                m_Writers(n).Close()
                m_Writers.Remove(n)
            End If
        Next
    End Sub

    Public Function EOF(ByVal FileNumber As Integer) As Boolean
        Return m_Rest(FileNumber) Is Nothing AndAlso m_Readers(FileNumber).Peek() < 0
    End Function

    Public Function LineInput(ByVal FileNumber As Integer) As String
        Dim s As String = m_Rest(FileNumber)
        m_Rest(FileNumber) = Nothing
        If s Is Nothing Then s = m_Readers(FileNumber).ReadLine()
        If s Is Nothing Then Throw New EndOfStreamException()
        Return s
    End Function

    Private Function InputField(ByVal FileNumber As Integer) As String
        Dim s As String = LineInput(FileNumber).TrimStart()
        Dim n As Integer
        Dim f As String

        If s.StartsWith("""") Then
            n = s.IndexOf(""""c, 1)
            If n < 0 Then n = s.Length
            f = s.Substring(1, n - 1)
            n = s.IndexOf(","c, Math.Min(n, s.Length))
        Else
            n = s.IndexOf(","c)
            f = If(n < 0, s, s.Substring(0, n)).Trim()
        End If
        If n >= 0 AndAlso n + 1 < s.Length Then m_Rest(FileNumber) = s.Substring(n + 1)
        Return f
    End Function

    ' 変数の型で読み分ける（文字列はそのまま、数値は Val）
    Public Sub Input(ByVal FileNumber As Integer, ByRef Value As Object)
        If Value Is Nothing OrElse TypeOf Value Is String Then
            Value = InputField(FileNumber)
        Else
            Value = Val(InputField(FileNumber))
        End If
    End Sub

    Public Sub PrintLine(ByVal FileNumber As Integer, ByVal ParamArray Output() As Object)
        Dim sb As New StringBuilder
        For Each o As Object In Output
            If o Is Nothing Then
            ElseIf TypeOf o Is String OrElse TypeOf o Is Boolean OrElse TypeOf o Is Char Then
                sb.Append(o.ToString)
            Else
                ' 数値は符号の桁と後ろの空白つき
                If CDbl(o) >= 0 Then sb.Append(" ")
                sb.Append(Convert.ToString(If(o.GetType.IsEnum, CLng(o), o), Globalization.CultureInfo.InvariantCulture))
                sb.Append(" ")
            End If
        Next
        m_Writers(FileNumber).WriteLine(sb.ToString)
    End Sub

End Module
