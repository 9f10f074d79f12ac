Imports System.Reflection

''' <summary>
''' テスト用: 同じスレッドのモーダルなフォーム (MessageBox、ShowDialog) に、決めた手順で答える。
''' WinForms の Timer は、そのスレッドで回るどのメッセージループの中でも時を刻む。
''' </summary>
Public Class UiDriver
    Implements IDisposable

    ''' <summary>
    ''' Ticks every 150 ms on the creating thread, including inside modal dialogs and message boxes.
    ''' </summary>
    Private WithEvents m_Timer As New Timer With {.Interval = 150}
    Private ReadOnly m_Answer As Func(Of Form, Boolean)
    ''' <summary>
    ''' Forms already answered, so the answer runs at most once per form object.
    ''' </summary>
    Private ReadOnly m_Seen As New HashSet(Of Form)
    ''' <summary>答えたフォームの文字列 (題名、コントロールの Text、MessageBox の本文)</summary>
    Public ReadOnly Shown As New List(Of String)

    ''' <summary>answer はフォームごとに呼ばれ、True を返すとそのフォームは片付いたものとする。</summary>
    Public Sub New(ByVal answer As Func(Of Form, Boolean))
        m_Answer = answer
        m_Timer.Start()
    End Sub

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        ' A snapshot, because answering can open or close forms and change OpenForms while it is
        ' walked.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' Hidden forms are skipped. A form whose answer returned False is tried again on the
            ' next tick.
            If m_Seen.Contains(f) OrElse Not f.Visible Then Continue For
            If m_Answer(f) Then
                m_Seen.Add(f)
                ' The text is taken after the answer has run, so it shows any changes the answer
                ' made.
                Shown.Add(TextOf(f))
            End If
        Next
    End Sub

    ''' <summary>フォームの題名、全コントロールの Text、Mono の MessageBox の本文 (文字列フィールド)。</summary>
    Public Shared Function TextOf(ByVal f As Form) As String
        Dim texts As New List(Of String)
        Dim st As New Stack(Of Control)
        ' A stack-based walk over every nested control. The texts come out in stack order, not
        ' screen order.
        st.Push(f)
        While st.Count > 0
            Dim c As Control = st.Pop()
            texts.Add(c.Text)
            For Each cc As Control In c.Controls
                st.Push(cc)
            Next
        End While
        ' Private string fields are read by reflection, because the message body of Mono's box is
        ' not in a control's Text.
        If TypeOf f Is Form AndAlso f.GetType().Name = "MessageBoxForm" Then
            For Each fi As FieldInfo In f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
                If fi.FieldType Is GetType(String) Then texts.Add(CStr(fi.GetValue(f)))
            Next
        End If
        ' Joined with |, and callers search the result with Contains.
        Return String.Join("|", texts)
    End Function

    ''' <summary>Text が caption のボタンを押す。無ければ False。</summary>
    Public Shared Function Click(ByVal f As Form, ByVal caption As String) As Boolean
        Dim st As New Stack(Of Control)
        st.Push(f)
        While st.Count > 0
            Dim c As Control = st.Pop()
            ' & mnemonics are removed and only the start is compared, so "OK" also matches longer
            ' captions. The first match in stack order is the one pressed.
            If TypeOf c Is ButtonBase AndAlso c.Text.Replace("&", "").StartsWith(caption) Then
                ' Late-bound call. It fails at run time if that ButtonBase has no PerformClick.
                CType(c, Object).PerformClick()
                Return True
            End If
            For Each cc As Control In c.Controls
                st.Push(cc)
            Next
        End While
        Return False
    End Function

    ''' <summary>
    ''' 利用者のようにマウスで c の中央をクリックする (xdotool が X に送る)。使えない窓へのクリックは
    ''' 届かない。クリックが処理される間 (開いたダイアログも含め) メッセージを回す。
    ''' </summary>
    Public Shared Sub Press(ByVal c As Control)
        ' The centre of the control, in screen coordinates.
        PressAt(c.PointToScreen(New Point(c.Width \ 2, c.Height \ 2)))
    End Sub

    ''' <summary>メニューの項目をマウスでクリックする。</summary>
    Public Shared Sub Press(ByVal item As ToolStripItem)
        PressAt(item.Owner.PointToScreen(New Point(item.Bounds.X + item.Bounds.Width \ 2, item.Bounds.Y + item.Bounds.Height \ 2)))
    End Sub

    ''' <summary>画面の点 p をマウスでクリックする。</summary>
    Public Shared Sub PressAt(ByVal p As Point)
        ' Messages keep being pumped while xdotool runs, so the click and any dialog it opens get
        ' handled.
        Using x As Process = Process.Start(New ProcessStartInfo("xdotool", String.Format("mousemove {0} {1} click 1", p.X, p.Y)) With {.UseShellExecute = False})
            While Not x.HasExited
                Application.DoEvents()
            End While
        End Using
        ' About 200 ms more pumping, so the handlers started by the click can finish.
        For i As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopped before it is disposed, so no answer runs after the Using block ends.
        m_Timer.Stop()
        m_Timer.Dispose()
    End Sub
End Class
