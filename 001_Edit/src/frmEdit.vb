' Lets the user edit a report file's tagged text in rtbEdit, loaded and saved as Shift_JIS, beside
' an outline tree built from the caller's g_pSecBuf and a grid of the images that the text's <img>
' tags name. The caller sets PrnFileName, HelpFile and g_pSecBuf before the form loads, and Load
' copies the two paths into the globals g_strPrnFile, g_strPrnFilePath and g_strHelpFile that the
' other methods read. A floating frmEditTool palette raises events whose handlers insert tags and
' then refresh the palette; many of them place the tag on a new line after the line above the
' caret, through SetCsrlOneUpDownRow. Text changes keep the tree's line numbers in step through
' RowChangeCheck. On a user close, ChangeCheck asks whether to write the text back, and EndState
' reports the outcome to the caller.
Option Strict Off
Option Explicit On

Imports PrinterLib

Public Class frmEdit
	Public Property PrnFileName As String
	Public Property FontName As String
	Public Property FontSize As Double
	Public Property HelpFile As String

	''' <summary>
	''' Palette form created in Load. Its events drive every insertion handler below, and it is
	''' closed and disposed only on a user close.
	''' </summary>
	Private WithEvents mEditTool As frmEditTool
	''' <summary>
	''' Number of entries in m_ImgList, set after the grid is filled. StrechImage does nothing while
	''' it is 0 or less.
	''' </summary>
	Dim m_nImgCnt As Integer
	''' <summary>
	''' Distinct paths of existing image files found in the tags, in text order. Index i is grid row
	''' i, which the export handler relies on.
	''' </summary>
	Dim m_ImgList As New List(Of String)
	''' <summary>
	''' Result the caller reads through EndState: 1 after the text was written back on close, 0
	''' otherwise.
	''' </summary>
	Dim m_nEndState As Short
	''' <summary>
	''' Line count last seen. RowChangeCheck compares rtbEdit.Lines.Length with it to learn how many
	''' lines an edit added or removed.
	''' </summary>
	Dim m_nLineCount As Integer
	''' <summary>
	''' Selection start and end character offsets, stored on every SelectionChanged. RowChangeCheck
	''' takes the first changed line from them.
	''' </summary>
	Dim m_nSelMin As Integer
	Dim m_nSelMax As Integer
	''' <summary>
	''' Set on the first activation, so the box's modify flag is cleared once and not on every
	''' return to the form.
	''' </summary>
	Dim m_bToolMove As Boolean = False
	''' <summary>
	''' Top-level headings of the outline with their children, set by the caller before Load.
	''' CreateOutLineTree turns it into tvOutline nodes.
	''' </summary>
	Public Property g_pSecBuf As List(Of CSection) = New List(Of CSection)()

	'文字列の挿入
	Private Sub AddString(ByVal strAdd As String)
		With rtbEdit
			' Assigning SelectedText replaces the current selection, or inserts at the caret if
			' nothing is selected, and leaves the caret after the new text. Every insertion below
			' first places the selection and then calls this.
			.SelectedText = strAdd
		End With
	End Sub

	'データ変更点の確認
	Private Function ChangeCheck() As Short
		Dim nRtn As Integer
		Dim nEnd As Integer
		Dim nRes As Short
		Dim res As DialogResult

		With rtbEdit
			' Returns -1 when the box reports no changes or the user answers No, 1 after writing
			' the text to g_strPrnFile on Yes, and 0 on Cancel, which the closing handler turns
			' into a cancelled close.
			nRtn = SendMessage(.Handle.ToInt32, EM_GETMODIFY, 0, 0)
			If nRtn = 0 Then
				nRes = -1
			Else
				res = MessageBox.Show(
					"帳票データが変更されています。" & _
					"印刷プレビューに反映しますか？", _
					"編集", _
					MessageBoxButtons.YesNoCancel, _
					MessageBoxIcon.Question)
				If res = Windows.Forms.DialogResult.Yes Then
					' The lines are joined with CRLF and written as Shift_JIS, the encoding Load
					' read the file with.
					System.IO.File.WriteAllText(g_strPrnFile, String.Join(vbCrLf, .Lines), System.Text.Encoding.GetEncoding("shift_jis"))
					nRes = 1
				ElseIf res = Windows.Forms.DialogResult.No Then
					nRes = -1
				Else
					nRes = 0
				End If
			End If
			ChangeCheck = nRes
		End With
	End Function

	'文字列の挿入(文字単位)
	Private Sub ChrArrange(ByVal strStTag As String, ByVal strEnTag As String)
		Dim cr As CHARRANGE
		Dim crSave As CHARRANGE
		Dim strPut As String
		Dim strSel As String
		Dim strTmp As New System.Text.StringBuilder

		' There are three cases. A selection holding a line break gets an empty "start end" pair
		' at its start. A one-line selection is wrapped. With no selection, the pair goes at the
		' caret.
		Call SendMessage(rtbEdit.Handle.ToInt32, EM_EXGETSEL, 0, cr)
		If cr.cpMin <> cr.cpMax Then
			strSel = New String(Chr(0), cr.cpMax - cr.cpMin)
			Call SendMessage(rtbEdit.Handle.ToInt32, EM_GETSELTEXT, 0, strSel)
			If InStr(1, strSel, vbCr, CompareMethod.Binary) > 0 Then
				crSave.cpMin = cr.cpMin
				crSave.cpMax = cr.cpMin
				Call SendMessage(rtbEdit.Handle.ToInt32, EM_EXSETSEL, 0, crSave)
				With strTmp
					.Clear()
					.Append(strStTag)
					.Append(" ")
					.Append(strEnTag)
					strPut = .ToString
				End With
				AddString(strPut)
			Else
				' The end tag is put at cpMax first, so cpMin still points at the selection start.
				' For example, "abc" at 5..8 with <sub> becomes "<sub>abc</sub>": the end tag goes
				' in at 8, then the start tag at 5.
				crSave.cpMin = cr.cpMax
				crSave.cpMax = cr.cpMax
				Call SendMessage(rtbEdit.Handle.ToInt32, EM_EXSETSEL, 0, crSave)
				AddString(strEnTag)
				crSave.cpMin = cr.cpMin
				crSave.cpMax = cr.cpMin
				Call SendMessage(rtbEdit.Handle.ToInt32, EM_EXSETSEL, 0, crSave)
				AddString(strStTag)
			End If
		Else
			' With no selection the result is the start tag, a space and the end tag, e.g. "<sub>
			' </sub>", with the caret left after it.
			With strTmp
				.Clear()
				.Append(strStTag)
				.Append(" ")
				.Append(strEnTag)
				strPut = .ToString
			End With
			AddString(strPut)
		End If
		UpDateEditTool()
	End Sub

	'アウトラインツリーの作成
	Private Sub CreateOutLineTree()
		Dim i As Integer

		' 印刷プレビューから渡された見出しツリー(g_pSecBuf)をそのままツリーにする。
		' ノードの Name は "<見出し行(0始まり)>|<見出し番号累計>"、Text は見出し文字列。
		With tvOutline
			.Nodes.Clear()
			' Each top-level entry is added with its whole subtree before the next one, so the
			' tree's order follows the order of g_pSecBuf.
			For i = 0 To g_pSecBuf.Count - 1
				Call CreateOutLineTreeSub(.Nodes, g_pSecBuf(i))
			Next
			.ExpandAll()
		End With
	End Sub

	'見出しのノードを追加し、下位の見出しを子ノードとして追加する
	Private Sub CreateOutLineTreeSub(ByVal pNodes As TreeNodeCollection, ByVal pSec As CSection)
		Dim tn As TreeNode
		Dim i As Short

		' Name holds the line and count used by tvOutline_NodeMouseClick and RowChangeCheck. The
		' children are then added depth-first under the new node.
		tn = pNodes.Add(Trim(CStr(pSec.SecLine)) & "|" & Trim(CStr(pSec.SecNoCnt)), pSec.SecText)
		For i = 0 To pSec.ChildCnt - 1
			Call CreateOutLineTreeSub(tn.Nodes, pSec.Child(i))
		Next
	End Sub

	'文字列の挿入(行単位)
	Private Sub RowArrange(ByVal strStTag As String, ByVal strEnTag As String)
		Dim cr As CHARRANGE
		Dim crSave As CHARRANGE
		Dim nLeng As Integer
		Dim strPut As String
		Dim strSel As String
		Dim strTmp As New System.Text.StringBuilder

		' Block tags go on lines of their own. A multi-line selection is enclosed by a start tag
		' after the line above its start and an end tag at the end of its last line. Otherwise an
		' empty block of start tag, blank line and end tag goes after the line above the caret.
		Call SendMessage(rtbEdit.Handle.ToInt32, EM_EXGETSEL, 0, cr)
		If cr.cpMin <> cr.cpMax Then
			strSel = New String(Chr(0), cr.cpMax - cr.cpMin)
			Call SendMessage(rtbEdit.Handle.ToInt32, EM_GETSELTEXT, 0, strSel)
			If InStr(1, strSel, vbCr, CompareMethod.Binary) > 0 Then
				crSave.cpMin = cr.cpMin
				crSave.cpMax = cr.cpMin
				Call SendMessage(rtbEdit.Handle.ToInt32, EM_EXSETSEL, 0, crSave)
				' SetCsrlOneUpDownRow moves the caret to the end of the line above and returns
				' that line's length. If that line is not empty, a CRLF first starts a new line;
				' if it is empty, the tag is written onto it.
				Call SetCsrlOneUpDownRow(nLeng, 0)
				With strTmp
					.Clear()
					If nLeng > 0 Then
						.Append(vbCrLf)
					End If
					.Append(strStTag)
					strPut = .ToString
				End With
				AddString(strPut)
				' The start tag just put before the selection moved its end on by the tag's length.
				crSave.cpMin = cr.cpMax + Len(strPut)
				crSave.cpMax = cr.cpMax + Len(strPut)
				Call SendMessage(rtbEdit.Handle.ToInt32, EM_EXSETSEL, 0, crSave)
				' With 1, the caret stays on the selection's last line and moves to its end, so
				' the end tag follows the selected text on a new line.
				Call SetCsrlOneUpDownRow(nLeng, 1)
				With strTmp
					.Clear()
					If nLeng > 0 Then
						.Append(vbCrLf)
					End If
					.Append(strEnTag)
					strPut = .ToString
				End With
				AddString(strPut)
			Else
				' A selection within one line is not wrapped: the block is put after the line
				' above it, as if nothing were selected.
				crSave.cpMin = cr.cpMin
				crSave.cpMax = cr.cpMin
				Call SendMessage(rtbEdit.Handle.ToInt32, EM_EXSETSEL, 0, crSave)
				Call SetCsrlOneUpDownRow(nLeng, 0)
				With strTmp
					.Clear()
					If nLeng > 0 Then
						.Append(vbCrLf)
					End If
					.Append(strStTag)
					.Append(vbCrLf)
					.Append(vbCrLf)
					.Append(strEnTag)
					strPut = .ToString
				End With
				AddString(strPut)
			End If
		Else
			Call SetCsrlOneUpDownRow(nLeng, 0)
			With strTmp
				.Clear()
				If nLeng > 0 Then
					.Append(vbCrLf)
				End If

				.Append(strStTag)
				.Append(vbCrLf)
				.Append(vbCrLf)
				.Append(strEnTag)
				strPut = .ToString
			End With
			AddString(strPut)
		End If
	End Sub

	''' <summary>
	''' 結果状態を取得する
	''' </summary>
	''' <returns>結果状態</returns>
	Public ReadOnly Property EndState As Short
		Get
			Return m_nEndState
		End Get
	End Property

	'バッファ再読み込み
	Private Sub ReReadBuffer()
		mtTxtCtrl.buf.Clear()
		' Clears mtTxtCtrl.buf and refills it with the report file's lines, read as Shift_JIS.
		' ReadLine drops the line endings.
		Using m As New System.IO.StreamReader(g_strPrnFile, System.Text.Encoding.GetEncoding("shift_jis"))
			While m.Peek >= 0
				Dim buff As String = m.ReadLine()
				mtTxtCtrl.buf.Add(buff)
			End While
		End Using
	End Sub

	'リッチテキストボックスから画像リストを作成する
	Private Sub ReadImgList()
		Dim nStart As Integer
		Dim nEnd As Integer
		Dim strTmp As String
		Dim strFile As String
		Dim i As Integer
		Dim strRoot As String = ""
		Dim savedir As String = ""
		Dim curdir As String = ""
		Dim temp As Integer = 0

		' The current drive and directory are switched to the report's folder, so that image names
		' relative to it resolve in File.Exists and CreateImage.
		strRoot = System.IO.Path.GetPathRoot(g_strPrnFilePath)
		ChDir(strRoot)
		ChDrive(strRoot.Substring(0, 1))
		ChDir(g_strPrnFilePath)

		m_ImgList.Clear()
		m_nImgCnt = 0

		With rtbEdit
			Dim strSrc As String = .Text
			nStart = 1
			nEnd = 0
			While True
				' Positions are 1-based, so 0 means not found. The search ignores case by working
				' on a lowercased copy, and each new search starts just after the previous ">".
				' For example, "<img a>" at index 0 gives nStart 1 and nEnd 7, and the tag text is
				' Substring(0, 7).
				nStart = strSrc.ToLowerInvariant.IndexOf("<img", nEnd + 1 - 1) + 1
				If nStart <= 0 Then
					Exit While
				End If
				nEnd = strSrc.IndexOf(">", nStart + 1 - 1) + 1
				' A tag not yet closed (e.g. while typing) names no file, and no tag follows it.
				If nEnd <= 0 Then
					Exit While
				End If
				strTmp = strSrc.Substring(nStart - 1, nEnd - nStart + 1)
				strFile = GetImgFileName(strTmp)

				' Tags naming a missing file are skipped, and a file named twice is listed once.
				If System.IO.File.Exists(strFile) Then
					If m_ImgList.IndexOf(strFile) < 0 Then
						m_ImgList.Add(strFile)
					End If
				End If
			End While
		End With

		With vsfGrap
			.Redraw = True
			.Cols.Count = 1
			' The grid gets one column and one row per image. Rows take the column's default size,
			' so each cell starts square before StrechImage fits the pictures.
			.Rows.Count = m_ImgList.Count
			If m_ImgList.Count > 0 Then
				.Rows.DefaultSize = .Cols.DefaultSize
				For i = 0 To m_ImgList.Count - 1
					.SetCellImage(i, 0, CreateImage(m_ImgList(i)))
				Next
			End If
		End With
		m_nImgCnt = m_ImgList.Count
		' m_nImgCnt must be set before this call, because StrechImage loops over it.
		StrechImage()
	End Sub

	'行数の変更をチェックして、ツリーの行番号を調整
	Private Sub RowChangeCheck()
		Dim r As Integer
		Dim i As Integer
		Dim nNo As Integer
		Dim nNo2 As Integer
		Dim nRc As Integer
		Dim nLine(1) As Integer
		Dim wstr As String

		Dim tn As TreeNode
		Dim sb As New System.Text.StringBuilder

		' Until a positive line count is stored there is nothing to compare with, and an unchanged
		' count means no heading line moved.
		If m_nLineCount <= 0 Then
			Return
		End If
		nRc = rtbEdit.Lines.Length
		If m_nLineCount = nRc Then
			Return
		End If

		' The lines come from the selection as last stored by rtbEdit_SelectionChanged. Nodes at
		' or below the first selected line are shifted by the difference in line count.
		nLine(0) = rtbEdit.GetLineFromCharIndex(m_nSelMin)
		If m_nSelMin = m_nSelMax Then
			nLine(1) = nLine(0)
		Else
			nLine(1) = rtbEdit.GetLineFromCharIndex(m_nSelMax)
		End If

		With tvOutline
			' 子の見出しのノードも順に並べて見る
			Dim tns As New List(Of TreeNode)(.Nodes.Cast(Of TreeNode)())
			' tns grows while it is walked, so every node at every depth is visited once, level by
			' level.
			i = 0
			Do While i < tns.Count
				tn = tns(i)
				tns.AddRange(tn.Nodes.Cast(Of TreeNode)())
				wstr = tn.Name
				r = wstr.IndexOf("|", 0) + 1
				' Every node Name must start with an integer line index followed by "|", or Parse
				' throws.
				nNo2 = Integer.Parse(wstr.Substring(0, r - 1))
				If nNo2 >= nLine(0) Then
					nNo2 = nNo2 + (nRc - m_nLineCount)
					wstr = Trim(CStr(nNo2)) + "|" + Mid(wstr, InStr(1, wstr, "|", vbBinaryCompare) + 1)
					tn.Name = wstr
				End If
				i = i + 1
			Loop
		End With
		m_nLineCount = nRc
	End Sub

	'キャレットを上の行または現在の行の末尾へ移動し、その行の長さを返す
	Private Sub SetCsrlOneUpDownRow(ByRef nLeng As Integer, ByVal nUpDown As Short)
		Dim cr As CHARRANGE
		Dim nCsrl As Integer
		Dim nFindLine As Integer
		Dim nRet As Integer
		Dim nLineNo As Integer

		nLineNo = SendMessage(rtbEdit.Handle.ToInt32, EM_LINEINDEX, -1, 0)
		If cr.cpMin <> cr.cpMax Then
			cr.cpMax = cr.cpMin
			nRet = SendMessage(rtbEdit.Handle.ToInt32, EM_EXSETSEL, 0, cr)
		End If
		nCsrl = SendMessage(rtbEdit.Handle.ToInt32, EM_LINEFROMCHAR, -1, 0)
		If nUpDown = 0 Then
			If nCsrl > 0 Then
				nCsrl = nCsrl - 1
			End If
		End If
		nFindLine = SendMessage(rtbEdit.Handle.ToInt32, EM_LINEINDEX, nCsrl, 0)
		nLeng = SendMessage(rtbEdit.Handle.ToInt32, EM_LINELENGTH, nFindLine, 0)
		cr.cpMin = nFindLine + nLeng
		cr.cpMax = nFindLine + nLeng
		Call SendMessage(rtbEdit.Handle.ToInt32, EM_EXSETSEL, 0, cr)
	End Sub

	'画像の倍率を合わせる
	Private Sub StrechImage()
		Dim w As Double
		Dim h As Double
		Dim cw As Double
		Dim ch As Double
		Dim rat As Double
		Dim i As Integer
		Dim imgTmp As Image
		Dim bm As Bitmap
		Dim g As Graphics
		Dim strRoot As String = ""
		Dim savedir As String = ""
		Dim temp As Integer = 0

		' The working directory is switched to the report folder so relative image paths load. The
		' drive's previous current directory is restored at the end.
		If m_nImgCnt <= 0 Then
			Return
		End If

		strRoot = System.IO.Path.GetPathRoot(g_strPrnFilePath)
		savedir = CurDir(strRoot.Substring(0, 1))
		ChDir(g_strPrnFilePath)

		With vsfGrap
			cw = .Cols(0).Width
			ch = .Rows(0).Height
		End With
		For i = 0 To m_nImgCnt - 1
			imgTmp = CreateImage(m_ImgList(i))
			' The longer side is fitted to the cell. A 400x200 image in a 100x100 cell gets rat
			' 0.25 and becomes 100x50; a 200x400 image becomes 50x100.
			If imgTmp.Height > imgTmp.Width Then
				rat = ch / imgTmp.Height
			Else
				rat = cw / imgTmp.Width
			End If
			w = imgTmp.Width * rat
			h = imgTmp.Height * rat
			' Each image is loaded again from its file and drawn at the new size into a new
			' bitmap, which replaces the cell's image.
			bm = New Bitmap(CInt(w), CInt(h))
			g = Graphics.FromImage(bm)
			g.DrawImage(imgTmp, 0, 0, CInt(w), CInt(h))
			imgTmp.Dispose()
			g.Dispose()

			With vsfGrap
				.SetCellImage(i, 0, bm)
			End With
		Next

		ChDir(savedir)
	End Sub

	'エディットツールを更新する
	Private Sub UpDateEditTool()
		' Nothing is done before Load has created the palette. Otherwise the palette is handed the
		' box to update itself from.
		If mEditTool IsNot Nothing Then
			mEditTool.UpdateWindow(rtbEdit)
		End If
	End Sub

	'閉じるメニュー処理
	Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub

	'ヘルプメニューのクリック
	Private Sub cmdHelp_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdHelp.Click
		' The help index is shown only when the file given through HelpFile exists; otherwise the
		' click does nothing.
		If Not System.IO.File.Exists(g_strHelpFile) Then
			Exit Sub
		End If
		System.Windows.Forms.Help.ShowHelpIndex(Me, g_strHelpFile)
	End Sub

	'開く
	Private Sub cmdOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cdmOpen.Click
		Dim st As String = Nothing
		Dim sb As New System.Text.StringBuilder

		' ファイルオープン
		st = OnExport(dlgFileOpen, -2)
		Select Case st
			Case ""
			Case Else
				With sb
					.Clear()
					.Append(".")
					.Append(System.IO.Path.GetExtension(st).ToLower)
					st = .ToString
				End With
		End Select
	End Sub

	Private Sub CmdSave_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdSave.Click
		Dim strTmp As String
		Dim sb As New System.Text.StringBuilder

		strTmp = OnExport(dlgFileSave, 4)
	End Sub

	Private Sub frmEdit_Activated(sender As Object, e As EventArgs) Handles Me.Activated
		If m_bToolMove Then
			Return
		End If

		'リッチテキストボックスの変更データ枚数を０に設定する
		SendMessage(rtbEdit.Handle.ToInt32, EM_SETMODIFY, 0, 0)
		m_bToolMove = True
	End Sub

	Private Sub frmEdit_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

		m_bToolMove = False
		m_nEndState = 0
		m_nLineCount = 0

		'帳票ファイルパスを受け取る
		g_strPrnFile = PrnFileName

		'帳票ファイルディレクトリの取得
		g_strPrnFilePath = System.IO.Path.GetDirectoryName(g_strPrnFile)

		'リッチテキストボックスにファイルをロード
		With rtbEdit
			' The whole file is read as Shift_JIS, the same encoding used when it is written back.
			.Text = System.IO.File.ReadAllText(g_strPrnFile, System.Text.Encoding.GetEncoding("shift_jis"))
			' A right margin ten times the box width keeps lines from wrapping at the box's edge.
			.RightMargin = rtbEdit.Width * 10
		End With

		'ヘルプファイルパスを受け取る
		g_strHelpFile = HelpFile

		'アウトラインツリーの作成
		Call CreateOutLineTree()

		'画像リストの作成
		Call ReadImgList()


		'編集ツールのロード
		mEditTool = New frmEditTool
		With mEditTool
			' m_CallerHandle gets this form's window handle.
			.m_CallerHandle = MyBase.Handle
		End With

		Call UpDateEditTool()

		With Me
			.WindowState = FormWindowState.Maximized
		End With
		' The palette is shown once the modal loop runs: ShowDialog disables every form already
		' open when Load is over (Mono), and the palette would ignore every click.
		Me.BeginInvoke(New Action(Sub()
									  mEditTool.Show(Me)
									  With Me
										  mEditTool.SetBounds(.Width - .vsfGrap.Width - mEditTool.Width, .cbEdit.Top + .cbEdit.Height * 2, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
									  End With
									  ' The palette shown last has taken the keyboard: it goes back to the text.
									  rtbEdit.Focus()
								  End Sub))

		' リッチテキストボックの行数を取得
		With Me
			' The result becomes m_nLineCount, the base that RowChangeCheck compares
			' rtbEdit.Lines.Length with.
			m_nLineCount = SendMessage(rtbEdit.Handle.ToInt32, 186, 0, 0)
		End With
	End Sub

	Private Sub frmEdit_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
		Dim nRes As Short
		' Only UserClosing runs the check. Every other close reason closes without asking and
		' without writing.
		Select Case e.CloseReason
			Case CloseReason.ApplicationExitCall
			Case CloseReason.FormOwnerClosing
			Case CloseReason.MdiFormClosing
			Case CloseReason.None
			Case CloseReason.TaskManagerClosing
			Case CloseReason.UserClosing

				' A result of 0 (Cancel) keeps the form open. A result of 1 writes the text again
				' and sets EndState to 1, while -1 leaves EndState at 0. In the last two cases the
				' palette is closed and disposed.
				nRes = ChangeCheck()
				If nRes = 0 Then
					e.Cancel = True
					Exit Sub
				ElseIf nRes = 1 Then
					m_nEndState = 1
					With rtbEdit
						System.IO.File.WriteAllText(g_strPrnFile, String.Join(vbCrLf, .Lines), System.Text.Encoding.GetEncoding("shift_jis"))
					End With
				Else
					m_nEndState = 0
				End If
				With mEditTool
					.Close()
					.Dispose()
				End With
		End Select
	End Sub

	Private Sub frmEdit_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
	End Sub

	Private Sub mEditTool_InsBR() Handles mEditTool.InsBR
		Dim cr As CHARRANGE
		Dim nCsrl As Integer
		Dim nRet As Integer
		Dim hWnd As Integer

		' nCsrl is the first offset of the caret's line, taken before the selection is collapsed
		' to its start. <BR> then goes at that line's end; for example, a line starting at 30 with
		' length 8 gives offset 38.
		nCsrl = SendMessage(rtbEdit.Handle.ToInt32, EM_LINEINDEX, -1, 0)
		nRet = SendMessage(rtbEdit.Handle.ToInt32, EM_EXGETSEL, 0, cr)
		If cr.cpMin <> cr.cpMax Then
			cr.cpMax = cr.cpMin
			nRet = SendMessage(rtbEdit.Handle.ToInt32, EM_EXSETSEL, 0, cr)
		End If

		hWnd = rtbEdit.Handle.ToInt32
		cr.cpMin = nCsrl + SendMessage(hWnd, EM_LINELENGTH, -1, 0)
		cr.cpMax = cr.cpMin
		nRet = SendMessage(rtbEdit.Handle.ToInt32, EM_EXSETSEL, 0, cr)

		AddString("<BR>")
		UpDateEditTool()
	End Sub

	Private Sub mEditTool_InsImg() Handles mEditTool.InsImg

		Dim nLeng As Integer
		Dim frm As frmImgIns
		Dim strFname As String = ""
		Dim strSize As String = ""
		Dim strPut As String
		Dim nRtn As Short
		Dim strAlign As String = ""
		Dim sb As New System.Text.StringBuilder

		frm = New frmImgIns
		With frm
			.ShowDialog()
			' EndState 0 means the dialog was cancelled and nothing is inserted. The dialog's
			' values are read before it is disposed.
			nRtn = .EndState
			If nRtn <> 0 Then
				strFname = .ImgFileName
				strSize = .ImgScale
				strAlign = .ImgAlign
			End If
			.Dispose()
		End With

		If nRtn = 0 Then
			Return
		End If

		Call SetCsrlOneUpDownRow(nLeng, 0)

		With sb
			.Clear()
			If nLeng > 0 Then
				.Append(vbCrLf)
			End If
			' This produces, on its own line, a tag such as <IMG SRC="a.png", ALIGN=..., SIZE
			' =...>, using the align and size text exactly as the dialog returned it.
			.Append("<IMG SRC=")
			.Append(Chr(34))
			.Append(strFname)
			.Append(Chr(34))
			.Append(",")
			.Append(" ALIGN=")
			.Append(strAlign)
			.Append(",")
			.Append(" SIZE =")
			.Append(strSize)
			.Append(">")
			strPut = .ToString
		End With

		AddString(strPut)
		UpDateEditTool()
	End Sub

	Private Sub mEditTool_InsIndent() Handles mEditTool.InsIndent
		Dim nLeng As Integer
		Dim sb As New System.Text.StringBuilder
		Dim strPut As String

		' Like the other one-line tags, the indent tag goes on its own line after the line above
		' the caret.
		Call SetCsrlOneUpDownRow(nLeng, 0)
		With sb
			.Clear()
			If nLeng > 0 Then
				.Append(vbCrLf)
			End If
			.Append("<INDENT NO=0>")
			strPut = .ToString
		End With
		AddString(strPut)
		UpDateEditTool()
	End Sub

	Private Sub mEditTool_InsMath() Handles mEditTool.InsMath
		Dim cr As CHARRANGE
		Dim c As CHARRANGE
		Dim nLeng As Integer
		Dim nCsrl As Integer
		Dim nFindLine As Integer
		Dim nRet As Integer
		Dim hWnd As Integer
		Dim sb As New System.Text.StringBuilder
		Dim strPut As String

		hWnd = rtbEdit.Handle.ToInt32
		Call SendMessage(hWnd, EM_EXGETSEL, 0, cr)

		' The selection start is kept in nFindLine, and the selection is collapsed onto it.
		nFindLine = cr.cpMin
		If cr.cpMin <> cr.cpMax Then
			cr.cpMax = cr.cpMin
			hWnd = rtbEdit.Handle.ToInt32
			Call SendMessage(hWnd, EM_EXSETSEL, 0, cr)
		End If

		hWnd = rtbEdit.Handle.ToInt32
		' nCsrl is then used as a line number: one less unless it is 0. The caret goes to that
		' line's end and nLeng takes its length, as SetCsrlOneUpDownRow does with nUpDown 0.
		nCsrl = SendMessage(hWnd, 1078, 0, nFindLine)
		If nCsrl > 0 Then
			nCsrl = nCsrl - 1
		End If
		hWnd = rtbEdit.Handle.ToInt32
		nFindLine = SendMessage(hWnd, EM_LINEINDEX, nCsrl, 0)
		nLeng = SendMessage(hWnd, EM_LINELENGTH, nFindLine, 0)
		c.cpMin = nFindLine + nLeng
		c.cpMax = nFindLine + nLeng
		hWnd = rtbEdit.Handle.ToInt32
		nRet = SendMessage(hWnd, EM_EXSETSEL, 0, c)

		With sb
			.Clear()
			If nLeng > 0 Then
				.Append(vbCrLf)
			End If
			' The inserted block is three lines: <MATH>, a <BOX><OVER></BOX> line, and </MATH>.
			.Append("<MATH>")
			.Append(vbCrLf)
			.Append("<BOX><OVER></BOX>")
			.Append(vbCrLf)
			.Append("</MATH>")
			strPut = .ToString
		End With

		AddString(strPut)
		UpDateEditTool()
	End Sub

	Private Sub mEditTool_InsOutline() Handles mEditTool.InsOutline
		Dim nLeng As Integer
		Dim frm As frmOutlineIns
		Dim strPut As String
		Dim nRtn As Short
		Dim strText As String = ""
		Dim nLevel As Short = Nothing
		Dim sb As New System.Text.StringBuilder

		frm = New frmOutlineIns
		With frm
			.ShowDialog()
			nRtn = .EndState
			' Text and level are read only when EndState is not 0. The tag then becomes, for
			' example, "<OUTLINE, LEVEL=2>text</OUTLINE>" on its own line.
			If nRtn <> 0 Then
				strText = .ResText
				nLevel = .ResLevel
			End If
			.Dispose()
		End With
		frm = Nothing

		If nRtn = 0 Then
			Return
		End If

		Call SetCsrlOneUpDownRow(nLeng, 0)

		With sb
			.Clear()
			If nLeng > 0 Then
				.Append(vbCrLf)
			End If

			.Append("<OUTLINE, LEVEL=")
			.Append(String.Format("{0}", nLevel))
			.Append(">")
			.Append(strText)
			.Append("</OUTLINE>")
			strPut = .ToString
		End With

		AddString(strPut)
		UpDateEditTool()
	End Sub

	Private Sub mEditTool_InsPre() Handles mEditTool.InsPre
		' <pre> and <protect> are block tags that RowArrange puts on their own lines; <sub>, <sup>
		' and <udl> are inline tags placed by ChrArrange.
		Call RowArrange("<pre>", "</pre>")
	End Sub

	Private Sub mEditTool_InsProtect() Handles mEditTool.InsProtect
		Call RowArrange("<protect>", "</protect>")
	End Sub

	Private Sub mEditTool_InsRP() Handles mEditTool.InsRP
		Dim nLeng As Integer
		Dim strPut As String
		Dim sb As New System.Text.StringBuilder
		Dim ans As Integer

		Call SetCsrlOneUpDownRow(nLeng, 0)
		With sb
			.Clear()
			If nLeng > 0 Then
				.Append(vbCrLf)
			End If
			.Append("<RP>")
			strPut = .ToString
		End With
		AddString(strPut)
		UpDateEditTool()
	End Sub

	Private Sub mEditTool_InsSub() Handles mEditTool.InsSub
		Call ChrArrange("<sub>", "</sub>")
	End Sub

	Private Sub mEditTool_InsSuper() Handles mEditTool.InsSuper
		Call ChrArrange("<sup>", "</sup>")
	End Sub

	Private Sub mEditTool_InsTable() Handles mEditTool.InsTable

		Dim cr As CHARRANGE
		Dim ft As FINDTEXT

		Dim frmTbl As frmTable
		Dim frmIni As frmTableInit
		Dim istr As Integer
		Dim eStr As Integer
		Dim istr2 As Integer
		Dim eStr2 As Integer
		Dim nPos As Integer
		Dim eFlg As Boolean
		Dim tstr As String
		Dim ans As Integer
		Dim i As Short
		Dim nLeng As Integer
		Dim strPut As String
		Dim sb As New System.Text.StringBuilder

		'テーブルの定義開始・終了位置を得る
		Call SendMessage(rtbEdit.Handle.ToInt32, EM_EXGETSEL, 0, cr)
		' nPos is the caret or the selection start. The loop below keeps the last result at or
		' before it.
		nPos = cr.cpMin
		istr = 0

		ft.chrg.cpMax = SendMessage(rtbEdit.Handle.ToInt32, 14, 0, 0)
		ft.strText = "<TABLE"
		istr2 = 0

		Do
			' Each accepted result moves the start to one past it, and a negative result or one
			' past nPos ends the loop. eStr is then -1 if nothing was accepted, else istr2 - 1,
			' because True is -1 in VB, so (istr2 > 0) * -1 is 1. For example, results at 10 and
			' 50 with nPos 60 leave eStr at 50.
			ft.chrg.cpMin = istr2
			eStr = SendMessage(rtbEdit.Handle.ToInt32, 1080, istr, ft)
			If eStr < 0 Or eStr > nPos Then
				If istr2 = 0 Then
					eStr = -1
				Else
					eStr = istr2 - (istr2 > 0) * -1
				End If
				Exit Do
			Else
				istr2 = eStr + 1
			End If
		Loop

		eStr2 = -1
		If eStr >= 0 Then
			istr = 0
			ft.chrg.cpMin = eStr
			ft.chrg.cpMax = SendMessage(rtbEdit.Handle.ToInt32, 14, 0, 0)
			ft.strText = "</TABLE>"
			' eStr2 is moved past the 8 characters of "</TABLE>". It stays -1 when eStr is -1 or
			' no result is found.
			eStr2 = SendMessage(rtbEdit.Handle.ToInt32, 1080, istr, ft)
			If eStr2 >= 0 Then
				eStr2 = eStr2 + Len(ft.strText)
			End If
		End If

		eFlg = False
		tstr = ""
		' The caret counts as inside a table when it lies between eStr and eStr2. With both at -1,
		' this never holds for a caret at 0 or later.
		If eStr <= nPos And nPos <= eStr2 Then
			cr.cpMin = eStr
			' The selection shown to the user, and taken as tstr, reaches one character past
			' "</TABLE>".
			cr.cpMax = eStr2 + 1
			Call SendMessage(rtbEdit.Handle.ToInt32, EM_EXSETSEL, 0, cr)
			ans = MessageBox.Show("選択された表を変更しますか？", "表の挿入", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
			If ans = MsgBoxResult.No Then
				cr.cpMin = nPos
				cr.cpMax = nPos
				Call SendMessage(rtbEdit.Handle.ToInt32, EM_EXSETSEL, 0, cr)
				Call rtbEdit.Focus()
			Else
				eFlg = True
				tstr = rtbEdit.SelectedText
			End If
		Else
			' Outside any table, eStr becomes the caret position, where the new table is placed.
			eStr = nPos
		End If

		' With no table text yet (a new table, or the user declined to change the one found),
		' frmTableInit supplies the starting code, and cancelling it ends the handler.
		If tstr = "" Then
			frmIni = New frmTableInit
			With frmIni
				.ShowDialog()
				i = .EndState
				If i <> 0 Then
					tstr = .TableStr
				End If
				.Dispose()
			End With
			frmIni = Nothing
			If i = 0 Then
				Exit Sub
			End If
		End If

		frmTbl = New frmTable
		With frmTbl
			' frmTable gets the code and TableAnalyz runs before the form is shown. The edited
			' code is taken back only when EndState is not 0.
			.Code = tstr
			.TableAnalyz()
			.ShowDialog()
			i = .EndState
			If i <> 0 Then
				tstr = .Code
			End If
			.Dispose()
		End With
		frmTbl = Nothing

		If i <> 0 Then
			If eFlg Then
				cr.cpMin = eStr
				' Up to the end of "</TABLE>" only: the table code written back has no line break after it.
				cr.cpMax = eStr2
				Call SendMessage(rtbEdit.Handle.ToInt32, EM_EXSETSEL, 0, cr)
				rtbEdit.SelectedText = tstr
			Else
				' A new table goes after the line above eStr, on a new line when that line is not
				' empty.
				cr.cpMin = eStr
				cr.cpMax = eStr
				Call SendMessage(rtbEdit.Handle.ToInt32, EM_EXSETSEL, 0, cr)
				Call SetCsrlOneUpDownRow(nLeng, 0)

				With sb
					.Clear()
					If nLeng > 0 Then
						.Append(vbCrLf)
					End If
					.Append(tstr)
					strPut = .ToString
				End With

				AddString(strPut)
			End If
		End If

		UpDateEditTool()
	End Sub

	Private Sub mEditTool_InsUnderLine() Handles mEditTool.InsUnderLine
		Call ChrArrange("<udl>", "</udl>")
	End Sub

	Private Sub mEditTool_OnCopy() Handles mEditTool.OnCopy
		Dim nRet As Integer
		nRet = SendMessage(rtbEdit.Handle.ToInt32, 769, 0, 0)
		' Each palette action ends by handing the box to the palette again through UpDateEditTool.
		UpDateEditTool()
	End Sub

	Private Sub mEditTool_OnCut() Handles mEditTool.OnCut
		Dim nRet As Integer
		nRet = SendMessage(rtbEdit.Handle.ToInt32, 768, 0, 0)
		UpDateEditTool()
	End Sub

	Private Sub mEditTool_OnFind() Handles mEditTool.OnFind
		Dim frm As frmFind
		frm = New frmFind
		With frm
			' The find dialog works directly on rtbEdit and is shown modally.
			.m_Rtb = rtbEdit
			.ShowDialog()
			.Dispose()
		End With
		frm = Nothing
	End Sub

	Private Sub mEditTool_OnPaste() Handles mEditTool.OnPaste
		Dim nRet As Integer
		nRet = SendMessage(rtbEdit.Handle.ToInt32, 770, 0, 0)
		UpDateEditTool()
	End Sub

	Private Sub mEditTool_OnRedo() Handles mEditTool.OnRedo
		Dim nRet As Integer
		nRet = SendMessage(rtbEdit.Handle.ToInt32, EM_REDO, 0, 0)
		UpDateEditTool()
	End Sub

	Private Sub mEditTool_OnUndo() Handles mEditTool.OnUndo
		Dim nRet As Integer
		nRet = SendMessage(rtbEdit.Handle.ToInt32, EM_UNDO, 0, 0)
		UpDateEditTool()
	End Sub

	Private Sub rtbEdit_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rtbEdit.TextChanged
		' The tree's line numbers are corrected before the palette is updated.
		RowChangeCheck()
		UpDateEditTool()
	End Sub

	Private Sub rtbEdit_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rtbEdit.SelectionChanged
		Dim c As CHARRANGE
		With rtbEdit
			Call SendMessage(.Handle.ToInt32, EM_EXGETSEL, 0, c)
			m_nSelMin = .SelectionStart
			' m_nSelMax is the start plus the length of the selected text; for example, start 20
			' with 5 characters selected gives 25.
			m_nSelMax = m_nSelMin + .SelectedText.Length
			UpDateEditTool()
		End With
	End Sub

	''' <summary>
	''' Rebuilds the image list and grid from the current text, for example after image tags were
	''' edited.
	''' </summary>
	Private Sub RENEWAL_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RENEWAL.Click
		'画像リストの作成
		Call ReadImgList()
	End Sub

	Private Sub vsfGrap_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles vsfGrap.MouseClick
		With vsfGrap
			' The export menu opens only on a right click, and only while the grid has a valid
			' selection.
			If Not .Selection.IsValid Then Exit Sub

			If e.Button = Windows.Forms.MouseButtons.Right Then
				Call mnuExp.Show(vsfGrap, New System.Drawing.Point(e.X, e.Y))
			End If
		End With
	End Sub

	'エクスポート
	Private Sub エクスポートToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles エクスポートToolStripMenuItem.Click

		Dim strFname As String
		Dim strOname As String
		Dim FilterIndex As Integer
		Dim vImg As Image
		Dim strOgmSub As String
		Dim strPngSub As String
		Dim strJpegSub As String
		Dim strBmpSub As String
		Dim strTmp As String
		Dim bm As Bitmap
		Dim g As Graphics
		Dim dlgRes As DialogResult

		Dim sb As New System.Text.StringBuilder

		With vsfGrap
			' Selection.r1 is the selected row, which is the same index in m_ImgList because rows
			' were filled in list order.
			strFname = m_ImgList(.Selection.r1)
		End With

		strOname = ""

		vImg = CreateImage(strFname)

		strOgmSub = ""
		strPngSub = "*.PNG"
		strJpegSub = "*.JPG"
		strBmpSub = "*.BMP"

		With sb
			.Clear()

			' Only EMF and WMF sources get a pattern for the original-format entry; for other
			' formats that pattern stays empty.
			If vImg.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Emf) Then
				strOgmSub = "*.EMF"
			ElseIf vImg.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Wmf) Then
				strOgmSub = "*.WMF"
			End If

			.Append("オリジナル形式|")
			.Append(strOgmSub)
			.Append("|PNGイメージ|")
			.Append(strPngSub)
			.Append("|JPegイメージ|")
			.Append(strJpegSub)
			.Append("|Bitmapイメージ|")
			.Append(strBmpSub)
		End With

		With dlgFileSave
			.Title = "画像エクスポート"
			.Filter = sb.ToString
			.CheckPathExists = True

			.RestoreDirectory = True  'フォルダ環境の復元

			.InitialDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
			.FileName = System.IO.Path.GetFileNameWithoutExtension(strFname)

			dlgRes = .ShowDialog
			strOname = .FileName
			' FileName is read before the cancel check. Cancelling disposes the loaded image and
			' leaves the handler.
			If dlgRes = Windows.Forms.DialogResult.Cancel Then
				vImg.Dispose()
				Exit Sub
			End If

			' Filter 1 copies the source file unchanged, overwriting the target, unless the target
			' is the same path.
			If .FilterIndex = 1 Then
				If strFname <> strOname Then
					System.IO.File.Copy(strFname, strOname, True)
				End If
			Else
				'GDI+ Bitmap を作成
				bm = New Bitmap(vImg.Width, vImg.Height)
				g = Graphics.FromImage(bm)
				g.Clear(Color.White)

				'画像を描画する
				g.DrawImage(vImg, 0, 0, vImg.Width, vImg.Height)
				Select Case .FilterIndex
					Case 2  '"PNGイメージ"
						'PNG形式で保存する
						bm.Save(strOname, System.Drawing.Imaging.ImageFormat.Png)
					Case 3  '"JPegイメージ"
						'JPEG形式で保存する
						bm.Save(strOname, System.Drawing.Imaging.ImageFormat.Jpeg)
					Case 4  '"Bitmapイメージ"
						'Bitmap形式で保存する
						bm.Save(strOname, System.Drawing.Imaging.ImageFormat.Bmp)
				End Select

				g.Dispose()
				bm.Dispose()

			End If

		End With
		vImg.Dispose()
	End Sub

	Private Sub tvOutline_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvOutline.NodeMouseClick
		Dim t As Long
		Dim s As Long

		' The line is the part of the node's Name before "|", kept current by RowChangeCheck. The
		' caret goes to the first character of that line, and the box is scrolled there and
		' focused.
		t = CLng(e.Node.Name.Substring(0, e.Node.Name.IndexOf("|")))
		s = rtbEdit.GetFirstCharIndexFromLine(CInt(t))
		rtbEdit.SelectionStart = CInt(s)
		rtbEdit.ScrollToCaret()
		rtbEdit.Focus()

	End Sub

	' After a palette button has done its work the keyboard goes back to the text; the palette
	' would keep it.
	Private Sub mEditTool_Used() Handles mEditTool.OnCut, mEditTool.OnCopy, mEditTool.OnPaste, mEditTool.OnFind, mEditTool.OnUndo, mEditTool.OnRedo, mEditTool.InsSuper, mEditTool.InsSub, mEditTool.InsUnderLine, mEditTool.InsIndent, mEditTool.InsOutline, mEditTool.InsTable, mEditTool.InsImg, mEditTool.InsBR, mEditTool.InsMath, mEditTool.InsRP, mEditTool.InsProtect, mEditTool.InsPre
		rtbEdit.Focus()
	End Sub

	' A click in the text takes the keyboard back from a dialog that had it (Mono without a window
	' manager does not give it back).
	Private Sub rtbEdit_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles rtbEdit.MouseDown
		rtbEdit.Focus()
	End Sub

End Class
