Imports System.IO
Imports Edit
Imports Xunit

''' <summary>編集ツール (frmEdit とパレット frmEditTool) の仕事。プレビューの 編集 から開き、パレットはマウスで押す。</summary>
Public Class EditTests

    ''' <summary>
    ''' NL is CR LF, the line break the editor's text uses.
    ''' </summary>
    Private Shared ReadOnly NL As String = vbCrLf

    <Fact>
    Public Sub Editor_OpensWithTreeAndPictures_AndAHeadingMovesTheCaretToItsLine()
        Dim dir As String = NewFolder()
        ' The picture goes into the same folder as the print file, where the IMG tag's bare name
        ' p.png is looked up.
        WritePicture(dir, "p.png", Color.Green)
        EditFile(dir, {"<OUTLINE SEC=1>概要</OUTLINE>", "本文<BR>", "<IMG SRC=""p.png"" SIZE=50% ALIGN=CENTER>", "<OUTLINE SEC=1>図</OUTLINE>"},
                 Sub(fn)
                     Assert.StartsWith("<OUTLINE SEC=1>概要</OUTLINE>" & NL & "本文<BR>", fn.rtbEdit.Text)
                     Assert.True(fn.rtbEdit.Focused, "開いた時のキーボードは本文へ")
                     ' Each SEC=1 heading gets the next chapter number, so 概要 becomes 第1章 and 図
                     ' becomes 第2章.
                     Assert.Equal({"第1章 概要", "第2章 図"}, fn.tvOutline.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                     Assert.Equal(1, fn.vsfGrap.Rows.Count)
                     ' The one IMG tag gives one grid row and one name in the private m_ImgList.
                     Assert.Equal({"p.png"}, CType(Member(fn, "m_ImgList"), List(Of String)))

                     ClickNode(fn, fn.tvOutline.Nodes(1))
                     Assert.Equal(fn.rtbEdit.GetFirstCharIndexFromLine(3), fn.rtbEdit.SelectionStart)
                 End Sub)
    End Sub

    ''' <summary>見出しの上に行が入っても、ツリーのノードはその見出しの行へ行く (RowChangeCheck)。子の見出しも。</summary>
    <Fact>
    Public Sub InsertedLinesAboveAHeading_KeepItsNodeOnIt()
        EditFile(NewFolder(), {"本文", "<OUTLINE SEC=1>概要</OUTLINE>", "<OUTLINE SEC=2>詳細</OUTLINE>"},
                 Sub(fn)
                     Sel(fn, 1, 0)
                     UiDriver.Press(Tool(fn).cmdRp)             ' "<RP>" の行が見出しの上に入る
                     ' The inserted RP line shifts both headings down, yet each node, parent and
                     ' child, must still select the start of its own heading.
                     ClickNode(fn, fn.tvOutline.Nodes(0))
                     Assert.Equal(fn.rtbEdit.Text.IndexOf("<OUTLINE"), fn.rtbEdit.SelectionStart)
                     ClickNode(fn, fn.tvOutline.Nodes(0).Nodes(0))
                     Assert.Equal(fn.rtbEdit.Text.IndexOf("<OUTLINE SEC=2"), fn.rtbEdit.SelectionStart)
                 End Sub)
    End Sub

    ''' <summary>押した後のキーボードは本文に戻る。日本語もコピーして貼り付けられる。</summary>
    <Fact>
    Public Sub PaletteButtons_PutTheirTagsAtTheCaretOrAroundTheSelection()
        Dim src As String = "abc 二番目" & NL & "ghi" & NL
        EditFile(NewFolder(), {"abc 二番目", "ghi"},
                 Sub(fn)
                     Dim t As frmEditTool = Tool(fn)
                     ' (ボタンかメニュー, 選択の始まり, 長さ, 結果)。paste は前の copy の結果に貼る。
                     Dim cases As (Item As Object, Start As Integer, Length As Integer, Text As String)() = {
                         (t.cmdBr, 2, 0, "abc 二番目<BR>|ghi|"),
                         (t.cmdIndent, 10, 0, "abc 二番目|<INDENT NO=0>|ghi|"),
                         (t.cmdPre, 10, 0, "abc 二番目|<pre>||</pre>|ghi|"),
                         (t.cmdProtect, 10, 0, "abc 二番目|<protect>||</protect>|ghi|"),
                         (t.cmdRp, 10, 0, "abc 二番目|<RP>|ghi|"),
                         (t.cmdMath, 10, 0, "abc 二番目|<MATH>|<BOX><OVER></BOX>|</MATH>|ghi|"),
                         (t.cmdOutline, 10, 0, "abc 二番目|<OUTLINE, LEVEL=2>はじめに</OUTLINE>|ghi|"),
                         (t.mnuSup, 4, 3, "abc <sup>二番目</sup>|ghi|"),
                         (t.mnuSub, 4, 3, "abc <sub>二番目</sub>|ghi|"),
                         (t.mnuUdl, 9, 0, "abc 二番目|<udl> </udl>ghi|"),
                         (t.cmdCopy, 4, 3, "abc 二番目|ghi|"),
                         (t.cmdPaste, 0, 0, "二番目abc 二番目|ghi|"),
                         (t.cmdCut, 0, 4, "二番目|ghi|")}
                     Using d As New UiDriver(Function(f)
                                                 If Not TypeOf f Is frmOutlineIns Then Return False
                                                 CType(f, frmOutlineIns).txtText.Text = "はじめに"
                                                 CType(f, frmOutlineIns).udLevel.Value = 2
                                                 Return UiDriver.Click(f, "O K")
                                             End Function)
                         For Each c In cases
                             ' Every case except paste resets the text to src. Paste keeps the
                             ' text after copy and puts 二番目 at position 0. Cut then removes "abc
                             ' ", the first four characters.
                             If c.Item IsNot t.cmdPaste Then fn.rtbEdit.Text = src
                             Sel(fn, c.Start, c.Length)
                             ' Menu items are ToolStripItems reached by first opening the cmdChr
                             ' menu. The other items are controls pressed directly.
                             If TypeOf c.Item Is ToolStripItem Then
                                 UiDriver.Press(t.cmdChr)                ' 文字飾り のメニューから選ぶ
                                 UiDriver.Press(CType(c.Item, ToolStripItem))
                             Else
                                 UiDriver.Press(CType(c.Item, Control))
                             End If
                             ' cmdBr at position 2 still puts <BR> at the end of that line. The
                             ' block buttons, pressed at position 10 inside "ghi", put their lines
                             ' above "ghi".
                             Assert.Equal(c.Text, TextOf(fn))
                             Assert.True(fn.rtbEdit.Focused, "押した後のキーボードは本文へ")
                         Next
                     End Using

                     ' Undo reverses the last step, the cut, restoring src, and Redo applies the
                     ' cut again.
                     UiDriver.Press(t.cmdUndo)
                     Assert.Equal("abc 二番目|ghi|", TextOf(fn))
                     UiDriver.Press(t.cmdRedo)
                     Assert.Equal("二番目|ghi|", TextOf(fn))
                 End Sub)
    End Sub

    ''' <summary>改行をまたぐ選択: 文字飾りは囲まずに選択の始めに空の組を置き、整形済みは行ごと囲む。</summary>
    <Fact>
    Public Sub SelectionAcrossLines_IsNotWrappedByDecorations_ButByBlocks()
        EditFile(NewFolder(), {"abc", "def", "ghi", "jkl"},
                 Sub(fn)
                     Sel(fn, 6, 7)                                ' "ef|gh"
                     UiDriver.Press(Tool(fn).cmdChr)
                     UiDriver.Press(Tool(fn).mnuSup)
                     ' The decoration is not wrapped around a selection that crosses a line break.
                     ' An empty pair holding one space goes in at the selection start instead.
                     Assert.Equal("abc|d<sup> </sup>ef|ghi|jkl|", TextOf(fn))
                     ' The text is reset so the block case starts from the same four lines.
                     fn.rtbEdit.Text = String.Join(NL, {"abc", "def", "ghi", "jkl", ""})
                     Sel(fn, 5, 7)                                ' "def|gh"
                     UiDriver.Press(Tool(fn).cmdPre)
                     ' The pre block wraps the whole lines def and ghi, even though the selection
                     ' ends inside ghi.
                     Assert.Equal("abc|<pre>|def|ghi|</pre>|jkl|", TextOf(fn))
                 End Sub)
    End Sub

    ''' <summary>図の一覧: 縮小図はセルの幅に合わせる。閉じていない &lt;IMG タグ (打ち込み中) が有っても 更新 できる。</summary>
    <Fact>
    Public Sub PictureList_FitsThumbnailsToTheCell_AndRefreshesWithAnUnclosedTag()
        Dim dir As String = NewFolder()
        WritePicture(dir, "p.png", Color.Green)
        EditFile(dir, {"<IMG SRC=""p.png"" SIZE=50% ALIGN=CENTER>", "abc"},
                 Sub(fn)
                     ' The thumbnail is read from cell (0,0) of the grid's private m_Cells
                     ' dictionary, through its Image property.
                     Dim thumb As Image = CType(Member(CType(Member(fn.vsfGrap, "m_Cells"), IDictionary)(New Point(0, 0)), "Image"), Image)
                     ' The thumbnail's width must equal the width of column 0, so the picture is
                     ' scaled to the cell.
                     Assert.Equal(fn.vsfGrap.Cols(0).Width, thumb.Width)      ' 24 x 16 の図
                     Sel(fn, fn.rtbEdit.TextLength, 0)
                     ' The IMG tag is left unclosed at the end of the text, and RENEWAL must still
                     ' list p.png just once.
                     fn.rtbEdit.SelectedText = "<IMG SRC=""p.png"""
                     UiDriver.Press(fn.RENEWAL)
                     Assert.Equal({"p.png"}, CType(Member(fn, "m_ImgList"), List(Of String)))
                 End Sub)
    End Sub

    <Fact>
    Public Sub InsertPicture_CopiesItIntoThePrintFolderAndInsertsItsTag()
        Dim src As String = NewFolder()
        Dim png As Byte() = WritePicture(src, "p.png", Color.Red)
        ' bad.png has a .png name but holds text, so it cannot be read as a picture.
        File.WriteAllText(Path.Combine(src, "bad.png"), "not a picture")
        EditFile(NewFolder(), {"abc", "def"},
                 Sub(fn)
                     ' The print file's folder is taken from PrnFileName with backslashes turned
                     ' to slashes before Path splits it.
                     Dim dir As String = Path.GetDirectoryName(fn.PrnFileName.Replace("\", "/"))
                     WritePicture(dir, "p.png", Color.Blue)       ' 同じ名前が有るので p0.png になる
                     Sel(fn, 5, 0)
                     ' The names are tried in order: a missing file, a non-picture, then the real
                     ' picture. The first two each raise one message, and the third is inserted.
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
                         UiDriver.Press(Tool(fn).cmdImage)
                     End Using
                     Assert.Equal(2, msgs.Count)
                     Assert.Contains("ファイル名が無効です。", msgs(0))
                     Assert.Contains("無効なファイルです。", msgs(1))
                     ' The tag names the copy p0.png and gives SRC, ALIGN and SIZE in that order.
                     Assert.Equal("abc|<IMG SRC=""p0.png"", ALIGN=CENTER, SIZE =50%>|def|", TextOf(fn))
                     ' The copy must match the red source byte for byte, not the blue picture
                     ' already in the folder.
                     Assert.Equal(png, File.ReadAllBytes(Path.Combine(dir, "p0.png")))
                 End Sub)
    End Sub

    <Fact>
    Public Sub Find_SelectsEachMatch_ThenSaysItReachedTheEnd()
        Dim found As New List(Of String)
        Dim msgs As New List(Of String)
        EditFile(NewFolder(), {"abc Keykey", "key def"},
                 Sub(fn)
                     Using d As New UiDriver(Function(f)
                                                 If Not TypeOf f Is frmFind Then Return False
                                                 CType(f, frmFind).cmbText.Text = "key"
                                                 Using m As New UiDriver(Function(g) UiDriver.Click(g, "OK"))
                                                     ' The text is "abc Keykey", CR LF, "key def". Key at
                                                     ' 4 shows the search ignores case, key at 7 follows
                                                     ' it directly, key at 12 is on the next line, and
                                                     ' the fourth search finds nothing.
                                                     For i As Integer = 1 To 4
                                                         UiDriver.Click(f, "次を検索")
                                                         found.Add(fn.rtbEdit.SelectionStart & ":" & fn.rtbEdit.SelectedText)
                                                     Next
                                                     msgs.AddRange(m.Shown)
                                                 End Using
                                                 ' Cancel closes the find window, and the callback
                                                 ' returns whatever Click returns.
                                                 Return UiDriver.Click(f, "キャンセル")
                                             End Function)
                         UiDriver.Press(Tool(fn).cmdFind)
                     End Using
                 End Sub)
        ' すぐ後に続く一致も見つける。4 回目は見つからず、選択は前に見つけた所の始まりに戻る
        Assert.Equal({"4:Key", "7:key", "12:key", "12:"}, found)
        Assert.Contains("最後まで検索しました。", msgs.Single())
    End Sub

    <Fact>
    Public Sub ClosingWithChanges_YesSaves_NoLeavesTheFile_CancelStaysOpen()
        ' Each answer gets its own fresh folder, print file and editor.
        For Each answer In {"Cancel", "No", "Yes"}
            EditFile(NewFolder(), {"abc"},
                     Sub(fn)
                         Dim file As String = fn.PrnFileName.Replace("\", "/")
                         Sel(fn, 0, 0)
                         ' The RP line marks the text as changed, so closing asks the question.
                         UiDriver.Press(Tool(fn).cmdRp)
                         Using d As New UiDriver(Function(f) UiDriver.Click(f, answer))
                             fn.cmdClose.PerformClick()
                             Assert.Contains("帳票データが変更されています。印刷プレビューに反映しますか？", d.Shown.Single())
                         End Using
                         ' Only Cancel leaves the editor open.
                         Assert.Equal(answer = "Cancel", fn.Visible)
                         If answer = "Cancel" Then
                             Dim p As Point = fn.rtbEdit.PointToScreen(New Point(5, 5))
                             If Tool(fn).Bounds.Contains(p) Then p.X = Tool(fn).Right + 5      ' パレットの外 (窓が右下にずれて出た時)
                             ' A real mouse click on the body, outside the palette, must return
                             ' the keyboard to the body.
                             UiDriver.PressAt(p)
                             Assert.True(fn.rtbEdit.Focused, "本文をクリックすればキーボードは本文へ")
                         End If
                         ' EndState is 1 only after Yes, and 0 after No or Cancel.
                         Assert.Equal(If(answer = "Yes", 1, 0), fn.EndState)
                         ' The file is read as Shift-JIS, and only Yes writes the RP line into it.
                         Assert.Equal(If(answer = "Yes", "abc" & NL & "<RP>" & NL, "abc" & NL), IO.File.ReadAllText(file, SJis))
                     End Sub)
        Next
    End Sub

End Class
