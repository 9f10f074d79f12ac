Imports System.IO
Imports Edit
Imports Xunit

''' <summary>編集ツール (frmEdit とパレット frmEditTool) の仕事。</summary>
Public Class EditTests

    Private Shared ReadOnly NL As String = vbCrLf

    Private Shared Function Sec(ByVal line As Integer, ByVal text As String) As CSection
        Return New CSection With {.SecLine = line, .SecText = text, .SecNoCnt = CShort(line)}
    End Function

    <Fact>
    Public Sub Editor_OpensWithTreeAndPictures_AndAHeadingMovesTheCaretToItsLine()
        Dim dir As String = NewFolder()
        WritePicture(dir, "p.png", Color.Green)
        Dim fn As frmEdit = OpenEditor(dir, {"<OUTLINE SEC=1>概要</OUTLINE>", "本文<BR>", "<IMG SRC=""p.png"" SIZE=50% ALIGN=CENTER>", "<OUTLINE SEC=2>図</OUTLINE>"},
                                       Sec(0, "第1章 概要"), Sec(3, "第2章 図"))
        Assert.StartsWith("<OUTLINE SEC=1>概要</OUTLINE>" & NL & "本文<BR>", fn.rtbEdit.Text)
        Assert.Equal({"第1章 概要", "第2章 図"}, fn.tvOutline.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Assert.Equal(1, fn.vsfGrap.Rows.Count)
        Assert.Equal({"p.png"}, CType(Member(fn, "m_ImgList"), List(Of String)))

        ClickNode(fn, 1)
        Assert.Equal(fn.rtbEdit.GetFirstCharIndexFromLine(3), fn.rtbEdit.SelectionStart)
        CloseEditor(fn)
    End Sub

    ''' <summary>見出しの上に行が入っても、ツリーのノードはその見出しの行へ行く (RowChangeCheck)。</summary>
    <Fact>
    Public Sub InsertedLinesAboveAHeading_KeepItsNodeOnIt()
        Dim fn As frmEdit = OpenEditor(NewFolder(), {"本文", "<OUTLINE SEC=1>概要</OUTLINE>"}, Sec(1, "第1章 概要"))
        Sel(fn, 1, 0)
        Tool(fn).cmdRp.PerformClick()              ' "<RP>" の行が見出しの上に入る
        ClickNode(fn, 0)
        Assert.Equal(fn.rtbEdit.Text.IndexOf("<OUTLINE"), fn.rtbEdit.SelectionStart)
        CloseEditor(fn)
    End Sub

    <Fact>
    Public Sub PaletteButtons_PutTheirTagsAtTheCaretOrAroundTheSelection()
        Dim src As String = "abc def" & NL & "ghi" & NL
        Dim fn As frmEdit = OpenEditor(NewFolder(), {"abc def", "ghi"})
        Dim t As frmEditTool = Tool(fn)
        ' (ボタンかメニュー, 選択の始まり, 長さ, 結果)。paste は前の copy の結果に貼る。
        Dim cases As (Item As Object, Start As Integer, Length As Integer, Text As String)() = {
            (t.cmdBr, 2, 0, "abc def<BR>|ghi|"),
            (t.cmdIndent, 10, 0, "abc def|<INDENT NO=0>|ghi|"),
            (t.cmdPre, 10, 0, "abc def|<pre>||</pre>|ghi|"),
            (t.cmdProtect, 10, 0, "abc def|<protect>||</protect>|ghi|"),
            (t.cmdRp, 10, 0, "abc def|<RP>|ghi|"),
            (t.cmdMath, 10, 0, "abc def|<MATH>|<BOX><OVER></BOX>|</MATH>|ghi|"),
            (t.cmdOutline, 10, 0, "abc def|<OUTLINE, LEVEL=2>はじめに</OUTLINE>|ghi|"),
            (t.mnuSup, 4, 3, "abc <sup>def</sup>|ghi|"),
            (t.mnuSub, 4, 3, "abc <sub>def</sub>|ghi|"),
            (t.mnuUdl, 9, 0, "abc def|<udl> </udl>ghi|"),
            (t.cmdCopy, 4, 3, "abc def|ghi|"),
            (t.cmdPaste, 0, 0, "defabc def|ghi|"),
            (t.cmdCut, 0, 4, "def|ghi|")}
        Using d As New UiDriver(Function(f)
                                    If Not TypeOf f Is frmOutlineIns Then Return False
                                    CType(f, frmOutlineIns).txtText.Text = "はじめに"
                                    CType(f, frmOutlineIns).udLevel.Value = 2
                                    Return UiDriver.Click(f, "O K")
                                End Function)
            For Each c In cases
                If c.Item IsNot t.cmdPaste Then fn.rtbEdit.Text = src
                Sel(fn, c.Start, c.Length)
                c.Item.PerformClick()                   ' ボタンか 文字飾り のメニュー
                Assert.Equal(c.Text, TextOf(fn))
            Next
        End Using

        t.cmdUndo.PerformClick()
        Assert.Equal("abc def|ghi|", TextOf(fn))
        t.cmdRedo.PerformClick()
        Assert.Equal("def|ghi|", TextOf(fn))
        CloseEditor(fn)
    End Sub

    ''' <summary>改行をまたぐ選択: 文字飾りは囲まずに選択の始めに空の組を置き、整形済みは行ごと囲む。</summary>
    <Fact>
    Public Sub SelectionAcrossLines_IsNotWrappedByDecorations_ButByBlocks()
        Dim fn As frmEdit = OpenEditor(NewFolder(), {"abc", "def", "ghi", "jkl"})
        Sel(fn, 6, 7)                                ' "ef|gh"
        Tool(fn).mnuSup.PerformClick()
        Assert.Equal("abc|d<sup> </sup>ef|ghi|jkl|", TextOf(fn))
        fn.rtbEdit.Text = String.Join(NL, {"abc", "def", "ghi", "jkl", ""})
        Sel(fn, 5, 7)                                ' "def|gh"
        Tool(fn).cmdPre.PerformClick()
        Assert.Equal("abc|<pre>|def|ghi|</pre>|jkl|", TextOf(fn))
        CloseEditor(fn)
    End Sub

    <Fact>
    Public Sub InsertPicture_CopiesItIntoThePrintFolderAndInsertsItsTag()
        Dim src As String = NewFolder()
        Dim png As Byte() = WritePicture(src, "p.png", Color.Red)
        File.WriteAllText(Path.Combine(src, "bad.png"), "not a picture")
        Dim dir As String = NewFolder()
        WritePicture(dir, "p.png", Color.Blue)       ' 同じ名前が有るので p0.png になる
        Dim fn As frmEdit = OpenEditor(dir, {"abc", "def"})
        Sel(fn, 5, 0)
        Dim names = {Path.Combine(src, "none.png"), Path.Combine(src, "bad.png"), Path.Combine(src, "p.png")}
        Dim msgs As New List(Of String)
        Using d As New UiDriver(Function(f)
                                    If Not TypeOf f Is frmImgIns Then Return False
                                    For Each name In names      ' Mono の Timer は入れ子で回らないので、メッセージには別の UiDriver で答える
                                        CType(f, frmImgIns).txtImgFileName.Text = name         ' ファイルダイアログがここで返す / 区切りの名前
                                        Using m As New UiDriver(Function(g) UiDriver.Click(g, "OK"))
                                            UiDriver.Click(f, "O K")
                                            msgs.AddRange(m.Shown)
                                        End Using
                                    Next
                                    Return True
                                End Function)
            Tool(fn).cmdImage.PerformClick()
        End Using
        Assert.Equal(2, msgs.Count)
        Assert.Contains("ファイル名が無効です。", msgs(0))
        Assert.Contains("無効なファイルです。", msgs(1))
        Assert.Equal("abc|<IMG SRC=""p0.png"", ALIGN=CENTER, SIZE =50%>|def|", TextOf(fn))
        Assert.Equal(png, File.ReadAllBytes(Path.Combine(dir, "p0.png")))
        CloseEditor(fn)
    End Sub

    <Fact>
    Public Sub Find_MovesTheSelectionToEachMatch_ThenSaysItReachedTheEnd()
        Dim fn As frmEdit = OpenEditor(NewFolder(), {"abc Key", "key def"})
        Dim found As New List(Of Integer)
        Dim msgs As New List(Of String)
        Using d As New UiDriver(Function(f)
                                    If Not TypeOf f Is frmFind Then Return False
                                    CType(f, frmFind).cmbText.Text = "key"
                                    Using m As New UiDriver(Function(g) UiDriver.Click(g, "OK"))
                                        For i As Integer = 1 To 3
                                            UiDriver.Click(f, "次を検索")
                                            found.Add(fn.rtbEdit.SelectionStart)
                                        Next
                                        msgs.AddRange(m.Shown)
                                    End Using
                                    Return UiDriver.Click(f, "キャンセル")
                                End Function)
            Tool(fn).cmdFind.PerformClick()
        End Using
        Assert.Equal({4, 9, 9}, found)
        Assert.Contains("最後まで検索しました。", msgs.Single())
        CloseEditor(fn)
    End Sub

    <Fact>
    Public Sub ClosingWithChanges_YesSaves_NoLeavesTheFile_CancelStaysOpen()
        For Each answer In {"Cancel", "No", "Yes"}
            Dim fn As frmEdit = OpenEditor(NewFolder(), {"abc"})
            Dim file As String = fn.PrnFileName.Replace("\", "/")
            Sel(fn, 0, 0)
            Tool(fn).cmdRp.PerformClick()
            Using d As New UiDriver(Function(f) UiDriver.Click(f, answer))
                fn.cmdClose.PerformClick()
                Assert.Contains("帳票データが変更されています。印刷プレビューに反映しますか？", d.Shown.Single())
            End Using
            Assert.Equal(answer = "Cancel", fn.Visible)
            Assert.Equal(If(answer = "Yes", 1, 0), fn.EndState)
            Assert.Equal(If(answer = "Yes", "abc" & NL & "<RP>" & NL, "abc" & NL), IO.File.ReadAllText(file, SJis))
            If answer = "Cancel" Then CloseEditor(fn) Else fn.Dispose()
        Next
    End Sub

End Class
