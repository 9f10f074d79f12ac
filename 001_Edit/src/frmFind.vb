''' <summary>
''' Finds the string typed or chosen in cmbText inside the RichTextBox held in m_Rtb, then selects
''' and scrolls to each match in turn. A new search string goes to the top of both the shared
''' g_sFindHist list and the combo, and frmFind_Load refills the combo from that list. m_nFlg
''' carries state between clicks: 0 starts the next search at position 0, and 1 starts it at the end
''' of the current selection. A miss shows a message and resets m_nFlg to 0, so the next click
''' starts again from the top.
''' </summary>
Friend Class frmFind
	Inherits System.Windows.Forms.Form
	'=====================================================================================
	'   マクロ名            : 検索
	'   機能                : ・検索文字列を検索する。
	'
	'   備考                :
	'=====================================================================================
	
	Dim m_nFlg As Short
	''' <summary>
	''' cmdFind_Click uses this box without a null check, so it must be assigned before Find is
	''' clicked.
	''' </summary>
	Public m_Rtb As RichTextBox
	
	''' <summary>
	'''  閉じるボタン（２：OFF）
	''' </summary>
	Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		'------------------------------------------------------------------------
		Me.Close()
		
	End Sub
	
	''' <summary>
	'''  次を検索(&F)ボタン
	''' </summary>
	Private Sub cmdFind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFind.Click
		'検索文字列の入力
		If cmbText.Text = "" Then
			System.Windows.Forms.MessageBox.Show("検索する文字列を入力して下さい。", "検索", MessageBoxButtons.OK, MessageBoxIcon.Information)
			Exit Sub
		End If
		'検索リストに文字列を追加する。
		If cmbText.SelectedIndex < 0 Then
			Dim l_pos As Integer
			' Adding 1 turns a miss (-1) into 0. A hit at index 2 gives 3 and reselects item 2, so
			' the same text is never added twice.
			l_pos = cmbText.Items.IndexOf(cmbText.Text) + 1
			If l_pos > 0 Then
				cmbText.SelectedIndex = l_pos - 1
			Else
				' The newest string goes first in both lists, which keeps their indices aligned
				' with the order frmFind_Load copies.
				g_sFindHist.Insert(0, cmbText.Text)
				cmbText.Items.Insert(0, cmbText.Text)
				cmbText.SelectedIndex = 0
			End If
		End If
		With m_Rtb
			'選択範囲の開始位置
			Dim chrg As ImportLib.CHARRANGE
			chrg.cpMin = .SelectionStart
			chrg.cpMax = chrg.cpMin + .SelectedText.Length
			'ひとつ選択されている場合は最後に選択された文字列の終了位置に移動する。
			If chrg.cpMin <> chrg.cpMax Then
				chrg.cpMin = chrg.cpMax
				.SelectionLength = 0
			End If

			'検索オプションの設定
			Dim nOption As RichTextBoxFinds
			nOption = RichTextBoxFinds.None
			If chkCase.CheckState <> 0 Then
				nOption = nOption Or RichTextBoxFinds.MatchCase
			End If
			If chkWord.CheckState <> 0 Then
				nOption = nOption Or RichTextBoxFinds.WholeWord
			End If
			' At 0, the caret position is ignored and the search covers the text from its start.
			If m_nFlg = 0 Then
				'初回
				'検索する文字列の設定
				Dim findText As ImportLib.FINDTEXT
				findText.chrg.cpMin = 0
				findText.strText = cmbText.Text

				'文字列の検索
				'１発目のカーソル位置を取得します
				Dim nCurPos As Integer
				nCurPos = m_Rtb.Find(cmbText.Text, findText.chrg.cpMin, nOption)
				If nCurPos >= 0 Then
					'検索した文字列を選択する
					m_Rtb.Select(nCurPos, cmbText.Text.Length)
					m_Rtb.ScrollToCaret()
					m_nFlg = 1
				Else
					'終了先頭まで見つかりませんでした
					System.Windows.Forms.MessageBox.Show("最後まで検索しました。", "検索", MessageBoxButtons.OK, MessageBoxIcon.Information)
					m_nFlg = 0
				End If
			Else
				'２発目移行
				'選択文字の末尾から検索を行います。
				Dim findText As ImportLib.FINDTEXT
				' Begins at the end of the previous selection, so a match right after it is found too.
				findText.chrg.cpMin = chrg.cpMax
				findText.strText = cmbText.Text
				'文字列の検索
				'次のカーソル位置を取得します
				Dim nCurPos As Integer
				nCurPos = m_Rtb.Find(cmbText.Text, findText.chrg.cpMin, nOption)
				If nCurPos >= 0 Then
					'検索した文字列を選択する
					m_Rtb.Select(nCurPos, cmbText.Text.Length)
					m_Rtb.ScrollToCaret()
					m_nFlg = 1
				Else
					'終了先頭まで見つかりませんでした
					System.Windows.Forms.MessageBox.Show("最後まで検索しました。", "検索", MessageBoxButtons.OK, MessageBoxIcon.Information)
					m_nFlg = 0
				End If
			End If
		End With
	End Sub
	
	
	''' <summary>
	'''  初期処理
	''' </summary>
	Private Sub frmFind_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		'-- Variable Initialize
		Dim i As Integer
		' The reset on each load makes the first Find after the form opens start from the top.
		m_nFlg = 0
		'-- Initial Combo List
		cmbText.Items.Clear()
		For i = 0 To g_sFindHist.Count - 1
			cmbText.Items.Add(g_sFindHist.Item(i))
		Next 
	End Sub
End Class
