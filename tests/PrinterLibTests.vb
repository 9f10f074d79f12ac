Imports PrinterLib
Imports Xunit

''' <summary>PrinterLib の共通処理 (タグの読み取り)。</summary>
Public Class PrinterLibTests

    <Fact>
    Public Sub GetImgFileName_TakesTheQuotedNameWithoutItsFolder()
        ' For a quoted value, the folder part \pic\ is dropped.
        Assert.Equal("a.png", PModuleX.GetImgFileName("<IMG SRC=""\pic\a.png"", SIZE=50%>"))
        ' 引用符の無い値は最初の文字から
        Assert.Equal("a.png", PModuleX.GetImgFileName("<IMG SRC=a.png, SIZE=50%>"))
    End Sub

    <Fact>
    Public Sub ParseValue_EndsAnUnquotedValueAtTheCommaAndAQuotedOneAtTheQuote()
        Dim n As Integer
        ' Positions are 1-based: p = 4 is the = of "<TD=", and the value starts after it.
        Dim p As Integer = 4
        Assert.Equal("品名", mdlTools.ParseValue("<TD=品名, ROW=0>", p, n))
        ' n comes back as 2 for the two-character 品名.
        Assert.Equal(2, n)
        p = 4
        ' Inside quotes the comma belongs to the value.
        Assert.Equal("a, b", mdlTools.ParseValue("<TD=""a, b"", ROW=0>", p, n))
        ' 文字列の終わりまで続く値と、閉じない引用符
        p = 4
        Assert.Equal("品名", mdlTools.ParseValue("<TD=品名", p, n))
        p = 4
        ' A quote that never closes gives an empty value.
        Assert.Equal("", mdlTools.ParseValue("<TD=""品名", p, n))
    End Sub

    <Fact>
    Public Sub GetToken_EndsWithEndDataAtTheEndOfTheText()
        ' GetToken moves p forward by reference. The loop stops on the first ENDDATA, so a missing
        ' ENDDATA would loop forever.
        Dim p As Integer = 1
        Dim endTag As Short
        Dim last As Integer
        Dim tok As String = ""
        Dim tokens As New List(Of Short)
        Do
            tokens.Add(mdlTools.GetToken("<TD>a", p, endTag, last, tok))
        Loop Until tokens.Last() = mdlTools.ENDDATA
        Assert.Equal({mdlTools.TAG_TD, mdlTools.PCDATA, mdlTools.PCDATA, mdlTools.ENDDATA}, tokens)
    End Sub

    <Fact>
    Public Sub OnExport_InPrintMode_ShowsTheSaveDialogForPrnAndSpf()
        ' Cancel closes the save dialog. Single shows that exactly one form appeared.
        Using d As New UiDriver(Function(f) UiDriver.Click(f, "Cancel"))
            Using dlg As New SaveFileDialog
                PModuleX.OnExport(dlg, mdlDefinesT.ENUM_RUNMODE.runModePrint)
                Assert.Single(d.Shown)
                Assert.Equal("SOGOｵﾘｼﾞﾅﾙﾌｧｲﾙ (*.prn)|*.prn|印刷ファイル (*.spf)|*.spf", dlg.Filter)
            End Using
        End Using
    End Sub

End Class
