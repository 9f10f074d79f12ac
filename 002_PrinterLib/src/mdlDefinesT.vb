''' <summary>
''' Holds the printing library's shared constants, enums and plain data structures, with no methods
''' or state of its own. PModuleX.OnExport compares its save-mode argument against the ENUM_RUNMODE
''' values. The table structures (Trows, TblColInfo, TdInfo, TlInfo) hold row and column positions
''' whose field names match the ROW, SCOL, ECOL, SROW, EROW and ALIGN attribute names in MdlConst.
''' Many enum members are aliases that share one value, so stored values must be compared as
''' numbers, not by member name.
''' </summary>
Public Class mdlDefinesT
    '***********************************************************
    '   アプリケーション定数設定モジュール
    '   主な使用者：SOGOモジュール
    '***********************************************************

    Public Const HEADERSTR As String = "%PDFHdr|"
    Public Const CONNECTDATAFILE As String = "connect.dat"

    '-----------------------------------------
    ' Tables
    '-----------------------------------------
    Public Const PRNTYPE As String = "SOGO_ORIGINAL_FILE"
    Public Const PRNVER As String = "10000"
    Public Const gcCoverFileName As String = "表紙.CIF" '20110805 表紙作成

    '--- アスキー文字定数
    Public Const gASCII_COMMA As Integer = Asc(",")
    Public Const gASCII_BLANK As Integer = Asc(" ")

    '
    Public Const gcPageFormat As String = "%d"
    Public Const gcPageSep As String = "|"
    Public Const gcC1PageNo As String = "[PageNo]"
    '    Enum of macros running at SOGO

    Public Enum ENUM_RUNMODE
        runModeSolo = -1
        runModePrint = 0
        runModePreview = 1
        runModeWord = 2
        runModePdf = 3
        runModeHtml = 4
        ''' <summary>
        ''' Shared with RUNMODE_EXCELCONV; OnExport maps this value to the .xls dialog.
        ''' </summary>
        runModeExcel = 35
        runmodeSingleProc = -1          '単独モード
        runmodeCtrlPrint = 2            'コントロール印刷（起動時は拒否）
        runmodeConvPreview = 3          'コンバータ プレビュー（起動時は拒否）
        runmodeConvPrint = 4            'コンバータ 印刷（起動時は拒否）
        NONE = 0                        '印刷
        PREVIEWMODE = 1                 'プレビュー
        WORDMODE = 2
        PDFMode = 3
        INTERNETMODE = 4
        HTML = 4
        FULLMODE = 5
        ''' <summary>
        ''' OnExport tests this value as the literal 6, which offers only the .spf print file.
        ''' </summary>
        VPPRN = 6
        RUNMODE_PRINT = 0
        RUNMODE_PRTPVIEW = 1
        RUNMODE_WORD = 2
        RUNMODE_PDF = 3
        RUNMODE_HTML = 4
        RUNMODE_WORDCONV = 2
        RUNMODE_EXCELCONV = 35
    End Enum

    ''' <summary>
    ''' Only two values exist, each under three names: 0 for the original .prn file and 1 for the
    ''' print file.
    ''' </summary>
    Public Enum ENUM_FILETYPE
        originalFile = 0
        previewFile = 1
        filetypeIsJam = 0               'SOGOオリジナルファイル（.prn）
        PRNFILE = 0
        filetypeIsCs = 1                '印刷ファイル
        TXTFILE = 1
    End Enum


    ''' <summary>
    ''' Every Mincho or serif name is 0 and both Gothic names are 1.
    ''' </summary>
    Public Enum ENUM_FONTTYPEFACE
        fontSerif = 0
        fontGothic = 1
        fontMincho = 0
        FtfMincho = 0
        FtfGothic = 1
        FONT_MINCHO = 0
    End Enum
    Public Enum ENUM_LINESPACE
        linespcNarrow = 0                '狭い
        linespcBload = 1                '広い
    End Enum
    Public Enum ENUM_PAGENUMPOS
        pagenumTopLeft = 0
        pagenumTopCenter = 1
        pagenumTopRight = 2
        pagenumBtmLeft = 3
        pagenumBtmCenter = 4
        pagenumBtmRight = 5
    End Enum


    '===== 定数  ===============================================
    Public Enum Vs8PageSize

        ''' <summary>
        ''' Values run consecutively from 8 to 13, not from 0.
        ''' </summary>
        pprA3 = 8
        pprA4 = 9
        pprA4Small = 10
        pprA5 = 11
        pprB4 = 12
        pprB5 = 13
    End Enum

    Public Enum Vs8OrientationSettings
        orPortrait = 0
        orLandscape = 1
    End Enum
    '========== 1995/11/21 ==========
    Public Structure ANAERR
        Public nLineNo As Integer
        Public strMsg As String
    End Structure

    '********************************************************************
    Public Enum tl9Kei
        ''' <summary>
        ''' Each edge is its own bit, so edges combine with Or (Top Or Bottom = &amp;H90) and are
        ''' tested with And.
        ''' </summary>
        Bottom = &H10
        Left = &H20
        Right = &H40
        Top = &H80
    End Enum

    ''' <summary>
    ''' Assigning this structure copies its fields, but buf is a reference, so the copies share one
    ''' List until buf is replaced; buf is Nothing until it is assigned.
    ''' </summary>
    Public Structure TextControl
        Public n As Integer
        Public buf As List(Of String)
        Public current As Integer
        Public TblEvent As Short
        Public HedEvent As Short
        Public FotEvent As Short
        Public MathEvent As Short
        Public PicEvent As Short
        Public ProEvent As Short
        Public AlignEvent As Short
        Public OutLineEvent As Short
        Public BR As Short
        Public RP As Short
        Public PRE As Short
        Public Ind As Short
        Public CurX As Integer
        Public CtrlS As Boolean
        Public CtrlE As Boolean

        Public OrientPEvent As Boolean
        Public OrientLEvent As Boolean

        Public bSuper As Boolean
        Public bSub As Boolean
        Public bOverln As Boolean
        Public bUnderln As Boolean

        Public nBrSizeEvent As Short
        Public SingleAlignEvent As Short '20110705
    End Structure

    ''' <summary>
    ''' The section order (header, loop, footer) matches the hS/hE, lS/lE and fS/fE start and end
    ''' pairs in Trows.
    ''' </summary>
    Public Enum tblMode
        eHeader = 0
        eLoop = 1
        eFotter = 2
    End Enum
    '<HEADER>～</HEADER>構造体を取り出すための変数の構造体
    Public Structure Trows
        '<HEADER>～</HEADER>
        Public hS As Short
        Public hE As Short
        '<LOOP>～</LOOP>
        Public lS As Short
        Public lE As Short
        '<FOTTER>～</FOTTER>
        Public fS As Short
        Public fE As Short
    End Structure

    Public Structure TblColInfo
        Public Width As Short
        Public SCol As Short
        Public ECol As Short
    End Structure

    '<TABLE>～</TABLE>の中で収集されるTDタグの共通構造
    Public Structure TdInfo
        Public Data As String
        Public Row As Short
        Public SCol As Short
        Public ECol As Short
        Public Ali As String
        ''' <summary>
        ''' Holds Enum_Td.Td or Enum_Td.Ti, which separates the two kinds of cell entry.
        ''' </summary>
        Public Ext As Enum_Td
    End Structure

    '<TABLE>～</TABLE>の中で収集されるTLタグの共通構造
    Public Structure TlInfo
        Public Line As Short
        Public SRow As Short
        Public SCol As Short
        Public ERow As Short
        Public ECol As Short
    End Structure

    Public Enum Enum_Td
        Td
        Ti
    End Enum

    'ページ属性（改頁／見出し）を格納する
    '20101209 No.4 内部帳票表紙作成
    Public Structure PageStyle
        Public PreView As Boolean
        '---For Check 249(ヘッダー文字)：行送り数
        Public RowSpc As Integer
        Public TblRowSpc As Single 'Table行の行送りサイズ 2002/06/28
        Public LMargin As Single
        Public Hstyle As String
        Public Fstyle As String
        Public HFfont As String
        Public HFfsize As Short
        Public BaseFont As String '20020910 No.23 基本フォント設定
        ''' <summary>
        ''' True when the page is portrait, False for landscape.
        ''' </summary>
        Public bOrient As Boolean '"縦"の時Trueを格納する。
        Public bFullMode As Boolean
        Public PaperSize As Integer
        Public PaperWid As Integer
        Public PaperHei As Integer
        Public ページ罫線 As Boolean
        Public bToc As Boolean
        Public bOutline As Boolean
        Public sSecStr1 As String
        Public sSecStr2 As String
        Public nSecStNo As Short
        Public bCover As Boolean
    End Structure

    Public Structure WordPageRange
        Public PageNo As Short

        Public LineNo As Integer
    End Structure
End Class
