''' <summary>
''' 表紙の設定。表紙ファイル（mdlMain.GetCoverFilePath）を読み込んで表示し、OK で保存する。
''' </summary>
Friend Class frmCover

    Private m_Cover As New Cover

    Private Sub frmCover_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' With no cover file, m_Cover keeps the values of a new Cover, and those fill the form.
        If System.IO.File.Exists(GetCoverFilePath()) Then
            m_Cover.Read(GetCoverFilePath())
        End If

        With m_Cover
            txtFontName.Text = .FontName
            txtKouji.Text = .Kouji.ItemValue
            txtKoujiSize.Text = .Kouji.FontSize
            chkKouji.Checked = .Kouji.Out
            txtSekkeisyo.Text = .Sekkeisyo.ItemValue
            txtSekkeisyoSize.Text = .Sekkeisyo.FontSize
            chkSekkeisyo.Checked = .Sekkeisyo.Out
            txtHiduke.Text = .Hiduke.ItemValue
            txtHidukeSize.Text = .Hiduke.FontSize
            chkHiduke.Checked = .Hiduke.Out
            txtKaisya.Text = .Kaisya.ItemValue
            txtKaisyaSize.Text = .Kaisya.FontSize
            chkKaisya.Checked = .Kaisya.Out
        End With
    End Sub

    ''' <summary>
    ''' Every field is copied back from the same controls that Load filled. Save then writes to the
    ''' same path that Load read, so the file is updated before the dialog closes. Only this handler
    ''' saves, so closing the form any other way leaves the file as it was.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        With m_Cover
            .FontName = txtFontName.Text
            .Kouji.ItemValue = txtKouji.Text
            .Kouji.FontSize = txtKoujiSize.Text
            .Kouji.Out = chkKouji.Checked
            .Sekkeisyo.ItemValue = txtSekkeisyo.Text
            .Sekkeisyo.FontSize = txtSekkeisyoSize.Text
            .Sekkeisyo.Out = chkSekkeisyo.Checked
            .Hiduke.ItemValue = txtHiduke.Text
            .Hiduke.FontSize = txtHidukeSize.Text
            .Hiduke.Out = chkHiduke.Checked
            .Kaisya.ItemValue = txtKaisya.Text
            .Kaisya.FontSize = txtKaisyaSize.Text
            .Kaisya.Out = chkKaisya.Checked
            .Save(GetCoverFilePath())
        End With
        ' Setting DialogResult closes the modal dialog and tells the caller the cover was saved.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
