Imports Edit
Imports Printer
Imports Xunit

''' <summary>プレビューの 編集 ボタンから: 見出しツリー、編集の反映 (はい) と破棄 (いいえ)、新しい表のレイアウト。</summary>
Public Class EditFromPreviewTests

    <Fact>
    Public Sub Edit_NoLeavesThePreview_YesReLaysItOutWithTheNewTable()
        ' One preview stays open across both edits, so the second edit starts from what the first
        ' left.
        Dim pv As Preview = OpenPreview(ExampleFile())
        Dim tree As New List(Of String)
        ' This edit is answered No, so the appended line must never reach the preview, which still
        ' has three pages.
        EditInPreview(pv, Sub(fn)
                              tree.Add(fn.tvOutline.Nodes(0).Text)
                              tree.Add(fn.tvOutline.Nodes(0).Nodes(0).Text)
                              fn.rtbEdit.AppendText(vbCrLf & "捨てる行<BR>")
                          End Sub, "No")
        Dim afterNo As List(Of String) = PageTexts(pv)
        ' The caret goes to the end of the text before the table is inserted. Answering Yes lays
        ' the preview out again, so the table's header text shows on the last page.
        EditInPreview(pv, Sub(fn)
                              Sel(fn, fn.rtbEdit.TextLength, 0)
                              EditTableTests.InsertTable(fn, Sub(t)
                                                                 EditTableTests.Pick(t.vsfHeader, 0, 0)
                                                                 EditTableTests.Type(t.vsfHeader, "新しい表")
                                                             End Sub)
                          End Sub, "Yes")
        Dim afterYes As List(Of String) = PageTexts(pv)
        pv.Close()

        Assert.Equal({"第1章 概要", "1.1 表と図"}, tree)
        Assert.Equal(3, afterNo.Count)
        Assert.DoesNotContain(afterNo, Function(t) t.Contains("捨てる行"))
        Assert.Contains("新しい表", afterYes(afterYes.Count - 1))
    End Sub

End Class
