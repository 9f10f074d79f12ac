Imports PrinterLib
Imports Xunit

''' <summary>PrinterLib の共通処理 (タグの読み取り)。</summary>
Public Class PrinterLibTests

    <Fact>
    Public Sub GetImgFileName_TakesTheQuotedNameWithoutItsFolder()
        Assert.Equal("a.png", PModuleX.GetImgFileName("<IMG SRC=""\pic\a.png"", SIZE=50%>"))
    End Sub

    <Fact>
    Public Sub ParseValue_EndsAnUnquotedValueAtTheCommaAndAQuotedOneAtTheQuote()
        Dim n As Integer
        Dim p As Integer = 4
        Assert.Equal("品名", mdlTools.ParseValue("<TD=品名, ROW=0>", p, n))
        Assert.Equal(2, n)
        p = 4
        Assert.Equal("a, b", mdlTools.ParseValue("<TD=""a, b"", ROW=0>", p, n))
    End Sub

End Class
