' Drives the print-preview window. DoPreview walks the loaded text buffer line by line and passes
' each line to drawing routines that fill a C1PrintDocument. Block handlers (header, footer,
' table, math, alignment) can consume several lines by moving the loop index to mtTxtCtrl.current.
' A table of contents is first laid out in a throwaway document to count its pages, then placed at
' the front of the real body, and PageNumberHandring offsets page numbers and strips headers and
' footers from those front pages before the final Generate. Button handlers reload the file,
' change settings or start an editor and rerun DoPreview, or pass a chosen path to export
' converters, all sharing module-level state such as mtTxtCtrl, mtPageStyle and g_nRunMode.
Imports C1.C1Preview
Imports System.Drawing.Printing
Imports System.IO

Imports Edit
Imports PrinterLib

Friend Class Preview

    Private Const PRVWINDOW_CAP As String = "印刷プレビュー"
    Private Const pdblVsView2Margin As Short = 720
    Private Const mintControlMargin As Short = 60

    ''' <summary>
    ''' Progress window shared by DoPreview and ShowPrinterDlg; each of them replaces it with a new
    ''' instance before showing it.
    ''' </summary>
    Private mProg As Progress

    Public Sub DoPreview()

        ' In every mode except FULLMODE the window and preview control stay hidden while the
        ' document is built; they are made visible again near the end of DoPreview.
        If g_nRunMode <> ENUM_RUNMODE.FULLMODE Then
            Me.Visible = False
            Me.c1PrintPreviewControl1.Visible = False
        End If

        mProg = New Progress()

        ' すべてリセット
        Me.c1PrintDocument1.Clear()
        ' Tag delimiters become double brackets, so single square brackets in the document text
        ' are not taken as C1 tags.
        With frmPreview.c1PrintDocument1
            .ResolvedUnit = .DefaultUnit
            .TagOpenParen = "[["
            .TagCloseParen = "]]"
        End With

        ' C1PrintDocument の初期化
        m_Toc = New RenderToc() With {
            .FillChar = "・",
            .LevelSpacing = New Unit(2, UnitTypeEnum.Inch)
        }
        ' C1 line spacing is a percentage, so 200 gives double-spaced table-of-contents entries.
        m_Toc.Style.LineSpacing = 200

        m_RaG = Nothing

        ' Opens the first content area of the document; the second argument is True only when
        ' ProEvent is nonzero.
        NewAreaStart(frmPreview.c1PrintDocument1, mtTxtCtrl.ProEvent <> 0)

        Dim sttime As DateTime = DateTime.Now
        SetBaseTextSize()
        SetBaseLineSpace()
        PrinCntrlPropSet()

        ' The progress window appears only when PreView is set. Its caption depends on the run
        ' mode, and the bar spans 0 to mtTxtCtrl.n, the index of the last buffer line.
        If mtPageStyle.PreView = True Then
            With mProg
                .Show()

                If g_nRunMode = ENUM_RUNMODE.WORDMODE Then
                    .Text = "WORD文書の作成中..."
                ElseIf g_nRunMode = ENUM_RUNMODE.INTERNETMODE Then
                    .Text = "HTMLファイルの作成中..."
                ElseIf g_nRunMode = ENUM_RUNMODE.PDFMode Then
                    .Text = "PDFファイルへ出力中..."
                End If

                With .ProgressBar1
                    .Minimum = 0
                    .Maximum = mtTxtCtrl.n
                    .Visible = True
                    .Value = .Minimum
                End With

            End With
        End If

        If g_nRunMode <> ENUM_RUNMODE.WORDMODE Then
            If mtPageStyle.bFullMode = True Then
            End If
        End If

        ' Eleven section-number slots, indexes 0 to 10, all start at -1 before any line is drawn.
        ReDim g_nSecNo(10)
        For i As Short = 0 To 10
            g_nSecNo(i) = -1
        Next i

        g_nSecBufCnt = 0
        g_nSecTotal = 0
        g_nTocPgCnt = 0

        ' Error count and error list are cleared so that errors from an earlier run do not carry
        ' over.
        g_nErrCount = 0
        ReDim g_uErr(0)

        If g_nRunMode <> ENUM_RUNMODE.WORDMODE Then
            If g_nRunMode = ENUM_RUNMODE.INTERNETMODE Then
            End If
        End If

        ' One slot per buffer line (0 to n). The loop below fills at most one slot per pass, so
        ' cnt never exceeds n + 1 and stays in range.
        ReDim m_gWordPageRange(mtTxtCtrl.n)
        Dim cnt As Integer = 0

        ' The upper bound n is inclusive. Block handlers below set i to mtTxtCtrl.current, and
        ' Next then resumes one line past the block they consumed.
        For i As Integer = 0 To mtTxtCtrl.n
            mtTxtCtrl.current = i

            If mtPageStyle.PreView = True Then
                With mProg
                    .Label1.Text = GetProgTitle() & "の処理中 " & Str(Int(mtTxtCtrl.current / mtTxtCtrl.n * 100)) & "%"
                    .ProgressBar1.Value = mtTxtCtrl.current
                End With
            End If

            ' Lets the progress window repaint between lines; other queued UI events can run here
            ' as well.
            System.Windows.Forms.Application.DoEvents()
            g_bln_PrnRpFlg = True
            ' On the second-to-last line, g_bln_PrnRpFlg is cleared when the last line (index n)
            ' has no text once control text is removed. For example, with n = 10 the check at i =
            ' 9 looks at buf(10). Every other line keeps the flag True.
            If i = mtTxtCtrl.n - 1 Then
                If GetCtrlCutMoji(mtTxtCtrl.buf(mtTxtCtrl.n)) = "" Then
                    g_bln_PrnRpFlg = False
                Else
                    g_bln_PrnRpFlg = True
                End If
            End If

            DrwTextOut(mtTxtCtrl.buf(i))

            ' A pending header block is searched for its closing tag starting at i. A result of -1
            ' is treated as found: the flag is cleared and i jumps past the block. Any other
            ' result shows an error and End stops the whole program.
            If mtTxtCtrl.HedEvent = -1 Then
                If GetTextCtrl("</HEAD>", i) = -1 Then
                    mtTxtCtrl.HedEvent = 0
                    i = mtTxtCtrl.current
                Else
                    Dim Ret As System.Windows.Forms.DialogResult
                    Ret = System.Windows.Forms.MessageBox.Show("制御文字 </HEAD> がありません．強制終了します．", "印刷・プレビュー", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    Me.Close()
                    End
                End If
            End If

            ' Footer block handling follows the same pattern as the header: -1 means the closing
            ' tag was found and the lines are skipped, otherwise the program ends.
            If mtTxtCtrl.FotEvent = -1 Then
                If GetTextCtrl("</FOTTER>", i) = -1 Then
                    mtTxtCtrl.FotEvent = 0
                    i = mtTxtCtrl.current
                Else
                    Dim Ret As System.Windows.Forms.DialogResult
                    Ret = System.Windows.Forms.MessageBox.Show("制御文字 </FOTTER> がありません．強制終了します．", "印刷・プレビュー", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    Me.Close()
                    End
                End If
            End If

            ' Table, math and alignment blocks are each drawn by their own routine. The flag is
            ' then cleared and i moves to mtTxtCtrl.current so the block's lines are not drawn
            ' again as plain text.
            If mtTxtCtrl.TblEvent = -1 Then
                DrwTableOut(mtTxtCtrl.buf(i))
                mtTxtCtrl.TblEvent = 0
                i = mtTxtCtrl.current
            End If

            If mtTxtCtrl.MathEvent = -1 Then
                DrwMathOut()
                mtTxtCtrl.MathEvent = 0
                i = mtTxtCtrl.current
            End If

            If mtTxtCtrl.AlignEvent = -1 Then
                DrwAlignOut()
                mtTxtCtrl.AlignEvent = 0
                i = mtTxtCtrl.current
            End If

            ' Outline entries are drawn for the current line only; unlike the blocks above, i is
            ' not moved.
            If mtTxtCtrl.OutLineEvent <> 0 Then
                DrwOutLine(i)
                mtTxtCtrl.OutLineEvent = 0
            End If

            ' Switching orientation updates mtPageStyle.bOrient, applies the change to the
            ' document and resets RP to 0. The opposite branch below does the same for portrait.
            If mtTxtCtrl.OrientLEvent = True Then
                If g_nRunMode = ENUM_RUNMODE.WORDMODE Then
                End If
                mtPageStyle.bOrient = True
                ChangeOrient(frmPreview.c1PrintDocument1, True)
                mtTxtCtrl.RP = 0
                mtTxtCtrl.OrientLEvent = False
            End If

            If mtTxtCtrl.OrientPEvent = True Then
                If g_nRunMode = ENUM_RUNMODE.WORDMODE Then
                End If
                mtPageStyle.bOrient = False
                ChangeOrient(frmPreview.c1PrintDocument1, False)
                mtTxtCtrl.RP = 0
                mtTxtCtrl.OrientPEvent = False
            End If

            m_gWordPageRange(cnt).LineNo = i
            cnt = cnt + 1
        Next i

        If ((g_nRunMode <> ENUM_RUNMODE.WORDMODE) And (g_nRunMode <> ENUM_RUNMODE.INTERNETMODE)) Then
            If mtPageStyle.bToc And (g_nSecBufCnt > 0) Then
            End If
        End If

        ' coverPageCount is never changed in this method, so only the table-of-contents page count
        ' reaches PageNumberHandring.
        Dim tocPageCount As Integer = 0
        Dim coverPageCount As Integer = 0

        ' 每回比較するとその度にスクロールバーのリセットが発生するため比較は一回に抑え，
        ' 全てを DocFlush と DocGenerateAll に任せる
        Dim wnd = Me
        Module1.DocFlush(wnd.c1PrintDocument1, False)

        ' 目次ページの作成
        If (mtPageStyle.bToc = True) And (m_Toc.Children.Count > 0) Then
            ' Body に 目次用 RenderObject（見出し，本文，目次ツリー）を登録してからジェネレートすることで，
            ' 設定した持ちの PageSettings などのプロパティを C1PrintDocument.Body が管理する Render 要素に伝播させる
            ' （この手段を使わないと，"デフォルトの構造を継承された Render 要素" に対して設定を行われるため，
            ' 個別に設定した PageSettings などは全て無視されてしまう）
            Dim rt As RenderText = New RenderText("目　次")
            With rt
                .Style.Font = New Font(mtPageStyle.BaseFont, CSng(BaseFontSizeConst * 2))
            End With

            ' 見た目に枠をつける
            ' BreakAfter stays None while measuring so that the scratch page count covers only the
            ' TOC itself.
            With m_Toc
                ' Width is relative to the page; 95% leaves a small margin inside the page area.
                .Width = New Unit("95%")
                .BreakAfter = BreakEnum.None
                .Style.Font = New Font(mtPageStyle.BaseFont, CSng(BaseFontSizeConst))
                ' Page numbers appear beside entries only when g_nPageNum is nonzero.
                If g_nPageNum <> 0 Then
                    .ShowPageNumbers = True
                Else
                    .ShowPageNumbers = False
                End If
            End With

            ' A throwaway document with the same page settings and base style is generated once
            ' just to count how many pages the table of contents fills.
            Dim doc As New C1.C1Preview.C1PrintDocument()
            Dim pageLayout As New C1.C1Preview.PageLayout(frmPreview.c1PrintDocument1.PageLayout.PageSettings)

            ' doc に RenderObject を登録する前に PageLayout が必要
            With doc
                .Clear()
                ' 親から継承させて，フォントは統一しておく
                .Style.Font = frmPreview.c1PrintDocument1.Style.Font
                .Style.LineSpacing = frmPreview.c1PrintDocument1.Style.LineSpacing
                .PageLayout = pageLayout
            End With
            With doc.Body.Children
                .Add(rt)
                .Add(New RenderText(vbCrLf))
                .Add(m_Toc)
            End With
            doc.Generate()
            tocPageCount = doc.Pages.Count
            ' The children are cleared before disposal so that rt and m_Toc can be inserted into
            ' the real document afterwards.
            doc.Body.Children.Clear()
            doc.Dispose()

            Dim area As New RenderArea()

            ' Set only after measuring, so the real body content starts on a fresh page after the
            ' table of contents.
            m_Toc.BreakAfter = BreakEnum.Page

            With area.Children
                .Insert(0, rt)
                .Insert(1, New RenderText(vbCrLf))
                .Insert(2, m_Toc)
            End With
            With wnd.c1PrintDocument1
                ' Inserted at body index 0, ahead of all content drawn by the loop.
                ' PageNumberHandring relies on this position.
                .Body.Children.Insert(0, area)
            End With
        End If

        PageNumberHandring(coverPageCount, tocPageCount)

        ' すべてのページをジェネレートする
        With wnd.c1PrintDocument1
            ' Pages are generated here, after the table of contents and numbering changes are in
            ' place, so they appear in the output.
            .Generate()
        End With

        Dim endtime As DateTime = DateTime.Now
        wnd.Visible = True
        wnd.c1PrintPreviewControl1.Visible = True
        wnd.c1PrintPreviewControl1.PreviewPane.UpdatePreview() 'Flicker の原因
        wnd.CmdToPrinter.Enabled = True
        wnd.cmdEdit.Enabled = True

        With wnd.c1PrintPreviewControl1
            ' Selects the second tab of the navigation panel and expands the outline tree.
            CType(.PreviewNavigationPanel, System.Windows.Forms.TabControl).SelectedIndex = 1
            .PreviewOutlineView.ExpandTree = True
        End With

        If (g_nRunMode <> ENUM_RUNMODE.WORDMODE) And (g_nRunMode <> ENUM_RUNMODE.INTERNETMODE) Then
        End If

        If (g_nRunMode = ENUM_RUNMODE.PREVIEWMODE) Or (g_nRunMode = ENUM_RUNMODE.FULLMODE) Then
            DoOutLineTree()

        End If
        ' cnt counts loop passes, so this is the index of the last filled m_gWordPageRange slot.
        ' For example, 6 passes give 5.
        m_gWordPageRangeCount = cnt - 1

        If mtPageStyle.PreView = True Then
            With mProg
                .ProgressBar1.Visible = False
                .ProgressBar1.Value = .ProgressBar1.Minimum
                .Close()
            End With
        End If

        If g_nRunMode = ENUM_RUNMODE.FULLMODE Then
            SetTitleText()
        End If

    End Sub

    ''' <summary>
    ''' Adjusts the front pages (cover and/or table of contents) that were inserted at the start of
    ''' the body. The counts say which front parts exist, and therefore which body child indexes
    ''' hold them.
    ''' </summary>
    Private Sub PageNumberHandring(ByVal coverPageCount As Integer, ByVal tocPageCount As Integer)
        'Page連番振り直し
        If coverPageCount + tocPageCount > 0 Then
            ' Body child 1 continues numbering shifted back by the total front page count. For
            ' example, two contents pages and no cover give an offset of -2.
            Me.c1PrintDocument1.Body.Children(1).PageNumberingChange = New C1.C1Preview.PageNumberingChange(C1.C1Preview.PageNumberingChangeModeEnum.ContinueNumber, -(coverPageCount + tocPageCount))
        End If

        ' Cover and contents both present: children 0 and 1 each start a new page with no header
        ' or footer. Child 2 gets layout3, a clone of layout1 taken before the clearing and never
        ' cleared itself.
        If (coverPageCount > 0) And (tocPageCount > 0) Then
            With Me.c1PrintDocument1
                Dim layout1 As LayoutChangeNewPage = New LayoutChangeNewPage(.PageLayout)
                Dim layout2Toc As LayoutChangeNewPage = DirectCast(layout1.Clone(), LayoutChangeNewPage)
                Dim layout3 As LayoutChangeBase = layout1.Clone

                layout1.PageLayout.PageHeader = Nothing
                layout2Toc.PageLayout.PageHeader = Nothing

                layout1.PageLayout.PageFooter = Nothing
                layout2Toc.PageLayout.PageFooter = Nothing

                .Body.Children(0).LayoutChangeBefore = layout1
                .Body.Children(1).LayoutChangeBefore = layout2Toc
                .Body.Children(2).LayoutChangeBefore = layout3
            End With
        ElseIf (coverPageCount > 0) Or (tocPageCount > 0) Then
            With Me.c1PrintDocument1
                Dim layoutCover As LayoutChangeNewPage = New LayoutChangeNewPage(.PageLayout)
                Dim layout2 As LayoutChangeBase = layoutCover.Clone

                layoutCover.PageLayout.PageHeader = Nothing
                layoutCover.PageLayout.PageFooter = Nothing

                .Body.Children(0).LayoutChangeBefore = layoutCover
                .Body.Children(1).LayoutChangeBefore = layout2
            End With
        End If
    End Sub

    ''' <summary>
    ''' Sets the base character metrics, the document font and spacing, and the paper layout from
    ''' mtPageStyle. DoPreview calls it before any line is drawn.
    ''' </summary>
    Private Sub PrinCntrlPropSet()
        Dim page_layout As C1.C1Preview.PageLayout

        ' Width of one "0" in the base font, scaled by 0.96. For example, a measured width of 10
        ' gives 9.6.
        g_BaseWidth = GetTextWidth("0", mtPageStyle.BaseFont, BaseFontSize, True) * 0.96 '' ダウンズームした型をテキストボックスに設定しています． 0.96 は補正値 ------
        g_BaseHeight = GetTextHeght("0", mtPageStyle.BaseFont, BaseFontSize)

        page_layout = New C1.C1Preview.PageLayout()
        With frmPreview.c1PrintDocument1.Style
            .Font = New Font(mtPageStyle.BaseFont, BaseFontSize)
            ' Line spacing is a percentage in C1, so 95 is slightly tighter than single spacing.
            .LineSpacing = 95
        End With

        page_layout.PageSettings = New C1.C1Preview.C1PageSettings
        With page_layout.PageSettings
            ' Only six paper sizes are mapped. Any other value leaves PaperKind at the default of
            ' the new C1PageSettings.
            Select Case mtPageStyle.PaperSize
                Case Vs8PageSize.pprA3
                    .PaperKind = Printing.PaperKind.A3
                Case Vs8PageSize.pprA4
                    .PaperKind = Printing.PaperKind.A4
                Case Vs8PageSize.pprA4Small
                    .PaperKind = Printing.PaperKind.A4Small
                Case Vs8PageSize.pprA5
                    .PaperKind = Printing.PaperKind.A5
                Case Vs8PageSize.pprB4
                    .PaperKind = Printing.PaperKind.B4
                Case Vs8PageSize.pprB5
                    .PaperKind = Printing.PaperKind.B5
            End Select

            .Landscape = mtPageStyle.bOrient
        End With

        ' ===== Change Page Layout =====
        Module1.SetPageLayout(page_layout)

        ' The layout is assigned to the document only after SetPageLayout has changed it.
        frmPreview.c1PrintDocument1.PageLayout = page_layout
    End Sub

    ''' <summary>
    ''' Opens the editor modally on the current print file with the base font and a copy of the
    ''' section buffer. The form stays disabled while it is open, and the preview is rebuilt only
    ''' when the editor reports a nonzero EndState.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
        Dim state As Short
        Dim i As Integer
        Me.Enabled = False

        Dim wait As New frmWait

        wait.Label1.Text = "編集ツールの起動中..."

        wait.Show(Me)
        System.Windows.Forms.Application.DoEvents()

        Dim fn As New Edit.frmEdit()

        With fn
            .PrnFileName = g_strPrnFile
            .FontName = mtPageStyle.BaseFont
            .FontSize = BaseFontSize
            .HelpFile = g_strHelpFile
            If Not IsNothing(g_pSecBuf) Then
                ' Entries are added one by one into the editor's own g_pSecBuf; nothing is copied
                ' when the global buffer is Nothing.
                For i = 0 To g_pSecBuf.Count - 1
                    .g_pSecBuf.Add(g_pSecBuf(i))
                Next i
            End If

            .ShowDialog()

            state = .EndState

            .Dispose()

        End With

        wait.Close()

        Me.Enabled = True
        Me.BringToFront()

        ' A Short in an If counts as True when nonzero. The file is then reread and page settings
        ' reapplied before DoPreview rebuilds the preview.
        If state Then
            ReadPrnFile()
            Me.Visible = False
            SetRadicalX()
            SetPageStyleValue()
            DoPreview()
            Me.Visible = True
            Me.c1PrintPreviewControl1.Visible = True
            ButtonEnabledSet(True)
        End If

    End Sub

    Private Sub CmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdFormat_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFormat.Click
        Dim f As Boolean

        Dim fn As New Form3

        fn.LoadMode = 1

        fn.ShowDialog()

        f = fn.Changed
        fn.Dispose()

        ' The preview is rebuilt only when the format dialog reports a change and the text buffer
        ' has at least one line.
        If f And (mtTxtCtrl.buf.Count > 0) Then
            Dim dFontSize As Double = BaseFontSize
            ReadPrnFile()
            Me.Visible = False
            SetRadicalX()
            ' SetRadicalX resets the size to the file's; the one chosen in the dialog is kept.
            BaseFontSize = dFontSize
            SetPageStyleValue()
            DoPreview()
            Me.Visible = True
        End If

    End Sub

    Private Sub cmdHTML_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHTML.Click
        Dim strpath As String
        Dim conv_ver As Short = mdlDefines.gc_ConvVerNo

        ' OnExport returns an empty string when no path is chosen, and the export is then skipped.
        strpath = OnExport(dlgFileSave, ENUM_SAVEMODE.savemodeHtml)
        If strpath = "" Then Exit Sub

        ConnectConverter(ENUM_RUNMODE.INTERNETMODE, conv_ver, strpath, 0)

    End Sub

    Private Sub SetTitleText()


    End Sub

    ''' <summary>
    ''' Only .prn files are loaded and previewed, and only when DocumentOpen returns 0. Any other
    ''' extension just marks the type as text and disables the editing and export buttons.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOpen.Click
        Dim strpath, ext As String

        strpath = OnExport(dlgFileOpen, -1)
        If strpath <> "" Then
            ext = Path.GetExtension(strpath).ToLower()
            If ext = ".prn" Then
                g_nPrnFileType = ENUM_FILETYPE.PRNFILE
                If DocumentOpen(strpath, True) = 0 Then
                    Me.Visible = False
                    SetRadicalX()
                    SetPageStyleValue()
                    DoPreview()
                    Me.Visible = True
                    Me.c1PrintPreviewControl1.Visible = True
                    ButtonEnabledSet(True)
                End If
            Else
                g_nPrnFileType = ENUM_FILETYPE.TXTFILE
                ButtonEnabledSet(False)
            End If
        End If

    End Sub

    Private Sub cmdPDF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPDF.Click
        Dim strpath As String
        Dim conv_ver As Short = mdlDefines.gc_ConvVerNo

        strpath = OnExport(dlgFileSave, ENUM_SAVEMODE.savemodePdf)
        If strpath <> "" Then
            ' A path whose file name part is empty is rejected before the converter runs. The Word
            ' and Excel exports apply the same check.
            If Path.GetFileNameWithoutExtension(strpath) = "" Then Exit Sub
            ConnectConverter(ENUM_RUNMODE.PDFMode, conv_ver, strpath, 0)
        End If

    End Sub

    Private Sub CmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSave.Click
        Dim strpath, ext As String

        ' The save dialog mode depends on the loaded file type. Only a path ending in .prn is then
        ' written.
        If g_nPrnFileType = ENUM_FILETYPE.PRNFILE Then
            strpath = OnExport(dlgFileSave, ENUM_SAVEMODE.savemodeJss)
        Else
            strpath = OnExport(dlgFileSave, ENUM_SAVEMODE.savemodeEdit)
        End If

        If strpath <> "" Then
            ext = Path.GetExtension(strpath).ToLower
            If ext = ".prn" Then
                DocumentSave(strpath)
            End If
        End If


    End Sub

    Private Sub cmdToExcel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdToExcel.Click
        Dim strpath As String
        Dim conv_ver As Short = mdlDefines.gc_ConvVerNo
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder

        strpath = OnExport(dlgFileSave, ENUM_SAVEMODE.Excel_Xlxs)
        If strpath <> "" Then
            If Path.GetFileNameWithoutExtension(strpath) = "" Then Exit Sub
            ConnectXlsConv(conv_ver, strpath, 0)
        End If

    End Sub

    Private Sub CmdToPrinter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdToPrinter.Click
        ShowPrinterDlg()
    End Sub

    Private Sub CmdToWord_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdToWord.Click
        Dim strpath As String
        Dim conv_ver As Short = mdlDefines.gc_ConvVerNo

        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()

        strpath = OnExport(dlgFileSave, ENUM_SAVEMODE.savemodeWord)
        If strpath <> "" Then
            If Path.GetFileNameWithoutExtension(strpath) = "" Then Exit Sub
            ConnectConverter(ENUM_RUNMODE.WORDMODE, conv_ver, strpath, 0)
        End If
    End Sub

    Private Sub cmdVer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdVer.Click
        Dim fn As New frmAbout

        fn.ShowDialog()
        fn.Dispose()
    End Sub

    ''' <summary>
    ''' Export buttons follow the feature flags. In simple mode only the page layout is set and the
    ''' window is shown with buttons disabled, and no document is built.
    ''' </summary>
    Private Sub frmPreview_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Visible = False

        Me.picTemp.SendToBack()

        Me.CmdToWord.Enabled = mdlDefines.g_bWordConv
        Me.cmdPDF.Enabled = mdlDefines.g_bPrtProg
        Me.cmdHTML.Enabled = mdlDefines.g_bPrtProg
        Me.cmdToExcel.Enabled = mdlDefines.g_bExcelConv

        Me.SetTitleText()
        '印刷のプレビュー表示
        If g_SimpleFlag Then
            ButtonEnabledSet(False)
            PrinCntrlPropSet()
            Me.Show()
            Exit Sub
        End If
        ' With no run mode and no export file, the printer dialog is opened directly. With an
        ' export file, the document is built, converted in WORDMODE and the form is closed.
        If g_nRunMode = ENUM_RUNMODE.NONE Then
            If g_strExportFile = "" Then
                Me.ShowPrinterDlg()
            Else
                mtPageStyle.PreView = True
                DoPreview()
                Me.Visible = False
                g_nRunMode = ENUM_RUNMODE.WORDMODE
                ConnectConverter(g_nRunMode, 4, g_strExportFile, 1)
                Me.Close()
            End If
        ElseIf g_nRunMode = ENUM_RUNMODE.FULLMODE Then
            DoPreview()
        Else
            DoPreview()
        End If

    End Sub

    Private Sub frmPreview_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
    End Sub

    ''' <summary>
    ''' When no preview has been shown yet, PreView is set so that DoPreview shows its progress
    ''' window. The document is then built hidden and printed through the preview toolbar's Print
    ''' button.
    ''' </summary>
    Public Sub ShowPrinterDlg()
        If Not mtPageStyle.PreView Then
            ' プレビューを挟んで印刷に飛ぶと，印刷作成中のフォームが表示される．
            ' プレビューを挟まない場合（プレビューウィンドウが表示されていない状態）で
            ' 印刷に飛ぶ場合にのみ，印刷作成中のフォームが表示されるようにする．
            mtPageStyle.PreView = True

            mProg = New Progress()
            With mProg
                .Label1.Text = "印刷処理中..."
                .Command1.Visible = False
                .Show()
            End With

            System.Windows.Forms.Application.DoEvents()

            ' Progress Form を開くと隠蔽状態になるため Close をしてから
            mProg.Close()

            DoPreview()
            Me.Visible = False
        End If

        c1PrintPreviewControl1.ToolBars.File.Print.PerformClick()
        ' If the window was never shown, it is closed right after printing, which triggers
        ' FormClosed and AppExit.
        If Not Me.Visible Then
            Me.Close()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Closing this form always calls AppExit.
    ''' </summary>
    Private Sub frmPreview_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        AppExit()
    End Sub

    Private Sub cmdCover_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCover.Click
        Dim ret As DialogResult
        Dim f As New frmCover()
        With f
            ret = .ShowDialog()
            If ret = System.Windows.Forms.DialogResult.OK Then
            End If
            .Dispose()
        End With

    End Sub


    ''' <summary>
    ''' Builds a cover page from the cover file: four centred paragraphs placed at fixed heights of
    ''' 40, 80, 240 and 260 mm. The page count is measured in a throwaway document before the area
    ''' goes at body index 0. It returns 0 when the cover is off or the file is missing.
    ''' </summary>
    Private Function OutCover() As Integer
        Dim CoverFile As String
        Dim area As RenderArea
        Dim cvr As Cover
        Dim coverPageCount As Integer
        Dim layout As PageLayout
        Dim t1, t2, t3, t4 As RenderParagraph
        Dim str As System.Text.StringBuilder
        Dim strKouji, strSekkeisyo, strHiduke, strKaisya As String

        If Not mtPageStyle.bCover Then
            Return 0
        End If

        CoverFile = mdlMain.GetCoverFilePath()

        ' A missing cover file also clears bCover, so later calls return 0 straight away.
        If Not File.Exists(CoverFile) Then
            mtPageStyle.bCover = False
            Return 0
        End If
        cvr = New Cover
        cvr.Read(CoverFile)

        t1 = New RenderParagraph()
        t2 = New RenderParagraph()
        t3 = New RenderParagraph()
        t4 = New RenderParagraph()
        str = New System.Text.StringBuilder()

        With t1
            With .Style
                .TextAlignHorz = AlignHorzEnum.Center
                .Font = New Font(cvr.FontName, CSng(cvr.Kouji.FontSize))
            End With
            With .Content
                ' A line whose Out flag is not set still gets a paragraph, but with empty text, so
                ' the layout keeps its positions.
                strKouji = IIf(cvr.Kouji.Out = True, cvr.Kouji.ItemValue, "")
                str.Clear()
                str.Append(strKouji)
                .Add(New ParagraphText(str.ToString, TextPositionEnum.Normal))
            End With
            .Y = New Unit("40mm")

        End With
        With t2
            With .Style
                .TextAlignHorz = AlignHorzEnum.Center
                .Font = New Font(cvr.FontName, CSng(cvr.Sekkeisyo.FontSize))
            End With
            With .Content
                strSekkeisyo = IIf(cvr.Sekkeisyo.Out = True, cvr.Sekkeisyo.ItemValue, "")
                str.Clear()
                str.Append(strSekkeisyo)
                .Add(New ParagraphText(str.ToString, TextPositionEnum.Normal))
            End With
            .Y = New Unit("80mm")

        End With
        With t3
            With .Style
                .TextAlignHorz = AlignHorzEnum.Center
                .Font = New Font(cvr.FontName, CSng(cvr.Hiduke.FontSize))
            End With
            With .Content
                strHiduke = IIf(cvr.Hiduke.Out = True, cvr.Hiduke.ItemValue, "")
                str.Clear()
                str.Append(strHiduke)
                .Add(New ParagraphText(str.ToString, TextPositionEnum.Normal))
            End With
            .Y = New Unit("240mm")

        End With
        With t4
            With .Style
                .TextAlignHorz = AlignHorzEnum.Center
                .Font = New Font(cvr.FontName, CSng(cvr.Kaisya.FontSize))
            End With
            With .Content
                strKaisya = IIf(cvr.Kaisya.Out = True, cvr.Kaisya.ItemValue, "")
                str.Clear()
                str.Append(strKaisya)
                .Add(New ParagraphText(str.ToString, TextPositionEnum.Normal))
            End With
            .Y = New Unit("260mm")

        End With
        Dim doc As New C1.C1Preview.C1PrintDocument()
        layout = New C1.C1Preview.PageLayout(frmPreview.c1PrintDocument1.PageLayout.PageSettings)

        ' doc に RenderObject を登録する前に PageLayout が必要

        With doc
            .Clear()
            ' 親から継承させて，フォントは統一しておく
            .Style.Font = frmPreview.c1PrintDocument1.Style.Font
            .Style.LineSpacing = frmPreview.c1PrintDocument1.Style.LineSpacing
            .PageLayout = layout
        End With
        With doc.Body.Children
            .Insert(0, t1)
            .Insert(1, t2)
            .Insert(2, t3)
            .Insert(2, t4)
        End With
        doc.Generate()
        coverPageCount = doc.Pages.Count

        doc.Body.Children.Clear()

        doc.Dispose()

        area = New RenderArea()

        t4.BreakAfter = BreakEnum.Page

        With area.Children
            .Insert(0, t1)
            .Insert(1, t2)
            .Insert(2, t3)
            .Insert(2, t4)
        End With
        With frmPreview.c1PrintDocument1
            .Body.Children.Insert(0, area)
        End With

        ' The cover font, texts and sizes are copied to globals so that other code can reuse what
        ' was placed here.
        g_strFontNmCover = cvr.FontName
        g_strCvrKouji = strKouji
        g_strCvrSekkeisyo = strSekkeisyo
        g_strCvrHiduke = strHiduke
        g_strCvrKaisya = strKaisya
        g_fFontSzKouji = cvr.Kouji.FontSize
        g_fFontSzSekkeisyo = cvr.Sekkeisyo.FontSize
        g_fFontSzHiduke = cvr.Hiduke.FontSize
        g_fFontSzKaisya = cvr.Kaisya.FontSize
        Return coverPageCount

    End Function

    Private Sub cmdDocuWorks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDocuWorks.Click
        Dim chk As Boolean = False
        ' Printing goes ahead only if an installed printer matches the name exactly
        ' (case-sensitive). Otherwise the click does nothing.
        For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters()
            If String.Compare(strPrinter, "DocuWorks Printer") = 0 Then
                chk = True
                Exit For
            End If
        Next
        If Not chk Then Exit Sub
        Dim wdPrinter As System.Drawing.Printing.PrinterSettings

        wdPrinter = New System.Drawing.Printing.PrinterSettings
        With wdPrinter
            .PrinterName = "DocuWorks Printer"
        End With
        With c1PrintDocument1
        End With
        c1PrintDocument1.PrintDialog(wdPrinter, Nothing, True)

    End Sub


    ''' <summary>
    ''' True enables editing, saving and exports, with each converter still gated by its feature
    ''' flag. False disables them all.
    ''' </summary>
    Private Sub ButtonEnabledSet(ByVal SetValue As Boolean)
        CmdSave.Enabled = SetValue
        CmdToWord.Enabled = IIf(SetValue = True, g_bWordConv, False)
        cmdPDF.Enabled = IIf(SetValue = True, g_bPrtProg, False)
        cmdHTML.Enabled = IIf(SetValue = True, g_bPrtProg, False)
        cmdEdit.Enabled = SetValue
        cmdFormat.Enabled = SetValue
        cmdToExcel.Enabled = IIf(SetValue = True, g_bExcelConv, False)
    End Sub

End Class
