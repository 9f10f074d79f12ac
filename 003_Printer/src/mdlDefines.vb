' Declares the enums, structures, constants and module-level variables that the rest of the
' printer project reads and writes as shared global state. Nothing here runs code, and each Public
' field keeps its value for the life of the process, so a value set in one place is seen by every
' later reader. Several unsized arrays are paired with a separate counter field, and the two must
' be updated together because each array stays Nothing until ReDim sizes it.
Imports PrinterLib.mdlDefinesT
Imports Edit

Module mdlDefines

    ''' <summary>
    ''' The values are not consecutive (12 is followed by 14), so compare against members rather
    ''' than doing arithmetic on them; an unset field of this type reads as OfficeVer_0000 because
    ''' an enum defaults to 0.
    ''' </summary>
    Public Enum ENUM_OFFICEVERSION
        OfficeVer_0000 = 0
        OfficeVer_2000 = 9
        OfficeVer_2002 = 10
        OfficeVer_2003 = 11
        OfficeVer_2007 = 12
        OfficeVer_2010 = 14
        OfficeVer_2013 = 15
        OfficeVer_2016 = 16
    End Enum

    '保存ダイアログの種類（OnExport）
    Public Enum ENUM_SAVEMODE
        ''' <summary>
        ''' No member has the value 2, so a stored 2 matches nothing here; savemodeJss covers both
        ''' extensions that savemodeEdit and savemodeSpf cover separately.
        ''' </summary>
        savemodeHtml = 0
        savemodePdf = 1
        savemodeWord = 3
        savemodeJss = 4             '*.prn と *.spf
        savemodeEdit = 5            '*.prn
        savemodeSpf = 6             '*.spf
        Excel_Xlxs = 7
    End Enum

    Public Enum ENUM_WORDEXCEL
        Defines_Word = 0
        Defines_Excel = 1
    End Enum

    'Secno 入力形式 + '-'
    Public g_strSecForm(1) As String

    Public g_nRunMode As ENUM_RUNMODE
    ''' <summary>
    ''' Starts as an empty string, but g_strPrnFilePath below stays Nothing until assigned, so code
    ''' calling instance members such as Length on the path must allow for Nothing.
    ''' </summary>
    Public g_strPrnFile As String = ""
    Public g_strPrnFilePath As String
    Public g_nPrnFileType As ENUM_FILETYPE
    Public g_bPrtProg As Boolean
    Public g_strPrtProg As String
    'プロテクトモード時の印刷データ用実行ファイルに関する定義
    Public Const PROTECTEXE_WORD As String = "WordConv5.exe"
    Public Const PROTECTEXE_EXCEL As String = "ExcelConv5.exe"
    Public g_bWordInst As Boolean
    Public g_strWordExe As String
    Public g_bWordConv As Boolean
    Public g_bExcelConv As Boolean

    ''' <summary> 出力文字 TextControlオブジェクト </summary>
    Public mtTxtCtrl As TextControl

    Public mtPageStyle As PageStyle


    '-------------------------------------------------------------
    '   ＭＳＷｏｒｄコンバータ環境情報
    '-------------------------------------------------------------
    Public gc_ConvVerNo As Short = 5          ' コンバータのバージョン番号 ｗｏｒｄが指定バージョンだと変換数を一個増やす


    '-------------------------------------------------------------
    '   設定整備時の環境情報
    '-------------------------------------------------------------
    Public gc_ChangeCharWidth As Short = 1    '文字幅を変更するのを有効にするか? 1...yes



    '-------------------------------------------------------------
    '   全ページ情報
    '-------------------------------------------------------------
    Public BaseFontSize As Double
    Public PaperSize As Integer
    Public MsWordOut As Boolean
    Public BaseFontSizeConst As Double
    Public g_BaseWidth As Double
    Public g_BaseHeight As Double


    '  定数(PageStyleクラス向け)
    Public Enum Vs8PageSize
        ''' <summary>
        ''' Numbering starts at 8 and runs without gaps to 13, so a valid size lies in 8..13 and
        ''' none of these values works as a zero-based array index.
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

    ' Wordで印刷する場合に資料の全体ページ構造（表紙・項・目次・資料の有無）
    ' を記録する
    Public m_gWordPageRange() As WordPageRange
    ''' <summary>
    ''' Counts the used entries of m_gWordPageRange, which is Nothing until ReDim, so both must be
    ''' changed together.
    ''' </summary>
    Public m_gWordPageRangeCount As Integer

    '1.11.14
    Public g_SimpleFlag As Boolean
    Public g_nSecNo() As Short
    Public g_nSecBufCnt As Short
    ''' <summary>
    ''' Unsized until ReDim, with g_nSecBufCnt kept as its count apart from the array's own bounds.
    ''' </summary>
    Public g_pSecBuf() As CSection

    'Print Setting Dialog
    Public g_nSecTotal As Short
    Public g_nTocPgCnt As Short
    'Print Setting Dialog
    Public g_BaseLineSpace As Double
    Public g_nFontTypeFace As ENUM_FONTTYPEFACE

    ' Print Setting Dialog
    Public Enum ENUM_LINESPACE
        linespcNarrow = 0
        linespcBload = 1
    End Enum

    Public g_nTableLineSpace As ENUM_LINESPACE

    'ページ番号設定用
    Public g_nPageNum As Short
    ''' <summary>
    ''' Reads as pagenumTopLeft, the 0 member, until a position is assigned.
    ''' </summary>
    Public g_nPageNumPos As ENUM_PAGENUMPOS

    Public g_nPageBorder As Short '1.12.01
    Public g_nLeftMargin As Short '1.12.01

    Public g_nToc As Short
    Public g_nCover As Short
    Public g_nSection As Short
    Public g_nSecNumFirst As Short

    '表紙データ用変数の定義
    Public g_strCvrKouji As String
    Public g_strCvrSekkeisyo As String
    Public g_strCvrHiduke As String
    Public g_strCvrKaisya As String
    Public g_fFontSzKouji As Double
    Public g_fFontSzSekkeisyo As Double
    Public g_fFontSzHiduke As Double
    Public g_fFontSzKaisya As Double
    Public g_strFontNmCover As String
    ''' <summary>
    ''' Holds only a file name with no directory, so opening it without a path resolves against the
    ''' process's current directory.
    ''' </summary>
    Public Const gcCoverFileName As String = "表紙.CIF"

    Public g_strExportFile As String
    Public g_strExportPath As String
    Public g_bFirstTime As Boolean
    Public g_nErrCount As Integer
    ''' <summary>
    ''' Unsized until ReDim; g_nErrCount tracks how many ANAERR entries are filled.
    ''' </summary>
    Public g_uErr() As ANAERR
    Public g_nFindHist As Integer
    Public g_sFindHist() As String
    Public g_strHelpFile As String
    Public g_nTmpFileKill As Short

    ''' <summary>
    ''' These are character codes, not characters (44 is the ASCII comma, 32 the space), so compare
    ''' them with Asc or AscW results rather than with String values.
    ''' </summary>
    Public Const gASCII_COMMA As Integer = 44
    Public Const gASCII_BLANK As Integer = 32
    Public Const gcPageFormat As String = "%d"
    Public Const gcPageSep As String = "|"
    Public Const gcC1PageNo As String = "[[PageNo]]"

    Public Structure ANAERR
        Dim nLineNo As Integer
        Dim strMsg As String
    End Structure

    Public Enum ENUM_PAGENUMPOS
        pagenumTopLeft = 0
        pagenumTopCenter = 1
        pagenumTopRight = 2
        pagenumBtmLeft = 3
        pagenumBtmCenter = 4
        pagenumBtmRight = 5
    End Enum

    Public Enum Enum_Td
        Td = 0
        Ti = 1
    End Enum

    Public Structure TblColInfo
        Dim Width As Short
        Dim SCol As Short
        Dim ECol As Short
    End Structure

    ''' <summary>
    ''' A new TdInfo has Ext = Td because Td is the 0 member of Enum_Td.
    ''' </summary>
    Public Structure TdInfo
        Dim Data As String
        Dim Row As Short
        Dim SCol As Short
        Dim ECol As Short
        Dim Ali As String
        Dim Ext As Enum_Td
    End Structure

    Public Structure TlInfo
        Dim Line As Short
        Dim SRow As Short
        Dim SCol As Short
        Dim ERow As Short
        Dim ECol As Short
    End Structure

    Public Structure Trows
        Dim hS As Short
        Dim hE As Short
        Dim lS As Short
        Dim lE As Short
        Dim fS As Short
        Dim fE As Short
    End Structure

    Public Enum eBmpImage
        Org = 0
        Rep = 1
    End Enum

    Public Enum tblMode
        eHeader = 0
        eLoop = 1
        eFotter = 2
    End Enum

    Public Enum tl9Kei
        ''' <summary>
        ''' Each value is a single distinct bit, so members combine with Or and test with And; for
        ''' example Bottom Or Top gives 2304, and 2304 And Left gives 0.
        ''' </summary>
        Bottom = 256
        Left = 512
        Right = 1024
        Top = 2048
    End Enum

End Module
