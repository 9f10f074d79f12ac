' Tokenizer and helper routines for an HTML-like markup with custom table tags. Every parsing
' routine works on a 1-based cursor into the text, passed ByRef, which the StrInc/StrDec helpers
' move one character at a time. GetToken reads one token at the cursor and uses RecogniseTag to
' map a tag name to one of the TAG_ codes. It stores the start position so UnGetToken can step
' back one token. After a tag, ParseAttribute and ParseValue read name=value pairs from the same
' cursor. SwallowAttributes skips to just past the ">". The remaining members are font and title
' lookups, character tests, RTF escaping, trimming and conversion between twips and millimetres.
Imports PrinterLib

Module mdlTools

    ''' <summary>
    ''' The three negative codes are GetToken's results for text, whitespace and end of input. They
    ''' sit below zero, so they cannot clash with the tag codes RecogniseTag returns.
    ''' </summary>
    Public Const WHITESPACE As Short = -3
    Public Const PCDATA As Short = -2
    Public Const ENDDATA As Short = -1
    Public Const ENDTAG = &H80S
    ''' <summary>
    ''' RecogniseTag returns UNKNOWN for a tag it does not match, for example "&lt;br&gt;" or
    ''' "&lt;!--". GetToken still moves the cursor past the name in that case.
    ''' </summary>
    Public Const UNKNOWN = &H0S
    Public Const TAG_BR = &H18S
    Public Const TAG_TABLE = &H2BS
    Public Const TAG_TR = &H2CS
    Public Const TAG_TH = &H2DS
    Public Const TAG_TD = &H2ES
    Public Const TAG_SUP = &H38S        '上付
    Public Const TAG_SUB = &H39S        '下付
    Public Const TAG_COLWIDTH = &H47S   '列幅指定用
    Public Const TAG_TOH = &H48S        'ヘッダータイトル指定
    Public Const TAG_TOF = &H49S        'フッダータイトル指定
    Public Const TAG_HEADER = &H4AS     'ヘッダーフォーマット
    Public Const TAG_LOOP = &H4BS       'LoopData
    Public Const TAG_FOTTER = &H4CS     'フッダーフォーマット
    Public Const TAG_TL = &H4DS         '罫線指定
    Public Const TAG_UPL = &H4ES        '上線指定
    Public Const TAG_UDL = &H4FS        '下線指定

    ''' <summary>
    ''' Any typeface value other than FONT_MINCHO falls back to the Gothic font name.
    ''' </summary>
    Public Function GetFontName(ByVal nFontFace As ENUM_FONTTYPEFACE) As String
        If nFontFace = ENUM_FONTTYPEFACE.FONT_MINCHO Then
            GetFontName = "ＭＳ 明朝"
        Else
            GetFontName = "ＭＳ ゴシック"
        End If
    End Function

    Public Function GetProgTitle() As String
        ' A run mode that is not one of the three output modes gets the preview title.
        If g_nRunMode = ENUM_RUNMODE.RUNMODE_WORD Then
            GetProgTitle = "WORD出力"
        ElseIf g_nRunMode = ENUM_RUNMODE.RUNMODE_HTML Then
            GetProgTitle = "HTML出力"
        ElseIf g_nRunMode = ENUM_RUNMODE.RUNMODE_PDF Then
            GetProgTitle = "PDF出力"
        Else
            GetProgTitle = "プレビュー"
        End If
    End Function

    '   機能  : DirSep
    '   説明  : 文字がディレクトリセパレータかどうかの判断
    '   引数  : 
    '   戻り値: なし
    Public Function IsDirSep(ByVal ch As String) As Boolean
        IsDirSep = (ch = "\" Or ch = "/")
    End Function

    '------------------------------------------------------
    '　　関数名：int maxi(int, int)
    '    機能　：引数のデカイ方
    '------------------------------------------------------
    Public Function maxi(ByVal a As Integer, ByVal b As Integer) As Integer
        ' IIf evaluates both arguments and returns an Object, so CInt converts the result back.
        ' When the values are equal, b is returned.
        maxi = CInt(IIf(a > b, a, b))
    End Function

    Public Function mini(ByVal a As Integer, ByVal b As Integer) As Integer
        mini = CInt(IIf(a < b, a, b))
    End Function

    ''' <summary>
    ''' Reads an attribute name starting at the cursor. It stops at "&gt;", ",", "=", whitespace or
    ''' the end of the text, and leaves the cursor on the stopping character. nLeng receives the
    ''' name's length. For "a=5&gt;" with the cursor on "a", it returns "a" with nLeng 1, and the
    ''' cursor is left on "=" for ParseValue.
    ''' </summary>
    Public Function ParseAttribute(ByVal strBuf As String, ByRef nBufPnt As Integer, ByRef nLeng As Integer) As String
        Dim ch As String
        Dim nPnt As Integer
        Dim nLen As Integer
        ch = Mid(strBuf, nBufPnt, 1)
        ' A leading ">" or "," is skipped first, so a call can start right after a tag name or
        ' after the previous value's separator.
        If ch = ">" Or ch = "," Then
            StrIncPre(strBuf, nBufPnt)
        End If

        nPnt = nBufPnt
        nLen = 0
        Do
            ch = Mid(strBuf, nBufPnt, 1)
            ' The check for "" comes before IsWhite, so the end of the text stops the loop without
            ' passing an empty string to IsWhite.
            If ch = ">" Or ch = "" Or ch = "," Then
                Exit Do
            ElseIf ch = "=" Or IsWhite(ch) Then
                Exit Do
            Else
                nLen = nLen + 1
            End If
            StrIncPre(strBuf, nBufPnt)
        Loop
        If nLen > 0 Then
            ParseAttribute = strBuf.Substring(nPnt - 1, nLen)
        Else
            ParseAttribute = ""
        End If
        nLeng = nLen
    End Function

    ''' <summary>
    ''' Reads "= value" at the cursor and returns the value text. nLeng receives its length. If the
    ''' next non-blank character is not "=", the result is "" and the cursor stays on that
    ''' character. The value may be wrapped in double or single quotes.
    ''' </summary>
    Public Function ParseValue(ByVal strBuf As String, ByRef nBufPnt As Integer, ByRef nLeng As Integer) As String
        Dim nLen As Integer     'Value文字数
        Dim nPnt As Integer     'Value文字ｽﾀｰﾄ位置
        Dim s As String
        Dim sKey As String
        nLen = Len(strBuf)
        nLeng = 0
        s = Mid(strBuf, nBufPnt, 1)
        Do While (IsWhite(s))
            s = StrIncPre(strBuf, nBufPnt)
        Loop
        If s <> "=" Then
            ParseValue = ""
        Else
            s = StrIncPre(strBuf, nBufPnt)
            Do While (IsWhite(s))
                s = StrIncPre(strBuf, nBufPnt)
            Loop
            ' sKey holds the opening quote, or "" for an unquoted value. While it is set, every
            ' character except the matching quote belongs to the value, including ">", "," and
            ' spaces.
            If s = """" Or s = "'" Then
                sKey = s
                s = StrIncPre(strBuf, nBufPnt)
            Else
                sKey = ""
            End If
            nPnt = nBufPnt
            Do
                s = Mid(strBuf, nBufPnt, 1)
                ' At the end of the text an unquoted value simply ends. A quote that is never
                ' closed makes the whole result "".
                If s = "" Then
                    If sKey = "" Then
                        Exit Do
                    Else
                        ParseValue = ""
                        Exit Function
                    End If
                ElseIf s = "," AndAlso sKey = "" Then
                    ' An unquoted comma ends the value and is consumed, so the cursor moves on to
                    ' the next item. Whitespace and ">" end it without being consumed.
                    s = StrIncPre(strBuf, nBufPnt)
                    Exit Do
                ElseIf IsWhite(s) AndAlso sKey = "" Then
                    Exit Do
                ElseIf sKey <> "" Then
                    ' The closing quote is consumed but not counted. For '= "a b">' the result is
                    ' "a b" with nLeng 3, and the cursor is left on ">".
                    If s = sKey Then
                        s = StrIncPre(strBuf, nBufPnt)
                        Exit Do
                    End If
                ElseIf s = ">" Then
                    Exit Do
                Else
                End If
                nLeng = nLeng + 1
                s = StrIncPre(strBuf, nBufPnt)
            Loop
            ' nPnt is 1-based, hence the -1 when converting to Substring's 0-based index.
            ParseValue = strBuf.Substring(nPnt - 1, nLeng)
        End If

    End Function

    '------------------------------------------------------
    '　　関数名：is_white(int)
    '    機能　：空白、改行、タブ、フォームフィードでtrue
    '------------------------------------------------------
    Function IsWhite(ByVal ch As String) As Boolean
        Dim n As Short
        n = CType(Asc(ch), Short)
        ' Besides the ASCII space, LF, tab, form feed and CR, the full-width ideographic space
        ' counts as whitespace.
        IsWhite = n = Asc(" ") Or n = Asc(ControlChars.Lf) Or n = Asc(ControlChars.Tab) _
        Or n = Asc(ControlChars.FormFeed) Or n = Asc(ControlChars.Cr) Or ch = "　"
    End Function

    Public Function IsDigit(ByVal ch As String) As Boolean
        Dim lch As Short
        lch = Asc(ch)
        ' Only the ASCII digits 0 to 9 count; IsAlpha likewise accepts only the ASCII letters A to
        ' Z and a to z.
        IsDigit = Asc("0") <= lch And lch <= Asc("9")
    End Function

    Public Function IsAlpha(ByVal ch As String) As Boolean
        Dim lch As Short
        lch = Asc(ch)
        IsAlpha = (Asc("A") <= lch And lch <= Asc("Z")) Or (Asc("a") <= lch And lch <= Asc("z"))
    End Function
    '　　関数名：StrRtrCode
    '    機能　：RTFに対応した形式に変換する
    Public Function StrRtfCode(ByVal strText As String) As String
        ' Characters that VB6Convert.LenB measures as 2 bytes are written as two RTF \'hh escapes.
        ' Each escape is built from a piece of the lower-case hex of Asc(ch). All other characters
        ' are copied unchanged.
        Dim ls As Short
        Dim n As Short
        Dim strBuf As Short
        Dim strHex As String
        Dim strDst As String
        Dim ch As String
        strDst = ""
        n = strText.Length
        For ls = 1 To n
            ch = strText.Substring(ls - 1, 1)
            strBuf = VB6Convert.LenB(ch)
            If strBuf = 2 Then
                strHex = LCase(Hex(Asc(ch)))
                strDst = strDst & "\'" & VB6Convert.MidB(strHex, 1, 2)
                strDst = strDst & "\'" & VB6Convert.MidB(strHex, 3, 2)
            Else
                strDst = strDst & ch
            End If
        Next
        StrRtfCode = strDst
    End Function

    ''' <summary>
    ''' Moves back first, then returns the character at the new position. At or before position 0 it
    ''' returns "", but the cursor is still decremented.
    ''' </summary>
    Public Function StrDecPre(ByRef strBuf As String, ByRef npnt As Integer) As String
        npnt = npnt - 1
        If npnt > 0 Then
            StrDecPre = strBuf.Substring(npnt - 1, 1)
        Else
            StrDecPre = ""
        End If
    End Function

    ''' <summary>
    ''' Returns the current character, or "" when the cursor is 0 or less, and then moves the cursor
    ''' back by one.
    ''' </summary>
    Public Function StrDecPost(ByRef strBuf As String, ByRef npnt As Integer) As String
        If npnt > 0 Then
            StrDecPost = strBuf.Substring(npnt - 1, 1)
        Else
            StrDecPost = ""
        End If
        npnt = npnt - 1
    End Function

    ''' <summary>
    ''' Pre-increment: advances first, then returns the character at the new position ("" past the end).
    ''' </summary>
    Public Function StrIncPre(ByRef strBuf As String, ByRef npnt As Integer) As String
        npnt = npnt + 1
        StrIncPre = Mid(strBuf, npnt, 1)
    End Function

    ''' <summary>
    ''' Returns one token code and moves the cursor past it. nLastBufPnt keeps the starting position
    ''' for UnGetToken, and strTokenVal holds the first character read.
    ''' </summary>
    Public Function GetToken(ByRef strBuf As String, ByRef nBufPnt As Integer, ByRef nEndTag As Short, ByRef nLastBufPnt As Integer, ByRef strTokenVal As String) As Short
        Dim n As Integer
        Dim s As String
        Dim nLen As Short

        nLastBufPnt = nBufPnt
        s = Mid(strBuf, nBufPnt, 1)
        strTokenVal = s
        If s = "<" Then
            n = RecogniseTag(strBuf, nBufPnt, nEndTag, nLen)
            ' For a recognised or unknown tag, the cursor moves past "<", an optional "/" and the
            ' tag name. For "<td>" at position 1 it lands on ">" at 4, which ParseAttribute or
            ' SwallowAttributes then handle. A "<" that is not a tag falls through as PCDATA.
            If n <> PCDATA Then
                nBufPnt = nBufPnt + nLen
                GetToken = n
                Exit Function
            End If
        End If

        ' nEndTag is reset here because RecogniseTag may already have set it before giving up with
        ' PCDATA, as in "</ ".
        nEndTag = 0
        If s <= " " Then
            ' Past the end, Mid returns "", which equals Nothing in a VB string comparison.
            ' ENDDATA is returned without moving the cursor, so repeated calls keep returning it.
            If s = Nothing Then
                GetToken = ENDDATA
            Else
                s = StrIncPre(strBuf, nBufPnt)
                GetToken = WHITESPACE
            End If

        Else
            s = StrIncPre(strBuf, nBufPnt)
            GetToken = PCDATA
        End If
    End Function

    ''' <summary>
    ''' Skips forward to the next "&gt;" and then one character past it. If there is no "&gt;", the
    ''' cursor is left just past the end of the text.
    ''' </summary>
    Public Sub SwallowAttributes(ByVal strBuf As String, ByRef nBufPnt As Integer)
        Dim ch As String
        ch = Mid(strBuf, nBufPnt, 1)
        Do While (Not (ch = Nothing) And Not (ch = ">"))
            ch = StrIncPre(strBuf, nBufPnt)
        Loop
        If ch = ">" Then
            StrIncPre(strBuf, nBufPnt)
        End If
    End Sub

    ''' <summary>
    ''' The cursor must be on "&lt;". The cursor itself is not moved; nTagLen gives the span from
    ''' "&lt;" to the end of the name, and nEndTag is set to 1 for a closing tag. Names are compared
    ''' case-insensitively, so "&lt;TD&gt;" and "&lt;td&gt;" both give TAG_TD.
    ''' </summary>
    Public Function RecogniseTag(ByVal strBuf As String, ByRef nBufPnt As Integer, ByRef nEndTag As Short, ByRef nTagLen As Short) As Integer
        Dim nLen As Integer         'Tag文字数
        Dim nPnt As Integer         'Tag文字ｽﾀｰﾄ位置
        Dim ch As String            'Tag文字
        Dim s As String             'Tag文字列
        nPnt = nBufPnt + 1
        nEndTag = 0
        '<_>

        ch = strBuf.Substring(nPnt - 1, 1)

        If ch = "/" Then
            nEndTag = 1
            ch = StrIncPre(strBuf, nPnt)
        End If
        ' "!" or "?" is stepped over and counted as part of the name, so "<!--" comes out as a
        ' one-character name that matches nothing and yields UNKNOWN.
        If ch = "!" Or ch = "?" Then 'コメント<!--...-->ならtoken文字列は!または?
            ch = StrIncPre(strBuf, nPnt)
            ' >_(3)

        ElseIf Not (ch = ">") And Not IsAlpha(ch) Then
            ' Anything other than a letter, "/", "!", "?" or ">" after "<" means this is plain
            ' text rather than a tag.
            RecogniseTag = PCDATA
            Exit Function
        End If

        ch = strBuf.Substring(nPnt - 1, 1)
        Do While (IsAlpha(ch) Or IsDigit(ch))
            ch = StrIncPre(strBuf, nPnt)
            'はじめのnを算出 <_(2)
        Loop
        ' Worked example for "</td>" at position 1: the scan stops on ">" at 5, so nTagLen is 4.
        nTagLen = nPnt - nBufPnt
        ' Continuing the example, nLen is 4 - 1 - 1 = 2, the length of "td" once the "/" and "<"
        ' are excluded.
        nLen = nTagLen - nEndTag - 1
        ' Continuing the example, nPnt is 5 - 2 = 3, the position of the "t" of the name.
        nPnt = nPnt - nLen
        ' <_(2)
        '最初の文字を取り出す
        ch = strBuf.Substring(nPnt - 1, 1).ToLower

        s = ""
        If nLen > 0 Then
            s = strBuf.Substring(nPnt - 1, nLen)
        End If
        ' The first character chooses a group, and the name's length and text must then match
        ' exactly. So "<td2>", with length 3, matches neither "td" nor the three-letter t names.
        If IsAlpha(ch) Then

            If ch = "c" Then
                If nLen = 8 And Strnicmp(s, "colwidth", nLen) = 0 Then
                    RecogniseTag = TAG_COLWIDTH
                    Exit Function
                End If

            ElseIf ch = "f" Then
                If nLen = 6 And Strnicmp(s, "fotter", nLen) = 0 Then
                    RecogniseTag = TAG_FOTTER
                    Exit Function
                End If
            ElseIf ch = "h" Then
                If nLen = 6 And Strnicmp(s, "header", nLen) = 0 Then
                    RecogniseTag = TAG_HEADER
                    Exit Function
                End If

            ElseIf ch = "l" Then
                If nLen = 4 And Strnicmp(s, "loop", nLen) = 0 Then
                    RecogniseTag = TAG_LOOP
                    Exit Function
                End If

            ElseIf ch = "s" Then
                If nLen = 3 And Strnicmp(s, "sub", nLen) = 0 Then
                    RecogniseTag = TAG_SUB
                    Exit Function
                ElseIf nLen = 3 And Strnicmp(s, "sup", nLen) = 0 Then
                    RecogniseTag = TAG_SUP
                    Exit Function
                End If

            ElseIf ch = "t" Then
                If nLen = 2 Then
                    If Strnicmp(s, "td", nLen) = 0 Then
                        RecogniseTag = TAG_TD
                        Exit Function
                    ElseIf Strnicmp(s, "tl", nLen) = 0 Then
                        RecogniseTag = TAG_TL
                        Exit Function
                    End If
                ElseIf nLen = 3 Then
                    If Strnicmp(s, "toh", nLen) = 0 Then
                        RecogniseTag = TAG_TOH
                        Exit Function
                    ElseIf nLen = 3 And Strnicmp(s, "tof", nLen) = 0 Then
                        RecogniseTag = TAG_TOF
                        Exit Function
                    End If
                ElseIf nLen = 5 Then
                    If Strnicmp(s, "table", nLen) = 0 Then
                        RecogniseTag = TAG_TABLE
                        Exit Function
                    End If
                End If
            ElseIf ch = "u" Then
                If nLen = 3 And Strnicmp(s, "udl", nLen) = 0 Then
                    RecogniseTag = TAG_UDL
                    Exit Function
                ElseIf nLen = 3 And Strnicmp(s, "upl", nLen) = 0 Then
                    RecogniseTag = TAG_UPL
                    Exit Function
                End If
            End If

        End If
        ' Reached for any name not matched above, including "br".
        RecogniseTag = UNKNOWN
    End Function

    ''' <summary>
    ''' Post-increment: returns the current character ("" past the end), then advances.
    ''' </summary>
    Public Function StrIncPost(ByRef strBuf As String, ByRef npnt As Integer) As String
        StrIncPost = Mid(strBuf, npnt, 1)
        npnt = npnt + 1
    End Function

    '機能  : 大文字小文字を区別しない文字列比較
    '説明  : 大文字小文字を区別せずに文字列の比較をする
    '戻り値: 一致ならば 0 を返す
    '引数  : string1   - 比較文字列1
    '      : string2   - 比較文字列2
    '      : nLen      - 比較文字数 
    Public Function Strnicmp(ByVal String1 As String, ByVal String2 As String, ByVal nLen As Short) As Short
        Dim wStr As String

        ' Only the first nLen characters of String1 are compared, against the whole of String2,
        ' using current-culture case-insensitive rules. The callers above pass nLen equal to the
        ' length of both strings.
        wStr = String1.Substring(0, nLen)
        Strnicmp = CType(String.Compare(wStr, String2, StringComparison.CurrentCultureIgnoreCase), Short)
    End Function

    '   機能  : Swap  
    '   説明  : 変数の入れ替え
    '   引数1 : 変数1
    '   引数2 : 変数2
    Public Sub Swap(ByRef a As Object, ByRef b As Object)
        Dim temp As Object

        ' Both parameters are ByRef Object, so typed arguments are converted to Object on the way
        ' in and back on return.
        temp = a
        a = b
        b = temp
    End Sub

    ''' <summary>
    ''' Whitespace is trimmed before NUL characters, each in a single pass, so whitespace hidden
    ''' behind a NUL survives. For example, "ab " followed by a NUL becomes "ab ".
    ''' </summary>
    Public Function TrimEx(ByVal wStr As String) As String
        Dim d As Char()
        TrimEx = wStr.Trim
        d = New Char() {Chr(0)}
        TrimEx = TrimEx.TrimStart(d)
        TrimEx = TrimEx.TrimEnd(d)
        Return TrimEx
    End Function

    ''' <summary>
    ''' There are 1440 twips to the inch and 25.4 mm to the inch. For example, 567 twips gives about
    ''' 10.0 mm.
    ''' </summary>
    Function twips_to_mm(ByVal nValueOfTwips As Integer) As Double
        Return (nValueOfTwips / 1440 * 25.4)
    End Function

    '   機能  : バッファポインタを移動して、取得済みのtokenを未取得にする
    '   説明  : バッファポインタを移動して、取得済みのtokenを未取得にする
    '   引数1 : バッファポインタ
    '   引数2 : 前の位置を記憶する
    Public Sub UnGetToken(ByRef nBufPnt As Integer, ByRef nLastBufPnt As Integer)
        ' Only the start of the most recent token is kept, so tokens can be pushed back just one
        ' at a time.
        nBufPnt = nLastBufPnt
    End Sub

    ''' <summary>
    ''' Takes whole millimetres and returns an unrounded Double. For example, 10 mm gives about
    ''' 566.93 twips.
    ''' </summary>
    Function mm_to_twips(ByVal nValueOfMm As Integer) As Double
        Return (nValueOfMm * 56.69291338582678) ' 1440[twips/inch]*(1[inch]/25.4[mm])=56.6929
    End Function

    '------------------------------------------------------
    '　　関数名：Integer StrCompLenR(string ss1, integer ,string ss2)
    '   機能　：文字列中の、指定位置から指定文字列と等しい文字列の比較を行う
    '           ＜指定文字数シフトされた場所から指定文字列の検索に使用＞
    '------------------------------------------------------
    Public Function StrCompLenR(ByVal ss1 As String, ByVal startindex As Integer, ByVal ss2 As String) As Integer

        ' Unlike the cursor helpers, startindex here is 0-based. StrCompLenR("abcdef", 2, "cd")
        ' compares "cd" with "cd" and returns 0.
        If ss1.Length < ss2.Length Then
            Return -1
        End If
        ' When the slice would run past the end of ss1, the result is -1, the same value
        ' String.Compare can return for "less than".
        If ss1.Length < (startindex + ss2.Length) Then
            Return -1
        End If

        ' Uses String.Compare's default comparison, which is case-sensitive and culture-aware; the
        ' overload below takes the comparison type from the caller.
        Return String.Compare(ss1.Substring(startindex, ss2.Length), ss2)

    End Function

    '------------------------------------------------------
    '　　関数名：Integer StrCompLenR(string ss1, integer ,string ss2)
    '   機能　：文字列中の、指定位置から指定文字列と等しい文字列の比較を行う
    '           ＜指定文字数シフトされた場所から指定文字列の検索に使用＞
    '------------------------------------------------------
    Public Function StrCompLenR(ByVal ss1 As String, ByVal startindex As Integer, ByVal ss2 As String, ByVal comparisonType As StringComparison) As Integer

        ' Same length checks as the first overload, returning -1 when ss2 cannot fit from
        ' startindex.
        If ss1.Length < ss2.Length Then
            Return -1
        End If

        If ss1.Length < (startindex + ss2.Length) Then
            Return -1
        End If

        ' The comparisonType argument decides case and culture handling for the slice comparison.
        Return String.Compare(ss1.Substring(startindex, ss2.Length), ss2, comparisonType)

    End Function

End Module
