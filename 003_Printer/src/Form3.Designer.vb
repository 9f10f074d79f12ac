<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3
#Region "Windows フォーム デザイナは、Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップするために必要です。"
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents _FrameA_0 As System.Windows.Forms.GroupBox
    Public WithEvents cmdVer As System.Windows.Forms.Button
    Public WithEvents cmbFontSize As System.Windows.Forms.ComboBox
    Public WithEvents _txtSection_1 As System.Windows.Forms.TextBox
    Public WithEvents txtSectionNo As System.Windows.Forms.TextBox
    Public WithEvents _txtSection_0 As System.Windows.Forms.TextBox
    Public WithEvents chkSection As System.Windows.Forms.CheckBox
    Public WithEvents chkTOC As System.Windows.Forms.CheckBox
    Public WithEvents _lblAtt_1 As System.Windows.Forms.Label
    Public WithEvents _lblAtt_0 As System.Windows.Forms.Label
    Public WithEvents _lblBaseFont_1 As System.Windows.Forms.Label
    Public WithEvents lblFontSize As System.Windows.Forms.Label
    Public WithEvents _lblBaseFont_0 As System.Windows.Forms.Label
    Public WithEvents _FrameA_5 As System.Windows.Forms.GroupBox
    Public WithEvents _FrameA_4 As System.Windows.Forms.GroupBox
    Public WithEvents CmdSaveStyle As System.Windows.Forms.Button
    Public WithEvents TextMargin As System.Windows.Forms.TextBox
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents _FrameA_3 As System.Windows.Forms.GroupBox
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Public WithEvents _FrameA_2 As System.Windows.Forms.GroupBox
    Public WithEvents _FrameA_1 As System.Windows.Forms.GroupBox
    Public dlgFile As System.Windows.Forms.SaveFileDialog
    Public WithEvents LabelMargin2 As System.Windows.Forms.Label
    Public WithEvents LabelMargin As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form3))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._FrameA_0 = New System.Windows.Forms.GroupBox
        Me.OptionExcel = New System.Windows.Forms.RadioButton
        Me.OptionWord = New System.Windows.Forms.RadioButton
        Me.OptionPrt = New System.Windows.Forms.RadioButton
        Me.cmdVer = New System.Windows.Forms.Button
        Me._FrameA_5 = New System.Windows.Forms.GroupBox
        Me.ChkCover = New System.Windows.Forms.CheckBox
        Me.cmbFontSize = New System.Windows.Forms.ComboBox
        Me._txtSection_1 = New System.Windows.Forms.TextBox
        Me.txtSectionNo = New System.Windows.Forms.TextBox
        Me._txtSection_0 = New System.Windows.Forms.TextBox
        Me.chkSection = New System.Windows.Forms.CheckBox
        Me.chkTOC = New System.Windows.Forms.CheckBox
        Me._lblAtt_1 = New System.Windows.Forms.Label
        Me._lblAtt_0 = New System.Windows.Forms.Label
        Me._lblBaseFont_1 = New System.Windows.Forms.Label
        Me.lblFontSize = New System.Windows.Forms.Label
        Me._lblBaseFont_0 = New System.Windows.Forms.Label
        Me._FrameA_4 = New System.Windows.Forms.GroupBox
        Me._OptionPageLine_0 = New System.Windows.Forms.RadioButton
        Me._OptionPageLine_1 = New System.Windows.Forms.RadioButton
        Me.CmdSaveStyle = New System.Windows.Forms.Button
        Me.TextMargin = New System.Windows.Forms.TextBox
        Me.CmdCancel = New System.Windows.Forms.Button
        Me._FrameA_3 = New System.Windows.Forms.GroupBox
        Me.OptionTblRowSpc1 = New System.Windows.Forms.RadioButton
        Me.OptionTblRowSpc0 = New System.Windows.Forms.RadioButton
        Me.CmdOk = New System.Windows.Forms.Button
        Me._FrameA_2 = New System.Windows.Forms.GroupBox
        Me.OptionPageOn = New System.Windows.Forms.RadioButton
        Me.OptionPageOff = New System.Windows.Forms.RadioButton
        Me.cmbPageNoPos = New System.Windows.Forms.ComboBox
        Me._FrameA_1 = New System.Windows.Forms.GroupBox
        Me.OptionStyleG = New System.Windows.Forms.RadioButton
        Me.OptionStyleM = New System.Windows.Forms.RadioButton
        Me.dlgFile = New System.Windows.Forms.SaveFileDialog
        Me.LabelMargin2 = New System.Windows.Forms.Label
        Me.LabelMargin = New System.Windows.Forms.Label
        Me.btnCover = New System.Windows.Forms.Button
        Me._FrameA_0.SuspendLayout()
        Me._FrameA_5.SuspendLayout()
        Me._FrameA_4.SuspendLayout()
        Me._FrameA_3.SuspendLayout()
        Me._FrameA_2.SuspendLayout()
        Me._FrameA_1.SuspendLayout()
        Me.SuspendLayout()
        '
        '_FrameA_0
        '
        Me._FrameA_0.BackColor = System.Drawing.SystemColors.Control
        Me._FrameA_0.Controls.Add(Me.OptionExcel)
        Me._FrameA_0.Controls.Add(Me.OptionWord)
        Me._FrameA_0.Controls.Add(Me.OptionPrt)
        Me._FrameA_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._FrameA_0.Location = New System.Drawing.Point(16, 9)
        Me._FrameA_0.Name = "_FrameA_0"
        Me._FrameA_0.Padding = New System.Windows.Forms.Padding(0)
        Me._FrameA_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._FrameA_0.Size = New System.Drawing.Size(401, 73)
        Me._FrameA_0.TabIndex = 23
        Me._FrameA_0.TabStop = False
        Me._FrameA_0.Text = "様式"
        '
        'OptionExcel
        '
        Me.OptionExcel.BackColor = System.Drawing.SystemColors.Control
        Me.OptionExcel.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptionExcel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.OptionExcel.Location = New System.Drawing.Point(30, 40)
        Me.OptionExcel.Name = "OptionExcel"
        Me.OptionExcel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptionExcel.Size = New System.Drawing.Size(145, 17)
        Me.OptionExcel.TabIndex = 43
        Me.OptionExcel.TabStop = True
        Me.OptionExcel.Text = "Microsoft Excel 出力"
        Me.OptionExcel.UseVisualStyleBackColor = False
        '
        'OptionWord
        '
        Me.OptionWord.BackColor = System.Drawing.SystemColors.Control
        Me.OptionWord.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptionWord.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.OptionWord.Location = New System.Drawing.Point(30, 16)
        Me.OptionWord.Name = "OptionWord"
        Me.OptionWord.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptionWord.Size = New System.Drawing.Size(145, 17)
        Me.OptionWord.TabIndex = 42
        Me.OptionWord.TabStop = True
        Me.OptionWord.Text = "Microsoft Word 出力"
        Me.OptionWord.UseVisualStyleBackColor = False
        '
        'OptionPrt
        '
        Me.OptionPrt.BackColor = System.Drawing.SystemColors.Control
        Me.OptionPrt.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptionPrt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptionPrt.Location = New System.Drawing.Point(206, 24)
        Me.OptionPrt.Name = "OptionPrt"
        Me.OptionPrt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptionPrt.Size = New System.Drawing.Size(145, 17)
        Me.OptionPrt.TabIndex = 41
        Me.OptionPrt.TabStop = True
        Me.OptionPrt.UseVisualStyleBackColor = False
        '
        'cmdVer
        '
        Me.cmdVer.BackColor = System.Drawing.SystemColors.Control
        Me.cmdVer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdVer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdVer.Location = New System.Drawing.Point(179, 398)
        Me.cmdVer.Name = "cmdVer"
        Me.cmdVer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdVer.Size = New System.Drawing.Size(80, 25)
        Me.cmdVer.TabIndex = 22
        Me.cmdVer.Text = "ﾊﾞｰｼﾞｮﾝ情報"
        Me.cmdVer.UseVisualStyleBackColor = False
        '
        '_FrameA_5
        '
        Me._FrameA_5.BackColor = System.Drawing.SystemColors.Control
        Me._FrameA_5.Controls.Add(Me.ChkCover)
        Me._FrameA_5.Controls.Add(Me.cmbFontSize)
        Me._FrameA_5.Controls.Add(Me._txtSection_1)
        Me._FrameA_5.Controls.Add(Me.txtSectionNo)
        Me._FrameA_5.Controls.Add(Me._txtSection_0)
        Me._FrameA_5.Controls.Add(Me.chkSection)
        Me._FrameA_5.Controls.Add(Me.chkTOC)
        Me._FrameA_5.Controls.Add(Me._lblAtt_1)
        Me._FrameA_5.Controls.Add(Me._lblAtt_0)
        Me._FrameA_5.Controls.Add(Me._lblBaseFont_1)
        Me._FrameA_5.Controls.Add(Me.lblFontSize)
        Me._FrameA_5.Controls.Add(Me._lblBaseFont_0)
        Me._FrameA_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._FrameA_5.Location = New System.Drawing.Point(12, 244)
        Me._FrameA_5.Name = "_FrameA_5"
        Me._FrameA_5.Padding = New System.Windows.Forms.Padding(0)
        Me._FrameA_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._FrameA_5.Size = New System.Drawing.Size(400, 145)
        Me._FrameA_5.TabIndex = 10
        Me._FrameA_5.TabStop = False
        Me._FrameA_5.Text = "オプション"
        '
        'ChkCover
        '
        Me.ChkCover.BackColor = System.Drawing.SystemColors.Control
        Me.ChkCover.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkCover.Enabled = False
        Me.ChkCover.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCover.Location = New System.Drawing.Point(222, 117)
        Me.ChkCover.Name = "ChkCover"
        Me.ChkCover.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkCover.Size = New System.Drawing.Size(132, 18)
        Me.ChkCover.TabIndex = 22
        Me.ChkCover.Text = "表紙を付ける"
        Me.ChkCover.UseVisualStyleBackColor = False
        Me.ChkCover.Visible = False
        '
        'cmbFontSize
        '
        Me.cmbFontSize.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFontSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFontSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFontSize.Location = New System.Drawing.Point(138, 25)
        Me.cmbFontSize.Name = "cmbFontSize"
        Me.cmbFontSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFontSize.Size = New System.Drawing.Size(57, 20)
        Me.cmbFontSize.TabIndex = 18
        Me.cmbFontSize.Text = "Combo1"
        '
        '_txtSection_1
        '
        Me._txtSection_1.AcceptsReturn = True
        Me._txtSection_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtSection_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSection_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSection_1.Location = New System.Drawing.Point(312, 84)
        Me._txtSection_1.MaxLength = 3
        Me._txtSection_1.Name = "_txtSection_1"
        Me._txtSection_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSection_1.Size = New System.Drawing.Size(37, 19)
        Me._txtSection_1.TabIndex = 15
        Me._txtSection_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtSectionNo
        '
        Me.txtSectionNo.AcceptsReturn = True
        Me.txtSectionNo.BackColor = System.Drawing.SystemColors.Window
        Me.txtSectionNo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSectionNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSectionNo.Location = New System.Drawing.Point(274, 84)
        Me.txtSectionNo.MaxLength = 3
        Me.txtSectionNo.Name = "txtSectionNo"
        Me.txtSectionNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSectionNo.Size = New System.Drawing.Size(37, 19)
        Me.txtSectionNo.TabIndex = 14
        Me.txtSectionNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '_txtSection_0
        '
        Me._txtSection_0.AcceptsReturn = True
        Me._txtSection_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtSection_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSection_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSection_0.Location = New System.Drawing.Point(236, 84)
        Me._txtSection_0.MaxLength = 3
        Me._txtSection_0.Name = "_txtSection_0"
        Me._txtSection_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSection_0.Size = New System.Drawing.Size(37, 19)
        Me._txtSection_0.TabIndex = 13
        Me._txtSection_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkSection
        '
        Me.chkSection.BackColor = System.Drawing.SystemColors.Control
        Me.chkSection.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSection.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSection.Location = New System.Drawing.Point(222, 60)
        Me.chkSection.Name = "chkSection"
        Me.chkSection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSection.Size = New System.Drawing.Size(132, 18)
        Me.chkSection.TabIndex = 12
        Me.chkSection.Text = "セクション番号をつける"
        Me.chkSection.UseVisualStyleBackColor = False
        '
        'chkTOC
        '
        Me.chkTOC.BackColor = System.Drawing.SystemColors.Control
        Me.chkTOC.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTOC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTOC.Location = New System.Drawing.Point(222, 28)
        Me.chkTOC.Name = "chkTOC"
        Me.chkTOC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTOC.Size = New System.Drawing.Size(89, 17)
        Me.chkTOC.TabIndex = 11
        Me.chkTOC.Text = "目次の作成"
        Me.chkTOC.UseVisualStyleBackColor = False
        '
        '_lblAtt_1
        '
        Me._lblAtt_1.BackColor = System.Drawing.Color.Transparent
        Me._lblAtt_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAtt_1.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lblAtt_1.ForeColor = System.Drawing.SystemColors.Highlight
        Me._lblAtt_1.Location = New System.Drawing.Point(14, 88)
        Me._lblAtt_1.Name = "_lblAtt_1"
        Me._lblAtt_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAtt_1.Size = New System.Drawing.Size(13, 11)
        Me._lblAtt_1.TabIndex = 21
        Me._lblAtt_1.Text = "※"
        '
        '_lblAtt_0
        '
        Me._lblAtt_0.BackColor = System.Drawing.Color.Transparent
        Me._lblAtt_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAtt_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lblAtt_0.ForeColor = System.Drawing.SystemColors.Highlight
        Me._lblAtt_0.Location = New System.Drawing.Point(24, 88)
        Me._lblAtt_0.Name = "_lblAtt_0"
        Me._lblAtt_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAtt_0.Size = New System.Drawing.Size(169, 47)
        Me._lblAtt_0.TabIndex = 20
        Me._lblAtt_0.Text = "フォントサイズを既定のフォントサイズより大きくするとレイアウトが崩れる可能性がありますの" & _
            "でご注意下さい。"
        '
        '_lblBaseFont_1
        '
        Me._lblBaseFont_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblBaseFont_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBaseFont_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBaseFont_1.Location = New System.Drawing.Point(138, 61)
        Me._lblBaseFont_1.Name = "_lblBaseFont_1"
        Me._lblBaseFont_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBaseFont_1.Size = New System.Drawing.Size(43, 12)
        Me._lblBaseFont_1.TabIndex = 19
        Me._lblBaseFont_1.Text = "9pt"
        '
        'lblFontSize
        '
        Me.lblFontSize.AutoSize = True
        Me.lblFontSize.BackColor = System.Drawing.SystemColors.Control
        Me.lblFontSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFontSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFontSize.Location = New System.Drawing.Point(14, 29)
        Me.lblFontSize.Name = "lblFontSize"
        Me.lblFontSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFontSize.Size = New System.Drawing.Size(110, 12)
        Me.lblFontSize.TabIndex = 17
        Me.lblFontSize.Text = "使用するフォントサイズ"
        '
        '_lblBaseFont_0
        '
        Me._lblBaseFont_0.AutoSize = True
        Me._lblBaseFont_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblBaseFont_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBaseFont_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBaseFont_0.Location = New System.Drawing.Point(14, 61)
        Me._lblBaseFont_0.Name = "_lblBaseFont_0"
        Me._lblBaseFont_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBaseFont_0.Size = New System.Drawing.Size(101, 12)
        Me._lblBaseFont_0.TabIndex = 16
        Me._lblBaseFont_0.Text = "既定のフォントサイズ"
        '
        '_FrameA_4
        '
        Me._FrameA_4.BackColor = System.Drawing.SystemColors.Control
        Me._FrameA_4.Controls.Add(Me._OptionPageLine_0)
        Me._FrameA_4.Controls.Add(Me._OptionPageLine_1)
        Me._FrameA_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._FrameA_4.Location = New System.Drawing.Point(222, 160)
        Me._FrameA_4.Name = "_FrameA_4"
        Me._FrameA_4.Padding = New System.Windows.Forms.Padding(0)
        Me._FrameA_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._FrameA_4.Size = New System.Drawing.Size(190, 57)
        Me._FrameA_4.TabIndex = 9
        Me._FrameA_4.TabStop = False
        Me._FrameA_4.Text = "ページ罫線"
        '
        '_OptionPageLine_0
        '
        Me._OptionPageLine_0.BackColor = System.Drawing.SystemColors.Control
        Me._OptionPageLine_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptionPageLine_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptionPageLine_0.Location = New System.Drawing.Point(28, 20)
        Me._OptionPageLine_0.Name = "_OptionPageLine_0"
        Me._OptionPageLine_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptionPageLine_0.Size = New System.Drawing.Size(65, 17)
        Me._OptionPageLine_0.TabIndex = 38
        Me._OptionPageLine_0.TabStop = True
        Me._OptionPageLine_0.Text = "無し"
        Me._OptionPageLine_0.UseVisualStyleBackColor = False
        '
        '_OptionPageLine_1
        '
        Me._OptionPageLine_1.BackColor = System.Drawing.SystemColors.Control
        Me._OptionPageLine_1.Checked = True
        Me._OptionPageLine_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptionPageLine_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptionPageLine_1.Location = New System.Drawing.Point(100, 20)
        Me._OptionPageLine_1.Name = "_OptionPageLine_1"
        Me._OptionPageLine_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptionPageLine_1.Size = New System.Drawing.Size(57, 17)
        Me._OptionPageLine_1.TabIndex = 37
        Me._OptionPageLine_1.TabStop = True
        Me._OptionPageLine_1.Text = "有り"
        Me._OptionPageLine_1.UseVisualStyleBackColor = False
        '
        'CmdSaveStyle
        '
        Me.CmdSaveStyle.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSaveStyle.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSaveStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSaveStyle.Location = New System.Drawing.Point(12, 398)
        Me.CmdSaveStyle.Name = "CmdSaveStyle"
        Me.CmdSaveStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSaveStyle.Size = New System.Drawing.Size(80, 25)
        Me.CmdSaveStyle.TabIndex = 8
        Me.CmdSaveStyle.Text = "書式保存"
        Me.CmdSaveStyle.UseVisualStyleBackColor = False
        '
        'TextMargin
        '
        Me.TextMargin.AcceptsReturn = True
        Me.TextMargin.BackColor = System.Drawing.SystemColors.Window
        Me.TextMargin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextMargin.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextMargin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextMargin.Location = New System.Drawing.Point(327, 226)
        Me.TextMargin.MaxLength = 0
        Me.TextMargin.Multiline = True
        Me.TextMargin.Name = "TextMargin"
        Me.TextMargin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextMargin.Size = New System.Drawing.Size(49, 18)
        Me.TextMargin.TabIndex = 5
        Me.TextMargin.Text = "20" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.TextMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CmdCancel
        '
        Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCancel.Location = New System.Drawing.Point(368, 398)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCancel.Size = New System.Drawing.Size(80, 25)
        Me.CmdCancel.TabIndex = 2
        Me.CmdCancel.Text = "ｷｬﾝｾﾙ"
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        '_FrameA_3
        '
        Me._FrameA_3.BackColor = System.Drawing.SystemColors.Control
        Me._FrameA_3.Controls.Add(Me.OptionTblRowSpc1)
        Me._FrameA_3.Controls.Add(Me.OptionTblRowSpc0)
        Me._FrameA_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._FrameA_3.Location = New System.Drawing.Point(16, 160)
        Me._FrameA_3.Name = "_FrameA_3"
        Me._FrameA_3.Padding = New System.Windows.Forms.Padding(0)
        Me._FrameA_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._FrameA_3.Size = New System.Drawing.Size(190, 57)
        Me._FrameA_3.TabIndex = 4
        Me._FrameA_3.TabStop = False
        Me._FrameA_3.Text = "表の行間"
        '
        'OptionTblRowSpc1
        '
        Me.OptionTblRowSpc1.BackColor = System.Drawing.SystemColors.Control
        Me.OptionTblRowSpc1.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptionTblRowSpc1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptionTblRowSpc1.Location = New System.Drawing.Point(100, 20)
        Me.OptionTblRowSpc1.Name = "OptionTblRowSpc1"
        Me.OptionTblRowSpc1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptionTblRowSpc1.Size = New System.Drawing.Size(65, 17)
        Me.OptionTblRowSpc1.TabIndex = 35
        Me.OptionTblRowSpc1.TabStop = True
        Me.OptionTblRowSpc1.Text = "行間 １"
        Me.OptionTblRowSpc1.UseVisualStyleBackColor = False
        '
        'OptionTblRowSpc0
        '
        Me.OptionTblRowSpc0.BackColor = System.Drawing.SystemColors.Control
        Me.OptionTblRowSpc0.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptionTblRowSpc0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptionTblRowSpc0.Location = New System.Drawing.Point(28, 20)
        Me.OptionTblRowSpc0.Name = "OptionTblRowSpc0"
        Me.OptionTblRowSpc0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptionTblRowSpc0.Size = New System.Drawing.Size(65, 17)
        Me.OptionTblRowSpc0.TabIndex = 34
        Me.OptionTblRowSpc0.TabStop = True
        Me.OptionTblRowSpc0.Text = "行間 ０"
        Me.OptionTblRowSpc0.UseVisualStyleBackColor = False
        '
        'CmdOk
        '
        Me.CmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.CmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdOk.Location = New System.Drawing.Point(282, 398)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdOk.Size = New System.Drawing.Size(80, 25)
        Me.CmdOk.TabIndex = 0
        Me.CmdOk.Text = "O K"
        Me.CmdOk.UseVisualStyleBackColor = False
        '
        '_FrameA_2
        '
        Me._FrameA_2.BackColor = System.Drawing.SystemColors.Control
        Me._FrameA_2.Controls.Add(Me.OptionPageOn)
        Me._FrameA_2.Controls.Add(Me.OptionPageOff)
        Me._FrameA_2.Controls.Add(Me.cmbPageNoPos)
        Me._FrameA_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._FrameA_2.Location = New System.Drawing.Point(222, 88)
        Me._FrameA_2.Name = "_FrameA_2"
        Me._FrameA_2.Padding = New System.Windows.Forms.Padding(0)
        Me._FrameA_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._FrameA_2.Size = New System.Drawing.Size(190, 65)
        Me._FrameA_2.TabIndex = 3
        Me._FrameA_2.TabStop = False
        Me._FrameA_2.Text = "ページの印刷"
        '
        'OptionPageOn
        '
        Me.OptionPageOn.BackColor = System.Drawing.SystemColors.Control
        Me.OptionPageOn.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptionPageOn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptionPageOn.Location = New System.Drawing.Point(11, 14)
        Me.OptionPageOn.Name = "OptionPageOn"
        Me.OptionPageOn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptionPageOn.Size = New System.Drawing.Size(65, 17)
        Me.OptionPageOn.TabIndex = 33
        Me.OptionPageOn.TabStop = True
        Me.OptionPageOn.Text = "する"
        Me.OptionPageOn.UseVisualStyleBackColor = False
        '
        'OptionPageOff
        '
        Me.OptionPageOff.BackColor = System.Drawing.SystemColors.Control
        Me.OptionPageOff.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptionPageOff.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptionPageOff.Location = New System.Drawing.Point(11, 34)
        Me.OptionPageOff.Name = "OptionPageOff"
        Me.OptionPageOff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptionPageOff.Size = New System.Drawing.Size(65, 17)
        Me.OptionPageOff.TabIndex = 32
        Me.OptionPageOff.TabStop = True
        Me.OptionPageOff.Text = "しない"
        Me.OptionPageOff.UseVisualStyleBackColor = False
        '
        'cmbPageNoPos
        '
        Me.cmbPageNoPos.BackColor = System.Drawing.SystemColors.Window
        Me.cmbPageNoPos.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbPageNoPos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPageNoPos.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbPageNoPos.Items.AddRange(New Object() {"上-左側", "上-中央", "上-右側", "下-左側", "下-中央", "下-右側"})
        Me.cmbPageNoPos.Location = New System.Drawing.Point(83, 14)
        Me.cmbPageNoPos.Name = "cmbPageNoPos"
        Me.cmbPageNoPos.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbPageNoPos.Size = New System.Drawing.Size(91, 20)
        Me.cmbPageNoPos.TabIndex = 31
        '
        '_FrameA_1
        '
        Me._FrameA_1.BackColor = System.Drawing.SystemColors.Control
        Me._FrameA_1.Controls.Add(Me.OptionStyleG)
        Me._FrameA_1.Controls.Add(Me.OptionStyleM)
        Me._FrameA_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._FrameA_1.Location = New System.Drawing.Point(16, 88)
        Me._FrameA_1.Name = "_FrameA_1"
        Me._FrameA_1.Padding = New System.Windows.Forms.Padding(0)
        Me._FrameA_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._FrameA_1.Size = New System.Drawing.Size(190, 65)
        Me._FrameA_1.TabIndex = 1
        Me._FrameA_1.TabStop = False
        Me._FrameA_1.Text = "書体"
        '
        'OptionStyleG
        '
        Me.OptionStyleG.BackColor = System.Drawing.SystemColors.Control
        Me.OptionStyleG.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptionStyleG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptionStyleG.Location = New System.Drawing.Point(92, 24)
        Me.OptionStyleG.Name = "OptionStyleG"
        Me.OptionStyleG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptionStyleG.Size = New System.Drawing.Size(73, 17)
        Me.OptionStyleG.TabIndex = 28
        Me.OptionStyleG.TabStop = True
        Me.OptionStyleG.Text = "ゴシック"
        Me.OptionStyleG.UseVisualStyleBackColor = False
        '
        'OptionStyleM
        '
        Me.OptionStyleM.BackColor = System.Drawing.SystemColors.Control
        Me.OptionStyleM.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptionStyleM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptionStyleM.Location = New System.Drawing.Point(20, 24)
        Me.OptionStyleM.Name = "OptionStyleM"
        Me.OptionStyleM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptionStyleM.Size = New System.Drawing.Size(65, 17)
        Me.OptionStyleM.TabIndex = 27
        Me.OptionStyleM.TabStop = True
        Me.OptionStyleM.Text = "明　朝"
        Me.OptionStyleM.UseVisualStyleBackColor = False
        '
        'LabelMargin2
        '
        Me.LabelMargin2.AutoSize = True
        Me.LabelMargin2.BackColor = System.Drawing.SystemColors.Control
        Me.LabelMargin2.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelMargin2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelMargin2.Location = New System.Drawing.Point(380, 229)
        Me.LabelMargin2.Name = "LabelMargin2"
        Me.LabelMargin2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelMargin2.Size = New System.Drawing.Size(23, 12)
        Me.LabelMargin2.TabIndex = 7
        Me.LabelMargin2.Text = "mm"
        '
        'LabelMargin
        '
        Me.LabelMargin.AutoSize = True
        Me.LabelMargin.BackColor = System.Drawing.SystemColors.Control
        Me.LabelMargin.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelMargin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelMargin.Location = New System.Drawing.Point(220, 229)
        Me.LabelMargin.Name = "LabelMargin"
        Me.LabelMargin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelMargin.Size = New System.Drawing.Size(75, 12)
        Me.LabelMargin.TabIndex = 6
        Me.LabelMargin.Text = "用紙の左余白"
        '
        'btnCover
        '
        Me.btnCover.BackColor = System.Drawing.SystemColors.Control
        Me.btnCover.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCover.Enabled = False
        Me.btnCover.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCover.Location = New System.Drawing.Point(93, 398)
        Me.btnCover.Name = "btnCover"
        Me.btnCover.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCover.Size = New System.Drawing.Size(80, 25)
        Me.btnCover.TabIndex = 24
        Me.btnCover.Text = "表紙"
        Me.btnCover.UseVisualStyleBackColor = False
        Me.btnCover.Visible = False
        '
        'Form3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(453, 431)
        Me.Controls.Add(Me.btnCover)
        Me.Controls.Add(Me._FrameA_0)
        Me.Controls.Add(Me.cmdVer)
        Me.Controls.Add(Me._FrameA_5)
        Me.Controls.Add(Me._FrameA_4)
        Me.Controls.Add(Me.CmdSaveStyle)
        Me.Controls.Add(Me.TextMargin)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me._FrameA_3)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me._FrameA_2)
        Me.Controls.Add(Me._FrameA_1)
        Me.Controls.Add(Me.LabelMargin2)
        Me.Controls.Add(Me.LabelMargin)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(440, 242)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form3"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "書式"
        Me._FrameA_0.ResumeLayout(False)
        Me._FrameA_5.ResumeLayout(False)
        Me._FrameA_5.PerformLayout()
        Me._FrameA_4.ResumeLayout(False)
        Me._FrameA_3.ResumeLayout(False)
        Me._FrameA_2.ResumeLayout(False)
        Me._FrameA_1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents OptionExcel As System.Windows.Forms.RadioButton
    Public WithEvents OptionWord As System.Windows.Forms.RadioButton
    Public WithEvents OptionPrt As System.Windows.Forms.RadioButton
    Public WithEvents _OptionPageLine_0 As System.Windows.Forms.RadioButton
    Public WithEvents _OptionPageLine_1 As System.Windows.Forms.RadioButton
    Public WithEvents OptionTblRowSpc1 As System.Windows.Forms.RadioButton
    Public WithEvents OptionTblRowSpc0 As System.Windows.Forms.RadioButton
    Public WithEvents OptionPageOn As System.Windows.Forms.RadioButton
    Public WithEvents OptionPageOff As System.Windows.Forms.RadioButton
    Public WithEvents cmbPageNoPos As System.Windows.Forms.ComboBox
    Public WithEvents OptionStyleG As System.Windows.Forms.RadioButton
    Public WithEvents OptionStyleM As System.Windows.Forms.RadioButton
    Public WithEvents ChkCover As System.Windows.Forms.CheckBox
    Public WithEvents btnCover As System.Windows.Forms.Button
#End Region
End Class
