' Windows の gdi32 のペンと線の関数 (CreatePen, SelectObject, MoveToEx, LineTo, DeleteObject) の代替 (stand-in)。
' gdi32 はこの機械に無い。frmTable.DrawCell の hDC は e.Graphics.GetHdc を Integer に入れた値で
' (64 ビットの Mono では下位 32 ビットだけが残る)、ポインタとしては使えない。そこで描く側
' (C1FlexGrid の代替) が OwnerDrawCell の間だけ、AppDomain のデータ "HDC" の Hashtable に
' その Integer → Graphics を登録しておき、ここではそれを引いて System.Drawing で線を描く。
' ペンはここの表の番号 (ハンドル) で持つ。DC ごとに選んだペンと現在位置を持つ。
Partial Public Module ImportLib

    Private Class GdiDC
        Public g As Graphics
        Public hPen As Integer          ' 0 は DC 既定の黒い 1 ピクセルのペン
        Public pt As Point
    End Class

    Private m_GdiPens As New Dictionary(Of Integer, Pen)
    Private m_GdiPenNext As Integer = &H1000
    Private m_GdiDCs As New Dictionary(Of Integer, GdiDC)

    ''' <summary>hDC に登録された Graphics の DC を返す (登録が無ければ Nothing)。</summary>
    Private Function GdiGetDC(ByVal hDC As Integer) As GdiDC
        Dim tbl As Hashtable = TryCast(AppDomain.CurrentDomain.GetData("HDC"), Hashtable)
        Dim g As Graphics = Nothing
        Dim dc As GdiDC = Nothing
        If tbl IsNot Nothing Then g = TryCast(tbl(hDC), Graphics)
        If g Is Nothing Then Return Nothing
        If m_GdiDCs.TryGetValue(hDC, dc) AndAlso dc.g Is g Then Return dc

        ' 新しく登録された DC。登録の外れた古い DC は忘れる
        For Each n As Integer In New List(Of Integer)(m_GdiDCs.Keys)
            If tbl(n) IsNot m_GdiDCs(n).g Then m_GdiDCs.Remove(n)
        Next
        dc = New GdiDC With {.g = g}
        m_GdiDCs(hDC) = dc
        Return dc
    End Function

    ''' <summary>実線のペンを作る。nWidth 0 は 1 ピクセル、crColor は &amp;H00BBGGRR。</summary>
    Public Function CreatePen(ByVal nPenStyle As Integer, ByVal nWidth As Integer, ByVal crColor As Integer) As Integer
        m_GdiPenNext += 1
        m_GdiPens(m_GdiPenNext) = New Pen(Color.FromArgb(crColor And &HFF, (crColor >> 8) And &HFF, (crColor >> 16) And &HFF), Math.Max(nWidth, 1))
        Return m_GdiPenNext
    End Function

    ''' <summary>ペンを DC に選び、前に選ばれていたペンを返す。</summary>
    Public Function SelectObject(ByVal hDC As Integer, ByVal hObject As Integer) As Integer
        Dim dc As GdiDC = GdiGetDC(hDC)
        If dc Is Nothing Then Return 0
        SelectObject = dc.hPen
        dc.hPen = hObject
    End Function

    ''' <summary>現在位置を (x, y) にし、前の位置を lpPoint に返す。</summary>
    Public Function MoveToEx(ByVal hDC As Integer, ByVal x As Integer, ByVal y As Integer, ByRef lpPoint As POINTAPI) As Integer
        Dim dc As GdiDC = GdiGetDC(hDC)
        If dc Is Nothing Then Return 0
        lpPoint.x = dc.pt.X
        lpPoint.y = dc.pt.Y
        dc.pt = New Point(x, y)
        Return 1
    End Function

    ''' <summary>選ばれたペンで現在位置から (x, y) まで線を引き、現在位置を (x, y) にする。</summary>
    Public Function LineTo(ByVal hDC As Integer, ByVal x As Integer, ByVal y As Integer) As Integer
        Dim dc As GdiDC = GdiGetDC(hDC)
        Dim pn As Pen = Nothing
        If dc Is Nothing Then Return 0
        If Not m_GdiPens.TryGetValue(dc.hPen, pn) Then pn = Pens.Black
        ' 呼び出し側の GetHdc で Graphics は塞がっている (そのままでは描けない) ので、描く間だけ開け、
        ' GetHdc したままに戻す (Windows と同じく、呼び出し側が ReleaseHdc する)
        dc.g.ReleaseHdc()
        dc.g.DrawLine(pn, dc.pt.X, dc.pt.Y, x, y)
        dc.g.GetHdc()
        dc.pt = New Point(x, y)
        Return 1
    End Function

    ''' <summary>ペンを捨てる。</summary>
    Public Function DeleteObject(ByVal hObject As Integer) As Integer
        Dim pn As Pen = Nothing
        If Not m_GdiPens.TryGetValue(hObject, pn) Then Return 0
        m_GdiPens.Remove(hObject)
        pn.Dispose()
        Return 1
    End Function

End Module
