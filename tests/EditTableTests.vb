Imports C1.Win.C1FlexGrid
Imports Edit
Imports Xunit

''' <summary>表の挿入: frmTableInit で作り、frmTable で編集し、表のコードとして書き戻す。</summary>
Public Class EditTableTests

    ''' <summary>パレットの 表の挿入 を押す。新しい表は 3 列、ヘッダー 1 行、ループ 2 行。edit の後、編集終了 の問いに answer。</summary>
    Friend Shared Function InsertTable(ByVal fn As frmEdit, ByVal edit As Action(Of frmTable), Optional ByVal answer As String = "Yes") As List(Of String)
        ' The driver answers each window the insert opens: frmTableInit, then frmTable. Any other
        ' window gets a Yes click, which answers the question shown when the caret is inside an
        ' existing table.
        Using d As New UiDriver(Function(f)
                                    If TypeOf f Is frmTableInit Then
                                        ' Three columns and two loop rows give the new table the
                                        ' tests expect. The header row count is left at the
                                        ' dialog's value.
                                        CType(f, frmTableInit).udCOls.Value = 3
                                        CType(f, frmTableInit).udRowL.Value = 2
                                        Return UiDriver.Click(f, "O K")
                                    ElseIf TypeOf f Is frmTable Then
                                        ' Pump lets the table editor finish loading its grids
                                        ' before edit touches them.
                                        Pump()
                                        edit(CType(f, frmTable))
                                        ' The nested driver answers the question raised by the
                                        ' end-edit button with answer.
                                        Using m As New UiDriver(Function(g) UiDriver.Click(g, answer))
                                            UiDriver.Click(f, "編集終了")
                                        End Using
                                        Return True
                                    End If
                                    Return UiDriver.Click(f, "Yes")      ' 選択された表を変更しますか？
                                End Function)
            ' The driver's Shown list is returned so callers can read the texts of the windows it
            ' saw. One test reads the question text from its first entry.
            UiDriver.Press(Tool(fn).cmdTable)
            Return d.Shown
        End Using
    End Function

    ''' <summary>グリッドをクリックしたように入り、セルを選ぶ。</summary>
    Friend Shared Sub Pick(ByVal g As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, Optional ByVal r2 As Integer = -1, Optional ByVal c2 As Integer = -1)
        ' Focus and Pump come before Row and Col are set, so the grid is entered as if by a click.
        g.Focus()
        Pump()
        g.Row = r1 : g.Col = c1
        ' A negative r2 or c2 collapses the selection to the single cell r1, c1.
        g.RowSel = If(r2 < 0, r1, r2) : g.ColSel = If(c2 < 0, c1, c2)
    End Sub

    ''' <summary>選んだセルに打ち込み、Enter で確定する。</summary>
    Friend Shared Sub Type(ByVal g As C1FlexGrid, ByVal text As String)
        ' A KeyPress with the first character opens the cell editor, taken as the last TextBox
        ' among the grid's controls. The full text is then set, and Enter commits it.
        Invoke(g, "OnKeyPress", New KeyPressEventArgs(text(0)))
        Dim box As TextBox = g.Controls.OfType(Of TextBox)().Last()
        box.Text = text
        Invoke(box, "OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    <Fact>
    Public Sub NewTable_EditedInTheTableEditor_IsWrittenBackAsTableCode()
        ' seen collects values read inside the table editor so they can be checked after it
        ' closes.
        Dim seen As New List(Of Object)
        Dim code As String = ""
        EditFile(NewFolder(), {"abc", "def"},
                 Sub(fn)
                     ' Position 5 is just after "abc" and CR LF, so the table lands between the
                     ' two lines.
                     Sel(fn, 5, 0)
                     InsertTable(fn, Sub(t)
                                         ' Header cell 0,0 gets 品名, aligned right. Deleting loop
                                         ' row 1 then leaves one loop row.
                                         Pick(t.vsfHeader, 0, 0) : Type(t.vsfHeader, "品名") : t.tRIGHT.PerformClick()
                                         Pick(t.vsfLoop, 1, 0) : t.ROWDEL.PerformClick()
                                         ' Merging columns 1 to 2 and then unmerging from column 1
                                         ' must leave no merged range, recorded in seen as 0.
                                         Pick(t.vsfLoop, 0, 1, 0, 2) : t.MERGE.PerformClick()
                                         Pick(t.vsfLoop, 0, 1) : t.マージ解除.PerformClick()
                                         seen.Add(t.vsfLoop.MergedRanges.Count)         ' 解除した結合はグリッドにも残らない
                                         ' Loop row 0 is written as table row 1, after the header
                                         ' row. Its merge over columns 0 to 1 becomes the TD with
                                         ' SCOL=0, ECOL=1, ALIGN=CENTER. The no-border range over
                                         ' columns 0 to 2 is written as ECOL=3 after the column
                                         ' insert below.
                                         Pick(t.vsfLoop, 0, 0, 0, 1) : t.MERGE.PerformClick()
                                         Pick(t.vsfLoop, 0, 0, 0, 2) : t.枠なし.PerformClick()
                                         ' Inserting at header column 2 gives four columns,
                                         ' matching COL=4 and the last column index 3.
                                         Pick(t.vsfHeader, 0, 2) : t.COLINS.PerformClick()
                                         ' One width is taken each time frmColWid shows. The
                                         ' callback returns True only once the third value, 25,
                                         ' has been taken.
                                         Dim widths As New Queue(Of String)({"", "99999999999", "25"})     ' 空と大きすぎる数は受け付けず、開いたまま
                                         Using w As New UiDriver(Function(g)
                                                                     If Not TypeOf g Is frmColWid Then Return False
                                                                     CType(g, frmColWid).txtWid.Text = widths.Dequeue()
                                                                     UiDriver.PressAt(CType(g, frmColWid).CmdOk.PointToScreen(New Point(10, 3)))   ' マウスで、ボタンの上端を (Mono では窓の下が切れて見える)
                                                                     Return widths.Count = 0
                                                                 End Function)
                                             ' Column 3 gets width 25 while columns 0 to 2 keep
                                             ' 10, which gives the two COLWIDTH lines.
                                             Pick(t.vsfLoop, 0, 3) : t.列幅.PerformClick()
                                         End Using
                                         ' Expected values: header cell 0,0 holds 品名, one loop row
                                         ' remains, and there are four columns.
                                         seen.AddRange({t.vsfHeader.GetData(0, 0), t.vsfLoop.Rows.Count, t.vsfLoop.Cols.Count})
                                     End Sub)
                     code = TextOf(fn)
                 End Sub)
        Assert.Equal({0, "品名", 1, 4}, seen)
        ' ROW=2 counts the one header row plus the one loop row.
        Assert.StartsWith("abc|<TABLE ROW=2, COL=4>|  <COLWIDTH=10, SCOL=0, ECOL=2>|  <COLWIDTH=25, SCOL=3, ECOL=3>|  <HEADER>|", code)
        For Each line In {"<TD=品名, ROW=0, SCOL=0, ECOL=0, ALIGN=RIGHT>", "<TL=0, SROW=1, SCOL=0, EROW=1, ECOL=3>", "<TD=, ROW=1, SCOL=0, ECOL=1, ALIGN=CENTER>"}
            Assert.Contains("|    " & line & "|", code)
        Next
        Assert.EndsWith("|  </LOOP>|</TABLE>|def|", code)
    End Sub

    ''' <summary>
    ''' 挿入した行 (罫線無し) の上下の罫線は、書いた表のコードを読み戻して編集し直しても残る。
    ''' </summary>
    <Fact>
    Public Sub InsertedRow_KeepsTheRulesAroundItWhenTheTableIsEditedAgain()
        ' codes(0) holds the new table, and codes(1) and codes(2) hold the text after each later
        ' edit of that table.
        Dim codes As New List(Of String)
        EditFile(NewFolder(), {"abc", "def"},
                 Sub(fn)
                     Sel(fn, 5, 0)
                     InsertTable(fn, Sub(t)
                                         ' ROWINS at loop row 1 adds the row whose border lines
                                         ' must survive the later edits.
                                         Pick(t.vsfLoop, 1, 0) : t.ROWINS.PerformClick()
                                     End Sub)
                     codes.Add(TextOf(fn))
                     For Each cell In {"品名", "数量"}
                         ' The caret at <LOOP> lies inside the table, so the existing table is
                         ' opened after the driver answers Yes to the question.
                         Sel(fn, fn.rtbEdit.Text.IndexOf("<LOOP>"), 0)
                         InsertTable(fn, Sub(t)
                                             ' The second pass overwrites 品名 with 数量, so codes(2)
                                             ' differs from codes(0) only by that one TD line in
                                             ' the header.
                                             Pick(t.vsfHeader, 0, 0) : Type(t.vsfHeader, cell)
                                         End Sub)
                         codes.Add(TextOf(fn))
                     Next
                 End Sub)
        Assert.Contains("|  <LOOP>|", codes(0))
        Assert.Equal(codes(0).Replace("|  </HEADER>|", "|    <TD=数量, ROW=0, SCOL=0, ECOL=0, ALIGN=CENTER>|  </HEADER>|"), codes(2))
    End Sub

    ''' <summary>
    ''' 既存の表の結合: 選択の最後の列から始まる結合は新しい結合に入り、解除は選択の前から始まる結合に触れない。
    ''' </summary>
    <Fact>
    Public Sub ExistingTable_MergeTakesInAMergeItEndsOn_UnmergeLeavesTheMergeBeforeTheSelection()
        ' Loop row 0 has merges over columns 0 to 1 (a) and 2 to 3 (b). Loop row 1 has a merge
        ' over columns 2 to 3.
        Dim table = {"<TABLE ROW=2, COL=4>", "  <COLWIDTH=10, SCOL=0, ECOL=3>", "  <LOOP>", "    <TL=0, SROW=0, SCOL=0, EROW=1, ECOL=3>",
                     "    <TD=a, ROW=0, SCOL=0, ECOL=1, ALIGN=LEFT>", "    <TD=b, ROW=0, SCOL=2, ECOL=3, ALIGN=LEFT>",
                     "    <TD=, ROW=1, SCOL=2, ECOL=3, ALIGN=CENTER>", "  </LOOP>", "</TABLE>"}
        Dim code As String = ""
        EditFile(NewFolder(), {"abc"}.Concat(table).Concat({"def"}).ToArray(),
                 Sub(fn)
                     ' Position 10 is inside the <TABLE line, after "abc" and CR LF, so the
                     ' existing table opens.
                     Sel(fn, 10, 0)
                     InsertTable(fn, Sub(t)
                                         ' Unmerging row 0, columns 2 to 3, shrinks b to the
                                         ' single column 2 and leaves a's merge, which starts
                                         ' before the selection, untouched.
                                         Pick(t.vsfLoop, 0, 2, 0, 3) : t.マージ解除.PerformClick()
                                         ' The selection of columns 1 to 2 ends on column 2, where
                                         ' row 1's merge over columns 2 to 3 starts, so the new
                                         ' merge covers columns 1 to 3.
                                         Pick(t.vsfLoop, 1, 1, 1, 2) : t.MERGE.PerformClick()
                                     End Sub)
                     code = TextOf(fn)
                 End Sub)
        ' Only the two TD lines change. Every other line is written back exactly as read.
        Assert.Equal(("abc|" & String.Join("|", table) & "|def|").Replace("<TD=b, ROW=0, SCOL=2, ECOL=3,", "<TD=b, ROW=0, SCOL=2, ECOL=2,").Replace(
                     "<TD=, ROW=1, SCOL=2, ECOL=3,", "<TD=, ROW=1, SCOL=1, ECOL=3,"), code)
    End Sub

    ''' <summary>
    ''' 既存の表で、列幅の ECOL が列数を越え、ヘッダーとフッターの罫線の行が宣言の行数を越えても、表の編集が開き、
    ''' 増えた行を持つ表として書き戻す。
    ''' </summary>
    <Fact>
    Public Sub ExistingTable_WithTagsPastItsSize_OpensAndIsWrittenBack()
        ' COLWIDTH reaches ECOL=2 in a two-column table, and the rules cover rows 0 to 2 of a
        ' table declared with two rows.
        Dim table = {"<TABLE ROW=2, COL=2>", "  <COLWIDTH=20, SCOL=0, ECOL=2>", "  <HEADER>", "    <TL=11, SROW=0, SCOL=0, EROW=1, ECOL=1>",
                     "  </HEADER>", "  <FOTTER>", "    <TL=11, SROW=2, SCOL=0, EROW=2, ECOL=1>", "  </FOTTER>", "</TABLE>"}
        Dim rows As New List(Of Integer)
        Dim code As String = ""
        EditFile(NewFolder(), {"abc"}.Concat(table).Concat({"def"}).ToArray(),
                 Sub(fn)
                     Sel(fn, 10, 0)
                     InsertTable(fn, Sub(t) rows.AddRange({t.vsfHeader.Rows.Count, t.vsfLoop.Rows.Count, t.vsfFotter.Rows.Count}))
                     code = TextOf(fn)
                 End Sub)
        ' The header takes two rows, the loop none and the footer one. The table is written back
        ' as ROW=3, with the width clipped to ECOL=1.
        Assert.Equal({2, 0, 1}, rows)
        Assert.StartsWith("abc|<TABLE ROW=3, COL=2>|  <COLWIDTH=20, SCOL=0, ECOL=1>|  <HEADER>|", code)
        Assert.Contains("|  <FOTTER>|", code)
    End Sub

    ''' <summary>既存の表: 何も変えなければそのまま戻り、結合は ECOL で書かれ、編集終了で いいえ なら元のまま。</summary>
    <Fact>
    Public Sub ExistingTable_UnchangedWhenNotEdited_MergeWrittenAsECOL_NoKeepsIt()
        Dim table = {"<TABLE ROW=3, COL=3>", "  <COLWIDTH=10, SCOL=0, ECOL=1>", "  <COLWIDTH=20, SCOL=2, ECOL=2>",
                     "  <HEADER>", "    <TL=11, SROW=0, SCOL=0, EROW=0, ECOL=2>", "    <TD=品名, ROW=0, SCOL=0, ECOL=0, ALIGN=LEFT>",
                     "    <TD=数量, ROW=0, SCOL=1, ECOL=1, ALIGN=RIGHT>", "  </HEADER>", "  <LOOP>",
                     "    <TL=11, SROW=1, SCOL=0, EROW=2, ECOL=2>", "    <TD=合計, ROW=2, SCOL=0, ECOL=1, ALIGN=CENTER>",
                     "  </LOOP>", "</TABLE>"}
        Dim src As String = "abc|" & String.Join("|", table) & "|def|"
        Dim texts As New List(Of String)
        Dim asked As String = ""
        EditFile(NewFolder(), {"abc"}.Concat(table).Concat({"def"}).ToArray(),
                 Sub(fn)
                     ' Position 30 falls inside the table text, so each InsertTable below opens
                     ' the existing table.
                     Sel(fn, 30, 0)
                     ' The first edit changes nothing, and the first window recorded is the
                     ' question about changing the selected table.
                     asked = InsertTable(fn, Sub(t) Pump())(0)
                     texts.Add(TextOf(fn))

                     Sel(fn, 30, 0)
                     ' The same merge is made twice. Answered No, the text stays src. With the
                     ' default Yes, a TD for table row 1, SCOL=1, ECOL=2 is added before 合計,
                     ' because loop row 0 follows the single header row.
                     InsertTable(fn, Sub(t)
                                         Pick(t.vsfLoop, 0, 1, 0, 2) : t.MERGE.PerformClick()
                                     End Sub, "No")
                     texts.Add(TextOf(fn))

                     Sel(fn, 30, 0)
                     InsertTable(fn, Sub(t)
                                         Pick(t.vsfLoop, 0, 1, 0, 2) : t.MERGE.PerformClick()
                                     End Sub)
                     texts.Add(TextOf(fn))
                 End Sub)
        Assert.Contains("選択された表を変更しますか？", asked)
        Assert.Equal({src, src, src.Replace("|    <TD=合計", "|    <TD=, ROW=1, SCOL=1, ECOL=2, ALIGN=CENTER>|    <TD=合計")}, texts)
    End Sub

End Class
