' A dialog for print-format settings that are kept in shared globals. On load, SetData copies the
' globals into the controls, and SetState enables or disables controls based on the load mode, the
' converters available and the output that is in effect. GetData writes the controls back to the
' globals and reports whether any value differed. OK checks the left margin, may ask for an export
' file and switch g_nRunMode to a conversion mode, calls the converter, then sets the end state to
' -1 and hides the form. Cancel sets it to 0 and hides it, and callers then read GetEndState and
' Changed from the hidden instance.
Imports PrinterLib.mdlDefinesT

Friend Class Form3
    Inherits System.Windows.Forms.Form
    '''''''''''''''''''''
    '   フォームの定義
    '''''''''''''''''''''
    Private Enum eFrm
        OutStyle = 0         '出力様式
        FontType = 1         '書体
        PageOut = 2          '明細
        RowHeight = 3        '行間
        PageFrame = 4        'ページ罫線
        Opt = 5              'オプション
    End Enum
    ''' <summary>
    ''' Starts at 0, and only CmdOk sets -1, so every other way out of the form reads as CANCEL.
    ''' </summary>
    Private m_nEndState As Short = 0            'フォームの終了状態(-1=OK, 0=CANCEL)
    ''' <summary>
    ''' SetState uses this value: 0 lets the user choose the output target, and any other value
    ''' disables the Print, Word and Excel choices.
    ''' </summary>
    Private m_nLoadMode As Short = 0            'フォームロード(0=通常,その他=メニューから呼ばれた)

    ''' <summary>
    ''' Only ever set to True here, by OK or Save style when GetData reports a difference, and never
    ''' reset inside this form.
    ''' </summary>
    Private m_bChanged As Boolean = False       '書式設定が変更されたか？

    Public ReadOnly Property Changed() As Boolean
        Get
            Changed = m_bChanged
        End Get
    End Property

    Public WriteOnly Property LoadMode() As Short
        Set(ByVal Value As Short)
            m_nLoadMode = Value
            ' SetState runs right away, so the output-target buttons follow the new mode even when
            ' it is set after Load.
            SetState()
        End Set
    End Property

    Public ReadOnly Property GetEndState() As Short
        Get
            GetEndState = m_nEndState
        End Get
    End Property

    ''' <summary>
    ''' Each setting is compared with its global before being overwritten, and the results are ORed
    ''' together, so one difference makes the result True. For example, if the global is Mincho and
    ''' the user picks Gothic, the result is True even if nothing else changed.
    ''' </summary>
    Private Function GetData() As Boolean
        'フォーム上のデータをグローバル領域に書き込む
        '異なるデータを書き込んだときは True を、異なるデータがなかった時は False を返す
        Dim i As Double
        Dim nStyle As ENUM_FONTTYPEFACE
        Dim nSpace As ENUM_LINESPACE
        Dim nNo As Short
        Dim strBuf As String

        GetData = False

        If (OptionStyleM.Checked) Then
            nStyle = ENUM_FONTTYPEFACE.FtfMincho
        Else
            nStyle = ENUM_FONTTYPEFACE.FtfGothic
        End If
        GetData = GetData Or (g_nFontTypeFace <> nStyle)
        g_nFontTypeFace = nStyle

        If (OptionTblRowSpc0.Checked) Then
            nSpace = ENUM_LINESPACE.linespcNarrow
        Else
            nSpace = ENUM_LINESPACE.linespcBload
        End If
        GetData = GetData Or (g_nTableLineSpace <> nSpace)
        g_nTableLineSpace = nSpace

        ' The page number global takes 0 for off and 1 for on.
        If (OptionPageOff.Checked) Then
            nNo = 0
        Else
            nNo = 1
        End If
        GetData = GetData Or (g_nPageNum <> nNo)
        g_nPageNum = nNo

        ' The combo index is stored as the value itself, so the item order must match the
        ' page-number-position values that SetState also uses as indexes.
        nNo = cmbPageNoPos.SelectedIndex
        GetData = GetData Or (g_nPageNumPos <> nNo)
        g_nPageNumPos = nNo

        If (_OptionPageLine_0.Checked) Then
            nNo = 0
        Else
            nNo = 1
        End If
        GetData = GetData Or (g_nPageBorder <> nNo)
        g_nPageBorder = nNo

        ' Val reads the leading digits and gives 0 for empty text. OK and Save style run
        ' ChkLeftMargin before this to reject such values, except when the run mode is already
        ' Word conversion.
        nNo = Val(TextMargin.Text)
        GetData = GetData Or (g_nLeftMargin <> nNo)
        g_nLeftMargin = nNo

        ' The CheckState is stored as its integer value: 0 unchecked, 1 checked, 2 indeterminate.
        nNo = chkTOC.CheckState
        GetData = GetData Or (g_nToc <> nNo)
        g_nToc = nNo

        ' The cover is always forced off without a comparison, so it never affects the returned
        ' change flag.
        g_nCover = 0

        nNo = chkSection.CheckState
        GetData = GetData Or (g_nSection <> nNo)
        g_nSection = nNo

        strBuf = _txtSection_0.Text
        GetData = GetData Or (g_strSecForm(0) <> strBuf)
        g_strSecForm(0) = strBuf
        nNo = Val(txtSectionNo.Text)
        GetData = GetData Or (g_nSecNumFirst <> nNo)
        g_nSecNumFirst = nNo
        strBuf = _txtSection_1.Text
        GetData = GetData Or (g_strSecForm(1) <> strBuf)
        g_strSecForm(1) = strBuf

        ' The text is trimmed and cut at "pt" if present, so "10.5pt" becomes "10.5" and then
        ' 10.5. Non-numeric text leaves BaseFontSize and the change flag as they were. i is a
        ' Double, so half-point sizes are kept.
        If cmbFontSize.Text <> "" Then
            strBuf = cmbFontSize.Text.Trim
            ' IndexOf returns -1 when "pt" is missing, so adding 1 gives a value above 0 only when
            ' the text contains it.
            If (strBuf.IndexOf("pt", 0) + 1) > 0 Then
                strBuf = strBuf.Substring(0, strBuf.IndexOf("pt") + 1 - 1)
            End If
            If IsNumeric(strBuf) Then
                i = Val(strBuf)
                GetData = GetData Or (BaseFontSize <> i)
                BaseFontSize = i
            End If
        End If

        Return GetData
    End Function

    ''' <summary>
    ''' Blanks all cover texts and zeroes all cover font sizes, then always returns False.
    ''' </summary>
    Private Function GetCoverData() As Boolean
        '表紙不要にしたので情報をクリア
        g_strFontNmCover = "" '表紙 フォント名（明朝・ゴシック）
        g_strCvrKouji = "" '表紙 工事名称
        g_strCvrSekkeisyo = "" '表紙 設計書名
        g_strCvrHiduke = "" '表紙 日付
        g_strCvrKaisya = "" '表紙 会社名
        g_fFontSzKouji = 0    '表紙 フォントサイズ（工事名称）
        g_fFontSzSekkeisyo = 0   '表紙 フォントサイズ（設計書名）
        g_fFontSzHiduke = 0   '表紙 フォントサイズ（日付）
        g_fFontSzKaisya = 0   '表紙 フォントサイズ（会社名）
        Dim bRet As Boolean = False

        Return bRet

    End Function

    Private Sub SetData()
        'グローバルデータをフォームにセットする
        OptionPrt.Checked = True

        If g_nFontTypeFace = ENUM_FONTTYPEFACE.FtfMincho Then
            OptionStyleM.Checked = True
        Else
            OptionStyleG.Checked = True
        End If

        If g_nTableLineSpace = ENUM_LINESPACE.linespcNarrow Then
            OptionTblRowSpc0.Checked = True
        Else
            OptionTblRowSpc1.Checked = True
        End If

        If g_nPageNum = 0 Then
            OptionPageOff.Checked = True
        Else
            OptionPageOn.Checked = True
        End If

        ' Setting SelectedIndex outside the item range throws ArgumentOutOfRangeException, so
        ' g_nPageNumPos must be -1 or a valid index.
        cmbPageNoPos.SelectedIndex = g_nPageNumPos

        If g_nPageBorder = 0 Then
            _OptionPageLine_0.Checked = True
        Else
            _OptionPageLine_1.Checked = True
        End If

        TextMargin.Text = g_nLeftMargin.ToString.Trim
        chkTOC.CheckState = g_nToc
        ' The cover box always starts unchecked, to match GetData forcing g_nCover to 0.
        ChkCover.CheckState = CheckState.Unchecked
        chkSection.CheckState = g_nSection
        _txtSection_0.Text = g_strSecForm(0)
        txtSectionNo.Text = g_nSecNumFirst.ToString.Trim
        _txtSection_1.Text = g_strSecForm(1)

        ' The list is cleared and refilled, so loading again does not duplicate entries.
        cmbFontSize.Items.Clear()
        cmbFontSize.Items.Add("8pt")
        cmbFontSize.Items.Add("9pt")
        cmbFontSize.Items.Add("10pt")
        cmbFontSize.Items.Add("10.5pt")
        cmbFontSize.Items.Add("11pt")
        cmbFontSize.Items.Add("12pt")
        cmbFontSize.Items.Add("14pt")
        cmbFontSize.Items.Add("16pt")
        cmbFontSize.Items.Add("18pt")
        cmbFontSize.Items.Add("20pt")
        cmbFontSize.Items.Add("22pt")
        cmbFontSize.Items.Add("24pt")

        Dim i As Short
        Dim n2 As Short
        Dim strBuf As String

        ' The sizes are compared after doubling into a Short. "10.5pt" gives 10.5 × 2 = 21, which
        ' matches a BaseFontSize of 10.5, so half points compare as whole numbers. A size not in
        ' the list, such as 13, selects nothing.
        For i = 0 To cmbFontSize.Items.Count - 1
            strBuf = cmbFontSize.Items(i)
            ' The -1 and +1 cancel out, so this keeps the text before "pt".
            strBuf = strBuf.Substring(0, strBuf.IndexOf("pt") - 1 + 1)
            n2 = Val(strBuf) * 2
            If n2 = BaseFontSize * 2 Then
                cmbFontSize.SelectedIndex = i
                Exit For
            End If
        Next

        ' This label shows the constant base size, not the current BaseFontSize.
        _lblBaseFont_1.Text = BaseFontSizeConst & "pt"
    End Sub

    ''' <summary>
    ''' Works out the output in effect: Word or Excel if its radio button is checked, otherwise
    ''' g_nRunMode. That value then decides which setting groups are enabled, and it is re-run from
    ''' the check handlers whenever a choice changes.
    ''' </summary>
    Private Sub SetState()
        Dim bEnable As Boolean
        Dim nPrtState As ENUM_RUNMODE

        bEnable = (m_nLoadMode = 0)
        OptionWord.Enabled = bEnable
        OptionPrt.Enabled = bEnable
        OptionExcel.Enabled = bEnable

        ' Print depends only on a normal load. Word and Excel also need g_bWordConv or
        ' g_bExcelConv, and these lines replace the values set just above.
        bEnable = (m_nLoadMode = 0) And g_bWordConv
        OptionWord.Enabled = bEnable
        bEnable = (m_nLoadMode = 0) And g_bExcelConv
        OptionExcel.Enabled = bEnable

        ' Only the print and preview modes relabel the button. Any other run mode leaves its text
        ' as it was.
        If g_nRunMode = ENUM_RUNMODE.RUNMODE_PRINT Then
            OptionPrt.Text = "印刷"
        ElseIf g_nRunMode = ENUM_RUNMODE.RUNMODE_PRTPVIEW Then
            OptionPrt.Text = "印刷プレビュー"
        End If

        If OptionWord.Checked Then
            nPrtState = ENUM_RUNMODE.RUNMODE_WORDCONV
        ElseIf OptionExcel.Checked Then
            nPrtState = ENUM_RUNMODE.RUNMODE_EXCELCONV
        Else
            nPrtState = g_nRunMode
        End If

        ' Font face, page numbering, page border and margin apply only to print or preview output.
        ' Row spacing and font size further down stay enabled for Word and are disabled only for
        ' Excel.
        bEnable = (nPrtState <> ENUM_RUNMODE.RUNMODE_WORDCONV) And (nPrtState <> ENUM_RUNMODE.RUNMODE_EXCELCONV)
        _FrameA_1.Enabled = bEnable
        OptionStyleM.Enabled = bEnable
        OptionStyleG.Enabled = bEnable

        bEnable = (nPrtState <> ENUM_RUNMODE.RUNMODE_WORDCONV) And (nPrtState <> ENUM_RUNMODE.RUNMODE_EXCELCONV)
        _FrameA_2.Enabled = bEnable
        OptionPageOff.Enabled = bEnable
        OptionPageOn.Enabled = bEnable

        ' The position combo also needs page numbers turned on. If nothing is selected it falls
        ' back to bottom-centre, even while the combo is disabled.
        bEnable = (nPrtState <> ENUM_RUNMODE.RUNMODE_WORDCONV) And (nPrtState <> ENUM_RUNMODE.RUNMODE_EXCELCONV) And OptionPageOn.Checked
        cmbPageNoPos.Enabled = bEnable
        If cmbPageNoPos.SelectedIndex = -1 Then
            cmbPageNoPos.SelectedIndex = ENUM_PAGENUMPOS.pagenumBtmCenter 'Defaultは下-中央
        End If

        bEnable = (nPrtState <> ENUM_RUNMODE.RUNMODE_EXCELCONV)
        _FrameA_3.Enabled = bEnable
        OptionTblRowSpc0.Enabled = bEnable
        OptionTblRowSpc1.Enabled = bEnable

        bEnable = (nPrtState <> ENUM_RUNMODE.RUNMODE_WORDCONV) And (nPrtState <> ENUM_RUNMODE.RUNMODE_EXCELCONV)
        _FrameA_4.Enabled = bEnable
        _OptionPageLine_0.Enabled = bEnable
        _OptionPageLine_1.Enabled = bEnable

        bEnable = (nPrtState <> ENUM_RUNMODE.RUNMODE_WORDCONV) And (nPrtState <> ENUM_RUNMODE.RUNMODE_EXCELCONV)
        LabelMargin.Enabled = bEnable
        TextMargin.Enabled = bEnable
        If bEnable Then
            TextMargin.BackColor = System.Drawing.SystemColors.Window
        Else
            TextMargin.BackColor = System.Drawing.SystemColors.Control
        End If

        bEnable = (nPrtState <> ENUM_RUNMODE.RUNMODE_EXCELCONV)
        lblFontSize.Enabled = bEnable
        cmbFontSize.Enabled = bEnable

        _lblBaseFont_0.Enabled = bEnable
        _lblBaseFont_1.Enabled = bEnable

        ' The section format and start-number boxes follow the section check box, and the back
        ' colour is changed so they also look disabled.
        bEnable = (chkSection.CheckState <> 0)
        _txtSection_0.Enabled = bEnable
        txtSectionNo.Enabled = bEnable
        _txtSection_1.Enabled = bEnable

        If bEnable Then
            _txtSection_0.BackColor = System.Drawing.SystemColors.Window
            txtSectionNo.BackColor = System.Drawing.SystemColors.Window
            _txtSection_1.BackColor = System.Drawing.SystemColors.Window
        Else
            _txtSection_0.BackColor = System.Drawing.SystemColors.Control
            txtSectionNo.BackColor = System.Drawing.SystemColors.Control
            _txtSection_1.BackColor = System.Drawing.SystemColors.Control
        End If

    End Sub

    Private Sub chkSection_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSection.CheckStateChanged

        Call SetState()

    End Sub

    Private Sub chkTOC_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkTOC.CheckStateChanged

        '目次の作成
        mtPageStyle.bToc = Not (chkTOC.CheckState = 0)

    End Sub

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click

        ' The form is hidden, not closed, so the caller can still read GetEndState from the
        ' instance.
        m_nEndState = 0
        Me.Hide()

    End Sub

    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        Dim nRunMode As ENUM_RUNMODE
        Dim nVer As Short
        Dim strBuf1 As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim strWordFile As String
        Dim strXlsFile As String

        ' The margin is checked first, and a failure returns with the form still open and nothing
        ' written.
        nVer = gc_ConvVerNo
        '左余白チェック
        If ChkLeftMargin() = False Then Exit Sub

        strWordFile = ""
        strXlsFile = ""

        If OptionWord.Checked Then
            '変換出力指定がWord文書のとき
            nRunMode = g_nRunMode
            'Word出力する文書名を設定する
            strWordFile = OnExport(dlgFile, ENUM_SAVEMODE.savemodeWord)
            ' A name with no base part, such as ".docx", counts as blank: the run mode is restored
            ' and the form stays open.
            If strWordFile = "" OrElse System.IO.Path.GetFileNameWithoutExtension(strWordFile) = "" Then 'ファイル名ブランクのとき出力しない
                g_nRunMode = nRunMode
                Exit Sub
            End If

            g_nRunMode = ENUM_RUNMODE.RUNMODE_WORDCONV
        ElseIf OptionExcel.Checked Then
            '変換出力指定がExcel文書のとき
            nRunMode = g_nRunMode
            strXlsFile = OnExport(dlgFile, ENUM_SAVEMODE.Excel_Xlxs)
            If strXlsFile = "" OrElse System.IO.Path.GetFileNameWithoutExtension(strXlsFile) = "" Then 'ファイル名ブランクのとき出力しない
                g_nRunMode = nRunMode
                Exit Sub
            End If
            g_nRunMode = ENUM_RUNMODE.RUNMODE_EXCELCONV
        End If

        ' GetData runs only after the export file choice has succeeded, so an abandoned file
        ' choice leaves the globals untouched.
        If GetData() = True Then m_bChanged = True

        If OptionWord.Checked Then
            ' The converter is called only when the mode really switched to Word conversion and a
            ' file name exists. The file goes to ConnectConverter along with the current run mode.
            If (g_nRunMode = ENUM_RUNMODE.RUNMODE_WORDCONV) And strWordFile <> "" Then
                If nVer = gc_ConvVerNo Then
                    Call ConnectConverter(g_nRunMode, nVer, strWordFile, 1)
                Else
                    g_strExportFile = strWordFile
                    g_nRunMode = ENUM_RUNMODE.RUNMODE_PRINT
                End If
            End If
        ElseIf OptionExcel.Checked Then
            ' Excel output goes to ConnectXlsConv with the chosen .xlsx name.
            If (g_nRunMode = ENUM_RUNMODE.RUNMODE_EXCELCONV) And strXlsFile <> "" Then
                Call ConnectXlsConv(nVer, strXlsFile, 0)
            End If
        End If

        m_nEndState = -1
        Me.DialogResult = System.Windows.Forms.DialogResult.OK    'Mono は Hide だけでは呼び出し元を使用可に戻さない
        Me.Hide()

    End Sub

    Private Sub CmdSaveStyle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSaveStyle.Click

        '左余白チェック
        If ChkLeftMargin() = False Then Exit Sub

        ' Validates the margin and pushes the controls into the globals before WriteRegFormat is
        ' called. The form stays open afterwards.
        If GetData() = True Then m_bChanged = True
        Call WriteRegFormat()

    End Sub

    Private Sub cmdVer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdVer.Click

        ' The about box is modal and is disposed as soon as it closes.
        With New frmAbout
            .ShowDialog()
            .Dispose()
        End With

    End Sub

    Private Sub Form3_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' フォーム上にデータをロード
        Call SetData()

        ' ボタンなど状態設定
        Call SetState()

    End Sub

    Private Sub OptionExcel_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptionExcel.CheckedChanged
        ' CheckedChanged fires both for the button losing the check and for the one gaining it.
        ' Returning on the unchecked one keeps SetState to one run per switch.
        If Not eventSender.Checked Then Exit Sub
        Call SetState()
    End Sub

    Private Sub OptionPageLine_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _OptionPageLine_0.CheckedChanged
        If Not eventSender.Checked Then Exit Sub
        Dim Index As Short = CShort(IIf(_OptionPageLine_0.Checked, 0, 1))
        Call SetState()
    End Sub

    Private Sub OptionPageOff_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If Not eventSender.Checked Then Exit Sub
        Call SetState()
    End Sub

    Private Sub OptionPageOn_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If Not eventSender.Checked Then Exit Sub
        Call SetState()
    End Sub

    Private Sub OptionPrt_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptionPrt.CheckedChanged
        If Not eventSender.Checked Then Exit Sub
        Call SetState()
    End Sub

    Private Sub OptionStyleG_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If Not eventSender.Checked Then Exit Sub
        Call SetState()
    End Sub

    Private Sub OptionStyleM_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If Not eventSender.Checked Then Exit Sub
        Call SetState()
    End Sub

    Private Sub OptionTblRowSpc0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If Not eventSender.Checked Then Exit Sub
        Call SetState()
    End Sub

    Private Sub OptionTblRowSpc1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If Not eventSender.Checked Then Exit Sub
        Call SetState()
    End Sub

    Private Sub OptionWord_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptionWord.CheckedChanged
        If Not eventSender.Checked Then Exit Sub
        Call SetState()
    End Sub

    'mm単位の値のみを入力できる
    Private Sub TextMargin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextMargin.KeyPress

        ' Only digits and backspace (8) get through. Any other key becomes Chr(0) and is marked
        ' Handled so it is not inserted, which leaves no way to type a minus sign or decimal
        ' point.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If ((KeyAscii < Asc("0") Or KeyAscii > Asc("9")) And KeyAscii <> 8) Then
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub txtSectionNo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtSectionNo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Only 0 to 9 and backspace (8) pass. Every other character is discarded.
        If Not (Asc("0") <= KeyAscii And KeyAscii <= Asc("9")) And KeyAscii <> 8 Then
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub txtSectionNo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSectionNo.Leave

        ' The section start number is sent to mtPageStyle when focus leaves the box, before OK or
        ' Cancel. Empty text gives 0.
        mtPageStyle.nSecStNo = Val(txtSectionNo.Text)

    End Sub

    '左余白チェック処理
    Private Function ChkLeftMargin() As Boolean
        ' Returns True unless the margin is 0 or outside 0–30 mm. For example, "35" shows the
        ' range message and returns False. The check uses g_nRunMode as it is when called, and it
        ' is skipped when that mode is Word conversion.
        ChkLeftMargin = True
        '余白が0でBookT.Maxまで行ってしまい、明細が印刷されなくなるため
        If g_nRunMode <> ENUM_RUNMODE.RUNMODE_WORDCONV Then
            Dim m As Short
            m = Val(TextMargin.Text)
            If m = 0 Then
                System.Windows.Forms.MessageBox.Show("左余白を設定してください", "出力ツール", System.Windows.Forms.MessageBoxButtons.OK)
                ChkLeftMargin = False
            ElseIf m < 0 Or m > 30 Then
                System.Windows.Forms.MessageBox.Show("左余白は0mm～30mmの間で設定してください", "出力ツール", System.Windows.Forms.MessageBoxButtons.OK)
                ChkLeftMargin = False
            End If
        End If
    End Function

    Private Sub ChkCover_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkCover.CheckedChanged
        ' Written straight to mtPageStyle when the box changes, the same way as the table of
        ' contents.
        mtPageStyle.bCover = Not (ChkCover.CheckState = 0)
    End Sub

    Private Sub btnCover_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCover.Click
        Dim dl As DialogResult

        ' The cover dialog is shown modally and disposed afterwards.
        With New frmCover
            dl = .ShowDialog()
            .Dispose()
        End With

    End Sub

    Private Sub OptionPageOn_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionPageOn.CheckedChanged
        ' Unlike the other option handlers, this one runs SetState on both check and uncheck, so
        ' the position combo follows the page-number choice.
        SetState()
    End Sub
End Class
