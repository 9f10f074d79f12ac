' Dialog that lets the user pick a picture file, preview it, choose a scale and an alignment, and
' copy the file into the folder held in g_strPrnFilePath. The path box, the browse button and
' leaving or pressing Enter in the box all feed SetImagePreview. OK validates the file, copies it
' under a name not yet used there and records the result. The caller reads EndState, ImgFileName,
' ImgScale and ImgAlign after the dialog returns.
Imports System.IO

Friend Class frmImgIns
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Load sets this to 0, and only a completed OK sets it to vbOK, so Cancel or closing the
    ''' window leaves 0.
    ''' </summary>
    Private m_nEndState As Short
    ''' <summary>
    ''' Holds only the file name of the copy, without its folder.
    ''' </summary>
    Private m_strImgFile As String
	
	Public ReadOnly Property EndState() As Short
		Get
			EndState = m_nEndState
		End Get
	End Property
	
	Public ReadOnly Property ImgFileName() As String
		Get
			ImgFileName = m_strImgFile
		End Get
	End Property
	
	
	''' <summary>
	''' Strips one trailing "%" only to test the number, but returns the box text as typed. For
	''' example, "150%" tests "150" and returns "150%". Text such as "%" or "" returns "".
	''' </summary>
	Public ReadOnly Property ImgScale() As String
		Get
			Dim strScale As String
			Dim strScale2 As String
			strScale = Trim(cmbScale.Text)
			strScale2 = Microsoft.VisualBasic.Right(strScale, 1)
			If strScale2 = "%" Then
				strScale = Microsoft.VisualBasic.Left(strScale, Len(strScale) - 1)
			End If
			If IsNumeric(strScale) Then
				ImgScale = cmbScale.Text
			Else
				ImgScale = ""
			End If
		End Get
	End Property
	
	
	''' <summary>
	''' Index 0 gives LEFT and index 1 gives CENTER. Any other index, including -1 when nothing is
	''' selected, gives RIGHT.
	''' </summary>
	Public ReadOnly Property ImgAlign() As String
		Get
			If cmbPos.SelectedIndex = 0 Then
				ImgAlign = "LEFT"
			ElseIf cmbPos.SelectedIndex = 1 Then 
				ImgAlign = "CENTER"
			Else
				ImgAlign = "RIGHT"
			End If
		End Get
	End Property
	

    Private Sub SetImagePreview()

        Dim strImgFile As String
        Dim imgOld As Image

        strImgFile = Me.txtImgFileName.Text
        ' A file that cannot be loaded is ignored, and the previous preview stays. A new preview
        ' replaces it, and the old image is disposed.
        On Error Resume Next
        If File.Exists(strImgFile) Then
            imgOld = Me.imgPreview.Image
            Me.imgPreview.Image = Image.FromFile(strImgFile)
            If imgOld IsNot Nothing AndAlso imgOld IsNot Me.imgPreview.Image Then imgOld.Dispose()
        End If
        On Error GoTo 0
    End Sub

    Private Sub cmbScale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbScale.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only digits (48 to 57), "%" (37) and Backspace pass. Anything else, including ".",
        ' becomes 0 and is swallowed below.
        If (KeyAscii < 48 Or 57 < KeyAscii) And Not KeyAscii = 37 And Not KeyAscii = Keys.Back Then KeyAscii = 0
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
    Private Sub cmbScale_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbScale.Leave
        Dim strScale As String
        Dim strScale2 As String
        strScale = cmbScale.Text
        strScale2 = Microsoft.VisualBasic.Right(strScale, 1)
        ' Adds the unit if it is missing, so "120" becomes "120%". An empty box becomes "%", which
        ' ImgScale then reports as "".
        If strScale2 <> "%" Then
            strScale = strScale & "%"
            cmbScale.Text = strScale
        End If
    End Sub
	
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        Me.Hide()
    End Sub

    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        Dim sb As New System.Text.StringBuilder
        Dim nIdx As Integer
        Dim strName As String
        Dim strImgFile As String
        Dim imgOld As Image
        strImgFile = Me.txtImgFileName.Text
        ' A missing path stops here with the dialog still open.
        If Not File.Exists(strImgFile) Then
            MessageBox.Show("ファイル名が無効です。", "図の挿入", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        Err.Clear()
        imgOld = Me.imgPreview.Image
        ' Image.FromFile raises OutOfMemoryException for a file it cannot read as an image, so
        ' this load also validates the file. On success it refreshes the preview.
        Try
            Me.imgPreview.Image = Image.FromFile(strImgFile)
            If imgOld IsNot Nothing Then imgOld.Dispose()
        Catch ex As OutOfMemoryException
            MessageBox.Show("無効なファイルです。", "図の挿入", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End Try
        ' Tries the original name first, then inserts a counter before the extension. For example,
        ' if "logo.bmp" is taken, the candidates are "logo0.bmp", then "logo1.bmp", and so on, so
        ' an existing file is never overwritten.
        strName = Path.Combine(g_strPrnFilePath, Path.GetFileName(strImgFile))
        nIdx = 0
        While (File.Exists(strName))
            With sb
                .Clear()
                .Append(Path.GetFileNameWithoutExtension(strImgFile))
                .Append(String.Format("{0}", nIdx))
                .Append(Path.GetExtension(strImgFile))
            End With
            strName = Path.Combine(g_strPrnFilePath, sb.ToString)
            nIdx += 1
        End While
        FileCopy(strImgFile, strName)
        m_strImgFile = Path.GetFileName(strName)
        m_nEndState = vbOK
        ' Setting DialogResult ends a modal ShowDialog with OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdRef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRef.Click
        ' Cancel in the dialog keeps the name already in the box.
        Dim strBuf As String = Me.txtImgFileName.Text
        With Me.cdlImg
            .Title = "図形ファイルを選択"
            .DereferenceLinks = False
            .ShowReadOnly = False
            .CheckFileExists = True
            .CheckPathExists = True
            ' FilterIndex 1 selects the first entry, so WMF files are shown by default.
            .Filter = "ﾒﾀﾌｧｲﾙ (*.wmf)|*.wmf|" + _
                      "拡張ﾒﾀﾌｧｲﾙ (*.emf)|*.emf|" + _
                      "ﾋﾞｯﾄﾏｯﾌﾟﾌｧｲﾙ (*.bmp)|*.bmp|" + _
                      "JPEG ﾌｧｲﾙ (*.jpg)|*.jpg"
            .FilterIndex = 1
            .DefaultExt = "wmf"
            .FileName = ""
            On Error Resume Next
            Err.Clear()
            ' Errors from showing the dialog are ignored, so strBuf keeps the earlier text.
            If .ShowDialog() = DialogResult.OK Then strBuf = .FileName
            .Dispose()
        End With
        Me.txtImgFileName.Text = strBuf
        SetImagePreview()
    End Sub

    Private Sub frmImgIns_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        m_nEndState = 0
        ' Index 1 in the position list is CENTER by ImgAlign's mapping.
        cmbScale.SelectedIndex = 1
        cmbPos.SelectedIndex = 1
    End Sub
	
	Private Sub frmImgIns_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		If eventArgs.CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
			' A dialog shown by ShowDialog is only hidden when it closes; hiding it here instead
			' leaves the editor disabled under Mono.
        End If
    End Sub

    Private Sub txtImgFileName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtImgFileName.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter refreshes the preview. Every key, Enter included, is passed through unchanged.
        If KeyAscii = Keys.Enter Then
            SetImagePreview()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtImgFileName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtImgFileName.Leave
        SetImagePreview()
    End Sub
End Class
