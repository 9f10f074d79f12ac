<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCover
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer
    Public WithEvents lblFontName As System.Windows.Forms.Label
    Public WithEvents txtFontName As System.Windows.Forms.TextBox
    Public WithEvents lblItem As System.Windows.Forms.Label
    Public WithEvents lblValue As System.Windows.Forms.Label
    Public WithEvents lblSize As System.Windows.Forms.Label
    Public WithEvents lblKouji As System.Windows.Forms.Label
    Public WithEvents txtKouji As System.Windows.Forms.TextBox
    Public WithEvents txtKoujiSize As System.Windows.Forms.TextBox
    Public WithEvents chkKouji As System.Windows.Forms.CheckBox
    Public WithEvents lblSekkeisyo As System.Windows.Forms.Label
    Public WithEvents txtSekkeisyo As System.Windows.Forms.TextBox
    Public WithEvents txtSekkeisyoSize As System.Windows.Forms.TextBox
    Public WithEvents chkSekkeisyo As System.Windows.Forms.CheckBox
    Public WithEvents lblHiduke As System.Windows.Forms.Label
    Public WithEvents txtHiduke As System.Windows.Forms.TextBox
    Public WithEvents txtHidukeSize As System.Windows.Forms.TextBox
    Public WithEvents chkHiduke As System.Windows.Forms.CheckBox
    Public WithEvents lblKaisya As System.Windows.Forms.Label
    Public WithEvents txtKaisya As System.Windows.Forms.TextBox
    Public WithEvents txtKaisyaSize As System.Windows.Forms.TextBox
    Public WithEvents chkKaisya As System.Windows.Forms.CheckBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblFontName = New System.Windows.Forms.Label()
        Me.txtFontName = New System.Windows.Forms.TextBox()
        Me.lblItem = New System.Windows.Forms.Label()
        Me.lblValue = New System.Windows.Forms.Label()
        Me.lblSize = New System.Windows.Forms.Label()
        Me.lblKouji = New System.Windows.Forms.Label()
        Me.txtKouji = New System.Windows.Forms.TextBox()
        Me.txtKoujiSize = New System.Windows.Forms.TextBox()
        Me.chkKouji = New System.Windows.Forms.CheckBox()
        Me.lblSekkeisyo = New System.Windows.Forms.Label()
        Me.txtSekkeisyo = New System.Windows.Forms.TextBox()
        Me.txtSekkeisyoSize = New System.Windows.Forms.TextBox()
        Me.chkSekkeisyo = New System.Windows.Forms.CheckBox()
        Me.lblHiduke = New System.Windows.Forms.Label()
        Me.txtHiduke = New System.Windows.Forms.TextBox()
        Me.txtHidukeSize = New System.Windows.Forms.TextBox()
        Me.chkHiduke = New System.Windows.Forms.CheckBox()
        Me.lblKaisya = New System.Windows.Forms.Label()
        Me.txtKaisya = New System.Windows.Forms.TextBox()
        Me.txtKaisyaSize = New System.Windows.Forms.TextBox()
        Me.chkKaisya = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblFontName
        '
        Me.lblFontName.AutoSize = True
        Me.lblFontName.BackColor = System.Drawing.SystemColors.Control
        Me.lblFontName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFontName.Location = New System.Drawing.Point(12, 17)
        Me.lblFontName.Name = "lblFontName"
        Me.lblFontName.Size = New System.Drawing.Size(65, 12)
        Me.lblFontName.TabIndex = 0
        Me.lblFontName.Text = "フォント名"
        '
        'txtFontName
        '
        Me.txtFontName.BackColor = System.Drawing.SystemColors.Window
        Me.txtFontName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFontName.Location = New System.Drawing.Point(90, 14)
        Me.txtFontName.Name = "txtFontName"
        Me.txtFontName.Size = New System.Drawing.Size(160, 19)
        Me.txtFontName.TabIndex = 1
        '
        'lblItem
        '
        Me.lblItem.AutoSize = True
        Me.lblItem.BackColor = System.Drawing.SystemColors.Control
        Me.lblItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblItem.Location = New System.Drawing.Point(12, 46)
        Me.lblItem.Name = "lblItem"
        Me.lblItem.Size = New System.Drawing.Size(29, 12)
        Me.lblItem.TabIndex = 2
        Me.lblItem.Text = "項目"
        '
        'lblValue
        '
        Me.lblValue.AutoSize = True
        Me.lblValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValue.Location = New System.Drawing.Point(90, 46)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(29, 12)
        Me.lblValue.TabIndex = 3
        Me.lblValue.Text = "内容"
        '
        'lblSize
        '
        Me.lblSize.AutoSize = True
        Me.lblSize.BackColor = System.Drawing.SystemColors.Control
        Me.lblSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSize.Location = New System.Drawing.Point(336, 46)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(41, 12)
        Me.lblSize.TabIndex = 4
        Me.lblSize.Text = "サイズ"
        '
        'lblKouji
        '
        Me.lblKouji.AutoSize = True
        Me.lblKouji.BackColor = System.Drawing.SystemColors.Control
        Me.lblKouji.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblKouji.Location = New System.Drawing.Point(12, 67)
        Me.lblKouji.Name = "lblKouji"
        Me.lblKouji.Size = New System.Drawing.Size(65, 12)
        Me.lblKouji.TabIndex = 5
        Me.lblKouji.Text = "工事名称"
        '
        'txtKouji
        '
        Me.txtKouji.BackColor = System.Drawing.SystemColors.Window
        Me.txtKouji.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtKouji.Location = New System.Drawing.Point(90, 64)
        Me.txtKouji.Name = "txtKouji"
        Me.txtKouji.Size = New System.Drawing.Size(240, 19)
        Me.txtKouji.TabIndex = 6
        '
        'txtKoujiSize
        '
        Me.txtKoujiSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtKoujiSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtKoujiSize.Location = New System.Drawing.Point(336, 64)
        Me.txtKoujiSize.Name = "txtKoujiSize"
        Me.txtKoujiSize.Size = New System.Drawing.Size(40, 19)
        Me.txtKoujiSize.TabIndex = 7
        '
        'chkKouji
        '
        Me.chkKouji.BackColor = System.Drawing.SystemColors.Control
        Me.chkKouji.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkKouji.Location = New System.Drawing.Point(386, 64)
        Me.chkKouji.Name = "chkKouji"
        Me.chkKouji.Size = New System.Drawing.Size(48, 18)
        Me.chkKouji.TabIndex = 8
        Me.chkKouji.Text = "出力"
        Me.chkKouji.UseVisualStyleBackColor = False
        '
        'lblSekkeisyo
        '
        Me.lblSekkeisyo.AutoSize = True
        Me.lblSekkeisyo.BackColor = System.Drawing.SystemColors.Control
        Me.lblSekkeisyo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSekkeisyo.Location = New System.Drawing.Point(12, 95)
        Me.lblSekkeisyo.Name = "lblSekkeisyo"
        Me.lblSekkeisyo.Size = New System.Drawing.Size(65, 12)
        Me.lblSekkeisyo.TabIndex = 9
        Me.lblSekkeisyo.Text = "設計書名"
        '
        'txtSekkeisyo
        '
        Me.txtSekkeisyo.BackColor = System.Drawing.SystemColors.Window
        Me.txtSekkeisyo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSekkeisyo.Location = New System.Drawing.Point(90, 92)
        Me.txtSekkeisyo.Name = "txtSekkeisyo"
        Me.txtSekkeisyo.Size = New System.Drawing.Size(240, 19)
        Me.txtSekkeisyo.TabIndex = 10
        '
        'txtSekkeisyoSize
        '
        Me.txtSekkeisyoSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtSekkeisyoSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSekkeisyoSize.Location = New System.Drawing.Point(336, 92)
        Me.txtSekkeisyoSize.Name = "txtSekkeisyoSize"
        Me.txtSekkeisyoSize.Size = New System.Drawing.Size(40, 19)
        Me.txtSekkeisyoSize.TabIndex = 11
        '
        'chkSekkeisyo
        '
        Me.chkSekkeisyo.BackColor = System.Drawing.SystemColors.Control
        Me.chkSekkeisyo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSekkeisyo.Location = New System.Drawing.Point(386, 92)
        Me.chkSekkeisyo.Name = "chkSekkeisyo"
        Me.chkSekkeisyo.Size = New System.Drawing.Size(48, 18)
        Me.chkSekkeisyo.TabIndex = 12
        Me.chkSekkeisyo.Text = "出力"
        Me.chkSekkeisyo.UseVisualStyleBackColor = False
        '
        'lblHiduke
        '
        Me.lblHiduke.AutoSize = True
        Me.lblHiduke.BackColor = System.Drawing.SystemColors.Control
        Me.lblHiduke.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHiduke.Location = New System.Drawing.Point(12, 123)
        Me.lblHiduke.Name = "lblHiduke"
        Me.lblHiduke.Size = New System.Drawing.Size(65, 12)
        Me.lblHiduke.TabIndex = 13
        Me.lblHiduke.Text = "日付"
        '
        'txtHiduke
        '
        Me.txtHiduke.BackColor = System.Drawing.SystemColors.Window
        Me.txtHiduke.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtHiduke.Location = New System.Drawing.Point(90, 120)
        Me.txtHiduke.Name = "txtHiduke"
        Me.txtHiduke.Size = New System.Drawing.Size(240, 19)
        Me.txtHiduke.TabIndex = 14
        '
        'txtHidukeSize
        '
        Me.txtHidukeSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtHidukeSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtHidukeSize.Location = New System.Drawing.Point(336, 120)
        Me.txtHidukeSize.Name = "txtHidukeSize"
        Me.txtHidukeSize.Size = New System.Drawing.Size(40, 19)
        Me.txtHidukeSize.TabIndex = 15
        '
        'chkHiduke
        '
        Me.chkHiduke.BackColor = System.Drawing.SystemColors.Control
        Me.chkHiduke.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkHiduke.Location = New System.Drawing.Point(386, 120)
        Me.chkHiduke.Name = "chkHiduke"
        Me.chkHiduke.Size = New System.Drawing.Size(48, 18)
        Me.chkHiduke.TabIndex = 16
        Me.chkHiduke.Text = "出力"
        Me.chkHiduke.UseVisualStyleBackColor = False
        '
        'lblKaisya
        '
        Me.lblKaisya.AutoSize = True
        Me.lblKaisya.BackColor = System.Drawing.SystemColors.Control
        Me.lblKaisya.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblKaisya.Location = New System.Drawing.Point(12, 151)
        Me.lblKaisya.Name = "lblKaisya"
        Me.lblKaisya.Size = New System.Drawing.Size(65, 12)
        Me.lblKaisya.TabIndex = 17
        Me.lblKaisya.Text = "会社名"
        '
        'txtKaisya
        '
        Me.txtKaisya.BackColor = System.Drawing.SystemColors.Window
        Me.txtKaisya.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtKaisya.Location = New System.Drawing.Point(90, 148)
        Me.txtKaisya.Name = "txtKaisya"
        Me.txtKaisya.Size = New System.Drawing.Size(240, 19)
        Me.txtKaisya.TabIndex = 18
        '
        'txtKaisyaSize
        '
        Me.txtKaisyaSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtKaisyaSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtKaisyaSize.Location = New System.Drawing.Point(336, 148)
        Me.txtKaisyaSize.Name = "txtKaisyaSize"
        Me.txtKaisyaSize.Size = New System.Drawing.Size(40, 19)
        Me.txtKaisyaSize.TabIndex = 19
        '
        'chkKaisya
        '
        Me.chkKaisya.BackColor = System.Drawing.SystemColors.Control
        Me.chkKaisya.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkKaisya.Location = New System.Drawing.Point(386, 148)
        Me.chkKaisya.Name = "chkKaisya"
        Me.chkKaisya.Size = New System.Drawing.Size(48, 18)
        Me.chkKaisya.TabIndex = 20
        Me.chkKaisya.Text = "出力"
        Me.chkKaisya.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(278, 184)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 21
        Me.cmdOK.Text = "O K"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(359, 184)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 22
        Me.cmdCancel.Text = "ｷｬﾝｾﾙ"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'frmCover
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(446, 219)
        Me.Controls.Add(Me.lblFontName)
        Me.Controls.Add(Me.txtFontName)
        Me.Controls.Add(Me.lblItem)
        Me.Controls.Add(Me.lblValue)
        Me.Controls.Add(Me.lblSize)
        Me.Controls.Add(Me.lblKouji)
        Me.Controls.Add(Me.txtKouji)
        Me.Controls.Add(Me.txtKoujiSize)
        Me.Controls.Add(Me.chkKouji)
        Me.Controls.Add(Me.lblSekkeisyo)
        Me.Controls.Add(Me.txtSekkeisyo)
        Me.Controls.Add(Me.txtSekkeisyoSize)
        Me.Controls.Add(Me.chkSekkeisyo)
        Me.Controls.Add(Me.lblHiduke)
        Me.Controls.Add(Me.txtHiduke)
        Me.Controls.Add(Me.txtHidukeSize)
        Me.Controls.Add(Me.chkHiduke)
        Me.Controls.Add(Me.lblKaisya)
        Me.Controls.Add(Me.txtKaisya)
        Me.Controls.Add(Me.txtKaisyaSize)
        Me.Controls.Add(Me.chkKaisya)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCover"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "表紙"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
