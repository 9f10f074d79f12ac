''' <summary>
''' Dialog that collects a column count and header, loop and footer row counts, then builds a
''' tag-style table definition from them and exposes everything through read-only properties. Load
''' resets the end state to 0 and pushes the default counts into the up-down controls. OK copies the
''' control values back and checks them. If they pass, it sets EndState to 1, stores the text from
''' CreateTableStr in TableStr and closes with DialogResult.OK. Cancel only hides the form.
''' </summary>
Friend Class frmTableInit
	Inherits System.Windows.Forms.Form
	'-- 終了状態 --
	Private m_nEndState As Short '** 0:Cancel ** 1:OK

	'--　作成　--
	Private m_nCols As Integer
	Private m_nRowsH As Integer
	Private m_nRowsL As Integer
	Private m_nRowsF As Integer

	Private m_strDef As String

	'-- プロパティ --
	'** 列数　**
	Public ReadOnly Property Cols() As Integer
		Get
			Cols = m_nCols
		End Get
	End Property
	'** ヘッダー行数　**
	Public ReadOnly Property RowsH() As Integer
		Get
			RowsH = m_nRowsH
		End Get
	End Property
	'** ループ行数　**
	Public ReadOnly Property RowsL() As Integer
		Get
			RowsL = m_nRowsL
		End Get
	End Property
	'** フッター行数　**
	Public ReadOnly Property RowsF() As Integer
		Get
			RowsF = m_nRowsF
		End Get
	End Property
	'** 表の定義　**
	Public ReadOnly Property TableStr() As String
		Get
			TableStr = m_strDef
		End Get
	End Property

	'** 終了ステータス　**
	Public ReadOnly Property EndState() As Short
		Get
			EndState = m_nEndState
		End Get
	End Property

	''' <summary>
	''' Rows are numbered consecutively from 0: header first, then loop, then footer, and every
	''' range spans columns 0 to Cols-1. With the defaults (5 columns, H=1, L=3, F=0), ROW=4 and
	''' COL=5, the header covers rows 0–0 and the loop covers rows 1–3. A section with zero rows
	''' writes no block at all.
	''' </summary>
	Private Function CreateTableStr() As String
		Dim sb As New System.Text.StringBuilder
		Dim s As String
		Dim nLast As Integer

		'** 表の開始 **
		nLast = m_nRowsH + m_nRowsL + m_nRowsF
		With sb
			s = String.Format("<TABLE ROW={0}, COL={1}>", nLast, m_nCols)
			.Clear()
			.Append(s)
			.Append(vbCrLf)
		End With

		'** 全体 **
		With sb
			s = String.Format("  <COLWIDTH=10, SCOL=0, ECOL={0}>", m_nCols - 1)
			.Append(s)
			.Append(vbCrLf)
		End With

		'** ヘッダー **
		If m_nRowsH > 0 Then
			s = String.Format("    <TL=11, SROW=0, SCOL=0, EROW={0}, ECOL={1}>", m_nRowsH - 1, m_nCols - 1)
			With sb
				.Append("  <HEADER>")
				.Append(vbCrLf)
				.Append(s)
				.Append(vbCrLf)
				.Append("  </HEADER>")
				.Append(vbCrLf)
			End With
		End If

		'** ループ **
		If m_nRowsL > 0 Then
			s = String.Format("    <TL=11, SROW={0}, SCOL=0, EROW={1}, ECOL={2}>", m_nRowsH, m_nRowsH + m_nRowsL - 1, m_nCols - 1)
			With sb
				.Append("  <LOOP>")
				.Append(vbCrLf)
				.Append(s)
				.Append(vbCrLf)
				.Append("  </LOOP>")
				.Append(vbCrLf)
			End With

		End If

		'** フッター **
		If m_nRowsF > 0 Then
			s = String.Format("    <TL=11, SROW={0}, SCOL=0, EROW={1}, ECOL={2}>", m_nRowsH + m_nRowsL, m_nRowsH + m_nRowsL + m_nRowsF - 1, m_nCols - 1)
			With sb
				.Append("  <FOTTER>")
				.Append(vbCrLf)
				.Append(s)
				.Append(vbCrLf)
				.Append("  </FOTTER>")
				.Append(vbCrLf)
			End With
		End If

		'** 表の終了　**
		With sb
			.Append("</TABLE>")
			CreateTableStr = .ToString
		End With

	End Function

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
		Me.Hide()

	End Sub

	Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
		'** パラメータのセット　**
		m_nCols = udCOls.Value
		m_nRowsH = udRowH.Value
		m_nRowsL = udRowL.Value
		m_nRowsF = udRowF.Value

		' Rejects a zero column count or a zero total row count. The early Return leaves EndState
		' and TableStr unchanged and keeps the dialog open.
		If m_nCols <= 0 Or m_nRowsH + m_nRowsF + m_nRowsL <= 0 Then
			MessageBox.Show("総行数および列数は1つ以上としてください。", "表の編集", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Return
		End If
		m_nEndState = 1

		m_strDef = CreateTableStr()

		Me.DialogResult = System.Windows.Forms.DialogResult.OK

	End Sub

	Private Sub frmTableInit_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Runs on each load, so EndState starts as Cancel until OK passes validation.
		m_nEndState = 0
		'** 初期値セット　**
		m_nCols = 5
		m_nRowsH = 1
		m_nRowsL = 3
		m_nRowsF = 0

		udCOls.Value = m_nCols
		udRowH.Value = m_nRowsH
		udRowL.Value = m_nRowsL
		udRowF.Value = m_nRowsF

	End Sub

End Class
