' Builds a table model from tagged text. ParseTable reads the opening tag's attributes for the
' row, column, outer header and outer footer counts, sizes the cell grid and side arrays, then
' scans the rest of the buffer token by token. Column-width, outer header/footer, line and cell
' tags each hand off to a helper that reads attributes through the shared cursor m_nBufPnt over
' m_strBuf and writes into the grid. Line tags met between header or footer markers widen those
' spans, and Hrows, Frows and Lrows are derived from them when the scan ends. Callers read the
' result through the read-only properties and the default Cell property, so ParseTable must run
' first, because until then the arrays are unallocated.
Option Strict Off
Option Explicit On
Imports PrinterLib.mdlTools
Friend Class CTable
	
	Private Const TABLEW_RTF As Short = 0
	Private Const TABLEW_HTML As Short = 219
	
	''' <summary>
	''' Grid size from the row and col attributes. Rows can grow at the end of ParseTable to fit the
	''' header and footer spans.
	''' </summary>
	Private m_nRows As Integer
	Private m_nCols As Integer
	''' <summary>
	''' Counts of outer header and footer rows from the table tag. They size m_pOHead and m_pOFott.
	''' </summary>
	Private m_nOHrows As Integer
	Private m_nOFrows As Integer
	
	Public Enum ENUM_TABLEALIGN
		HALIGN_LEFT = 0
		HALIGN_CENTER
		HALIGN_RIGHT
	End Enum
	''' <summary>
	''' Set from the table tag's align value. It stays left when the value is absent or
	''' unrecognised.
	''' </summary>
	Private m_nAlign As ENUM_TABLEALIGN
	
	''' <summary>
	''' Indexed (row, column), rows 0 to m_nRows-1 and columns 0 to m_nCols-1. Cells covered by a
	''' merge hold MeargeCols = -1.
	''' </summary>
	Private m_pCell(,) As CTableCell
	
	Private m_pOHead() As CTableHF
	Private m_pOFott() As CTableHF
	
	''' <summary>
	''' Per-column width from colwidth tags, 0 where none is given. Row heights are sized to Rows
	''' and set to 0 by ParseTable.
	''' </summary>
	Private m_fCellWid() As Double
	Private m_fRowHei() As Double
	
	''' <summary>
	''' Row counts of the header, loop and footer bands, worked out after the token scan at Stat1 in
	''' ParseTable.
	''' </summary>
	Private m_nHrows As Integer
	Private m_nLrows As Integer
	Private m_nFrows As Integer
	
	Private m_fTableWid As Double
	Private m_fTableHei As Double
	
	''' <summary>
	''' Buffer under parse and the 1-based cursor into it. Every parse helper reads from and
	''' advances this cursor, so each one resumes where the previous one stopped.
	''' </summary>
	Private m_strBuf As String
	Private m_nBufPnt As Integer
	
	Private m_bSup As Boolean
	Private m_bSub As Boolean
	Private m_bOver As Boolean
	Private m_bUnder As Boolean
	
	Public ReadOnly Property Hrows() As Integer
		Get
			Hrows = m_nHrows
		End Get
	End Property
	
	Public ReadOnly Property Lrows() As Integer
		Get
			Lrows = m_nLrows
		End Get
	End Property
	
	Public ReadOnly Property Frows() As Integer
		Get
			Frows = m_nFrows
		End Get
	End Property
	
	Public ReadOnly Property OHrows() As Integer
		Get
			OHrows = m_nOHrows
		End Get
	End Property
	
	Public ReadOnly Property OFrows() As Integer
		Get
			OFrows = m_nOFrows
		End Get
	End Property
	
	Public ReadOnly Property Rows() As Integer
		Get
			Rows = m_nRows
		End Get
	End Property
	
	Public ReadOnly Property Cols() As Integer
		Get
			Cols = m_nCols
		End Get
	End Property
	
	''' <summary>
	''' Returns Nothing when either index is at or beyond the grid size.
	''' </summary>
	Default Public ReadOnly Property Cell(ByVal nRow As Integer, ByVal nCol As Integer) As CTableCell
		Get
			Cell = Nothing
			If nRow < m_nRows And nCol < m_nCols Then
				Cell = m_pCell(nRow, nCol)
			End If
		End Get
	End Property
	
	''' <summary>
	''' When the table tag gave no header count, the array is never allocated and any non-negative
	''' index returns Nothing.
	''' </summary>
	Public ReadOnly Property OutHeader(ByVal nRow As Integer) As CTableHF
		Get
			OutHeader = Nothing
			If nRow < m_nOHrows Then
				OutHeader = m_pOHead(nRow)
			End If
		End Get
	End Property
	
	Public ReadOnly Property OutFotter(ByVal nRow As Integer) As CTableHF
		Get
			OutFotter = Nothing
			If nRow < m_nOFrows Then
				OutFotter = m_pOFott(nRow)
			End If
		End Get
	End Property
	
	Public ReadOnly Property CellWidth(ByVal nCol As Integer) As Double
		Get
			If nCol < m_nCols Then
				CellWidth = m_fCellWid(nCol)
			Else
				CellWidth = 0
			End If
		End Get
	End Property
	
	Private m_nProgDiv As Integer
	Private m_bProg As Boolean
	
	''' <summary>
	''' Setting any value turns m_bProg on, and it stays on for later parses.
	''' </summary>
	Public WriteOnly Property ProgDiv() As Integer
		Set(ByVal Value As Integer)
			m_nProgDiv = Value
			m_bProg = True
		End Set
	End Property
	
	''' <summary>
	''' Collapses the nine-way cell alignment to 0 for the left column, 1 for center and 2 for
	''' everything else, including right and CELLALIGN_NONE.
	''' </summary>
	Private Function GetCellHorzAlign(ByVal AL As ENUM_CELLALIGN) As Short
		If AL = mdlTableDef.ENUM_CELLALIGN.CELLALIGN_LEFT_TOP Or AL = mdlTableDef.ENUM_CELLALIGN.CELLALIGN_LEFT_MIDDLE Or AL = mdlTableDef.ENUM_CELLALIGN.CELLALIGN_LEFT_BOTTOM Then
			GetCellHorzAlign = 0
		ElseIf AL = mdlTableDef.ENUM_CELLALIGN.CELLALIGN_CENTER_TOP Or AL = mdlTableDef.ENUM_CELLALIGN.CELLALIGN_CENTER_MIDDLE Or AL = mdlTableDef.ENUM_CELLALIGN.CELLALIGN_CENTER_BOTTOM Then 
			GetCellHorzAlign = 1
		Else
			GetCellHorzAlign = 2
		End If
	End Function
	
	''' <summary>
	''' Collapses the nine-way cell alignment to 0 for top, 1 for middle and 2 for everything else,
	''' including bottom and CELLALIGN_NONE.
	''' </summary>
	Private Function GetCellVertAlign(ByVal AL As ENUM_CELLALIGN) As Short
		If AL = mdlTableDef.ENUM_CELLALIGN.CELLALIGN_CENTER_TOP Or AL = mdlTableDef.ENUM_CELLALIGN.CELLALIGN_LEFT_TOP Or AL = mdlTableDef.ENUM_CELLALIGN.CELLALIGN_RIGHT_TOP Then
			GetCellVertAlign = 0
		ElseIf AL = mdlTableDef.ENUM_CELLALIGN.CELLALIGN_CENTER_MIDDLE Or AL = mdlTableDef.ENUM_CELLALIGN.CELLALIGN_LEFT_MIDDLE Or AL = mdlTableDef.ENUM_CELLALIGN.CELLALIGN_RIGHT_MIDDLE Then 
			GetCellVertAlign = 1
		Else
			GetCellVertAlign = 2
		End If
	End Function
	
	''' <summary>
	''' Reads name=value pairs up to the closing '&gt;' or the end of the buffer. A name matches
	''' only when wStrType equals the keyword's letter count, which is also passed as the compare
	''' length. Unknown names are skipped, a non-numeric value for a known name makes CInt throw,
	''' and missing attributes leave 0.
	''' </summary>
	Private Sub ParseColWidthAttr(ByRef Width As Integer, ByRef scol As Integer, ByRef ecol As Integer)
		Dim strAtrVal As String
		Dim strAtrName As String
		Dim wStrLen As Integer
		Dim wStrType As Integer
		Dim strWord As String
		
		Width = 0
		scol = 0
		ecol = 0
		
		Do 
			strWord = StrIncPost(m_strBuf, m_nBufPnt)
			If strWord = vbNullString Then
				Exit Do
			ElseIf strWord = ">" Then 
				Exit Do
			ElseIf Not IsWhite(strWord) Then 
				' Steps back onto the non-white character just read, so ParseAttribute starts at
				' it.
				StrDecPre(m_strBuf, m_nBufPnt)
				strAtrName = ParseAttribute(m_strBuf, m_nBufPnt, wStrType)
				strAtrVal = ParseValue(m_strBuf, m_nBufPnt, wStrLen)
				
				If wStrType = 8 And Strnicmp(strAtrName, "colwidth", CShort(wStrType)) = 0 Then
					Width = CInt(strAtrVal)
				ElseIf wStrType = 4 And Strnicmp(strAtrName, "scol", CShort(wStrType)) = 0 Then 
					scol = CInt(strAtrVal)
				ElseIf wStrType = 4 And Strnicmp(strAtrName, "ecol", CShort(wStrType)) = 0 Then 
					ecol = CInt(strAtrVal)
				End If
			End If
		Loop 
		
	End Sub
	
	''' <summary>
	''' Rebuilds everything from strBuf on each call. When the row or column count is 0, negative or
	''' missing, it returns right after the attribute pass with no grid allocated.
	''' </summary>
	Public Sub ParseTable(ByVal strBuf As String)
		Dim wRow As Integer
		Dim wCol As Integer
		Dim i As Integer
		Dim Width As Integer
		Dim scol As Integer
		Dim ecol As Integer
		Dim arrang As Short
		Dim Align As ENUM_CELLALIGN
		Dim LineType As Short
		Dim srow As Integer
		Dim erow As Integer
		Dim token As Short
		Dim wStrLen As Integer
		Dim wStrType As Short
		Dim strTOH As String
		Dim strTOF As String
		Dim strTD As String
		Dim l As Integer
		Dim curpos As Integer
		Dim tstart As Integer
		
		strTOH = ""
		strTOF = ""
		strTD = ""
		
		
		If m_bProg Then
			l = 0
			tstart = mtTxtCtrl.current - m_nProgDiv
			curpos = Len(strBuf)
		End If
		
		m_strBuf = strBuf
		If Right(m_strBuf, 1) <> vbNullString Then
			m_strBuf = m_strBuf & vbNullString
		End If
		m_nBufPnt = 1
		
		' Must run first: it reads the table tag's attributes from position 1 and leaves the
		' cursor after them for the token scan.
		Call ParseTableAttr()
		
		If m_nRows <= 0 Or m_nCols <= 0 Then Exit Sub
		
		' These ReDims have no Preserve, so every element starts empty before the loops below fill
		' them.
		ReDim m_pCell(m_nRows - 1, m_nCols - 1)
		If m_nOHrows > 0 Then ReDim m_pOHead(m_nOHrows - 1)
		If m_nOFrows > 0 Then ReDim m_pOFott(m_nOFrows - 1)
		ReDim m_fCellWid(m_nCols - 1)
		ReDim m_fRowHei(m_nRows - 1)
		
		' Defaults for any cell that no td tag reaches: empty text, centered, unmerged and with no
		' lines.
		For wRow = 0 To m_nRows - 1
			For wCol = 0 To m_nCols - 1
				m_pCell(wRow, wCol) = New CTableCell
				m_pCell(wRow, wCol).Value = ""
				m_pCell(wRow, wCol).Align = ENUM_CELLALIGN.CELLALIGN_CENTER_MIDDLE
				m_pCell(wRow, wCol).MeargeCols = 0
				m_pCell(wRow, wCol).uLine = ENUM_LINESTYLE.LSTYLE_NONE
				m_pCell(wRow, wCol).bLine = ENUM_LINESTYLE.LSTYLE_NONE
				m_pCell(wRow, wCol).lLine = ENUM_LINESTYLE.LSTYLE_NONE
				m_pCell(wRow, wCol).rLine = ENUM_LINESTYLE.LSTYLE_NONE
			Next 
		Next 
		
		For i = 0 To m_nOHrows - 1
			m_pOHead(i) = New CTableHF
		Next 
		
		For i = 0 To m_nOFrows - 1
			m_pOFott(i) = New CTableHF
		Next 
		
		For i = 0 To m_nRows - 1
			m_fRowHei(i) = 0
		Next 
		
		For i = 0 To m_nCols - 1
			m_fCellWid(i) = 0
		Next 
		
		Dim tsrow As Integer
		Dim serow As Integer
		Dim tsrow1 As Integer
		Dim serow1 As Integer
		Dim bHeader As Boolean
		Dim bFotter As Boolean
		' Sentinels for the min/max of rows covered by line tags inside the header and footer
		' markers. If no such tag appears, serow - tsrow + 1 is -1997 and the band count clamps to
		' 0.
		tsrow = 999
		serow = -999
		tsrow1 = 999
		serow1 = -999
		bHeader = False
		bFotter = False
		m_nFrows = 0
		m_nHrows = 0
		m_nLrows = 0
		
Stat0: 
		token = GetToken(m_strBuf, m_nBufPnt, wStrType, wStrLen, strTD)
		
		Select Case token
			' WHITESPACE is skipped and ENDDATA ends the scan. Every other token loops back for the next one.
			Case WHITESPACE
				GoTo Stat0
			Case ENDDATA
				GoTo Stat1
			Case TAG_TABLE
				If wStrType <> 0 Then
					SwallowAttributes(m_strBuf, m_nBufPnt)
					GoTo Stat1
				End If
			' The same push-back-then-step sequence comes before each helper that parses its own
			' attributes (TOH, TOF, TL and the wStrType 0 TD).
			Case TAG_COLWIDTH
				UnGetToken(m_nBufPnt, wStrLen)
				StrIncPre(m_strBuf, m_nBufPnt)
				Call ParseColWidthAttr(Width, scol, ecol)
				' A reversed range is accepted by swapping. Example: scol=4, ecol=2 sets columns 2
				' to 4. Columns outside the table are ignored.
				If scol > ecol Then
					Call Swap(scol, ecol)
				End If
				For i = maxi(scol, 0) To mini(ecol, m_nCols - 1)
					m_fCellWid(i) = Width
				Next 
			Case TAG_TOH
				UnGetToken(m_nBufPnt, wStrLen)
				StrIncPre(m_strBuf, m_nBufPnt)
				Call ParseTohAttr(strTOH, Align, wRow)
				' Rows at or past the outer header count are parsed but dropped.
				If wRow < m_nOHrows Then
					m_pOHead(wRow).Value = strTOH
					m_pOHead(wRow).Align = Align
				End If
			Case TAG_TOF
				UnGetToken(m_nBufPnt, wStrLen)
				StrIncPre(m_strBuf, m_nBufPnt)
				Call ParseTofAttr(strTOF, Align, wRow)
				If wRow < m_nOFrows Then
					m_pOFott(wRow).Value = strTOF
					m_pOFott(wRow).Align = Align
				End If
			' wStrType 0 opens the band and any other value closes it. The markers only decide
			' which span the following line tags widen.
			Case TAG_HEADER
				SwallowAttributes(m_strBuf, m_nBufPnt)
				If wStrType <> 0 Then
					bHeader = False
				Else
					bHeader = True
				End If
			Case TAG_LOOP
				SwallowAttributes(m_strBuf, m_nBufPnt)
			Case TAG_FOTTER
				SwallowAttributes(m_strBuf, m_nBufPnt)
				If wStrType <> 0 Then
					bFotter = False
				Else
					bFotter = True
				End If
			Case TAG_TL
				UnGetToken(m_nBufPnt, wStrLen)
				StrIncPre(m_strBuf, m_nBufPnt)
				Call ParseTlAttr(LineType, srow, scol, erow, ecol)
				' Header takes precedence when both markers are open. Example: header line tags
				' over rows 0-1 and 2-0 give tsrow 0 and serow 2, so Hrows becomes 3.
				If bHeader Then
					tsrow = mini(tsrow, mini(srow, erow))
					serow = maxi(serow, maxi(srow, erow))
				ElseIf bFotter Then 
					tsrow1 = mini(tsrow1, mini(srow, erow))
					serow1 = maxi(serow1, maxi(srow, erow))
				End If
				' Lines are applied whether or not a band marker is open.
				Call SetCellLine(LineType, scol, srow, ecol, erow)
			Case TAG_TD
				' A TD token with nonzero wStrType only has its attributes skipped. Cell content
				' comes from the wStrType 0 form.
				If wStrType <> 0 Then
					SwallowAttributes(m_strBuf, m_nBufPnt)
				Else
					UnGetToken(m_nBufPnt, wStrLen)
					StrIncPre(m_strBuf, m_nBufPnt)
					ParseTd()
				End If
		End Select
		
		GoTo Stat0
Stat1: 
		
		' Only counts are kept, not span positions. Example: with Rows 10, a header span over rows
		' 0-1 and a footer span over rows 8-9, the result is Hrows 2, Frows 2 and Lrows 6.
		m_nHrows = maxi(serow - tsrow + 1, 0)
		m_nFrows = maxi(serow1 - tsrow1 + 1, 0)
		m_nLrows = maxi(m_nRows - m_nHrows - m_nFrows, 0)
		
		' When header and footer spans together exceed the declared row count, Rows grows to their
		' sum and Lrows is 0. The added rows get empty cells: ReDim Preserve cannot add rows (the
		' first dimension), so the cells move to a larger grid.
		If m_nRows < m_nHrows + m_nFrows + m_nLrows Then
			m_nRows = m_nHrows + m_nFrows + m_nLrows
			Dim pCell(m_nRows - 1, m_nCols - 1) As CTableCell
			For wRow = 0 To m_nRows - 1
				For wCol = 0 To m_nCols - 1
					If wRow <= UBound(m_pCell, 1) Then pCell(wRow, wCol) = m_pCell(wRow, wCol) Else pCell(wRow, wCol) = New CTableCell
				Next
			Next
			m_pCell = pCell
		End If
		
		' ReDim Preserve works here because the array has one dimension. Growing it keeps the
		' row-height array matching Rows.
		If UBound(m_fRowHei) < m_nRows - 1 Then ReDim Preserve m_fRowHei(m_nRows - 1)
		
	End Sub
	
	''' <summary>
	''' Applies line style code nLineType over rows srow to erow and columns scol to ecol. Edge
	''' codes touch only cells on the matching edge: 1 bottom normal, 2 left, 3 right, 4 bottom
	''' double, 5 bottom bold, 6 top and bottom normal, 7 top normal with bottom double, 8 top
	''' normal with bottom bold, 9 box normal, 10 box bold, 16 top normal. Code 0 clears every side
	''' of each cell, code 11 draws every side, and other codes do nothing. A start greater than its
	''' end runs no iterations.
	''' </summary>
	Private Sub SetCellLine(ByVal nLineType As Short, ByVal scol As Integer, ByVal srow As Integer, ByVal ecol As Integer, ByVal erow As Integer)
		Dim wRow As Integer
		Dim wCol As Integer
		
		For wRow = srow To erow
			For wCol = scol To ecol
				Select Case nLineType
					Case 0
						Call SetCellLineSub(wRow, wCol, "u", ENUM_LINESTYLE.LSTYLE_NONE)
						Call SetCellLineSub(wRow, wCol, "b", ENUM_LINESTYLE.LSTYLE_NONE)
						Call SetCellLineSub(wRow, wCol, "l", ENUM_LINESTYLE.LSTYLE_NONE)
						Call SetCellLineSub(wRow, wCol, "r", ENUM_LINESTYLE.LSTYLE_NONE)
						
					Case 1
						If wRow = erow Then Call SetCellLineSub(wRow, wCol, "b", ENUM_LINESTYLE.LSTYLE_NORMAL)
					Case 2
						If wCol = scol Then Call SetCellLineSub(wRow, wCol, "l", ENUM_LINESTYLE.LSTYLE_NORMAL)
					Case 3
						If wCol = ecol Then Call SetCellLineSub(wRow, wCol, "r", ENUM_LINESTYLE.LSTYLE_NORMAL)
					Case 4
						If wRow = erow Then Call SetCellLineSub(wRow, wCol, "b", ENUM_LINESTYLE.LSTYLE_DOUBLE)
					Case 5
						If wRow = erow Then Call SetCellLineSub(wRow, wCol, "b", ENUM_LINESTYLE.LSTYLE_BOLD)
					Case 6
						If wRow = srow Then Call SetCellLineSub(wRow, wCol, "u", ENUM_LINESTYLE.LSTYLE_NORMAL)
						If wRow = erow Then Call SetCellLineSub(wRow, wCol, "b", ENUM_LINESTYLE.LSTYLE_NORMAL)
					Case 7
						If wRow = srow Then Call SetCellLineSub(wRow, wCol, "u", ENUM_LINESTYLE.LSTYLE_NORMAL)
						If wRow = erow Then Call SetCellLineSub(wRow, wCol, "b", ENUM_LINESTYLE.LSTYLE_DOUBLE)
					Case 8
						If wRow = srow Then Call SetCellLineSub(wRow, wCol, "u", ENUM_LINESTYLE.LSTYLE_NORMAL)
						If wRow = erow Then Call SetCellLineSub(wRow, wCol, "b", ENUM_LINESTYLE.LSTYLE_BOLD)
					Case 9
						If wRow = srow Then Call SetCellLineSub(wRow, wCol, "u", ENUM_LINESTYLE.LSTYLE_NORMAL)
						If wRow = erow Then Call SetCellLineSub(wRow, wCol, "b", ENUM_LINESTYLE.LSTYLE_NORMAL)
						If wCol = scol Then Call SetCellLineSub(wRow, wCol, "l", ENUM_LINESTYLE.LSTYLE_NORMAL)
						If wCol = ecol Then Call SetCellLineSub(wRow, wCol, "r", ENUM_LINESTYLE.LSTYLE_NORMAL)
					Case 10
						If wRow = srow Then Call SetCellLineSub(wRow, wCol, "u", ENUM_LINESTYLE.LSTYLE_BOLD)
						If wRow = erow Then Call SetCellLineSub(wRow, wCol, "b", ENUM_LINESTYLE.LSTYLE_BOLD)
						If wCol = scol Then Call SetCellLineSub(wRow, wCol, "l", ENUM_LINESTYLE.LSTYLE_BOLD)
						If wCol = ecol Then Call SetCellLineSub(wRow, wCol, "r", ENUM_LINESTYLE.LSTYLE_BOLD)
					Case 11
						Call SetCellLineSub(wRow, wCol, "u", ENUM_LINESTYLE.LSTYLE_NORMAL)
						Call SetCellLineSub(wRow, wCol, "b", ENUM_LINESTYLE.LSTYLE_NORMAL)
						Call SetCellLineSub(wRow, wCol, "l", ENUM_LINESTYLE.LSTYLE_NORMAL)
						Call SetCellLineSub(wRow, wCol, "r", ENUM_LINESTYLE.LSTYLE_NORMAL)
					Case 16
						If wRow = srow Then Call SetCellLineSub(wRow, wCol, "u", ENUM_LINESTYLE.LSTYLE_NORMAL)
				End Select
			Next 
		Next 
	End Sub
	
	''' <summary>
	''' Sets one side of a cell and mirrors it onto the neighbour sharing that edge, so both cells
	''' agree: setting 'b' on (2,1) also sets 'u' on (3,1). Cells outside the grid are ignored, and
	''' spos is matched case-insensitively. Because of the mirror, code 0 also clears the facing
	''' side of cells just outside the range.
	''' </summary>
	Private Sub SetCellLineSub(ByVal Row As Integer, ByVal Col As Integer, ByVal spos As String, ByVal LineStyle As ENUM_LINESTYLE)
		If Row >= m_nRows Or Col >= m_nCols Then Exit Sub
		If Row < 0 Or Col < 0 Then Exit Sub
		Select Case UCase(spos)
			Case "U"
				m_pCell(Row, Col).uLine = LineStyle
				If Row > 0 Then m_pCell(Row - 1, Col).bLine = LineStyle
			Case "B"
				m_pCell(Row, Col).bLine = LineStyle
				If Row < m_nRows - 1 Then m_pCell(Row + 1, Col).uLine = LineStyle
			Case "L"
				m_pCell(Row, Col).lLine = LineStyle
				If Col > 0 Then m_pCell(Row, Col - 1).rLine = LineStyle
			Case "R"
				m_pCell(Row, Col).rLine = LineStyle
				If Col < m_nCols - 1 Then m_pCell(Row, Col + 1).lLine = LineStyle
		End Select
		
	End Sub
	
	''' <summary>
	''' Resets the counts and alignment, then reads the table tag's attributes up to '&gt;' with the
	''' same name-length matching as ParseColWidthAttr.
	''' </summary>
	Private Sub ParseTableAttr()
		Dim wStrLen As Integer
		Dim wStrType As Integer
		Dim strWord As String
		Dim strAtrVal As String
		Dim strAtrName As String
		
		m_nRows = 0
		m_nCols = 0
		m_nOHrows = 0
		m_nOFrows = 0
		m_nAlign = ENUM_TABLEALIGN.HALIGN_LEFT
		
		Do 
			strWord = StrIncPost(m_strBuf, m_nBufPnt)
			If strWord = vbNullString Then
				Exit Do
			ElseIf strWord = ">" Then 
				Exit Do
			ElseIf Not IsWhite(strWord) Then 
				StrDecPre(m_strBuf, m_nBufPnt)
				strAtrName = ParseAttribute(m_strBuf, m_nBufPnt, wStrType)
				strAtrVal = ParseValue(m_strBuf, m_nBufPnt, wStrLen)
				
				If wStrType = 3 And Strnicmp(strAtrName, "col", CShort(wStrType)) = 0 Then
					m_nCols = CInt(strAtrVal)
				ElseIf wStrType = 3 And Strnicmp(strAtrName, "row", CShort(wStrType)) = 0 Then 
					m_nRows = CInt(strAtrVal)
				ElseIf wStrType = 6 And Strnicmp(strAtrName, "header", CShort(wStrType)) = 0 Then 
					m_nOHrows = CInt(strAtrVal)
				ElseIf wStrType = 6 And Strnicmp(strAtrName, "fotter", CShort(wStrType)) = 0 Then 
					m_nOFrows = CInt(strAtrVal)
				ElseIf wStrType = 5 And Strnicmp(strAtrName, "align", CShort(wStrType)) = 0 Then 
					' An align value other than these three leaves the default left.
					If wStrLen = 4 And Strnicmp(strAtrVal, "left", CShort(wStrLen)) = 0 Then
						m_nAlign = ENUM_TABLEALIGN.HALIGN_LEFT
					ElseIf wStrLen = 6 And Strnicmp(strAtrVal, "center", CShort(wStrLen)) = 0 Then 
						m_nAlign = ENUM_TABLEALIGN.HALIGN_CENTER
					ElseIf wStrLen = 5 And Strnicmp(strAtrVal, "right", CShort(wStrLen)) = 0 Then 
						m_nAlign = ENUM_TABLEALIGN.HALIGN_RIGHT
					End If
				End If
			End If
		Loop 
	End Sub
	
	''' <summary>
	''' Places one td tag. Example: row=2, scol=3, ecol=1 is swapped to columns 1-3. Cell (2,1) gets
	''' the text, the alignment and MeargeCols 2, and cells (2,2) and (2,3) get MeargeCols -1 with
	''' their text untouched. A row or column range outside the grid drops the tag.
	''' </summary>
	Private Sub ParseTd()
		Dim sTText As String
		Dim wRow As Integer
		Dim scol As Integer
		Dim ecol As Integer
		Dim wCol As Integer
		Dim arrangement As Short
		Dim Align As ENUM_CELLALIGN
		
		sTText = ""
		Call ParseTdAttr(sTText, wRow, scol, ecol, arrangement, Align)
		
		If scol > ecol Then
			Call Swap(scol, ecol)
		End If
		If wRow < 0 Or wRow >= m_nRows Then Exit Sub
		If scol < 0 Or ecol >= m_nCols Then Exit Sub
		
		If ecol = scol Then
			m_pCell(wRow, scol).Value = sTText
			m_pCell(wRow, scol).Align = Align
			m_pCell(wRow, scol).MeargeCols = 0
		Else
			m_pCell(wRow, scol).Value = sTText
			m_pCell(wRow, scol).Align = Align
			m_pCell(wRow, scol).MeargeCols = ecol - scol
			For wCol = scol + 1 To ecol
				m_pCell(wRow, wCol).MeargeCols = -1
			Next 
		End If
	End Sub
	
	''' <summary>
	''' Reads the whole tag body up to its closing '&gt;' and splits it on commas, so the td text
	''' ends at its first comma. Names are trimmed and lower-cased. Row, scol, ecol and arrang are
	''' taken only when IsNumeric holds, and align accepts left, center or right. A missing row or
	''' scol stays -1, which ParseTd rejects.
	''' </summary>
	Private Sub ParseTdAttr(ByRef strText As String, ByRef Row As Integer, ByRef scol As Integer, ByRef ecol As Integer, ByRef arrang As Short, ByRef Align As ENUM_CELLALIGN)
		Dim j As Integer
		Dim szAttr As String
		Dim szVal As String
		Dim toPos As Integer
		Dim szStr As Object
		Dim toLast As Integer
		
		Row = -1
		scol = -1
		ecol = -1
		arrang = 2
		Align = ENUM_CELLALIGN.CELLALIGN_NONE
		j = m_nBufPnt
		
		' A '>' is accepted as the closer once no '<' comes before it. A '<' ahead means a
		' bracketed pair inside the value, and the search resumes past that pair's '>'. A '>'
		' before the first comma is also passed over. Example: for td=a>b,row=1> followed by
		' another tag, the first '>' precedes the comma, so the tag ends at the last one.
		toLast = InStr(j, m_strBuf, ",")
		Do 
			toPos = InStr(j, m_strBuf, ">")
			j = InStr(j, m_strBuf, "<")
			Do While j >= toPos And toPos < toLast And toPos > 0
				toPos = InStr(toPos + 1, m_strBuf, ">")
			Loop 
			If j >= toPos Then Exit Do
			j = toPos + 1
		Loop 
		
		' Takes the body without its '>' and moves the cursor past that '>'.
		szVal = Mid(m_strBuf, m_nBufPnt, toPos - m_nBufPnt)
		m_nBufPnt = toPos + 1
		szStr = Split(szVal, ",")
		toPos = UBound(szStr) + 1
		
		For j = 0 To toPos - 1
			szStr(j) = LTrim(szStr(j))
			toLast = InStr(1, szStr(j), "=")
			If toLast > 0 Then
				szAttr = Trim(Mid(szStr(j), 1, toLast - 1))
				szVal = Mid(szStr(j), toLast + 1)
				szAttr = LCase(szAttr)
				If szAttr = "td" Then
					strText = szVal
				ElseIf szAttr = "align" Then 
					szVal = LCase(Trim(szVal))
					If szVal = "left" Then
						Align = ENUM_CELLALIGN.CELLALIGN_LEFT_MIDDLE
					ElseIf szVal = "center" Then 
						Align = ENUM_CELLALIGN.CELLALIGN_CENTER_MIDDLE
					ElseIf szVal = "right" Then 
						Align = ENUM_CELLALIGN.CELLALIGN_RIGHT_MIDDLE
					End If
				ElseIf IsNumeric(szVal) Then 
					If szAttr = "row" Then
						Row = CInt(szVal)
					ElseIf szAttr = "scol" Then 
						scol = CInt(szVal)
					ElseIf szAttr = "ecol" Then 
						ecol = CInt(szVal)
					ElseIf szAttr = "arrang" Then 
						arrang = CShort(szVal)
					End If
				End If
			End If
		Next 
		
		' An omitted ecol makes a single-cell span.
		If ecol = -1 Then ecol = scol
	End Sub
	
	''' <summary>
	''' Skips white space and reads '=value' at nBufPnt. With no '=' it returns an empty string and
	''' nLeng 0. A value opened by a double or single quote runs to the matching quote, and any
	''' other value runs to a comma. That terminator is consumed but not returned. A '&gt;' with no
	''' open '&lt;' also ends the value and stays under the cursor, so the caller's next read sees
	''' it and stops. Example: =a&lt;b&gt;c&gt; returns a&lt;b&gt;c with nLeng 5.
	''' </summary>
	Private Function ParseTdValue(ByVal strBuf As String, ByRef nBufPnt As Integer, ByRef nLeng As Integer) As String
		Dim t_pos As Integer
		Dim curchr As String
		Dim quote As String
		Dim bufend As Integer
		Dim depth As Short
		
		Dim tstart As Integer
		
		bufend = Len(strBuf)
		nLeng = 0
		curchr = Mid(strBuf, nBufPnt, 1)
		
		Do While IsWhite(curchr)
			curchr = StrIncPre(strBuf, nBufPnt)
		Loop 
		
		If curchr <> "=" Then
			ParseTdValue = ""
			Exit Function
		End If
		
		curchr = StrIncPre(strBuf, nBufPnt)
		curchr = Mid(strBuf, nBufPnt, 1)
		If curchr = Chr(34) Or curchr = Chr(39) Then
			quote = curchr
			curchr = StrIncPre(strBuf, nBufPnt)
		Else
			quote = ","
		End If
		tstart = nBufPnt
		
		depth = 0
		nLeng = 0
		
		Do 
			curchr = Mid(strBuf, nBufPnt, 1)
			If curchr = vbNullString Then
				If quote = vbNullString Then
					Exit Do
				End If
				ParseTdValue = ""
				Exit Function
			End If
			
			If quote <> vbNullString Then
				If curchr = quote Then
					curchr = StrIncPre(strBuf, nBufPnt)
					Exit Do
				End If
			End If
			
			If curchr = ">" Then
				depth = depth - 1
				If depth < 0 Then
					Exit Do
				End If
			ElseIf curchr = "<" Then 
				depth = depth + 1
			End If
			
			nLeng = nLeng + 1
			curchr = StrIncPre(strBuf, nBufPnt)
		Loop 
		
		ParseTdValue = Mid(strBuf, tstart, nLeng)
	End Function
	
	''' <summary>
	''' Uses the same comma-split reading as ParseTdAttr, with a simpler closing search: a '&gt;'
	''' ends the tag once the next '&lt;' does not come before it. Only numeric values are taken and
	''' anything omitted stays 0, so a tag without tl yields code 0, which clears lines.
	''' </summary>
	Private Sub ParseTlAttr(ByRef ltype As Short, ByRef srow As Integer, ByRef scol As Integer, ByRef erow As Integer, ByRef ecol As Integer)
		Dim j As Integer
		Dim szAttr As String
		Dim szVal As String
		Dim toPos As Integer
		Dim szStr As Object
		Dim toLast As Integer
		
		ltype = 0
		srow = 0
		scol = 0
		erow = 0
		ecol = 0
		j = m_nBufPnt
		
		Do 
			toLast = InStr(j, m_strBuf, ">")
			toPos = InStr(j, m_strBuf, "<")
			If toPos >= toLast Then
				Exit Do
			End If
			j = toLast + 1
		Loop 
		
		szVal = Mid(m_strBuf, m_nBufPnt, toLast - m_nBufPnt)
		m_nBufPnt = toLast + 1
		szStr = Split(szVal, ",")
		toLast = UBound(szStr) + 1
		
		For j = 0 To toLast - 1
			szStr(j) = LTrim(szStr(j))
			toPos = InStr(1, szStr(j), "=")
			If toPos > 0 Then
				szAttr = Trim(Mid(szStr(j), 1, toPos - 1))
				szVal = Mid(szStr(j), toPos + 1)
				szAttr = LCase(szAttr)
				If IsNumeric(szVal) Then
					If szAttr = "tl" Then
						ltype = CShort(szVal)
					ElseIf szAttr = "srow" Then 
						srow = CInt(szVal)
					ElseIf szAttr = "erow" Then 
						erow = CInt(szVal)
					ElseIf szAttr = "scol" Then 
						scol = CInt(szVal)
					ElseIf szAttr = "ecol" Then 
						ecol = CInt(szVal)
					End If
				End If
			End If
		Next 
	End Sub
	
	''' <summary>
	''' Reads tof, row and align for one outer footer row until '&gt;' or the end of the buffer.
	''' Values go through ParseTdValue, so they may be quoted, hold a comma inside quotes or contain
	''' bracketed '&lt;...&gt;' text. The '&gt;' that ParseTdValue leaves under the cursor ends this
	''' loop, and a non-numeric row makes CInt throw.
	''' </summary>
	Private Sub ParseTofAttr(ByRef strFotter As String, ByRef Align As ENUM_CELLALIGN, ByRef Row As Integer)
		
		Dim wStrLen As Integer
		Dim wStrType As Integer
		Dim strWord As String
		Dim strAtrVal As String
		Dim strAtrName As String
		
		strFotter = ""
		Align = ENUM_CELLALIGN.CELLALIGN_NONE
		Row = 0
		
Stat0: 
		strWord = StrIncPost(m_strBuf, m_nBufPnt)
		
		If strWord = vbNullString Then
			Exit Sub
		ElseIf strWord = ">" Then 
			Exit Sub
		ElseIf Not IsWhite(strWord) Then 
			Call StrDecPre(m_strBuf, m_nBufPnt)
			strAtrName = ParseAttribute(m_strBuf, m_nBufPnt, wStrType)
			strAtrVal = ParseTdValue(m_strBuf, m_nBufPnt, wStrLen)
			If wStrType = 3 And Strnicmp(strAtrName, "tof", CShort(wStrType)) = 0 Then
				strFotter = strAtrVal
			ElseIf wStrType = 3 And Strnicmp(strAtrName, "row", CShort(wStrType)) = 0 Then 
				Row = CInt(strAtrVal)
			ElseIf wStrType = 5 And Strnicmp(strAtrName, "align", CShort(wStrType)) = 0 Then 
				If wStrLen = 4 And Strnicmp(strAtrVal, "left", CShort(wStrLen)) = 0 Then
					Align = ENUM_CELLALIGN.CELLALIGN_LEFT_MIDDLE
				ElseIf wStrLen = 6 And Strnicmp(strAtrVal, "center", CShort(wStrLen)) = 0 Then 
					Align = ENUM_CELLALIGN.CELLALIGN_CENTER_MIDDLE
				ElseIf wStrLen = 5 And Strnicmp(strAtrVal, "right", CShort(wStrLen)) = 0 Then 
					Align = ENUM_CELLALIGN.CELLALIGN_RIGHT_MIDDLE
				End If
			End If
		End If
		GoTo Stat0
	End Sub
	
	''' <summary>
	''' Header counterpart of ParseTofAttr that reads the toh attribute instead of tof. Row defaults
	''' to 0.
	''' </summary>
	Private Sub ParseTohAttr(ByRef sheader As String, ByRef Align As ENUM_CELLALIGN, ByRef Row As Integer)
		Dim wStrLen As Integer
		Dim wStrType As Integer
		Dim strWord As String
		Dim strAtrVal As String
		Dim strAtrName As String
		
		sheader = ""
		Align = ENUM_CELLALIGN.CELLALIGN_NONE
		Row = 0
		
Stat0: 
		strWord = StrIncPost(m_strBuf, m_nBufPnt)
		If strWord = vbNullString Then
			Exit Sub
		ElseIf strWord = ">" Then 
			Exit Sub
		ElseIf Not IsWhite(strWord) Then 
			Call StrDecPre(m_strBuf, m_nBufPnt)
			strAtrName = ParseAttribute(m_strBuf, m_nBufPnt, wStrType)
			strAtrVal = ParseTdValue(m_strBuf, m_nBufPnt, wStrLen)
			If wStrType = 3 And Strnicmp(strAtrName, "toh", CShort(wStrType)) = 0 Then
				sheader = strAtrVal
			ElseIf wStrType = 3 And Strnicmp(strAtrName, "row", CShort(wStrType)) = 0 Then 
				Row = CInt(strAtrVal)
			ElseIf wStrType = 5 And Strnicmp(strAtrName, "align", CShort(wStrType)) = 0 Then 
				If wStrLen = 4 And Strnicmp(strAtrVal, "left", CShort(wStrLen)) = 0 Then
					Align = ENUM_CELLALIGN.CELLALIGN_LEFT_MIDDLE
				ElseIf wStrLen = 6 And Strnicmp(strAtrVal, "center", CShort(wStrLen)) = 0 Then 
					Align = ENUM_CELLALIGN.CELLALIGN_CENTER_MIDDLE
				ElseIf wStrLen = 5 And Strnicmp(strAtrVal, "right", CShort(wStrLen)) = 0 Then 
					Align = ENUM_CELLALIGN.CELLALIGN_RIGHT_MIDDLE
				End If
			End If
		End If
		GoTo Stat0
	End Sub
	
	''' <summary>
	''' Progress tracking stays off until ProgDiv is set.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		m_bProg = False
	End Sub
	
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
End Class
