Imports System.Reflection
Imports Xunit

''' <summary>Printer 自身のタグ読み取り (mdlTools) と、Module1 の文字列処理。</summary>
Public Class TagHelperTests

    <Fact>
    Public Sub Pointers_ReadEmptyPastEitherEndOfTheText()
        ' p = 2 is the last character of "ab", so stepping forward runs off the end and reads "".
        Dim p As Integer = 2
        Assert.Equal("", Printer.mdlTools.StrIncPre("ab", p))
        p = 1
        ' p = 1 is the first character, so reading the one before it gives "".
        Assert.Equal("", Printer.mdlTools.StrDecPre("ab", p))
        p = 0
        Assert.Equal("", Printer.mdlTools.StrDecPost("ab", p))
        ' <BR> does not appear here in full, and the call returns -1.
        Assert.Equal(-1, Printer.mdlTools.StrCompLenR("abcde<", 5, "<BR>"))
        ' 値が文字列の終わりまで続いても読める
        p = 4
        ' A literal 0 is passed for the out argument, so its result is thrown away.
        Assert.Equal("50%", Printer.mdlTools.ParseValue("<IS=50%", p, 0))
        ' 終わりに来たトークンは ENDDATA
        Dim endTag As Short
        Dim tokens As New List(Of Short)
        p = 1
        Do
            tokens.Add(Printer.mdlTools.GetToken("<TD>a", p, endTag, 0, ""))
        Loop Until tokens.Last() = Printer.mdlTools.ENDDATA
        ' Same expected tokens for "<TD>a" as PrinterLib's GetToken.
        Assert.Equal({Printer.mdlTools.TAG_TD, Printer.mdlTools.PCDATA, Printer.mdlTools.PCDATA, Printer.mdlTools.ENDDATA}, tokens)
    End Sub

    <Fact>
    Public Sub CutHelpers_KeepAStartTagWithoutItsEndAndSplitHtmlAtEveryLineBreak()
        ' With no end tag, the start tag and the text after it stay.
        Assert.Equal("x<SUP>y", Printer.Module1.GetCtrlCutMoji("x<SUP>y", "<SUP>", "</SUP>"))
        Assert.Equal("x<SUP>y", Printer.Module1.GetCtrlCutMoji2("x<SUP>y", "<SUP>", "</SUP>"))
        Assert.Equal(0, Printer.Module1.GetHalfCount("x<SUP>y", "<SUP>", "</SUP>"))
        ' PutHtmlText is private, so it is reached by reflection.
        Dim html As MethodInfo = GetType(Printer.Preview).Assembly.GetType("Printer.Module1").GetMethod("PutHtmlText", BindingFlags.NonPublic Or BindingFlags.Static)
        ' Both CRLF and a lone CR become <br>.
        Assert.Equal("a<br>b<br>c", html.Invoke(Nothing, New Object() {"a" & vbCrLf & "b" & vbCr & "c", False, False, False, False}))
    End Sub

End Class
