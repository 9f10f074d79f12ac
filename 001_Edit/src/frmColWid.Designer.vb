<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColWid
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
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents txtWid As System.Windows.Forms.TextBox
    Public WithEvents lblWid As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.txtWid = New System.Windows.Forms.TextBox()
        Me.lblWid = New System.Windows.Forms.Label()
        Me.lnSep = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CmdOk
        '
        Me.CmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.CmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdOk.Location = New System.Drawing.Point(27, 53)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdOk.Size = New System.Drawing.Size(55, 21)
        Me.CmdOk.TabIndex = 3
        Me.CmdOk.Text = "O K"
        Me.CmdOk.UseVisualStyleBackColor = False
        '
        'CmdCancel
        '
        Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCancel.Location = New System.Drawing.Point(88, 53)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCancel.Size = New System.Drawing.Size(55, 21)
        Me.CmdCancel.TabIndex = 2
        Me.CmdCancel.Text = "ｷｬﾝｾﾙ"
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        'txtWid
        '
        Me.txtWid.AcceptsReturn = True
        Me.txtWid.BackColor = System.Drawing.SystemColors.Window
        Me.txtWid.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWid.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWid.Location = New System.Drawing.Point(72, 13)
        Me.txtWid.MaxLength = 0
        Me.txtWid.Name = "txtWid"
        Me.txtWid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWid.Size = New System.Drawing.Size(71, 19)
        Me.txtWid.TabIndex = 1
        '
        'lblWid
        '
        Me.lblWid.AutoSize = True
        Me.lblWid.BackColor = System.Drawing.SystemColors.Control
        Me.lblWid.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWid.Location = New System.Drawing.Point(16, 16)
        Me.lblWid.Name = "lblWid"
        Me.lblWid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWid.Size = New System.Drawing.Size(47, 12)
        Me.lblWid.TabIndex = 0
        Me.lblWid.Text = "列幅(&C):"
        '
        'lnSep
        '
        Me.lnSep.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lnSep.Location = New System.Drawing.Point(9, 38)
        Me.lnSep.Name = "lnSep"
        Me.lnSep.Size = New System.Drawing.Size(143, 2)
        Me.lnSep.TabIndex = 21
        '
        'frmColWid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(160, 80)
        Me.ControlBox = False
        Me.Controls.Add(Me.lnSep)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.txtWid)
        Me.Controls.Add(Me.lblWid)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = New System.Drawing.Point(3, 21)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmColWid"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "列幅の変更"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lnSep As System.Windows.Forms.Label
End Class
