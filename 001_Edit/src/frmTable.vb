''' <summary>
''' Edits one table held as markup text. TableAnalyz parses Code through CTable into form-level
''' arrays, and SetTableData shows them in five C1FlexGrid controls; on a confirmed OK,
''' CreateTableCode writes the arrays back into Code and sets EndState to 1. Header, loop and footer
''' rows sit one after another in the single array m_pCell and share one column list and one width
''' array, while the outer header and footer rows are separate one-column lists. Each grid's Enter
''' handler records which part has focus, and every toolbar action reads that to pick its grid and
''' to turn a grid row into an m_pCell row by adding the part's start. Structural edits change the
''' arrays and then rebuild every grid through SetTableData, while text, border, alignment and merge
''' edits update the arrays and the grid in place. Code must be set and TableAnalyz called before
''' the user edits, since the editing methods index the arrays it allocates.
''' </summary>
Public Class frmTable
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 0 from Load onward; set to 1 only in CmdOk_Click, after the user confirms and the table has
    ''' at least one row and one column, just before CreateTableCode runs.
    ''' </summary>
    Private m_nEndState As Integer
    ''' <summary>
    ''' Input to TableAnalyz and, after a confirmed OK, the markup that CreateTableCode rebuilds
    ''' from the arrays.
    ''' </summary>
    Private m_strCode As String
    ''' <summary>
    ''' Holds the parser only inside TableAnalyz; it is set to Nothing once its data has been copied
    ''' out.
    ''' </summary>
    Private m_pTable As CTable
    ''' <summary>
    ''' Header, loop and footer rows in that order: with 2 header and 3 loop rows, loop grid row 0
    ''' is m_pCell row 2 and footer grid row 0 is row 5. Its first bound must stay exactly m_nRows -
    ''' 1, because InsertColumn grows it with ReDim Preserve, which can change only the last
    ''' dimension.
    ''' </summary>
    Private m_pCell(,) As CTableCell
    ''' <summary>
    ''' One entry per outer header row; each such row has a single column that spans the whole table
    ''' width.
    ''' </summary>
    Private m_pOutH() As CTableHF
    Private m_pOutF() As CTableHF
    ''' <summary>
    ''' Stored column widths, one per column and shared by all three section grids; a grid column's
    ''' width is the stored width times m_fPtToTwip.
    ''' </summary>
    Private m_fCellWid() As Double
    Private m_nCols As Integer      ' 全体の列数
    ''' <summary>
    ''' InsertRow and DeleteRow change this together with exactly one part count, so it stays the
    ''' sum of header, loop and footer rows that TableAnalyz takes from CTable.
    ''' </summary>
    Private m_nRows As Integer      ' 全体の行数
    Private m_nHrows As Integer     ' ヘッダー行数
    Private m_nLrows As Integer     ' ループ行数
    Private m_nFrows As Integer     ' フッター行数
    Private m_nOHrows As Integer    ' 外部ヘッダー行数
    Private m_nOFrows As Integer    ' 外部フッター行数
    ''' <summary>
    ''' Multiplier from stored widths to grid column widths, computed once in TableAnalyz and used
    ''' by SetTableData and SetColWidth.
    ''' </summary>
    Private m_fPtToTwip As Double
    ''' <summary>
    ''' UpdateToolBar returns at once while this is False; the form's first Activated event sets it.
    ''' </summary>
    Private m_bActivated As Boolean = False

    ''' <summary>
    ''' Keys of the three alignment buttons in tbTable. UpdateTextAlign uses them to check the
    ''' button that matches the current cell and to clear the others.
    ''' </summary>
    Private Const TB_Ali_Name_C As String = "tCENTER"
    Private Const TB_Ali_Name_L As String = "tLEFT"
    Private Const TB_Ali_Name_R As String = "tRIGHT"

    ''' <summary>
    ''' One value per grid. GetFocusGrid maps each value to its control, and the editing methods use
    ''' it to pick the row range of m_pCell or the outer list.
    ''' </summary>
    Private Enum TABLEPARTS
        tpOutHeader
        tpHeader
        tpLoop
        tpFotter
        tpOutFotter
    End Enum
    ''' <summary>
    ''' Set by each grid's Enter handler; until one fires, it holds the first value, tpOutHeader.
    ''' </summary>
    Private m_nFocusParts As TABLEPARTS

    ''' <summary>
    ''' TableAnalyz parses this value, and CmdOk_Click replaces it through CreateTableCode.
    ''' </summary>
    Public Property Code() As String
        Get
            Code = m_strCode
        End Get
        Set(ByVal val As String)
            m_strCode = val
        End Set
    End Property

    ''' <summary>
    ''' 0 unless the dialog was closed through a confirmed OK on a table with rows and columns, in
    ''' which case it is 1.
    ''' </summary>
    Public ReadOnly Property EndState() As Short
        Get
            EndState = m_nEndState
        End Get
    End Property
    ''' <summary>
    ''' Maps the nine alignments to 0-8, left column first and top to bottom within each column:
    ''' LEFT_TOP 0, LEFT_BOTTOM 2, CENTER_MIDDLE 4, RIGHT_BOTTOM 8. The result is passed to the
    ''' grids' SetCellStyle. Any other value gives 4, the same as CENTER_MIDDLE, which
    ''' CreateTableCodeSub treats as the default alignment.
    ''' </summary>
    Private Function ConvAlign(ByVal nAlign As ENUM_CELLALIGN) As Short
        Select Case nAlign
            Case ENUM_CELLALIGN.CELLALIGN_LEFT_TOP
                ConvAlign = 0
            Case ENUM_CELLALIGN.CELLALIGN_LEFT_MIDDLE
                ConvAlign = 1
            Case ENUM_CELLALIGN.CELLALIGN_LEFT_BOTTOM
                ConvAlign = 2
            Case ENUM_CELLALIGN.CELLALIGN_CENTER_TOP
                ConvAlign = 3
            Case ENUM_CELLALIGN.CELLALIGN_CENTER_MIDDLE
                ConvAlign = 4
            Case ENUM_CELLALIGN.CELLALIGN_CENTER_BOTTOM
                ConvAlign = 5
            Case ENUM_CELLALIGN.CELLALIGN_RIGHT_TOP
                ConvAlign = 6
            Case ENUM_CELLALIGN.CELLALIGN_RIGHT_MIDDLE
                ConvAlign = 7
            Case ENUM_CELLALIGN.CELLALIGN_RIGHT_BOTTOM
                ConvAlign = 8
            Case Else
                ConvAlign = 4
        End Select
    End Function
    ''' <summary>
    ''' Keeps only the horizontal part: 0 left, 1 center, 2 right. These are the same numbers that
    ''' SetTextAlign takes and that UpdateTextAlign maps to the buttons. CENTER_BOTTOM gives 1, and
    ''' any unlisted value gives 0.
    ''' </summary>
    Private Function ConvAlign2(ByVal nAlign As ENUM_CELLALIGN) As Short
        Select Case nAlign
            Case ENUM_CELLALIGN.CELLALIGN_LEFT_TOP
                ConvAlign2 = 0
            Case ENUM_CELLALIGN.CELLALIGN_LEFT_MIDDLE
                ConvAlign2 = 0
            Case ENUM_CELLALIGN.CELLALIGN_LEFT_BOTTOM
                ConvAlign2 = 0
            Case ENUM_CELLALIGN.CELLALIGN_CENTER_TOP
                ConvAlign2 = 1
            Case ENUM_CELLALIGN.CELLALIGN_CENTER_MIDDLE
                ConvAlign2 = 1
            Case ENUM_CELLALIGN.CELLALIGN_CENTER_BOTTOM
                ConvAlign2 = 1
            Case ENUM_CELLALIGN.CELLALIGN_RIGHT_TOP
                ConvAlign2 = 2
            Case ENUM_CELLALIGN.CELLALIGN_RIGHT_MIDDLE
                ConvAlign2 = 2
            Case ENUM_CELLALIGN.CELLALIGN_RIGHT_BOTTOM
                ConvAlign2 = 2
            Case Else
                ConvAlign2 = 0
        End Select
    End Function
    ''' <summary>
    ''' Rebuilds m_strCode from the arrays in a fixed order. It writes the TABLE line, the COLWIDTH
    ''' runs, the TOH lines and the TOF lines, then HEADER, LOOP and FOTTER blocks, each holding its
    ''' TL lines before its TD lines, and finally &lt;/TABLE&gt;. Every line ends with vbCrLf except
    ''' that last one.
    ''' </summary>
    Private Sub CreateTableCode()
        Dim nRow As Integer, nCol As Integer
        Dim s As Integer, e As Integer
        Dim strCode As New System.Text.StringBuilder
        With strCode
            .Clear()

            ' HEADER and FOTTER here carry the outer header and footer row counts. The section row
            ' counts are not written as attributes; they come back from the TL row ranges.
            .Append(String.Format("<TABLE ROW={0}, COL={1}", m_nRows, m_nCols))
            If (m_nOHrows > 0) Then
                .Append(String.Format(", HEADER={0}", m_nOHrows))
            End If
            If (m_nOFrows > 0) Then
                .Append(String.Format(", FOTTER={0}", m_nOFrows))
            End If
            .Append(">")
            .Append(vbCrLf)
        End With

        '------------------------------------------------------------------
        '   列幅コード作成（同じ列幅がある場合は１行に纏める）
        '------------------------------------------------------------------
        s = 0
        ' s and e mark the current run of equal adjacent widths. With widths 20, 20, 30, column 0
        ' equals column 1, so e becomes 1. Column 1 differs from column 2, so COLWIDTH=20, SCOL=0,
        ' ECOL=1 is written and s = e = 2. The line after the loop then writes COLWIDTH=30,
        ' SCOL=2, ECOL=2. Only neighbours merge, so 20, 30, 20 gives three lines.
        e = s
        For nCol = 0 To (m_nCols - 2)
            If (m_fCellWid(nCol) = m_fCellWid(nCol + 1)) Then
                e = nCol + 1
            Else
                With strCode
                    .Append(String.Format("  <COLWIDTH={0}, SCOL={1}, ECOL={2}", m_fCellWid(s), s, e))
                    .Append(">")
                    .Append(vbCrLf)
                End With
                s = nCol + 1
                e = s
            End If
        Next

        ' Flushes the last run, so at least one COLWIDTH line is always written. This indexes
        ' m_fCellWid(s), and CmdOk_Click refuses tables with no columns before calling here.
        With strCode
            .Append(String.Format("  <COLWIDTH={0}, SCOL={1}, ECOL={2}", m_fCellWid(s), s, e))
            .Append(">")
            .Append(vbCrLf)
        End With

        '------------------------------------------------------------------
        '   外部ヘッダーコード作成
        '------------------------------------------------------------------
        For nRow = 0 To (m_nOHrows - 1)
            With strCode
                ' ROW counts from 0 within the outer header list, not within m_pCell; the TOF
                ' lines below count the same way within the outer footer.
                .Append(String.Format("  <TOH={0}, ROW={1}, ALIGN={2}", m_pOutH(nRow).Value, nRow, m_pOutH(nRow).HAlignText))
                .Append(">")
                .Append(vbCrLf)
            End With
        Next
        '------------------------------------------------------------------
        '   外部フッターコード作成
        '------------------------------------------------------------------
        For nRow = 0 To (m_nOFrows - 1)
            With strCode
                .Append(String.Format("  <TOF={0}, ROW={1}, ALIGN={2}", m_pOutF(nRow).Value, nRow, m_pOutF(nRow).HAlignText))
                .Append(">")
                .Append(vbCrLf)
            End With
        Next

        ' Row ranges are absolute m_pCell rows: with 1 header, 2 loop and 1 footer row, the blocks
        ' cover rows 0-0, 1-2 and 3-3. A part with no rows gets no block at all.
        If (m_nHrows > 0) Then
            With strCode
                .Append("  <HEADER>")
                .Append(vbCrLf)
                Call CreateTableCodeSub(strCode, 0, m_nHrows - 1)
                .Append("  </HEADER>")
                .Append(vbCrLf)
            End With
        End If

        If (m_nLrows > 0) Then
            With strCode
                .Append("  <LOOP>")
                .Append(vbCrLf)
                Call CreateTableCodeSub(strCode, m_nHrows, m_nHrows + m_nLrows - 1)
                .Append("  </LOOP>")
                .Append(vbCrLf)
            End With
        End If

        If (m_nFrows > 0) Then
            With strCode
                .Append("  <FOTTER>")
                .Append(vbCrLf)

                ' m_nRows - 1 is the last footer row as long as m_nRows equals the sum of the
                ' three part counts.
                Call CreateTableCodeSub(strCode, m_nHrows + m_nLrows, m_nRows - 1)

                .Append("  </FOTTER>")
                .Append(vbCrLf)
            End With
        End If
        strCode.Append("</TABLE>")

        m_strCode = strCode.ToString
    End Sub
    ''' <summary>
    ''' 行 nStartRow～nEndRow（m_pCell の行番号）の罫線コード(TL)とセルコード(TD)を作成する。
    ''' 罫線は行ごとに、同じ罫線の続くセルを１つに纏める。罫線の無い行は TL=0 で書く
    ''' （CTable はヘッダー・フッターの行数を TL の行範囲から求めるため）。
    ''' TL=0 と TL=11 だけの行が続く時は、その行を纏める。
    ''' セルは結合の先頭セルと、文字・配置が既定（空・中央）でないセルを書く。
    ''' </summary>
    Private Sub CreateTableCodeSub(ByRef strCode As System.Text.StringBuilder, ByVal nStartRow As Integer, ByVal nEndRow As Integer)
        Dim nRow As Integer, nCol As Integer, nCol2 As Integer, i As Integer
        Dim pCell As CTableCell
        Dim pLine As List(Of String)
        Dim pLinePrev As List(Of String) = Nothing
        Dim nLineRow As Integer
        Dim bMerge As Boolean

        ' グリッドは隣り合うセルの共有する辺を、どちらかのセルに線が有れば引く（挿入した行・列は線無し）。
        ' 読み戻し（CTable.SetCellLineSub）では後の TL が両方のセルに書くので、線の無い側に相手の線を写しておく。
        For nRow = nStartRow To nEndRow
            For nCol = 0 To (m_nCols - 1)
                With m_pCell(nRow, nCol)
                    ' These copies are written into m_pCell itself, so they remain after OK. The
                    ' neighbour checks reach one row outside nStartRow..nEndRow, so the bottom
                    ' header row also takes the top line of the first loop row. Example: cell
                    ' (2,0) with uLine NONE under cell (1,0) with bLine NORMAL gets uLine NORMAL.
                    If (.uLine = ENUM_LINESTYLE.LSTYLE_NONE And nRow > 0) Then .uLine = m_pCell(nRow - 1, nCol).bLine
                    If (.bLine = ENUM_LINESTYLE.LSTYLE_NONE And nRow < m_nRows - 1) Then .bLine = m_pCell(nRow + 1, nCol).uLine
                    If (.lLine = ENUM_LINESTYLE.LSTYLE_NONE And nCol > 0) Then .lLine = m_pCell(nRow, nCol - 1).rLine
                    If (.rLine = ENUM_LINESTYLE.LSTYLE_NONE And nCol < m_nCols - 1) Then .rLine = m_pCell(nRow, nCol + 1).lLine
                End With
            Next
        Next

        '------------------------------------------------------------------
        '   罫線コード作成（"線種|開始列|終了列" を行ごとに集める）
        '------------------------------------------------------------------
        For nRow = nStartRow To nEndRow
            ' One list per row; each entry is "code|first column|last column", ready for
            ' CreateTableLineCode.
            pLine = New List(Of String)
            nCol = 0
            Do While (nCol < m_nCols)
                ' 同じ罫線のセルが続く範囲 nCol～nCol2
                pCell = m_pCell(nRow, nCol)
                ' A run is the longest stretch from nCol whose cells all have the same four side
                ' styles as the first cell of the run.
                nCol2 = nCol
                Do While (nCol2 + 1 < m_nCols)
                    With m_pCell(nRow, nCol2 + 1)
                        If (.uLine <> pCell.uLine Or .bLine <> pCell.bLine Or .lLine <> pCell.lLine Or .rLine <> pCell.rLine) Then
                            Exit Do
                        End If
                    End With
                    nCol2 = nCol2 + 1
                Loop

                ' A run of cells boxed with thin lines on all sides collapses to one entry: four
                ' such cells in columns 0-3 give "11|0|3".
                If (pCell.uLine = ENUM_LINESTYLE.LSTYLE_NORMAL And pCell.bLine = ENUM_LINESTYLE.LSTYLE_NORMAL And _
                    pCell.lLine = ENUM_LINESTYLE.LSTYLE_NORMAL And pCell.rLine = ENUM_LINESTYLE.LSTYLE_NORMAL) Then
                    pLine.Add(String.Format("11|{0}|{1}", nCol, nCol2))                 ' 全枠細線
                ElseIf (pCell.uLine = ENUM_LINESTYLE.LSTYLE_BOLD And pCell.bLine = ENUM_LINESTYLE.LSTYLE_BOLD And _
                    pCell.lLine = ENUM_LINESTYLE.LSTYLE_BOLD And pCell.rLine = ENUM_LINESTYLE.LSTYLE_BOLD) Then
                    ' Cells bold on all sides are listed one entry per cell even inside a run, so
                    ' three of them in columns 0-2 give 10|0|0, 10|1|1 and 10|2|2.
                    For i = nCol To nCol2
                        pLine.Add(String.Format("10|{0}|{1}", i, i))                    ' 周囲太線（セルごと）
                    Next
                Else
                    ' 上側・下側（上側の太線・二重線は上の行の下側として書かれる）
                    If (pCell.uLine = ENUM_LINESTYLE.LSTYLE_NORMAL And pCell.bLine = ENUM_LINESTYLE.LSTYLE_NORMAL) Then
                        ' A run whose top and bottom are both thin gets the single code 6 instead
                        ' of 16 plus 1; a bold or double top is never written from this row.
                        pLine.Add(String.Format("6|{0}|{1}", nCol, nCol2))              ' 上下細線
                    Else
                        If (pCell.uLine = ENUM_LINESTYLE.LSTYLE_NORMAL) Then
                            pLine.Add(String.Format("16|{0}|{1}", nCol, nCol2))         ' 上側細線
                        End If
                        If (pCell.bLine = ENUM_LINESTYLE.LSTYLE_NORMAL) Then
                            pLine.Add(String.Format("1|{0}|{1}", nCol, nCol2))          ' 下側細線
                        ElseIf (pCell.bLine = ENUM_LINESTYLE.LSTYLE_DOUBLE) Then
                            pLine.Add(String.Format("4|{0}|{1}", nCol, nCol2))          ' 下側二重線
                        ElseIf (pCell.bLine = ENUM_LINESTYLE.LSTYLE_BOLD) Then
                            pLine.Add(String.Format("5|{0}|{1}", nCol, nCol2))          ' 下側太線
                        End If
                    End If
                    ' 左側・右側はセルごと。右側は右のセルの左側と同じ線なので、右端か右のセルに左側が無い時だけ書く
                    For i = nCol To nCol2
                        ' Any left style other than NONE, including bold or double, is written
                        ' with code 2; the same holds for code 3 on the right side.
                        If (m_pCell(nRow, i).lLine <> ENUM_LINESTYLE.LSTYLE_NONE) Then
                            pLine.Add(String.Format("2|{0}|{1}", i, i))                 ' 左側細線
                        End If
                        If (m_pCell(nRow, i).rLine <> ENUM_LINESTYLE.LSTYLE_NONE) Then
                            ' Example: columns 0-2, all with left and right lines, give code 2 for
                            ' each column but code 3 only for column 2, since columns 1 and 2
                            ' already carry a left line for the shared edge.
                            If (i = m_nCols - 1) Then
                                pLine.Add(String.Format("3|{0}|{1}", i, i))             ' 右側細線
                            ElseIf (m_pCell(nRow, i + 1).lLine = ENUM_LINESTYLE.LSTYLE_NONE) Then
                                pLine.Add(String.Format("3|{0}|{1}", i, i))
                            End If
                        End If
                    Next
                End If
                ' The next run starts right after this one, so every column lands in exactly one
                ' run.
                nCol = nCol2 + 1
            Loop
            ' A row with no sides at all still gets one entry spanning every column, so pLine is
            ' never empty past this point.
            If (pLine.Count = 0) Then
                pLine.Add(String.Format("0|{0}|{1}", 0, m_nCols - 1))                  ' 罫線無し
            End If

            ' 前の行と同じで TL=0 か TL=11 だけならば纏める
            bMerge = False
            ' A row joins the open group only when its entry list equals the group's and every
            ' entry is code 0 or 11. Rows 3, 4 and 5 that each give only "11|0|3" become one TL
            ' with SROW=3 and EROW=5. Rows that give an identical "6|0|3" are still written one by
            ' one.
            If (Not pLinePrev Is Nothing) Then
                bMerge = (String.Join(",", pLine) = String.Join(",", pLinePrev))
                For i = 0 To pLine.Count - 1
                    If (Not pLine(i).StartsWith("0|") And Not pLine(i).StartsWith("11|")) Then
                        bMerge = False
                    End If
                Next
            End If
            ' A row that does not join closes the previous group at nRow - 1 and opens a new group
            ' at itself.
            If (Not bMerge) Then
                If (Not pLinePrev Is Nothing) Then
                    Call CreateTableLineCode(strCode, pLinePrev, nLineRow, nRow - 1)
                End If
                pLinePrev = pLine
                nLineRow = nRow
            End If
        Next
        ' pLinePrev is set on the first pass, so this writes the last group whenever the range
        ' holds a row. Groups never cross the range, and the range is one part.
        If (Not pLinePrev Is Nothing) Then
            Call CreateTableLineCode(strCode, pLinePrev, nLineRow, nEndRow)
        End If

        '------------------------------------------------------------------
        '   セルコード作成
        '------------------------------------------------------------------
        For nRow = nStartRow To nEndRow
            For nCol = 0 To (m_nCols - 1)
                pCell = m_pCell(nRow, nCol)
                ' 結合で隠れたセルと、既定のままのセルは書かない
                If (pCell.MeargeCols < 0) Then
                    Continue For
                End If
                If (pCell.MeargeCols = 0 And pCell.Value = "" And pCell.Align = ENUM_CELLALIGN.CELLALIGN_CENTER_MIDDLE) Then
                    Continue For
                End If
                With strCode
                    ' ECOL is the start column plus MeargeCols: a start cell in column 1 with
                    ' MeargeCols 2 writes SCOL=1 and ECOL=3. ROW is the absolute m_pCell row, not
                    ' the grid row.
                    .Append(String.Format("    <TD={0}, ROW={1}, SCOL={2}, ECOL={3}, ALIGN={4}", pCell.Value, nRow, nCol, nCol + pCell.MeargeCols, pCell.HAlignText))
                    .Append(">")
                    .Append(vbCrLf)
                End With
            Next
        Next

    End Sub
    ''' <summary>
    ''' CreateTableCodeSub で集めた "線種|開始列|終了列" を、行 nStartRow～nEndRow の TL として書く。
    ''' </summary>
    Private Sub CreateTableLineCode(ByRef strCode As System.Text.StringBuilder, ByVal pLine As List(Of String), ByVal nStartRow As Integer, ByVal nEndRow As Integer)
        Dim i As Integer
        Dim szStr() As String

        For i = 0 To pLine.Count - 1
            ' Each entry splits into code, first column and last column. The entry "11|0|3" for
            ' rows 3-5 becomes <TL=11, SROW=3, SCOL=0, EROW=5, ECOL=3>.
            szStr = pLine(i).Split("|"c)
            With strCode
                .Append(String.Format("    <TL={0}, SROW={1}, SCOL={2}, EROW={3}, ECOL={4}", szStr(0), nStartRow, szStr(1), nEndRow, szStr(2)))
                .Append(">")
                .Append(vbCrLf)
            End With
        Next

    End Sub
    ''' <summary>
    ''' Removes the grid's current column from m_fCellWid and from every m_pCell row of all three
    ''' parts, since they share columns, then rebuilds the grids. It takes only the current column;
    ''' UpdateToolBar enables the button only for a selection one column wide.
    ''' </summary>
    Private Sub DeleteColumn()
        Dim nCol As Integer, nRow As Integer
        Dim pGrid As C1.Win.C1FlexGrid.C1FlexGrid

        '------------------------------------------------------------------
        '   外部HEADERとFOTTERの時はNOP
        '------------------------------------------------------------------
        If (m_nFocusParts = TABLEPARTS.tpOutHeader Or m_nFocusParts = TABLEPARTS.tpOutFotter) Then
            Exit Sub
        End If

        '------------------------------------------------------------------
        '   フォーカスのあるグリッドを取得
        '------------------------------------------------------------------
        pGrid = GetFocusGrid()
        If (pGrid Is Nothing) Then
            Exit Sub
        End If

        nRow = pGrid.Row
        nCol = pGrid.Col
        ' The row must be valid too, so a part grid with no current row deletes nothing.
        If (nRow < 0 Or nCol < 0) Then
            Exit Sub
        End If

        '------------------------------------------------------------------
        '   選択された列を削除する
        '------------------------------------------------------------------
        For nCol = nCol To (m_nCols - 2)
            ' Columns after the removed one move left by one: with 4 columns and column 1 removed,
            ' columns 2 and 3 become 1 and 2.
            m_fCellWid(nCol) = m_fCellWid(nCol + 1)
            For nRow = 0 To (m_nRows - 1)
                m_pCell(nRow, nCol) = m_pCell(nRow, nCol + 1)
            Next
        Next

        '------------------------------------------------------------------
        '   全体の列数を更新
        '------------------------------------------------------------------
        m_nCols = m_nCols - 1
        ' At zero columns the arrays are not shrunk and keep their old last column. Every loop
        ' runs only to m_nCols - 1.
        If (m_nCols > 0) Then
            ReDim Preserve m_pCell(m_nRows - 1, m_nCols - 1)
            ReDim Preserve m_fCellWid(m_nCols - 1)
        End If

        '------------------------------------------------------------------
        '   グリッドを更新
        '------------------------------------------------------------------
        Call SetTableData()

    End Sub
    ''' <summary>
    ''' Removes the focused grid's current row. For the outer grids it comes out of m_pOutH or
    ''' m_pOutF; otherwise it comes out of m_pCell, and the part count and m_nRows both drop by one.
    ''' The current column plays no part in the result.
    ''' </summary>
    Private Sub DeleteRow()
        Dim nRow As Integer, nCol As Integer, nRow2 As Integer
        Dim pGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim pWkCell(,) As CTableCell

        '------------------------------------------------------------------
        '   フォーカスのあるグリッドを取得
        '------------------------------------------------------------------
        pGrid = GetFocusGrid()
        If (pGrid Is Nothing) Then
            Exit Sub
        End If

        '------------------------------------------------------------------
        '   行がない場合はNOP
        '------------------------------------------------------------------
        If (m_nFocusParts = TABLEPARTS.tpOutHeader) Then
            If (m_nOHrows <= 0) Then
                Exit Sub
            End If
        ElseIf (m_nFocusParts = TABLEPARTS.tpOutFotter) Then
            If (m_nOFrows <= 0) Then
                Exit Sub
            End If
        ElseIf (m_nFocusParts = TABLEPARTS.tpHeader) Then
            If (m_nHrows <= 0) Then
                Exit Sub
            End If
        ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
            If (m_nLrows <= 0) Then
                Exit Sub
            End If
        ElseIf (m_nFocusParts = TABLEPARTS.tpFotter) Then
            If (m_nFrows <= 0) Then
                Exit Sub
            End If
        End If

        nRow = pGrid.Row
        nCol = pGrid.Col
        If (nRow < 0) Then
            Exit Sub
        End If
        If (nCol < 0) Then
            nCol = 0
        End If

        '------------------------------------------------------------------
        '   外部ヘッダーの場合
        '------------------------------------------------------------------
        If (m_nFocusParts = TABLEPARTS.tpOutHeader) Then
            ' Entries after the removed row move up by one. At zero rows the array keeps one
            ' entry, but m_nOHrows bounds every use of it.
            For nRow2 = nRow To (m_nOHrows - 2)
                m_pOutH(nRow2) = m_pOutH(nRow2 + 1)
            Next
            m_nOHrows = m_nOHrows - 1
            If (m_nOHrows > 0) Then
                ReDim Preserve m_pOutH(m_nOHrows - 1)
            End If

            '------------------------------------------------------------------
            '   外部フッターの場合
            '------------------------------------------------------------------
        ElseIf (m_nFocusParts = TABLEPARTS.tpOutFotter) Then
            For nRow2 = nRow To (m_nOFrows - 2)
                m_pOutF(nRow2) = m_pOutF(nRow2 + 1)
            Next
            m_nOFrows = m_nOFrows - 1
            If (m_nOFrows > 0) Then
                ReDim Preserve m_pOutF(m_nOFrows - 1)
            End If

            '------------------------------------------------------------------
            '   普通の行の場合
            '------------------------------------------------------------------
        Else
            ' Converts the grid row to an m_pCell row: with 2 header and 3 loop rows, loop grid
            ' row 1 is row 3, and footer grid row 0 is row 5.
            If (m_nFocusParts = TABLEPARTS.tpHeader) Then
                nRow = nRow
            ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
                nRow = m_nHrows + nRow
            Else
                nRow = m_nHrows + m_nLrows + nRow
            End If

            ' The copy keeps the old rows while m_pCell is recreated, because a plain ReDim clears
            ' the array and ReDim Preserve cannot change its first dimension.
            If (m_nRows > 0 And m_nCols > 0) Then
                ReDim pWkCell(m_nRows - 1, m_nCols - 1)
            End If

            For nRow2 = 0 To (m_nRows - 1)
                For nCol = 0 To (m_nCols - 1)
                    pWkCell(nRow2, nCol) = m_pCell(nRow2, nCol)
                Next
            Next

            If (m_nRows > 0) Then
                ' One row fewer: a spare row would make the next ReDim Preserve (InsertColumn) change the first dimension.
                ReDim m_pCell(m_nRows - 2, m_nCols - 1)
            End If

            ' Rows above the removed one keep their index; rows below it move up by one.
            For nRow2 = 0 To nRow - 1
                For nCol = 0 To (m_nCols - 1)
                    m_pCell(nRow2, nCol) = pWkCell(nRow2, nCol)
                Next
            Next

            For nRow2 = nRow To (m_nRows - 2)
                For nCol = 0 To (m_nCols - 1)
                    m_pCell(nRow2, nCol) = pWkCell(nRow2 + 1, nCol)
                Next
            Next

            ' m_nRows and one part count drop together, so m_nRows stays the sum of the three
            ' parts.
            m_nRows = m_nRows - 1
            If (m_nFocusParts = TABLEPARTS.tpHeader) Then
                m_nHrows = m_nHrows - 1
            ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
                m_nLrows = m_nLrows - 1
            Else
                m_nFrows = m_nFrows - 1
            End If

        End If

        '------------------------------------------------------------------
        '   グリッドを更新
        '------------------------------------------------------------------
        Call SetTableData()

    End Sub
    ''' <summary>
    ''' Paints each side of a section cell whose style is not NONE as a plain line along the cell's
    ''' bounds; outer header and footer cells get no lines. Bold and double sides are drawn the same
    ''' as thin ones here.
    ''' </summary>
    Private Sub DrawCell(ByVal strKey As String, ByVal hDC As Integer, ByVal Row As Integer, ByVal Col As Integer, ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer)
        Dim hLpen As Integer, nII As Short, hPen As Integer
        Dim nLineStyle As ENUM_LINESTYLE
        Dim X0 As Integer, X1 As Integer, Y0 As Integer, Y1 As Integer

        Dim pCell As CTableCell = Nothing
        If (strKey = "OUTHEADER") Then
            Exit Sub
        ElseIf (strKey = "OUTFOTTER") Then
            Exit Sub
        ElseIf (strKey = "HEADER") Then
            ' Row and Col are grid coordinates; adding the part's start gives the m_pCell row.
            ' pCell stays Nothing, and nothing is drawn, when no branch picks a cell.
            If (Row < m_nHrows And Col < m_nCols) Then
                pCell = m_pCell(Row, Col)
            End If
        ElseIf (strKey = "LOOP") Then
            If (Row < (m_nHrows + m_nLrows) And Col < m_nCols) Then
                pCell = m_pCell(m_nHrows + Row, Col)
            End If
        ElseIf (strKey = "FOTTER") Then
            If (Row < m_nRows And Col < m_nCols) Then
                pCell = m_pCell(m_nHrows + m_nLrows + Row, Col)
            End If
        End If
        If (pCell Is Nothing) Then
            Exit Sub
        End If

        '-----------------------------------------------------
        '   PENの型とサイズを初期化
        '-----------------------------------------------------
        hLpen = ImportLib.CreatePen(0, 0, 0) : hPen = ImportLib.SelectObject(hDC, hLpen)
        Dim ptOld As ImportLib.POINTAPI
        '-----------------------------------------------------
        '   罫線の描画
        '-----------------------------------------------------
        For nII = 0 To 3
            ' Sides are drawn in the order left, right, top, bottom. The right side, for example,
            ' runs from (Right, Top) to (Right, Bottom).
            Select Case nII
                Case 0
                    nLineStyle = pCell.lLine
                    X0 = Left : Y0 = Top
                    X1 = Left : Y1 = Bottom
                Case 1
                    nLineStyle = pCell.rLine
                    X0 = Right : Y0 = Top
                    X1 = Right : Y1 = Bottom
                Case 2
                    nLineStyle = pCell.uLine
                    X0 = Left : Y0 = Top
                    X1 = Right : Y1 = Top
                Case 3
                    nLineStyle = pCell.bLine
                    X0 = Left : Y0 = Bottom
                    X1 = Right : Y1 = Bottom
            End Select
            If (nLineStyle <> ENUM_LINESTYLE.LSTYLE_NONE) Then
                Call ImportLib.MoveToEx(hDC, X0, Y0, ptOld)
                Call ImportLib.LineTo(hDC, X1, Y1)
            End If
        Next
        ' SelectObject returned the DC's previous pen into hPen. It is put back before the new pen
        ' is deleted, since a pen still selected into a DC should not be deleted.
        Call ImportLib.SelectObject(hDC, hPen)
        Call ImportLib.DeleteObject(hLpen)

    End Sub
    ''' <summary>
    ''' Packs which sides are not NONE into bits: top 1, bottom 2, left 4, right 8. A cell with top
    ''' and left lines gives 5, and one with all four gives 15.
    ''' </summary>
    Private Function GetCellLine(ByRef pCell As CTableCell) As Short
        Dim nLine As Short

        nLine = 0
        If (pCell.uLine <> ENUM_LINESTYLE.LSTYLE_NONE) Then
            nLine = (nLine Or 1)
        End If
        If (pCell.bLine <> ENUM_LINESTYLE.LSTYLE_NONE) Then
            nLine = (nLine Or 2)
        End If
        If (pCell.lLine <> ENUM_LINESTYLE.LSTYLE_NONE) Then
            nLine = (nLine Or 4)
        End If
        If (pCell.rLine <> ENUM_LINESTYLE.LSTYLE_NONE) Then
            nLine = (nLine Or 8)
        End If

        GetCellLine = nLine

    End Function
    ''' <summary>
    ''' Returns Nothing only when m_nFocusParts holds a value outside TABLEPARTS.
    ''' </summary>
    Private Function GetFocusGrid() As C1.Win.C1FlexGrid.C1FlexGrid
        Dim pGrid As C1.Win.C1FlexGrid.C1FlexGrid = Nothing
        Select Case m_nFocusParts
            Case TABLEPARTS.tpOutHeader
                pGrid = vsfOutHeader
            Case TABLEPARTS.tpHeader
                pGrid = vsfHeader
            Case TABLEPARTS.tpLoop
                pGrid = vsfLoop
            Case TABLEPARTS.tpFotter
                pGrid = vsfFotter
            Case TABLEPARTS.tpOutFotter
                pGrid = vsfOutFotter
        End Select

        GetFocusGrid = pGrid

    End Function
    ''' <summary>
    ''' Steps through the selection one cell per call, row by row and left to right. A call with
    ''' nFirst = 0 returns the current cell (Row, Col) and resets the Static offsets, which all
    ''' grids share, so every walk must start that way. Later calls return the next cell with 0, or
    ''' return 1 once past RowSel and ColSel. With Row 1, Col 2, RowSel 2 and ColSel 3, the cells
    ''' are (1,2), (1,3), (2,2), (2,3). It moves only toward larger rows and columns.
    ''' </summary>
    Private Function GetSelCell(ByRef pGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByRef nRow As Integer, ByRef nCol As Integer, Optional ByVal nFirst As Short = -999) As Object
        Dim nRet As Short = 0
        Static nCCol As Integer
        Static nCRow As Integer

        If (nFirst = 0) Then
            With pGrid
                nRow = .Row
                nCol = .Col
                nCRow = 0 : nCCol = 0
            End With
        ElseIf ((pGrid.Col + nCCol + 1) <= pGrid.ColSel) Then
            nCCol = nCCol + 1
            nCol = pGrid.Col + nCCol
            nRow = pGrid.Row + nCRow
        ElseIf ((pGrid.Row + nCRow + 1) <= pGrid.RowSel) Then
            nCRow = nCRow + 1 : nCCol = 0
            nCol = pGrid.Col + nCCol
            nRow = pGrid.Row + nCRow
        Else
            nRet = 1
        End If

        GetSelCell = nRet

    End Function
    ''' <summary>
    ''' Sum of all column widths, or 0 with no columns. The outer header and footer grids use it,
    ''' times m_fPtToTwip, as the width of their single column.
    ''' </summary>
    Private Function GetTableWidth() As Double
        Dim fWidth As Double
        Dim nCol As Integer

        fWidth = 0
        For nCol = 0 To (m_nCols - 1)
            fWidth = fWidth + m_fCellWid(nCol)
        Next

        GetTableWidth = fWidth

    End Function
    ''' <summary>
    ''' Adds an empty column at the grid's current column in every row of all three parts. That
    ''' column and those to its right shift one place right, and the new column gets width 10. With
    ''' no current column, it inserts at column 0.
    ''' </summary>
    Private Sub InsertColumn()

        Dim nCol As Integer, nCol2 As Integer, nRow As Integer
        Dim pGrid As C1.Win.C1FlexGrid.C1FlexGrid

        '------------------------------------------------------------------
        '   外部HEADERとFOTTERの時はNOP
        '------------------------------------------------------------------
        If (m_nFocusParts = TABLEPARTS.tpOutHeader Or m_nFocusParts = TABLEPARTS.tpOutFotter) Then
            Exit Sub
        End If

        '------------------------------------------------------------------
        '   フォーカスのあるグリッドを取得
        '------------------------------------------------------------------
        pGrid = GetFocusGrid()
        If (pGrid Is Nothing) Then
            Exit Sub
        End If

        nRow = pGrid.Row
        nCol = pGrid.Col
        If (nRow < 0) Then
            nRow = 0
        End If
        If (nCol < 0) Then
            nCol = 0
        End If

        ' Grows both arrays by one column at the end. This works only while m_pCell's first bound
        ' equals m_nRows - 1, since ReDim Preserve cannot change that bound.
        ReDim Preserve m_pCell(m_nRows - 1, m_nCols)
        ReDim Preserve m_fCellWid(m_nCols)

        ' Copies run from the right end down to nCol, so nothing is overwritten before it is
        ' moved. With 3 columns and nCol 1, column 2 moves to 3, then column 1 to 2, leaving
        ' column 1 free for the new cells.
        For nCol2 = (m_nCols - 1) To nCol Step -1
            m_fCellWid(nCol2 + 1) = m_fCellWid(nCol2)
            For nRow = 0 To (m_nRows - 1)
                m_pCell(nRow, nCol2 + 1) = m_pCell(nRow, nCol2)
            Next
        Next

        For nRow = 0 To (m_nRows - 1)
            m_pCell(nRow, nCol) = New CTableCell
        Next

        m_fCellWid(nCol) = 10.0#
        m_nCols = m_nCols + 1

        Call SetTableData()

    End Sub
    ''' <summary>
    ''' Adds an empty row above the focused grid's current row. With no current row (Row -1, as in
    ''' an empty grid), it inserts at the part's row 0. Outer rows get a new CTableHF; section rows
    ''' get new cells across all columns and raise both the part count and m_nRows.
    ''' </summary>
    Private Sub InsertRow()

        Dim nCol As Integer, nCol2 As Integer, nRow As Integer, nRow2 As Integer
        Dim pGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim pTblCell(,) As CTableCell

        pGrid = GetFocusGrid()
        If (pGrid Is Nothing) Then
            Exit Sub
        End If

        nRow = pGrid.Row
        nCol = pGrid.Col
        If (nRow < 0) Then
            nRow = 0
        End If
        If (nCol < 0) Then
            nCol = 0
        End If

        '-----------------------------------------------------
        '   外部ヘッダーの場合
        '-----------------------------------------------------
        If (m_nFocusParts = TABLEPARTS.tpOutHeader) Then
            ' Grows the outer list by one, then shifts entries from the end down to nRow, so the
            ' new entry lands at nRow.
            ReDim Preserve m_pOutH(m_nOHrows)
            For nRow2 = (m_nOHrows - 1) To nRow Step -1
                m_pOutH(nRow2 + 1) = m_pOutH(nRow2)
            Next
            m_pOutH(nRow) = New CTableHF
            m_nOHrows = m_nOHrows + 1

            '-----------------------------------------------------
            '   外部フッターの場合
            '-----------------------------------------------------
        ElseIf (m_nFocusParts = TABLEPARTS.tpOutFotter) Then
            ReDim Preserve m_pOutF(m_nOFrows)
            For nRow2 = (m_nOFrows - 1) To nRow Step -1
                m_pOutF(nRow2 + 1) = m_pOutF(nRow2)
            Next
            m_pOutF(nRow) = New CTableHF
            m_nOFrows = m_nOFrows + 1

            '-----------------------------------------------------
            '   普通の行の場合
            '-----------------------------------------------------
        Else
            ' For an empty footer, grid row 0 maps to m_nHrows + m_nLrows, which equals m_nRows,
            ' so the new row is appended at the end.
            If (m_nFocusParts = TABLEPARTS.tpHeader) Then
                nRow = nRow
            ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
                nRow = m_nHrows + nRow
            Else
                nRow = m_nHrows + m_nLrows + nRow
            End If

            ' The rows are copied out because m_pCell is recreated one row larger by a plain
            ' ReDim, which clears it. ReDim Preserve cannot add a row, since rows are the first
            ' dimension.
            ReDim pTblCell(m_nRows - 1, m_nCols - 1)
            For nRow2 = 0 To (m_nRows - 1)
                For nCol2 = 0 To (m_nCols - 1)
                    pTblCell(nRow2, nCol2) = m_pCell(nRow2, nCol2)
                Next
            Next

            ReDim m_pCell(m_nRows, m_nCols - 1)

            ' Example: with 1 header and 2 loop rows, inserting at loop grid row 0 gives nRow 1.
            ' Row 2 moves to 3 and row 1 moves to 2, row 1 gets new cells, row 0 is copied back
            ' unchanged, and m_nLrows becomes 3.
            For nRow2 = (m_nRows - 1) To nRow Step -1
                For nCol2 = 0 To (m_nCols - 1)
                    m_pCell(nRow2 + 1, nCol2) = pTblCell(nRow2, nCol2)
                Next
            Next

            For nCol2 = 0 To (m_nCols - 1)
                m_pCell(nRow, nCol2) = New CTableCell
            Next

            For nRow2 = (nRow - 1) To 0 Step -1
                For nCol2 = 0 To (m_nCols - 1)
                    m_pCell(nRow2, nCol2) = pTblCell(nRow2, nCol2)
                Next
            Next

            m_nRows = m_nRows + 1
            If (m_nFocusParts = TABLEPARTS.tpHeader) Then
                m_nHrows = m_nHrows + 1
            ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
                m_nLrows = m_nLrows + 1
            Else
                m_nFrows = m_nFrows + 1
            End If
        End If

        Call SetTableData()

    End Sub
    ''' <summary>
    ''' Copies the text just edited in the focused grid back into the arrays, so that
    ''' CreateTableCode writes it. Outer grids take only column 0; section grids map the grid row
    ''' into m_pCell through the part's start. Edits outside the part's rows and columns are
    ''' ignored.
    ''' </summary>
    Private Sub LetGridValue(ByVal Row As Integer, ByVal Col As Integer)
        Dim nStart As Integer, nRows As Integer
        Dim pGrid As C1.Win.C1FlexGrid.C1FlexGrid

        pGrid = GetFocusGrid()
        If (pGrid Is Nothing) Then
            Exit Sub
        End If

        If (m_nFocusParts = TABLEPARTS.tpOutHeader) Then
            If (0 <= Row And Row < m_nOHrows And Col = 0) Then
                m_pOutH(Row).Value = pGrid.GetData(Row, Col).ToString()
            End If
        ElseIf (m_nFocusParts = TABLEPARTS.tpOutFotter) Then
            If (0 <= Row And Row < m_nOFrows And Col = 0) Then
                m_pOutF(Row).Value = pGrid.GetData(Row, Col).ToString()
            End If
        Else
            If (m_nFocusParts = TABLEPARTS.tpHeader) Then
                nStart = 0
                nRows = m_nHrows
            ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
                nStart = m_nHrows
                nRows = m_nLrows
            Else
                nStart = m_nHrows + m_nLrows
                nRows = m_nFrows
            End If
            If (0 <= Row And Row < nRows And 0 <= Col And Col < m_nCols) Then
                m_pCell(nStart + Row, Col).Value = pGrid.GetData(Row, Col).ToString()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Applies one border action to the selection rectangle of the focused section grid. Codes: 0
    ''' clears every side of every cell; 1 sets the top of the top row and the bottom of the bottom
    ''' row; 2 sets only the bottom; 3 sets the left of the left column; 4 sets the right of the
    ''' right column; 5 sets every side of every cell; 6 sets the outline. Any other code changes
    ''' nothing.
    ''' </summary>
    Private Sub SetCellBorder(ByVal nLineStyle As Short)
        '------------------------------------------------------------------
        '   外部HEADERとFOTTERの時はNOP
        '------------------------------------------------------------------
        If (m_nFocusParts = TABLEPARTS.tpOutHeader Or m_nFocusParts = TABLEPARTS.tpOutFotter) Then
            Exit Sub
        End If

        Dim pGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim nStartRow As Integer, nStartCol As Integer, nEndRow As Integer, nEndCol As Integer
        Dim nRow As Integer, nCol As Integer, nOffset As Integer
        Dim pCell As CTableCell

        pGrid = GetFocusGrid()
        If (pGrid Is Nothing) Then
            Exit Sub
        End If

        With pGrid.Selection
            nStartRow = .TopRow : nStartCol = .LeftCol : nEndRow = .BottomRow : nEndCol = .RightCol
        End With

        If (nStartRow < 0 Or nStartCol < 0) Then
            Exit Sub
        End If

        For nRow = nStartRow To nEndRow
            For nCol = nStartCol To nEndCol
                ' Selection rows are grid rows; adding the part's start turns them into m_pCell
                ' rows.
                If (m_nFocusParts = TABLEPARTS.tpHeader) Then
                    nOffset = nRow
                ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
                    nOffset = m_nHrows + nRow
                ElseIf (m_nFocusParts = TABLEPARTS.tpFotter) Then
                    nOffset = m_nHrows + m_nLrows + nRow
                End If
                pCell = m_pCell(nOffset, nCol)
                Select Case nLineStyle
                    Case 0
                        Call SetCellBorderSub(nOffset, nCol, "u", ENUM_LINESTYLE.LSTYLE_NONE)
                        Call SetCellBorderSub(nOffset, nCol, "b", ENUM_LINESTYLE.LSTYLE_NONE)
                        Call SetCellBorderSub(nOffset, nCol, "l", ENUM_LINESTYLE.LSTYLE_NONE)
                        Call SetCellBorderSub(nOffset, nCol, "r", ENUM_LINESTYLE.LSTYLE_NONE)
                    Case 1
                        If (nRow = nStartRow) Then
                            Call SetCellBorderSub(nOffset, nCol, "u", ENUM_LINESTYLE.LSTYLE_NORMAL)
                        End If
                        If (nRow = nEndRow) Then
                            Call SetCellBorderSub(nOffset, nCol, "b", ENUM_LINESTYLE.LSTYLE_NORMAL)
                        End If
                    Case 2
                        If (nRow = nEndRow) Then
                            Call SetCellBorderSub(nOffset, nCol, "b", ENUM_LINESTYLE.LSTYLE_NORMAL)
                        End If
                    Case 3
                        If (nCol = nStartCol) Then
                            Call SetCellBorderSub(nOffset, nCol, "l", ENUM_LINESTYLE.LSTYLE_NORMAL)
                        End If
                    Case 4
                        If (nCol = nEndCol) Then
                            Call SetCellBorderSub(nOffset, nCol, "r", ENUM_LINESTYLE.LSTYLE_NORMAL)
                        End If
                    Case 5
                        Call SetCellBorderSub(nOffset, nCol, "u", ENUM_LINESTYLE.LSTYLE_NORMAL)
                        Call SetCellBorderSub(nOffset, nCol, "b", ENUM_LINESTYLE.LSTYLE_NORMAL)
                        Call SetCellBorderSub(nOffset, nCol, "l", ENUM_LINESTYLE.LSTYLE_NORMAL)
                        Call SetCellBorderSub(nOffset, nCol, "r", ENUM_LINESTYLE.LSTYLE_NORMAL)
                    Case 6
                        ' Example for code 6 on rows 0-1 and columns 0-2: row 0 gets top lines,
                        ' row 1 bottom lines, column 0 left lines and column 2 right lines, so
                        ' only the rectangle's outline is set.
                        If (nRow = nStartRow) Then
                            Call SetCellBorderSub(nOffset, nCol, "u", ENUM_LINESTYLE.LSTYLE_NORMAL)
                        End If
                        If (nRow = nEndRow) Then
                            Call SetCellBorderSub(nOffset, nCol, "b", ENUM_LINESTYLE.LSTYLE_NORMAL)
                        End If
                        If (nCol = nStartCol) Then
                            Call SetCellBorderSub(nOffset, nCol, "l", ENUM_LINESTYLE.LSTYLE_NORMAL)
                        End If
                        If (nCol = nEndCol) Then
                            Call SetCellBorderSub(nOffset, nCol, "r", ENUM_LINESTYLE.LSTYLE_NORMAL)
                        End If
                    Case Else
                End Select
            Next
        Next

        '------------------------------------------------------------------
        '   見出し行以降描画する
        '------------------------------------------------------------------
        vsfHeader.Refresh()
        ' All three section grids are repainted because SetCellBorderSub can change cells of a
        ' neighbouring part, and DrawCell reads the arrays when painting.
        vsfLoop.Refresh()
        vsfFotter.Refresh()

    End Sub
    ''' <summary>
    ''' Sets one side of the cell at absolute row nRow and column nCol, and gives the same style to
    ''' the touching side of the neighbour, so DrawCell and CreateTableCodeSub see the edge on both
    ''' cells. The key is matched case-insensitively. Example: "U" on (2,1) also sets (1,1).bLine.
    ''' The neighbour may belong to another part, since all three parts share m_pCell.
    ''' </summary>
    Private Sub SetCellBorderSub(ByVal nRow As Integer, ByVal nCol As Integer, ByVal strKey As String, ByVal nLineStyle As ENUM_LINESTYLE)
        ' Row and column indexes outside the table are ignored.
        If (nRow >= m_nRows Or nCol >= m_nCols) Then
            Exit Sub
        End If
        If (nRow < 0 Or nCol < 0) Then
            Exit Sub
        End If

        Select Case UCase(strKey)
            Case "U"
                m_pCell(nRow, nCol).uLine = nLineStyle
                If (nRow > 0) Then
                    m_pCell(nRow - 1, nCol).bLine = nLineStyle
                End If
            Case "B"
                m_pCell(nRow, nCol).bLine = nLineStyle
                If (nRow < (m_nRows - 1)) Then
                    m_pCell(nRow + 1, nCol).uLine = nLineStyle
                End If
            Case "L"
                m_pCell(nRow, nCol).lLine = nLineStyle
                If (nCol > 0) Then
                    m_pCell(nRow, nCol - 1).rLine = nLineStyle
                End If
            Case "R"
                m_pCell(nRow, nCol).rLine = nLineStyle
                If (nCol < (m_nCols - 1)) Then
                    m_pCell(nRow, nCol + 1).lLine = nLineStyle
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Merges the selected columns of each selected row into the leftmost column. The start cell's
    ''' MeargeCols becomes the number of cells it covers, each covered cell is set to -1, and the
    ''' covered grid cells show the start cell's text.
    ''' </summary>
    Private Sub SetCellMerge()
        '------------------------------------------------------------------
        '   外部HEADERとFOTTERの時はNOP
        '------------------------------------------------------------------
        If (m_nFocusParts = TABLEPARTS.tpOutHeader Or m_nFocusParts = TABLEPARTS.tpOutFotter) Then
            Exit Sub
        Else
            If (m_nFocusParts = TABLEPARTS.tpHeader) Then
                If (m_nCols <= 0 Or m_nHrows <= 0) Then
                    Exit Sub
                End If
            ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
                If (m_nCols <= 0 Or m_nLrows <= 0) Then
                    Exit Sub
                End If
            ElseIf (m_nFocusParts = TABLEPARTS.tpFotter) Then
                If (m_nCols <= 0 Or m_nFrows <= 0) Then
                    Exit Sub
                End If
            End If
        End If

        Dim pGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim nRow As Integer, nCol2 As Integer
        Dim nStartCol As Integer, nEndCol As Integer, nStartRow As Integer, nEndRow As Integer
        Dim nStart As Integer, nFcol As Integer
        Dim cellRange As C1.Win.C1FlexGrid.CellRange

        pGrid = GetFocusGrid()
        If (pGrid Is Nothing) Then
            Exit Sub
        End If

        With pGrid.Selection
            nStartRow = .TopRow : nStartCol = .LeftCol : nEndRow = .BottomRow : nEndCol = .RightCol
        End With

        If (nStartRow < 0 Or nStartCol < 0) Then
            Exit Sub
        End If

        If (m_nFocusParts = TABLEPARTS.tpHeader) Then
            nStart = 0
        ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
            nStart = m_nHrows
        Else
            nStart = m_nHrows + m_nLrows
        End If

        ' Example: with columns 1-2 selected and column 2 already covering column 3, nFcol is 3,
        ' so column 1 gets MeargeCols 2 and columns 2 and 3 get -1.
        For nRow = nStartRow To nEndRow

            ' If the last selected column itself starts a merge, the columns it covers are marked
            ' as covered too, and the new merge spans them.
            nFcol = nEndCol
            With m_pCell(nStart + nRow, nEndCol)
                If (.MeargeCols > 0) Then
                    nFcol = nEndCol + m_pCell(nStart + nRow, nEndCol).MeargeCols
                End If
            End With

            ' The grid's merged range is keyed by the start cell, as in SetTableData and SetCellMergeFree.
            With pGrid
                cellRange = .GetCellRange(nRow, nStartCol)
                .MergedRanges.Add(cellRange)
            End With

            ' Only the grid shows the start cell's text in covered cells. Their stored Value is
            ' left as it was, and CreateTableCodeSub skips covered cells anyway.
            m_pCell(nStart + nRow, nStartCol).MeargeCols = nFcol - nStartCol
            For nCol2 = nStartCol + 1 To nFcol
                m_pCell(nStart + nRow, nCol2).MeargeCols = -1
                pGrid.SetData(nRow, nCol2, pGrid.GetData(nRow, nStartCol))
            Next

        Next

    End Sub
    ''' <summary>
    ''' Undoes merges that start inside the selection. Covered cells get MeargeCols 0 and empty text
    ''' in both the array and the grid, and the start cell keeps its text. Covered cells whose start
    ''' lies left of the selection are passed over.
    ''' </summary>
    Private Sub SetCellMergeFree()
        '------------------------------------------------------------------
        '   外部HEADERとFOTTERの時はNOP
        '------------------------------------------------------------------
        If (m_nFocusParts = TABLEPARTS.tpOutHeader Or m_nFocusParts = TABLEPARTS.tpOutFotter) Then
            Exit Sub
        Else
            If (m_nFocusParts = TABLEPARTS.tpHeader) Then
                If (m_nCols <= 0 Or m_nHrows <= 0) Then
                    Exit Sub
                End If
            ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
                If (m_nCols <= 0 Or m_nLrows <= 0) Then
                    Exit Sub
                End If
            ElseIf (m_nFocusParts = TABLEPARTS.tpFotter) Then
                If (m_nCols <= 0 Or m_nFrows <= 0) Then
                    Exit Sub
                End If
            End If
        End If

        Dim pGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim nStartCol As Integer, nEndCol As Integer, nStartRow As Integer, nEndRow As Integer
        Dim nCol As Integer, nRow As Integer, nStart As Integer, nCnt2 As Integer, nCnt As Integer, nColTmp As Integer
        Dim cellRange As C1.Win.C1FlexGrid.CellRange
        Dim nMerge As Integer

        pGrid = GetFocusGrid()
        If (pGrid Is Nothing) Then
            Exit Sub
        End If

        With pGrid.Selection
            nStartRow = .TopRow : nStartCol = .LeftCol : nEndRow = .BottomRow : nEndCol = .RightCol
        End With
        If (nStartRow < 0 Or nStartCol < 0) Then
            Exit Sub
        End If

        If (m_nFocusParts = TABLEPARTS.tpHeader) Then
            nStart = 0
        ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
            nStart = m_nHrows
        Else
            nStart = m_nHrows + m_nLrows
        End If

        For nRow = nStartRow To nEndRow
            nCol = nStartCol
            Do While (nCol <= nEndCol)
                nCnt = m_pCell(nStart + nRow, nCol).MeargeCols
                If (nCnt > 0) Then
                    ' Example: column 1 with MeargeCols 2 clears columns 2 and 3 and sets column 1
                    ' to 0, and the walk then resumes at column 4.
                    For nCnt2 = (nCol + 1) To (nCol + nCnt)
                        m_pCell(nStart + nRow, nCnt2).MeargeCols = 0
                        m_pCell(nStart + nRow, nCnt2).Value = ""
                        pGrid.SetData(nRow, nCnt2, m_pCell(nStart + nRow, nCnt2).Value)
                    Next

                    m_pCell(nStart + nRow, nCol).MeargeCols = 0
                    ' The grid range at the start cell is removed only when no cell in the row
                    ' still starts a merge.
                    For nColTmp = 0 To (m_nCols - 1)
                        If (m_pCell(nStart + nRow, nColTmp).MeargeCols > 0) Then
                            Exit For
                        End If
                    Next
                    If (nColTmp >= m_nCols) Then
                        With pGrid
                            cellRange = .GetCellRange(nRow, nCol)
                            ' IndexOf gives -1 when the grid holds no equal range, and then
                            ' nothing is removed.
                            nMerge = .MergedRanges.IndexOf(cellRange)
                            If (nMerge >= 0) Then
                                .MergedRanges.RemoveAt(nMerge)
                            End If
                        End With
                    End If
                    ' The walk goes on after the columns this merge covered.
                    nCol = nCol + nCnt + 1
                Else
                    nCol = nCol + 1
                End If
            Loop

        Next

    End Sub
    ''' <summary>
    ''' Lets the user change one column's width in frmColWid. Only the leftmost selected column
    ''' changes, which matches UpdateToolBar enabling the button only for a one-column selection.
    ''' </summary>
    Private Sub SetColWidth()
        Dim pGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim nStartCol As Integer, nEndCol As Integer, nStartRow As Integer, nEndRow As Integer
        Dim nCol As Integer
        Dim nRet As Short

        '------------------------------------------------------------------
        '   列がない場合はNOP
        '------------------------------------------------------------------
        If (m_nCols <= 0 Or m_nRows <= 0) Then
            Exit Sub
            '------------------------------------------------------------------
            '   外部HEADERとFOTTERの時はNOP
            '------------------------------------------------------------------
        ElseIf (m_nFocusParts = TABLEPARTS.tpOutHeader Or m_nFocusParts = TABLEPARTS.tpOutFotter) Then
            Exit Sub
        End If
        '------------------------------------------------------------------
        '   選択された列を取る
        '------------------------------------------------------------------
        pGrid = GetFocusGrid()
        If (pGrid Is Nothing) Then
            Exit Sub
        End If
        With pGrid.Selection
            nStartRow = .TopRow : nStartCol = .LeftCol : nEndRow = .BottomRow : nEndCol = .RightCol
        End With

        If (nStartRow < 0 Or nStartCol < 0) Then
            Exit Sub
        End If

        '------------------------------------------------------------------
        '   表示する列幅は先頭の列幅
        '------------------------------------------------------------------
        nCol = nStartCol
        With New frmColWid
            .ColWid = m_fCellWid(nCol)
            .ShowDialog()

            nRet = .EndState
            ' A zero EndState from the dialog leaves the width and all grids untouched.
            If (nRet <> 0) Then
                m_fCellWid(nCol) = .ColWid
            End If
            .Dispose()
        End With

        If (nRet = 0) Then
            Exit Sub
        End If
        ' The outer grids take the new table total: widths 20 and 30 with column 1 set to 40 give
        ' (20 + 40) times m_fPtToTwip. Only the changed column is resized in the section grids; no
        ' SetTableData rebuild happens.
        vsfOutHeader.Cols(0).Width = (GetTableWidth() * m_fPtToTwip)
        vsfOutFotter.Cols(0).Width = (GetTableWidth() * m_fPtToTwip)
        vsfHeader.Cols(nCol).Width = (m_fCellWid(nCol) * m_fPtToTwip)
        vsfLoop.Cols(nCol).Width = (m_fCellWid(nCol) * m_fPtToTwip)
        vsfFotter.Cols(nCol).Width = (m_fCellWid(nCol) * m_fPtToTwip)

    End Sub
    ''' <summary>
    ''' Rebuilds all five grids from the arrays with no fixed rows or columns. It sets row and
    ''' column counts, widths (stored width times m_fPtToTwip, with the outer single column
    ''' floored), text and alignment styles. TableAnalyz and every structural edit end with a call
    ''' to it.
    ''' </summary>
    Private Sub SetTableData()
        Dim nOffset As Integer, nRow As Integer, nCol As Integer, nStart As Integer, nEnd As Integer, nCnt As Integer
        Dim pGrid As C1.Win.C1FlexGrid.C1FlexGrid = Nothing
        Dim cellRange As C1.Win.C1FlexGrid.CellRange
        Dim nColTerms As Integer

        With vsfOutHeader
            .Clear()
            With .Cols
                .Count = 1
                .Fixed = 0
            End With
            With .Rows
                .Count = m_nOHrows
                .Fixed = 0
            End With
            .Cols(0).Width = Math.Floor((GetTableWidth() * m_fPtToTwip))
            For nRow = 0 To (m_nOHrows - 1)
                .SetData(nRow, 0, m_pOutH(nRow).Value)
                .SetCellStyle(nRow, 0, ConvAlign(m_pOutH(nRow).Align))
            Next
        End With

        ' nStart is the part's first m_pCell row and nEnd is its row count: with 1 header and 2
        ' loop rows, vsfLoop rows 0 and 1 show m_pCell rows 1 and 2.
        For nOffset = 0 To 2
            If (nOffset = 0) Then
                pGrid = vsfHeader
                nStart = 0
                nEnd = m_nHrows
            ElseIf (nOffset = 1) Then
                pGrid = vsfLoop
                nStart = m_nHrows
                nEnd = m_nLrows
            Else
                pGrid = vsfFotter
                nStart = m_nHrows + m_nLrows
                nEnd = m_nFrows
            End If
            With pGrid
                .Clear()
                With .Cols
                    .Count = m_nCols
                    .Fixed = 0
                End With
                With .Rows
                    .Count = nEnd
                    .Fixed = 0
                End With
                For nCol = 0 To (m_nCols - 1)
                    .Cols(nCol).Width = (m_fCellWid(nCol) * m_fPtToTwip)
                Next
                For nRow = 0 To (nEnd - 1)
                    For nCol = 0 To (m_nCols - 1)
                        nColTerms = m_pCell(nStart + nRow, nCol).MeargeCols
                        ' Covered cells are skipped here; the start cell's branch below adds the
                        ' merged range and fills them with its text.
                        If (nColTerms <> -1) Then
                            .SetData(nRow, nCol, m_pCell(nStart + nRow, nCol).Value)
                            .SetCellStyle(nRow, nCol, ConvAlign(m_pCell(nStart + nRow, nCol).Align))
                            If (nColTerms > 0) Then                 ' セル結合の場合
                                With pGrid
                                    cellRange = .GetCellRange(nRow, nCol)
                                    .MergedRanges.Add(cellRange)
                                End With
                                For nCnt = (nCol + 1) To (nCol + nColTerms)
                                    .SetData(nRow, nCnt, m_pCell(nStart + nRow, nCol).Value)
                                Next
                            End If
                        End If
                    Next
                Next
            End With
        Next

        With vsfOutFotter
            .Clear()
            With .Cols
                .Count = 1
                .Fixed = 0
            End With
            With .Rows
                .Count = m_nOFrows
                .Fixed = 0
            End With
            .Cols(0).Width = Math.Floor((GetTableWidth() * m_fPtToTwip))
            For nRow = 0 To (m_nOFrows - 1)
                .SetData(nRow, 0, m_pOutF(nRow).Value)
                .SetCellStyle(nRow, 0, ConvAlign(m_pOutF(nRow).Align))
            Next
        End With
    End Sub
    ''' <summary>
    ''' Sets the horizontal alignment for every selected cell of the focused grid, with the vertical
    ''' part always middle: code 0 left, 1 center, 2 right. Each cell gets the new value in the
    ''' arrays, when inside the part's bounds, and a matching grid style.
    ''' </summary>
    Private Sub SetTextAlign(ByVal nAlign As Short)
        Dim nCol As Integer, nEnd As Integer
        Dim pGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim nRow As Integer, nRet As Short
        Dim nOffset As Integer, nMax As Integer, nCellAlign As ENUM_CELLALIGN

        pGrid = GetFocusGrid()
        If (pGrid Is Nothing) Then
            Exit Sub
        End If

        nRow = pGrid.Row
        nCol = pGrid.Col
        If (nRow < 0 Or nCol < 0) Then
            Exit Sub
        End If

        '-----------------------------------------------------------------------
        '   水平位置を設定
        '-----------------------------------------------------------------------
        Select Case m_nFocusParts
            Case TABLEPARTS.tpOutHeader
                nOffset = 0
                nEnd = m_nOHrows
                nMax = 1
            Case TABLEPARTS.tpHeader
                nOffset = 0
                nEnd = m_nHrows
                nMax = m_nCols

            Case TABLEPARTS.tpLoop
                nOffset = m_nHrows
                nEnd = m_nLrows
                nMax = m_nCols

            Case TABLEPARTS.tpFotter
                nOffset = m_nHrows + m_nLrows
                nEnd = m_nFrows
                nMax = m_nCols

            Case TABLEPARTS.tpOutFotter
                nOffset = 0
                nEnd = m_nOFrows
                nMax = 1

        End Select

        Select Case nAlign
            Case 0
                nCellAlign = ENUM_CELLALIGN.CELLALIGN_LEFT_MIDDLE
            Case 1
                nCellAlign = ENUM_CELLALIGN.CELLALIGN_CENTER_MIDDLE
            Case 2
                nCellAlign = ENUM_CELLALIGN.CELLALIGN_RIGHT_MIDDLE
        End Select


        ' Passing 0 starts the walk at the current cell; GetSelCell returns 1 after the last
        ' selected cell, which ends the loop.
        nRet = GetSelCell(pGrid, nRow, nCol, 0)
        Do While (nRet = 0)

            If (m_nFocusParts = TABLEPARTS.tpOutHeader) Then
                If (nRow < nEnd) Then
                    m_pOutH(nRow).Align = nCellAlign
                End If
            ElseIf (m_nFocusParts = TABLEPARTS.tpOutFotter) Then
                If (nRow < nEnd) Then
                    m_pOutF(nRow).Align = nCellAlign
                End If
            Else
                ' Cells past the part's row count or column count are styled in the grid but not
                ' stored.
                If nRow < nEnd And nCol < nMax Then
                    m_pCell(nOffset + nRow, nCol).Align = nCellAlign
                End If
            End If

            pGrid.SetCellStyle(nRow, nCol, ConvAlign(nCellAlign))
            nRet = GetSelCell(pGrid, nRow, nCol)
        Loop

    End Sub
    ''' <summary>
    ''' Parses m_strCode and fills every form-level array from the parser, then shows the result.
    ''' Arrays are allocated only for counts above zero, so with no rows or columns m_pCell is left
    ''' as it was.
    ''' </summary>
    Public Sub TableAnalyz()
        Dim nRow As Integer, nCol As Integer

        m_pTable = New CTable()                 ' テーブルクラス
        Call m_pTable.ParseTable(Me.m_strCode)
        ' Computed from PrinterLib's width of "0" at size 10 in the named font, times 2/5; every
        ' grid width is a stored width times this value.
        Me.m_fPtToTwip = PrinterLib.PModuleX.GetTextWidth("0", "MS 明朝", 10.0#) * 2 / 5

        '-----------------------------------------------------
        '   各データの作成(データ構造体と統一化）
        '-----------------------------------------------------
        m_nRows = m_pTable.Rows
        m_nCols = m_pTable.Cols
        m_nHrows = m_pTable.Hrows
        m_nLrows = m_pTable.Lrows
        m_nFrows = m_pTable.Frows
        m_nOHrows = m_pTable.OHrows
        m_nOFrows = m_pTable.OFrows
        If (m_nRows > 0 And m_nCols > 0) Then
            ReDim m_pCell(m_nRows - 1, m_nCols - 1)
        End If
        If (m_nCols > 0) Then
            ReDim m_fCellWid(m_nCols - 1)
        End If
        If (m_nOHrows > 0) Then
            ReDim m_pOutH(m_nOHrows - 1)
        End If
        If (m_nOFrows > 0) Then
            ReDim m_pOutF(m_nOFrows - 1)
        End If

        '-----------------------------------------------------
        '   セルデータの作成(データ構造体と統一化）
        '-----------------------------------------------------
        For nRow = 0 To (m_nRows - 1)
            For nCol = 0 To (m_nCols - 1)
                ' Cells come from the parser's default indexer, and the editor works on the
                ' objects it returned.
                m_pCell(nRow, nCol) = m_pTable(nRow, nCol)
            Next
        Next

        '-----------------------------------------------------
        '   列幅、外部ヘッダー・フッター行の作成
        '-----------------------------------------------------
        For nCol = 0 To (m_nCols - 1)
            ' Widths are floored, so 25.7 becomes 25.
            m_fCellWid(nCol) = Math.Floor(m_pTable.CellWidth(nCol))
        Next

        For nRow = 0 To (m_nOHrows - 1)
            m_pOutH(nRow) = m_pTable.OutHeader(nRow)
        Next

        For nRow = 0 To (m_nOFrows - 1)
            m_pOutF(nRow) = m_pTable.OutFotter(nRow)
        Next

        ' The parser is dropped here; from now on the arrays alone hold the table.
        m_pTable = Nothing                     ' テーブルクラス

        Call SetTableData()

    End Sub
    ''' <summary>
    ''' Checks the alignment button that matches the current cell and clears the other two; with no
    ''' current cell, all three are cleared. Section cells are found by adding the part's start to
    ''' the grid row.
    ''' </summary>
    Private Sub UpdateTextAlign()
        Dim nCol As Integer, nRow As Integer, nAlign As Short
        Dim pGrid As C1.Win.C1FlexGrid.C1FlexGrid

        pGrid = GetFocusGrid()
        If (pGrid Is Nothing) Then
            Exit Sub
        End If

        nRow = pGrid.Row
        nCol = pGrid.Col
        If (nRow < 0 Or nCol < 0) Then
            CType(tbTable.Items(TB_Ali_Name_L), ToolStripButton).Checked = False
            CType(tbTable.Items(TB_Ali_Name_C), ToolStripButton).Checked = False
            CType(tbTable.Items(TB_Ali_Name_R), ToolStripButton).Checked = False
            Exit Sub
        End If

        '-----------------------------------------------------------------------
        '   水平位置を設定
        '-----------------------------------------------------------------------
        Select Case m_nFocusParts
            Case TABLEPARTS.tpOutHeader
                nAlign = ConvAlign2(m_pOutH(nRow).Align)
            Case TABLEPARTS.tpHeader
                nAlign = ConvAlign2(m_pCell(nRow, nCol).Align)
            Case TABLEPARTS.tpLoop
                nAlign = ConvAlign2(m_pCell(m_nHrows + nRow, nCol).Align)
            Case TABLEPARTS.tpFotter
                nAlign = ConvAlign2(m_pCell(m_nHrows + m_nLrows + nRow, nCol).Align)
            Case TABLEPARTS.tpOutFotter
                nAlign = ConvAlign2(m_pOutF(nRow).Align)
        End Select
        ' Only the matching button stays checked.
        CType(tbTable.Items(TB_Ali_Name_L), ToolStripButton).Checked = False
        CType(tbTable.Items(TB_Ali_Name_C), ToolStripButton).Checked = False
        CType(tbTable.Items(TB_Ali_Name_R), ToolStripButton).Checked = False
        If (nAlign = 0) Then
            CType(tbTable.Items(TB_Ali_Name_L), ToolStripButton).Checked = True
        ElseIf (nAlign = 1) Then
            CType(tbTable.Items(TB_Ali_Name_C), ToolStripButton).Checked = True
        ElseIf (nAlign = 2) Then
            CType(tbTable.Items(TB_Ali_Name_R), ToolStripButton).Checked = True
        Else
            CType(tbTable.Items(TB_Ali_Name_L), ToolStripButton).Checked = False
            CType(tbTable.Items(TB_Ali_Name_C), ToolStripButton).Checked = False
            CType(tbTable.Items(TB_Ali_Name_R), ToolStripButton).Checked = False
        End If

    End Sub
    ''' <summary>
    ''' Enables each toolbar button from the focused part, its row and column counts and the grid
    ''' selection, then refreshes the alignment buttons.
    ''' </summary>
    Private Sub UpdateToolBar()
        Dim bEnable As Boolean
        Dim nRow As Integer, nCol As Integer, nStartRow As Integer, nStartCol As Integer, nEndRow As Integer, nEndCol As Integer, nOffset As Integer
        Dim pGrid As C1.Win.C1FlexGrid.C1FlexGrid

        If (m_bActivated = False) Then
            Exit Sub
        End If

        '-----------------------------------------------------------------------
        '   列幅、列削除ボタン
        '-----------------------------------------------------------------------
        bEnable = False
        ' Column width and column delete need a section part with columns, a current cell, and a
        ' selection exactly one column wide.
        If (m_nFocusParts = TABLEPARTS.tpHeader) Then
            If (m_nCols > 0) Then
                bEnable = True
            End If
        ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
            If (m_nCols > 0) Then
                bEnable = True
            End If
        ElseIf (m_nFocusParts = TABLEPARTS.tpFotter) Then
            If (m_nCols > 0) Then
                bEnable = True
            End If
        End If
        If (bEnable) Then
            pGrid = GetFocusGrid()
            If (pGrid.Col < 0 Or pGrid.Row < 0) Then
                bEnable = False
            Else
                With pGrid.Selection
                    nStartRow = .TopRow : nStartCol = .LeftCol : nEndRow = .BottomRow : nEndCol = .RightCol
                End With
                If (nStartCol <> nEndCol) Then
                    bEnable = False
                End If
            End If
        End If
        tbTable.Items("列幅").Enabled = bEnable
        tbTable.Items("COLDEL").Enabled = bEnable

        '-----------------------------------------------------------------------
        '   列挿入ボタン
        '-----------------------------------------------------------------------
        bEnable = True
        ' Columns are shared by the three sections, so column insert is off only for the outer
        ' grids.
        If (m_nFocusParts = TABLEPARTS.tpOutHeader) Then
            bEnable = False
        ElseIf (m_nFocusParts = TABLEPARTS.tpOutFotter) Then
            bEnable = False
        End If
        tbTable.Items("COLINS").Enabled = bEnable

        '-----------------------------------------------------------------------
        '   行挿入ボタン
        '-----------------------------------------------------------------------
        bEnable = True
        ' Row insert is on whenever a grid has focus, even an empty one, since InsertRow treats
        ' Row -1 as row 0.
        pGrid = GetFocusGrid()
        If (pGrid Is Nothing) Then
            bEnable = False
        End If
        tbTable.Items("ROWINS").Enabled = bEnable

        '-----------------------------------------------------------------------
        '   行削除
        '-----------------------------------------------------------------------
        bEnable = True
        ' Row delete needs rows in the focused part and a current row.
        If (m_nFocusParts = TABLEPARTS.tpOutHeader) Then
            If (m_nOHrows <= 0) Then
                bEnable = False
            End If
        ElseIf (m_nFocusParts = TABLEPARTS.tpOutFotter) Then
            If (m_nOFrows <= 0) Then
                bEnable = False
            End If
        ElseIf (m_nFocusParts = TABLEPARTS.tpHeader) Then
            If (m_nHrows <= 0) Then
                bEnable = False
            End If
        ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
            If (m_nLrows <= 0) Then
                bEnable = False
            End If
        ElseIf (m_nFocusParts = TABLEPARTS.tpFotter) Then
            If (m_nFrows <= 0) Then
                bEnable = False
            End If
        End If
        If (bEnable) Then
            pGrid = GetFocusGrid()
            If (pGrid Is Nothing) Then
                bEnable = False
            ElseIf (pGrid.Row < 0) Then
                bEnable = False
            End If
        End If
        tbTable.Items("ROWDEL").Enabled = bEnable

        '-----------------------------------------------------------------------
        '   結合ボタン
        '-----------------------------------------------------------------------
        bEnable = False
        pGrid = GetFocusGrid()
        If (m_nFocusParts = TABLEPARTS.tpHeader) Then
            If (m_nCols > 0 And m_nHrows > 0) Then
                bEnable = True
            End If
        ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
            If (m_nCols > 0 Or m_nLrows > 0) Then
                bEnable = True
            End If
        ElseIf (m_nFocusParts = TABLEPARTS.tpFotter) Then
            If (m_nCols > 0 Or m_nFrows > 0) Then
                bEnable = True
            End If
        End If
        ' Merge also needs a selection at least two columns wide.
        If (Not pGrid Is Nothing And bEnable) Then
            With pGrid.Selection
                nStartRow = .TopRow : nStartCol = .LeftCol : nEndRow = .BottomRow : nEndCol = .RightCol
            End With
            If (nStartCol < 0 Or nStartRow < 0) Then
                bEnable = False
            ElseIf (nEndCol <= nStartCol) Then
                bEnable = False
            End If
        End If
        tbTable.Items("MERGE").Enabled = bEnable

        '-----------------------------------------------------------------------
        '   解除マージボタン
        '-----------------------------------------------------------------------
        bEnable = False
        pGrid = GetFocusGrid()
        If (m_nFocusParts = TABLEPARTS.tpHeader) Then
            If (m_nCols > 0 And m_nHrows > 0) Then
                bEnable = True
            End If
            nOffset = 0
        ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
            If (m_nCols > 0 Or m_nLrows > 0) Then
                bEnable = True
            End If
            nOffset = m_nHrows
        ElseIf (m_nFocusParts = TABLEPARTS.tpFotter) Then
            If (m_nCols > 0 Or m_nFrows > 0) Then
                bEnable = True
            End If
            nOffset = m_nHrows + m_nLrows
        End If
        If (Not pGrid Is Nothing And bEnable) Then
            With pGrid.Selection
                nStartRow = .TopRow : nStartCol = .LeftCol : nEndRow = .BottomRow : nEndCol = .RightCol
            End With
            If (nStartCol < 0 Or nStartRow < 0) Then
                bEnable = False
            Else
                ' Unmerge is enabled only if some selected cell starts a merge; nOffset maps the
                ' selection rows into m_pCell.
                bEnable = False
                For nRow = nStartRow To nEndRow
                    For nCol = nStartCol To nEndCol
                        If m_pCell(nOffset + nRow, nCol).MeargeCols > 0 Then
                            bEnable = True
                            Exit For
                        End If
                    Next
                    If (bEnable) Then
                        Exit For
                    End If
                Next
            End If
        End If
        tbTable.Items("マージ解除").Enabled = bEnable

        '-----------------------------------------------------------------------
        '   表ボタン
        '-----------------------------------------------------------------------
        bEnable = False
        ' The border buttons need at least one row and one column in a section part.
        If (m_nFocusParts = TABLEPARTS.tpHeader) Then
            If (m_nHrows > 0 And m_nCols > 0) Then
                bEnable = True
            End If
        ElseIf (m_nFocusParts = TABLEPARTS.tpLoop) Then
            If (m_nLrows > 0 And m_nCols > 0) Then
                bEnable = True
            End If
        ElseIf (m_nFocusParts = TABLEPARTS.tpFotter) Then
            If (m_nFrows > 0 And m_nCols > 0) Then
                bEnable = True
            End If
        End If
        tbTable.Items("枠なし").Enabled = bEnable
        tbTable.Items("上下罫線").Enabled = bEnable
        tbTable.Items("下罫線").Enabled = bEnable
        tbTable.Items("左罫線").Enabled = bEnable
        tbTable.Items("右罫線").Enabled = bEnable
        tbTable.Items("格子").Enabled = bEnable
        tbTable.Items("外枠").Enabled = bEnable

        '-----------------------------------------------------------------------
        '   文字列の配置
        '-----------------------------------------------------------------------
        Call UpdateTextAlign()

    End Sub
    ''' <summary>
    ''' Asks for confirmation. Yes on a table with at least one row and one column sets EndState to
    ''' 1, rebuilds Code and closes. Yes on an empty table shows a warning and keeps the form open.
    ''' No closes with EndState and Code unchanged.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim nRet As System.Windows.Forms.DialogResult
        nRet = MessageBox.Show("処理を反映させますか？", "表の編集", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If (nRet = DialogResult.Yes) Then
            If (m_nRows <= 0 Or m_nCols <= 0) Then
                MessageBox.Show("１行１列以上の表を作成してください。", "表の編集", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            Else
                m_nEndState = 1
                Call CreateTableCode()
            End If
        End If

        Me.Close()

    End Sub
    Private Sub frmTable_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Toolbar updates are held back until this point, so the first update happens when the
        ' form is activated.
        m_bActivated = True
        Call UpdateToolBar()
    End Sub
    Private Sub frmTable_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Resets EndState each time the form loads, so a close without a confirmed OK reports 0.
        m_nEndState = 0
    End Sub
    Private Sub frmTable_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim btnExit As ToolStripItem = tbTable.Items("EXIT")
        btnExit = Nothing
    End Sub
    Private Sub 列幅_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 列幅.Click
        Call SetColWidth()
    End Sub
    Private Sub COLINS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COLINS.Click
        Call InsertColumn()
    End Sub
    Private Sub COLDEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COLDEL.Click
        Call DeleteColumn()
    End Sub
    Private Sub ROWINS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ROWINS.Click
        Call InsertRow()
    End Sub
    Private Sub ROWDEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ROWDEL.Click
        Call DeleteRow()
    End Sub
    Private Sub MERGE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MERGE.Click
        Call SetCellMerge()
    End Sub
    Private Sub マージ解除_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles マージ解除.Click
        Call SetCellMergeFree()
    End Sub
    ''' <summary>
    ''' The number is the border code that SetCellBorder decodes, 0 through 6.
    ''' </summary>
    Private Sub 枠なし_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 枠なし.Click
        Call SetCellBorder(0)
    End Sub
    Private Sub 上下罫線_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 上下罫線.Click
        Call SetCellBorder(1)
    End Sub
    Private Sub 下罫線_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 下罫線.Click
        Call SetCellBorder(2)
    End Sub
    Private Sub 左罫線_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 左罫線.Click
        Call SetCellBorder(3)
    End Sub
    Private Sub 右罫線_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 右罫線.Click
        Call SetCellBorder(4)
    End Sub
    Private Sub 格子_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 格子.Click
        Call SetCellBorder(5)
    End Sub
    Private Sub 外枠_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 外枠.Click
        Call SetCellBorder(6)
    End Sub
    ''' <summary>
    ''' SetTextAlign reads 0, 1 and 2 as left, center and right.
    ''' </summary>
    Private Sub tLEFT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tLEFT.Click
        Call SetTextAlign(0)
    End Sub
    Private Sub tCENTER_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tCENTER.Click
        Call SetTextAlign(1)
    End Sub
    Private Sub tRIGHT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tRIGHT.Click
        Call SetTextAlign(2)
    End Sub
    Private Sub vsfFotter_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles vsfFotter.AfterEdit
        ' Writes the edit back into the arrays; without this call the text would not reach
        ' CreateTableCode.
        Call LetGridValue(e.Row, e.Col)
    End Sub
    Private Sub vsfFotter_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfFotter.SelChange
        Call UpdateToolBar()
    End Sub
    Private Sub vsfFotter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfFotter.Click
        ' Focusing the grid raises its Enter event, which sets m_nFocusParts; clicking the grid
        ' that already holds the focus part does nothing more.
        If (m_nFocusParts <> TABLEPARTS.tpFotter) Then
            vsfFotter.Focus()
        End If
    End Sub
    Private Sub vsfFotter_OwnerDrawCell(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles vsfFotter.OwnerDrawCell
        ' GetHdc locks the Graphics object until ReleaseHdc, so the release must follow DrawCell.
        Call DrawCell("FOTTER", e.Graphics.GetHdc, e.Row, e.Col, e.Bounds.Left, e.Bounds.Top, e.Bounds.Right, e.Bounds.Bottom)
        e.Graphics.ReleaseHdc()
    End Sub
    Private Sub vsfFotter_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfFotter.Enter
        ' Every toolbar action reads this part, so it is set before the toolbar is refreshed.
        m_nFocusParts = TABLEPARTS.tpFotter
        Call UpdateToolBar()
    End Sub
    Private Sub vsfHeader_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles vsfHeader.AfterEdit
        Call LetGridValue(e.Row, e.Col)
    End Sub
    Private Sub vsfHeader_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfHeader.SelChange
        Call UpdateToolBar()
    End Sub
    Private Sub vsfHeader_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfHeader.Click
        If (m_nFocusParts <> TABLEPARTS.tpHeader) Then
            vsfHeader.Focus()
        End If
    End Sub
    Private Sub vsfHeader_OwnerDrawCell(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles vsfHeader.OwnerDrawCell
        Call DrawCell("HEADER", e.Graphics.GetHdc, e.Row, e.Col, e.Bounds.Left, e.Bounds.Top, e.Bounds.Right, e.Bounds.Bottom)
        e.Graphics.ReleaseHdc()
    End Sub
    Private Sub vsfHeader_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfHeader.Enter
        m_nFocusParts = TABLEPARTS.tpHeader
        Call UpdateToolBar()
    End Sub
    Private Sub vsfLoop_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles vsfLoop.AfterEdit
        Call LetGridValue(e.Row, e.Col)
    End Sub
    Private Sub vsfLoop_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfLoop.SelChange
        Call UpdateToolBar()
    End Sub
    Private Sub vsfLoop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfLoop.Click
        If (m_nFocusParts <> TABLEPARTS.tpLoop) Then
            vsfLoop.Focus()
        End If
    End Sub
    Private Sub vsfLoop_OwnerDrawCell(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles vsfLoop.OwnerDrawCell
        Call DrawCell("LOOP", e.Graphics.GetHdc, e.Row, e.Col, e.Bounds.Left, e.Bounds.Top, e.Bounds.Right, e.Bounds.Bottom)
        e.Graphics.ReleaseHdc()
    End Sub
    Private Sub vsfLoop_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfLoop.Enter
        m_nFocusParts = TABLEPARTS.tpLoop
        Call UpdateToolBar()
    End Sub
    Private Sub vsfOutFotter_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles vsfOutFotter.AfterEdit
        Call LetGridValue(e.Row, e.Col)
    End Sub
    Private Sub vsfOutFotter_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles vsfOutFotter.CellChanged
        Call UpdateToolBar()
    End Sub
    Private Sub vsfOutFotter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfOutFotter.Click
        If (m_nFocusParts <> TABLEPARTS.tpOutFotter) Then
            vsfOutFotter.Focus()
        End If
    End Sub
    Private Sub vsfOutFotter_OwnerDrawCell(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles vsfOutFotter.OwnerDrawCell
        Call DrawCell("OUTFOTTER", e.Graphics.GetHdc, e.Row, e.Col, e.Bounds.Left, e.Bounds.Top, e.Bounds.Right, e.Bounds.Bottom)
        e.Graphics.ReleaseHdc()
    End Sub
    Private Sub vsfOutFotter_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfOutFotter.Enter
        m_nFocusParts = TABLEPARTS.tpOutFotter
        Call UpdateToolBar()
    End Sub
    Private Sub vsfOutHeader_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles vsfOutHeader.AfterEdit
        Call LetGridValue(e.Row, e.Col)
    End Sub
    Private Sub vsfOutHeader_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles vsfOutHeader.AfterSelChange
        Call UpdateToolBar()
    End Sub
    Private Sub vsfOutHeader_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfOutHeader.Click
        If (m_nFocusParts <> TABLEPARTS.tpOutHeader) Then
            vsfOutHeader.Focus()
        End If
    End Sub
    Private Sub vsfOutHeader_OwnerDrawCell(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles vsfOutHeader.OwnerDrawCell
        Call DrawCell("OUTHEADER", e.Graphics.GetHdc, e.Row, e.Col, e.Bounds.Left, e.Bounds.Top, e.Bounds.Right, e.Bounds.Bottom)
        e.Graphics.ReleaseHdc()
    End Sub
    Private Sub vsfOutHeader_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfOutHeader.Enter
        m_nFocusParts = TABLEPARTS.tpOutHeader
        Call UpdateToolBar()
    End Sub
End Class
