Imports System.Drawing.Printing
Imports System.IO
Imports C1.C1Preview
Imports Printer
Imports Xunit

''' <summary>プレビュー: 印刷ファイルのレイアウト (Module1 と C1Preview の代替) と、そこからの印刷。</summary>
Public Class PreviewTests

    <Fact>
    Public Sub Example_IsLaidOutWithTocHeadingsFractionTablePictureAndPageNumbers()
        ' The shared sample is laid out once, and each page's text is checked as one concatenated
        ' string.
        Dim pv As Preview = OpenPreview(ExampleFile())
        Dim doc As C1PrintDocument = pv.c1PrintDocument1
        Dim pages As List(Of String) = PageTexts(pv)
        Dim shown As Boolean = pv.Controls.Find("c1PrintPreviewControl1", True)(0).Visible
        pv.Close()

        Assert.True(shown)
        Assert.Equal(3, pages.Count)
        ' 目次のページ: 見出しに節番号が付き、ページ番号が続く
        Assert.StartsWith("目　次第1章 概要・", pages(0))
        ' The dot leaders (・+) between a heading and its page number end in 2, the page that holds
        ' section 1.1.
        Assert.Matches("1\.1 表と図・+2$", pages(0))
        ' 本文: 分数 a+b / 2 は分子、分母の順、ページ番号は下に
        Assert.Contains("これは本文の1行目です。", pages(1))
        ' The fraction a+b / 2 comes out as numerator then denominator, with no slash in the text.
        Assert.Contains("x=a+b2", pages(1))
        ' The fraction bar is a LineItem, not text, so it is checked separately.
        Assert.True(doc.Pages(1).Items.OfType(Of LineItem)().Any(), "分数の横線")
        ' The page number is laid out at the bottom, so it is the last text on the page.
        Assert.EndsWith("1", pages(1))
        ' 表と図 (<RP> で改ページ)
        Assert.StartsWith("1.1 表と図品名数量備考りんご10 合計", pages(2))
        Assert.True(doc.Pages(2).Items.OfType(Of ImageItem)().Any(), "図")
        Assert.EndsWith("2", pages(2))
    End Sub

    <Fact>
    Public Sub LongerInput_GivesMorePages()
        Dim dir As String = NewFolder()
        Dim pv As Preview = OpenPreview(WritePrintFile(dir, "short.spf", "短い本文<BR>"))
        ' A single short line fits on one page.
        Dim shortPages As Integer = pv.c1PrintDocument1.Pages.Count
        pv.Close()
        ' 200 lines, each ending in <BR>, so the text has to flow over more than two pages.
        pv = OpenPreview(WritePrintFile(dir, "long.spf", Enumerable.Range(1, 200).Select(Function(i) "長い本文の" & i & "行目<BR>").ToArray()))
        Dim pages As List(Of String) = PageTexts(pv)
        pv.Close()

        Assert.Equal(1, shortPages)
        ' The page count is the failure message, so a failing run shows how many pages came out.
        Assert.True(pages.Count > 2, pages.Count.ToString())
        ' The last input line reaches the last page, so nothing is dropped when the text is split
        ' into pages.
        Assert.Contains("長い本文の200行目", pages(pages.Count - 1))
    End Sub

    <Fact>
    Public Sub PrintButton_PrintsTheGeneratedPages()
        Dim pv As Preview = OpenPreview(ExampleFile())
        ' PreviewPrintController renders into memory instead of to a printer. GetPreviewPageInfo
        ' then holds one entry per printed page.
        Dim ctl As New PreviewPrintController
        pv.c1PrintDocument1.PrintDocument.PrintController = ctl
        ' Any form with a button starting "OK" is answered, which covers the print dialog.
        Using d As New UiDriver(Function(f) UiDriver.Click(f, "OK"))
            pv.CmdToPrinter.PerformClick()
        End Using
        pv.Close()

        Assert.Equal(3, ctl.GetPreviewPageInfo().Length)
    End Sub

    <Fact>
    Public Sub Markup_UnknownTagAndMissingTagEnd_AreRecordedAndLeftOut()
        Dim pv As Preview = OpenPreview(WritePrintFile(NewFolder(), "e.spf", "前<FOO>後<BR>", "閉じない<BR"))
        Dim pages As List(Of String) = PageTexts(pv)
        ' g_uErr has g_nErrCount used entries, and Take keeps only those. The numbers in the
        ' expected errors count lines from zero.
        Dim errs As String() = g_uErr.Take(g_nErrCount).Select(Function(e) e.nLineNo & ":" & e.strMsg).ToArray()
        pv.Close()

        ' The unknown tag is left out, and the text on either side of it is kept.
        Assert.StartsWith("前後", pages(0))
        Assert.Equal({"0:一致する制御文字がありません。", "1:タグの終端記号＞がありません。"}, errs)
    End Sub

    <Fact>
    Public Sub Markup_UnderlinedSuperscriptAndUnderlineInACentredLine_AreWrittenOnce()
        ' Expected text counts each character once. Output written twice by nested underline or
        ' centring would repeat it.
        Dim pv As Preview = OpenPreview(WritePrintFile(NewFolder(), "u.spf", "前<UDL><SUP>2</SUP></UDL>後<BR>", "<CENTER>中<UDL>央</UDL></CENTER>"))
        Dim pages As List(Of String) = PageTexts(pv)
        pv.Close()

        ' 下のページ番号 1 まで
        Assert.Equal("前2後中央1", pages(0))
    End Sub

    <Fact>
    Public Sub Markup_PictureNamedWithoutQuotes_IsLaidOut()
        Dim dir As String = NewFolder()
        WritePicture(dir, "p.png", Color.Green)
        ' The name has no quotes and is followed by a comma, so the value has to end at the comma.
        Dim pv As Preview = OpenPreview(WritePrintFile(dir, "i.spf", "<IMG SRC=p.png, SIZE=50%, ALIGN=CENTER>"))
        Dim found As Boolean = pv.c1PrintDocument1.Pages(0).Items.OfType(Of ImageItem)().Any()
        pv.Close()

        Assert.True(found)
    End Sub

End Class
