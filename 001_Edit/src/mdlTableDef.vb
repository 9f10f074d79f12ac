''' <summary>
''' Table layout state shared across the program through public module fields, so only one table
''' definition is held at a time.
''' </summary>
Public Module mdlTableDef

    '**********************
    '*罫線スタイル
    '**********************
    Enum ENUM_LINESTYLE
        ''' <summary>
        ''' NORMAL, BOLD and DOUBLE take the implicit values 1, 2 and 3.
        ''' </summary>
        LSTYLE_NONE = 0
        LSTYLE_NORMAL
        LSTYLE_BOLD
        LSTYLE_DOUBLE
    End Enum

    ''' <summary>
    ''' Every member is an array that stays Nothing until it is sized with ReDim, so allocate before
    ''' indexing.
    ''' </summary>
    Structure TableCellXY
        Dim X1() As Integer                 'X座標始点
        Dim X2() As Integer                 'X座標終点
        Dim Y1() As Integer                 'Y座標始点
        Dim Y2() As Integer                 'Y座標終点
        Dim CLT() As String                 'ラインスタイル
        '表Data
        Dim D() As String                   'データ
        Dim DC() As Short                   'データ色(RGB)
        Dim DX() As Integer                 'データ座標X
        Dim DY() As Integer                 'データ座標Y
        Dim AL() As Integer                 'データアラインメント
        ''' <summary>
        ''' Two-dimensional, unlike the other members, so it needs both bounds set when resized.
        ''' </summary>
        Dim CDn(,) As Short                 '結合DataNo情報
    End Structure

    ''' <summary>
    ''' Value = row * 3 + column, with column 0 left, 1 center, 2 right and row 0 top, 1 bottom, 2
    ''' middle. For example CENTER_BOTTOM = 1 * 3 + 1 = 4, which is why bottom (3-5) comes before
    ''' middle (6-8).
    ''' </summary>
    Enum ENUM_CELLALIGN
        '0:左 1:中央 2:右
        '3:左 4:中央 5:右
        '6:左 7:中央 8:右
        CELLALIGN_LEFT_TOP = 0
        CELLALIGN_CENTER_TOP
        CELLALIGN_RIGHT_TOP
        CELLALIGN_LEFT_BOTTOM
        CELLALIGN_CENTER_BOTTOM
        CELLALIGN_RIGHT_BOTTOM
        CELLALIGN_LEFT_MIDDLE
        CELLALIGN_CENTER_MIDDLE
        CELLALIGN_RIGHT_MIDDLE
        ''' <summary>
        ''' Negative so that it can never collide with a computed 0-8 alignment.
        ''' </summary>
        CELLALIGN_NONE = -1
    End Enum

    ''' <summary>
    ''' Column counts for the header, data and footer are plain sums of their cells.
    ''' </summary>
    Structure TableCellN
        Dim HL As Short                      'ヘッダー行数
        Dim HD As Short                      'ヘッダー列数 (単純合計)
        Dim LL As Short                      'データ行数
        Dim LD As Short                      'データ列数 (単純合計)
        Dim FL As Short                      'フッダー行数
        Dim FD As Short                      'フッダー列数 (単純合計)
        ''' <summary>
        ''' Widths are whole millimetres; mm_to_twips converts them for RTF.
        ''' </summary>
        Dim CellWidth() As Short             '幅(mm)
    End Structure

    ''' <summary>
    ''' Header, data and footer use the same five arrays with H, L and F prefixes.
    ''' </summary>
    Structure TableCellForm
        '**********************
        '*ヘッダーの定義
        '**********************
        Dim HCellD() As String               'ヘッダーData
        Dim HCellR() As Short                'No Line Data
        Dim HCellSC() As Short               'Start Col
        Dim HCellEC() As Short               'End Col
        Dim HCellAL() As String              'Data Align

        '**********************
        '*データ部の定義
        '**********************
        Dim LCellD() As String               'データ部Data
        Dim LCellR() As Short                'No Line Data
        Dim LCellSC() As Short               'Start Col
        Dim LCellEC() As Short               'End Col
        Dim LCellAL() As String              'Data Align

        '**********************
        '*フッダーの定義
        '**********************
        Dim FCellD() As String               'フッダーData
        Dim FCellR() As Short                'No Line Data
        Dim FCellSC() As Short               'Start Col
        Dim FCellEC() As Short               'End Col
        Dim FCellAL() As String              'Data Align
    End Structure

    ''' <summary>
    ''' Each line range is given by start and end row and column plus a line type, one entry per
    ''' index across the five arrays of a group.
    ''' </summary>
    Structure TableLineForm
        '**********************
        '*表の定義    
        '**********************

        Dim Row As Short                        'SGの行数
        Dim Col As Short                        'SGの列数
        '**********************
        '*ヘッダーの定義    
        '**********************
        Dim HCellSR() As Short                  'Start Row
        Dim HCellSC() As Short                  'Start Col
        Dim HCellER() As Short                  'End Row
        Dim HCellEC() As Short                  'End Col
        Dim HCellLT() As Short                  'Line Type

        '**********************
        '*データ部の定義
        '**********************
        Dim LCellSR() As Short                  'Start Row
        Dim LCellSC() As Short                  'Start Col
        Dim LCellER() As Short                  'End Row
        Dim LCellEC() As Short                  'End Col
        Dim LCellLT() As Short                  'Line Type

        '**********************
        '*フッダーの定義
        '**********************
        Dim FCellSR() As Short                  'Start Row
        Dim FCellSC() As Short                  'Start Col
        Dim FCellER() As Short                  'End Row
        Dim FCellEC() As Short                  'End Col
        Dim FCellLT() As Short                  'Line Type
    End Structure

    '表の定義
    Public wtTCell As TableCellN
    '表のライン定義
    Public wtTblL As TableLineForm
    '表の内容定義
    Public wtTblC As TableCellForm
    '表のPos定義(メモリ)
    Public wtTblData As TableCellXY
    ''' <summary>
    ''' Same structure as wtTblData, held separately for the header area.
    ''' </summary>
    Public wtHedData As TableCellXY

    '罫線スタイルの定義
    Public Const LINE_NONE = "罫線無し(TL=0)"
    ''' <summary>
    ''' The TL code is embedded in the display text rather than held as a separate value.
    ''' </summary>
    Public Const LINE_UNDER = "下側細線(TL=1)"
    Public Const LINE_LEFT = "左側細線(TL=2)"
    Public Const LINE_RIGHT = "右側細線(TL=3)"
    Public Const LINE_UPUNDER = "上下細線(TL=6)"
    ''' <summary>
    ''' This one label covers two TL codes, 9 and 11.
    ''' </summary>
    Public Const LINE_ALL = "周囲細線(TL=9,11)"
    Public Const LINE_UPPER = "上側細線(TL=16)"
    
End Module
