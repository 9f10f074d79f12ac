' Scans tag markup one token at a time and supplies character tests, unit conversions, font and
' title lookups and string helpers. GetToken reads at a caller-held 1-based pointer, hands a '<'
' to RecogniseTag and returns a tag code, PCDATA, WHITESPACE or ENDDATA while advancing the
' pointer. A recognised tag leaves the pointer just after its name, so the caller then reads
' attributes with ParseAttribute and ParseValue or skips them with SwallowAttributes. UnGetToken
' rewinds to the position GetToken saved. All state travels through ByRef pointers; the class
' holds no fields.
Imports System.Runtime.CompilerServices

''' <summary>
''' Shared helpers for parsing the tag markup and converting units and text. Buffer pointers are
''' 1-based. A read past the end gives "", as StrIncPre does.
''' </summary>
Public Class mdlTools
  ' Text recogniser state codes
  Public Const WHITESPACE As Short = (-3)
  ''' <summary>
  ''' Returned by GetToken for one ordinary character, and by RecogniseTag when '&lt;' is not
  ''' followed by '/', '!', '?', '&gt;' or a letter, so that '&lt;' is then read as text.
  ''' </summary>
  Public Const PCDATA As Short = (-2)
  ''' <summary>
  ''' GetToken returns this once the pointer is past the end of the buffer.
  ''' </summary>
  Public Const ENDDATA As Short = (-1)
  Public Const ENDTAG As Short = &H80S

  ' Tag codes
  Public Const UNKNOWN As Short = 0
  ''' <summary>
  ''' These codes come back from RecogniseTag through GetToken; UNKNOWN (0) is returned for a tag
  ''' whose name RecogniseTag does not match.
  ''' </summary>
  Public Const TAG_BR As Short = 24
  Public Const TAG_TABLE As Short = 43
  Public Const TAG_TR As Short = 44
  Public Const TAG_TH As Short = 45
  Public Const TAG_TD As Short = 46
  Public Const TAG_SUP As Short = 56
  Public Const TAG_SUB As Short = 57
  Public Const TAG_COLWIDTH As Short = 71
  Public Const TAG_TOH As Short = 72
  Public Const TAG_TOF As Short = 73
  Public Const TAG_HEADER As Short = 74
  Public Const TAG_LOOP As Short = 75
  Public Const TAG_FOTTER As Short = 76
  Public Const TAG_TL As Short = 77
  Public Const TAG_UPL As Short = 78
  Public Const TAG_UDL As Short = 79

  ''' <summary>
  ''' Returns the serif face name for fontSerif and the other face name for every other value.
  ''' </summary>
  Public Shared Function GetFontName(ByVal nFontFace As mdlDefinesT.ENUM_FONTTYPEFACE) As String
    If nFontFace = mdlDefinesT.ENUM_FONTTYPEFACE.fontSerif Then
      Return "ＭＳ 明朝"
    Else
      Return "ＭＳ ゴシック"
    End If
  End Function
  ''' <summary>
  ''' Any mode other than Word, HTML or PDF gets the preview title.
  ''' </summary>
  Public Shared Function GetProgTitle(ByVal Mode As mdlDefinesT.ENUM_RUNMODE) As String
    Dim wMsg As String

    If Mode = mdlDefinesT.ENUM_RUNMODE.runModeWord Then
      wMsg = "WORD出力"
    ElseIf Mode = mdlDefinesT.ENUM_RUNMODE.runModeHtml Then
      wMsg = "HTML出力"
    ElseIf Mode = mdlDefinesT.ENUM_RUNMODE.runModePdf Then
      wMsg = "PDF出力"
    Else
      wMsg = "プレビュー"
    End If
    Return wMsg
  End Function
  Public Shared Function IsDirSep(ByVal ch As String) As Boolean
    IsDirSep = (ch = "\" Or ch = "/")
  End Function
  Public Shared Function maxi(ByVal a As Integer, ByVal b As Integer) As Integer
    maxi = IIf((a > b), a, b)
  End Function
  Public Shared Function mini(ByVal a As Integer, ByVal b As Integer) As Integer
    mini = IIf((a < b), a, b)
  End Function
  ''' <summary>
  ''' Reads an attribute name starting at nBufPnt and leaves the pointer on the character that ended
  ''' it ('=', blank, ',', '&gt;' or end). Leading blanks are not skipped, so a pointer on a blank
  ''' yields "" with nLeng 0.
  ''' </summary>
  Public Shared Function ParseAttribute(ByVal strBuf As String, _
    ByRef nBufPnt As Integer, _
    ByRef nLeng As Integer) As String
    Dim ch As String
    Dim cp As Integer
    Dim wLen As Integer
    Dim wRet As String

    ' Steps over a separator left by the previous tag name or value so the name starts on the next
    ' character.
    ch = Mid(strBuf, nBufPnt, 1)
    If ch = ">" Or ch = "," Then
      StrIncPre(strBuf, nBufPnt)
    End If
    cp = nBufPnt
    wLen = 0
    Do
      ch = Mid(strBuf, nBufPnt, 1)
      ' The empty test must come before IsWhite, because Asc raises on an empty string at the end
      ' of the buffer.
      If ch = ">" Or ch = "" Or ch = "," Then Exit Do
      If ch = "=" Or IsWhite(ch) Then Exit Do
      wLen = wLen + 1
      StrIncPre(strBuf, nBufPnt)
    Loop
    If wLen > 0 Then
      wRet = strBuf.Substring(cp - 1, wLen)
    Else
      wRet = ""
    End If
    nLeng = wLen

    Return wRet
  End Function
  ''' <summary>
  ''' Expects the pointer after an attribute name; skips blanks, requires '=', skips blanks again
  ''' and reads a quoted or bare value. For width="12 mm"&gt; it returns "12 mm", nLeng 5, and
  ''' leaves the pointer on '&gt;'.
  ''' </summary>
  Public Shared Function ParseValue(ByVal strBuf As String, _
    ByRef nBufPnt As Integer, _
    ByRef nLeng As Integer) As String

    Dim ch, qch As String

    Dim cp As Integer
    Dim wRet As String

    Dim fcc As Integer
    fcc = Len(strBuf)
    nLeng = 0
    ch = Mid(strBuf, nBufPnt, 1)
    Do While (IsWhite(ch))
      ch = StrIncPre(strBuf, nBufPnt)
    Loop
    ' Without '=' the attribute has no value; "" is returned with the pointer on the first
    ' non-blank character.
    If ch <> "=" Then
      wRet = ""
      Return wRet
    End If
    StrIncPre(strBuf, nBufPnt)
    ch = Mid(strBuf, nBufPnt, 1)
    Do While (IsWhite(ch))
      ch = StrIncPre(strBuf, nBufPnt)
    Loop
    ' Single and double quotes both work; the opening quote is consumed and the same character is
    ' needed to close it.
    If ch = """" Or ch = "'" Then
      qch = ch
      StrIncPre(strBuf, nBufPnt)
    Else
      qch = ""
    End If
    cp = nBufPnt
    Do
      ch = Mid(strBuf, nBufPnt, 1)
      ' At the end of the buffer a bare value is kept, but an unterminated quoted value gives "".
      If ch = "" Then
        If qch = "" Then
          Exit Do
        Else
          wRet = ""
          Return wRet
        End If
      End If
      ' A comma after a bare value is consumed so the next ParseAttribute starts on the following
      ' name; '>' and blanks are left in place. Inside quotes commas, blanks and '>' are part of
      ' the value.
      If ch = "," AndAlso qch = "" Then
        StrIncPre(strBuf, nBufPnt)
        Exit Do
      End If
      If IsWhite(ch) AndAlso qch = "" Then
        Exit Do
      End If
      If qch <> "" Then
        If ch = qch Then
          StrIncPre(strBuf, nBufPnt)
          Exit Do
        End If
      Else
        If ch = ">" Then
          Exit Do
        End If
      End If
      nLeng = nLeng + 1
      StrIncPre(strBuf, nBufPnt)
    Loop
    wRet = strBuf.Substring(cp - 1, nLeng)
    Return wRet
  End Function
  ''' <summary>
  ''' Accepts space, LF, tab, FF, CR and the full-width space; the argument must be non-empty
  ''' because Asc raises on "".
  ''' </summary>
  Public Shared Function IsWhite(ByVal ch As String) As Boolean
    Dim c As Short
    c = Asc(ch)
    Return c = &H20S Or c = &HAS Or c = &H9S Or c = &HCS Or c = &HDS Or ch = "　"
  End Function
  Public Shared Function IsDigit(ByVal ch As String) As Boolean
    Dim c As Short
    c = Asc(ch)
    Return ((&H30S <= c And c <= &H39S))
  End Function
  Public Shared Function IsAlpha(ByVal ch As String) As Boolean
    Dim c As Short
    c = Asc(ch)
    Return ((&H41S <= c And c <= &H5AS) Or (&H61S <= c And c <= &H7AS))
  End Function
  ''' <summary>
  ''' Copies single-byte characters unchanged and writes each character that is two bytes in
  ''' Shift_JIS as two RTF \'hh escapes in lower-case hex.
  ''' </summary>
  Public Shared Function StrRtfCode(ByVal strText As String) As String
    Dim strHex As String
    Dim strBuf As String
    Dim fcc As Short
    Dim fLen As Short
    Dim i As Short
    Dim wRet As String

    wRet = ""
    fLen = strText.Length
    For i = 1 To fLen
      strBuf = strText.Substring(i - 1, 1)
      fcc = VB6Convert.LenB(strBuf)
      If fcc = 2 Then
        ' Asc gives the two-byte code as one number, so its four hex digits split into lead and
        ' trail byte: a code of &H82A0 becomes \'82\'a0.
        strHex = LCase(Hex(Asc(strBuf)))
        wRet = wRet & "\'" & VB6Convert.MidB(strHex, 1, 2)
        wRet = wRet & "\'" & VB6Convert.MidB(strHex, 3, 2)
      Else
        wRet = wRet & strBuf
      End If

    Next i

    Return wRet

  End Function
  ''' <summary>
  ''' Moves back first and then reads; at position 0 or below it returns "" but still decrements.
  ''' </summary>
  Public Shared Function StrDecPre(ByVal strBuf As String, ByRef npnt As Integer) As String
    Dim wRet As String
    npnt = npnt - 1
    If npnt > 0 Then
      wRet = strBuf.Substring(npnt - 1, 1)
    Else
      wRet = ""
    End If
    Return wRet
  End Function
  ''' <summary>
  ''' Reads at the current position, then moves back one.
  ''' </summary>
  Public Shared Function StrDecPost(ByVal strBuf As String, ByRef npnt As Integer) As String
    Dim wRet As String
    If npnt > 0 Then
      wRet = strBuf.Substring(npnt - 1, 1)
    Else
      wRet = ""
    End If
    npnt = npnt - 1
    Return wRet
  End Function
  ''' <summary>
  ''' Moves forward first and then reads, so calling it for its side effect advances the pointer by
  ''' one even at the end.
  ''' </summary>
  Public Shared Function StrIncPre(ByVal strBuf As String, ByRef npnt As Integer) As String
    Dim wRet As String
    npnt = npnt + 1
    If npnt <= strBuf.Length Then
      wRet = strBuf.Substring(npnt - 1, 1)
    Else
      wRet = ""
    End If
    Return wRet
  End Function
  ''' <summary>
  ''' Saves the start position in nLastBufPnt for UnGetToken, then returns one token and advances
  ''' nBufPnt past it. strTokenVal holds only the first character read, '&lt;' for tags.
  ''' </summary>
  Public Shared Function GetToken(ByRef strBuf As String, _
    ByRef nBufPnt As Integer, _
    ByRef nEndTag As Short, _
    ByRef nLastBufPnt As Integer, _
    ByRef strTokenVal As String) As Short
    Dim ch As String

    Dim nTagLen As Short
    Dim Tag As Integer
    Dim wRet As Short

    nLastBufPnt = nBufPnt
    ch = Mid(strBuf, nBufPnt, 1)
    strTokenVal = ch
    If ch = "<" Then
      Tag = RecogniseTag(strBuf, nBufPnt, nEndTag, nTagLen)
      ' UNKNOWN is not PCDATA, so an unrecognised tag is still consumed as a tag.
      If Tag <> PCDATA Then
        ' nTagLen covers '<', any '/' and the name, so the pointer stops on the first character
        ' after the name, usually a blank or '>'.
        nBufPnt = nBufPnt + nTagLen
        wRet = CShort(Tag)
        Return wRet
      End If
    End If
    nEndTag = 0
    ' String comparison makes "" sort below " ", so this branch catches both the end of data and
    ' control characters.
    If (ch <= " ") Then
      If ch = vbNullString Then
        wRet = ENDDATA
      Else
        StrIncPre(strBuf, nBufPnt)
        wRet = WHITESPACE
      End If
    Else
      StrIncPre(strBuf, nBufPnt)
      wRet = PCDATA
    End If
    Return wRet
  End Function
  Public Shared Sub SwallowAttributes(ByVal strBuf As String, ByRef nBufPnt As Integer)
    Dim ch As String
    ch = Mid(strBuf, nBufPnt, 1)
    Do While ch <> vbNullString And ch <> ">"
      ch = StrIncPre(strBuf, nBufPnt)
    Loop
    If ch = ">" Then StrIncPre(strBuf, nBufPnt)
  End Sub
  ''' <summary>
  ''' Measures the tag name after '&lt;' and an optional '/', and matches it case-insensitively by
  ''' first letter and exact length. For "&lt;/td&gt;" at position 1 the scan stops at 5, giving
  ''' nTagLen 4, nEndTag 1, name length 2 and TAG_TD.
  ''' </summary>
  Public Shared Function RecogniseTag(ByVal strBuf As String, ByRef nBufPnt As Integer, ByRef nEndTag As Short, ByRef nTagLen As Short) As Integer
    Dim ch As String
    Dim nLtagLen As Integer
    Dim nTagPnt As Integer
    Dim sTag As String
    Dim wRet As Integer

    nTagPnt = nBufPnt + 1
    nEndTag = 0
    ch = strBuf.Substring(nTagPnt - 1, 1)
    If ch = "/" Then
      nEndTag = 1
      ch = StrIncPre(strBuf, nTagPnt)
    End If

    ' After '!' or '?' that character is counted into the name, so the first-letter test below
    ' fails and the result is UNKNOWN.
    If ch = "!" Or ch = "?" Then
      ch = StrIncPre(strBuf, nTagPnt)
    ElseIf ch <> ">" And IsAlpha(ch) = False Then
      wRet = PCDATA
      Return wRet
    End If

    ch = strBuf.Substring(nTagPnt - 1, 1)
    Do
      If Not IsAlpha(ch) And Not IsDigit(ch) Then
        Exit Do
      End If
      ch = StrIncPre(strBuf, nTagPnt)
    Loop

    ' nTagLen is measured from '<'; removing the '/' flag and the '<' leaves the name length, and
    ' stepping back by it finds the name's first character.
    nTagLen = CShort(nTagPnt - nBufPnt)
    nLtagLen = nTagLen - nEndTag - 1
    nTagPnt = nTagPnt - nLtagLen
    ch = strBuf.Substring(nTagPnt - 1, 1).ToLower

    sTag = ""
    If 0 < nLtagLen Then sTag = strBuf.Substring(nTagPnt - 1, nLtagLen)
    ' Exact length checks mean that "tdx" or "tables" fall through to UNKNOWN.
    If IsAlpha(ch) Then
      If ch = "c" Then
        If nLtagLen = 8 And Strnicmp(sTag, "colwidth", CShort(nLtagLen)) = 0 Then
          wRet = TAG_COLWIDTH
          Return wRet
        End If
      ElseIf ch = "f" Then
        If nLtagLen = 6 And Strnicmp(sTag, "fotter", CShort(nLtagLen)) = 0 Then
          wRet = TAG_FOTTER
          Return wRet
        End If
      ElseIf ch = "h" Then
        If nLtagLen = 6 And Strnicmp(sTag, "header", CShort(nLtagLen)) = 0 Then
          wRet = TAG_HEADER
          Return wRet
        End If
      ElseIf ch = "l" Then
        If nLtagLen = 4 And Strnicmp(sTag, "loop", CShort(nLtagLen)) = 0 Then
          wRet = TAG_LOOP
          Return wRet
        End If
      ElseIf ch = "s" Then
        If nLtagLen = 3 And Strnicmp(sTag, "sub", CShort(nLtagLen)) = 0 Then
          wRet = TAG_SUB
          Return wRet
        ElseIf nLtagLen = 3 And Strnicmp(sTag, "sup", CShort(nLtagLen)) = 0 Then
          wRet = TAG_SUP
          Return wRet
        End If
      ElseIf ch = "t" Then
        If nLtagLen = 2 Then
          If Strnicmp(sTag, "td", CShort(nLtagLen)) = 0 Then
            wRet = TAG_TD
            Return wRet
          ElseIf Strnicmp(sTag, "tl", CShort(nLtagLen)) = 0 Then
            wRet = TAG_TL
            Return wRet
          End If
        ElseIf nLtagLen = 3 Then
          If Strnicmp(sTag, "toh", CShort(nLtagLen)) = 0 Then
            wRet = TAG_TOH
            Return wRet
          ElseIf nLtagLen = 3 And Strnicmp(sTag, "tof", CShort(nLtagLen)) = 0 Then
            wRet = TAG_TOF
            Return wRet
          End If
        ElseIf nLtagLen = 5 Then
          If Strnicmp(sTag, "table", CShort(nLtagLen)) = 0 Then
            wRet = TAG_TABLE
            Return wRet
          End If
        End If
      ElseIf ch = "u" Then
        If nLtagLen = 3 And Strnicmp(sTag, "udl", CShort(nLtagLen)) = 0 Then
          wRet = TAG_UDL
          Return wRet
        ElseIf nLtagLen = 3 And Strnicmp(sTag, "upl", CShort(nLtagLen)) = 0 Then
          wRet = TAG_UPL
          Return wRet
        End If
      End If
    End If

    wRet = UNKNOWN
    Return wRet
  End Function
  ''' <summary>
  ''' Reads, then advances. Past the end it reads "".
  ''' </summary>
  Public Shared Function StrIncPost(ByRef strBuf As String, ByRef npnt As Integer) As String
    Dim wRet As String
    wRet = Mid(strBuf, npnt, 1)
    npnt = npnt + 1
    Return wRet
  End Function
  ''' <summary>
  ''' Compares the first nLen characters of String1 with String2 ignoring case in the current
  ''' culture; 0 means equal. String1 needs at least nLen characters.
  ''' </summary>
  Public Shared Function Strnicmp(ByVal String1 As String, _
    ByVal String2 As String, _
    ByVal nLen As Short) As Short
    Return CType(String.Compare(String1.Substring(0, nLen), String2, StringComparison.CurrentCultureIgnoreCase), Short)
  End Function
  ''' <summary>
  ''' Exchanges the two references through Object parameters.
  ''' </summary>
  Public Shared Sub Swap(ByRef a As Object, ByRef b As Object)
    Dim temp As Object
    temp = a
    a = b
    b = temp

  End Sub
  ''' <summary>
  ''' Trims white space first and null characters second, so "\0 x" becomes " x": white space behind
  ''' a null survives.
  ''' </summary>
  Public Shared Function TrimEx(ByVal wStr As String) As String
    Dim cA() As Char
    Dim wOut As String

    wOut = wStr.Trim
    ReDim cA(0)
    cA(0) = CChar(vbNullChar)
    wOut = wOut.TrimStart(cA)
    wOut = wOut.TrimEnd(cA)
    Return wOut
  End Function
  ''' <summary>
  ''' There are 1440 twips per inch and 25.4 mm per inch, so 1440 twips gives 25.4 mm.
  ''' </summary>
  Public Shared Function twips_to_mm(ByVal nValueOfTwips As Integer) As Double
    Return ((CDbl(nValueOfTwips) / 1440.0) * 25.4#)
  End Function
  ''' <summary>
  ''' Rewinds only to the start of the token read by the last GetToken; a second call does not go
  ''' further back.
  ''' </summary>
  Public Shared Sub UnGetToken(ByRef nBufPnt As Integer, ByRef nLastBufPnt As Integer)
    nBufPnt = nLastBufPnt
  End Sub
  ''' <summary>
  ''' 10 mm gives 10 × 1440 / 25.4 ≈ 566.93 twips; the result is not rounded.
  ''' </summary>
  Public Shared Function mm_to_twips(ByVal nValueOfMm As Integer) As Double
    Return (nValueOfMm * (1440 / 25.4))
  End Function
  '*****************************************************************************
  '* 関数名定義
  '*          :StrCompLenR
  '* 機能説明 :文字列の終端指定比較　Vb6.String Compare互換用
  '******************************************************************************
  Public Shared Function StrCompLenR(ByVal ss1 As String, startindex As Integer, ByVal ss2 As String) As Integer
    ' startindex is 0-based. The ss2.Length characters of ss1 from startindex are compared with
    ' ss2. For ("abcdef", 4, "ef") the result is 0, while startindex 5 runs past the end and gives
    ' -1, the same value as a slice that sorts lower.
    Dim p1 As Integer = ss2.Length
    Dim p2 As Integer = ss1.Length
    If p2 < p1 Then
      '比較元終端指定は範囲外
      Return -1
    End If
    If p2 < (startindex + p1) Then
      '比較元開始位置と比較終端位置を計算して終端が越えた値が指定されている場合
      Return -1
    End If

    Return String.Compare(ss1.Substring(startindex, p1), ss2)

  End Function
  ''' <summary>
  ''' Same check as the overload above, but the slice is compared with the given StringComparison
  ''' instead of the default culture-sensitive, case-sensitive compare.
  ''' </summary>
  Public Shared Function StrCompLenR(ByVal ss1 As String, startindex As Integer, ByVal ss2 As String, comparisonType As StringComparison) As Integer
    Dim p1 As Integer = ss2.Length
    Dim p2 As Integer = ss1.Length
    If p2 < p1 Then
      '比較元終端指定は範囲外
      Return -1
    End If
    If p2 < (startindex + p1) Then
      '比較元開始位置と比較終端位置を計算して終端が越えた値が指定されている場合
      Return -1
    End If

    Return String.Compare(ss1.Substring(startindex, p1), ss2, comparisonType)

  End Function
End Class
