' Static helpers for the printer library. They strip superscript and subscript tags from text,
' open a file dialog set up for one output format, measure text by laying it out in a temporary
' C1PrintDocument, load an image without keeping its file open, and extract a file name from an
' image tag. Tag strings come from MdlConst, declared at the end of this file, and save-mode codes
' from mdlDefinesT.ENUM_RUNMODE. PModuleX has no fields, so calls share no state, and each
' measurement creates and disposes its own document.
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports C1.C1Preview
Imports System.Drawing.Image
Imports PrinterLib.MdlConst

Public Class PModuleX
    '    ''PModuleX.vb - PrinterLib用 PrintDocLibExp 用　追加モジュール
    ''20130424　複数・一人用両用 追加
    ''20130625　SOGOv3.0 対応 追加
    ''20140422 ConvertDate　削除
    ''20140530 Imageの旧つかいかたへ修正

    '*************************************************************************************************
    '   機能：印字タグ削除文字を返す
    '   引数：strSource     ：　処理対象文字
    '   戻値：String    :  処理結果
    ' -----------------------------------------------
    ''修正　２０１３．０２．２７
    '   機能拡張：UpperCase/LowerCase対応
    ''修正　２０１３．０３．０８
    '   機能追加：pdf機能で上付・下付を有効にする
    '*************************************************************************************************
    Public Shared Function GetTagDelText(ByVal strSource As String) As String
        Dim tmp As String : Dim tmpS As String
        Dim i As Short
        tmp = strSource
        ' The search runs on an upper-cased copy, so <sub>, <Sub> and <SUB> all match; this
        ' requires the MdlConst tag constants to stay upper case. Adding 1 turns IndexOf's -1 into
        ' 0, so i > 0 means found and i - 1 is the zero-based position.
        i = tmp.ToUpper().IndexOf(gcTagSubS) + 1
        If i > 0 Then
            tmp = tmp.Remove(i - 1, gcTagSubS.Length) ''Replaceでは文字列が変わってしまう。
        End If
        ' Each tag is removed once, at its first occurrence, in the order SUB start, SUB end, SUP
        ' start, SUP end. For example, H<sub>2</sub>O becomes H2O, while a second <SUP> pair in
        ' the same text stays in place.
        i = tmp.ToUpper().IndexOf(gcTagSubE) + 1
        If i > 0 Then
            tmp = tmp.Remove(i - 1, gcTagSubE.Length)
        End If
        i = tmp.ToUpper().IndexOf(gcTagSupS) + 1
        If i > 0 Then
            tmp = tmp.Remove(i - 1, gcTagSupS.Length)
        End If
        i = tmp.ToUpper().IndexOf(gcTagSupE) + 1
        If i > 0 Then
            tmp = tmp.Remove(i - 1, gcTagSupE.Length)
        End If
        GetTagDelText = tmp
    End Function

    '************************************************************
    '   機能：ダイアログボックスでファイルを選択する
    '   引数：cmnDlg    :ファイルダイアログのインスタンス
    '           nSaveMode:簡易印刷（出力対象デバイス）コード
    '           -1:開く
    '   機能拡張：　人数決定／一人用
    '---20130514　ファイル指定の有無復活  '---20130802
    '************************************************************
    Public Shared Function OnExport(ByRef cmnDlg As Object, _
    ByVal nSaveMode As Short) As String

        Dim cDirPath As String : Dim cExt As String
        Dim cTitle As String : Dim cCaption As String : Dim retFileName As String
        Dim ss As String

        ' Each branch picks the dialog title, the filter (display text and pattern separated by |,
        ' with two pairs where .prn and .spf are both offered) and the default extension. For
        ' example, runModePdf (3) gives the title PDF形式で保存, the filter *.pdf and the extension
        ' .pdf.
        If nSaveMode = mdlDefinesT.ENUM_RUNMODE.runModeHtml Then
            cTitle = "HTML形式で保存"
            cCaption = "WEBページ HTML (*.html)|*.html"
            cExt = ".html"
        ElseIf nSaveMode = mdlDefinesT.ENUM_RUNMODE.runModePdf Then
            cTitle = "PDF形式で保存"
            cCaption = "PDFファイル (*.pdf)|*.pdf"
            cExt = ".pdf"
        ElseIf nSaveMode = mdlDefinesT.ENUM_RUNMODE.runModePrint Then
            cTitle = "ファイル名を付けて保存"
            cCaption = "SOGOｵﾘｼﾞﾅﾙﾌｧｲﾙ (*.prn)|*.prn|印刷ファイル (*.spf)|*.spf"
            cExt = ".prn"
        ElseIf nSaveMode = mdlDefinesT.ENUM_RUNMODE.runModeWord Then
            cTitle = "Word形式で保存"
            cCaption = "Word 文書 (*.doc)|*.doc"
            cExt = ".doc"
        ElseIf nSaveMode = mdlDefinesT.ENUM_RUNMODE.runModeSolo Then
            cTitle = "ファイル名を付けて保存"
            cCaption = "SOGOｵﾘｼﾞﾅﾙﾌｧｲﾙ (*.prn)|*.prn"
            cExt = ".prn"
        ElseIf nSaveMode = 6 Then
            cTitle = "ファイル名を付けて保存"
            cCaption = "印刷ファイル (*.spf)|*.spf"
            cExt = ".spf"
        ElseIf nSaveMode = mdlDefinesT.ENUM_RUNMODE.runModeExcel Then
            cTitle = "Excel形式で保存"
            cCaption = "Excel文書 (*.xls)|*.xls"
            cExt = ".xls"
        ElseIf nSaveMode = -1 Then
            cTitle = "ファイルを開く"
            cCaption = "SOGOｵﾘｼﾞﾅﾙﾌｧｲﾙ (*.prn)|*.prn|印刷ファイル (*.spf)|*.spf"
            cExt = ".prn"
        Else
            cTitle = "ファイルを開く"
            cCaption = "SOGOｵﾘｼﾞﾅﾙﾌｧｲﾙ (*.prn)|*.prn"
            cExt = ".prn"
        End If

        'ErrTrap
        On Error GoTo L0
        retFileName = ""
        With cmnDlg
            .Title = cTitle
            ' ShowReadOnly is set only for runModeSolo and OverwritePrompt only for the other
            ' modes, matching an open-style dialog for the solo case and a save-style dialog for
            ' the rest.
            If nSaveMode = mdlDefinesT.ENUM_RUNMODE.runModeSolo Then
                .ShowReadOnly = False
            End If
            .DereferenceLinks = False
            If nSaveMode <> mdlDefinesT.ENUM_RUNMODE.runModeSolo Then
                .OverwritePrompt = True
            End If
            .Filter = cCaption
            ' FilterIndex is one-based, so the first pair (.prn in print mode) is preselected.
            .FilterIndex = 1
            .DefaultExt = cExt
            ' Cleared so that no earlier name appears as the default; the function returns
            ' whatever FileName holds after the dialog closes.
            .FileName = ""
            .ShowDialog()
            retFileName = .FileName
        End With
        OnExport = retFileName
        On Error GoTo 0
        Exit Function
L0:
        OnExport = ""
        Exit Function
    End Function

    '************************************************************
    '   機能：パレットを使用して文字の幅を求める
    '   引数：fontName      ：　対象フォント名
    '   引数：fontsize      ：　フォントサイズ
    '   戻り値：文字幅
    '   機能拡張：UpperCase/LowerCase対応
    '   C1Reportへの対応　’---20130802
    '************************************************************
    Public Shared Function GetTextWidth(ByVal ss As String, ByVal sFontName As String, ByVal dFontSize As Double) As Double
        Dim i As Short
        Dim rectCh As RectangleD
        ' Measures text by laying it out in a throwaway C1PrintDocument. The paragraph gets the
        ' requested font, Generate performs the layout, and the width is the sum of each
        ' character's rectangle in the first rendered fragment.
        Dim rp As RenderParagraph = New RenderParagraph()
        Dim fragment As RenderParagraphFragment
        Dim doc As C1.C1Preview.C1PrintDocument = New C1PrintDocument()
        Dim ret As Double
        With rp
            .Style.Font = New Drawing.Font(sFontName, dFontSize)
            .Content.Add(New ParagraphText(ss))
        End With
        With doc
            .Body.Children.Add(rp)
            .Generate()
        End With
        ' Fragments and character rectangles are read only after Generate has laid out the
        ' document.
        fragment = rp.Fragments(0)
        ret = 0#
        ' Sums the width of every character index; for three characters of widths 2.1, 2.1 and 1.0
        ' the result is 5.2.
        For i = 0 To rp.TextLength - 1
            rectCh = fragment.GetCharRect(i)
            ret = ret + rectCh.Width
        Next
        ' The font and the document are both disposed before returning, and only the Double total
        ' leaves the method.
        rp.Style.Font.Dispose()
        doc.Dispose()
        Return ret
    End Function
    '************************************************************
    '   機能：パレットを使用して文字の高さを求める
    '   引数：fontName      ：　対象フォント名
    '   引数：fontsize      ：　フォントサイズ
    '   戻り値：文字の高さ
    '   機能拡張：UpperCase/LowerCase対応
    '   C1Reportへの対応　’---20130802
    '************************************************************
    Public Shared Function GetTextHeght(ByVal ss As String, ByVal sFontName As String, ByVal dFontSize As Double) As Double
        ' Lays out the text the same way as GetTextWidth, but returns only the height of the first
        ' character's rectangle.
        Dim rectCh As RectangleD
        Dim fragment As RenderParagraphFragment
        Dim rp As RenderParagraph = New RenderParagraph()
        Dim doc As C1.C1Preview.C1PrintDocument = New C1PrintDocument()
        Dim ret As Double
        With rp
            .Style.Font = New Drawing.Font(sFontName, dFontSize)
            .Content.Add(New ParagraphText(ss))
        End With
        With doc
            .Body.Children.Add(rp)
            .Generate()
        End With
        fragment = rp.Fragments(0)
        rectCh = fragment.GetCharRect(0)
        rp.Style.Font.Dispose()
        doc.Dispose()
        Return rectCh.Height
    End Function

    ''' <summary>
    ''' Reads the whole file into a MemoryStream and closes the file, so the file can be replaced or
    ''' deleted while the Image is in use. Image.FromStream needs its stream open for the image's
    ''' lifetime, which is why ms is left undisposed. A missing file raises from the FileStream
    ''' constructor, and nothing here catches it.
    ''' </summary>
    Public Shared Function CreateImage(ByVal filename As String) As System.Drawing.Image
        ' FileStreamを開く
        Dim fs As New FileStream(filename, FileMode.Open, _
            FileAccess.Read)
        ' Imageが使い続けるメモリ上の写し
        Dim ms As New MemoryStream()
        ' CopyTo reads from the stream's current position, which is the start of the file right
        ' after opening.
        fs.CopyTo(ms)

        ' Streamを閉じる
        fs.Close()

        ' ImageオブジェクトにStreamを指定して生成
        Return Drawing.Image.FromStream(ms) ''20140422
    End Function

    ''' <summary>
    ''' Returns only the file name from an image tag. It finds the first =, reads the quoted or
    ''' unquoted value after it, and strips any directory with Path.GetFileName. For example,
    ''' &lt;IMG SRC="C:\pic\a.bmp"&gt; yields a.bmp.
    ''' </summary>
    Public Shared Function GetImgFileName(ByVal strImgTag As String) As String
        Dim i As Integer
        Dim cDelim As String, iPos As Integer, ch As String
        Dim fullPicFileName As String

        ' iPos is the one-based position of the first =; with no = it is 0, and scanning starts at
        ' the tag's first character.
        iPos = strImgTag.IndexOf("=", StringComparison.CurrentCultureIgnoreCase) + 1

        cDelim = ""
        fullPicFileName = ""
        ' i is one-based, hence Substring(i - 1, 1). The loop stops before the last character, so
        ' an unquoted <IMG SRC=a.bmp> ends before the closing > and yields a.bmp.
        For i = iPos + 1 To Len(strImgTag) - 1
            ch = strImgTag.Substring(i - 1, 1)
            ' Leading white space is skipped. The first other character decides the closing
            ' delimiter: a double quote, or otherwise Chr(44), a comma, and then it is the name's first
            ' character.
            If cDelim = "" Then 'NULLSTRING THEN
                If mdlTools.IsWhite(ch) = False Then
                    If ch = Chr(34) Then
                        cDelim = Chr(34)
                    Else
                        cDelim = Chr(44)
                        fullPicFileName = ch
                    End If
                End If
            Else
                ' Characters are appended until the chosen delimiter reappears, so an unquoted
                ' value runs up to the next comma; for example, SRC=a.bmp,W=10 gives a.bmp.
                If cDelim <> ch Then
                    fullPicFileName = fullPicFileName + ch
                Else
                    If cDelim = ch Then Exit For
                End If
            End If
        Next
        ' GetFileName drops everything up to the last directory separator; when nothing was
        ' collected, the result is an empty string.
        GetImgFileName = System.IO.Path.GetFileName(fullPicFileName)
    End Function

End Class
'***********************************************************
'   アプリケーション標準のタグ及び仮定文の定数
'***********************************************************
''' <summary>
''' Tag values include the angle brackets. Names ending in SL leave off the closing "&gt;" so they
''' also match tags that carry attributes.
''' </summary>
Public Class MdlConst

    Public Const gcExe As String = "exe"
    Public Const gcYen As String = "\"
    '
    Public Const gcDot As String = "."
    Public Const gcComma As String = ","
    Public Const gcEQ As String = "="
    Public Const gcGT As String = ">"
    Public Const gcLT As String = "<"
    ''' <summary>
    ''' Full-width angle brackets are different characters from gcGT and gcLT, so text written with
    ''' them is not matched by the ASCII tag constants.
    ''' </summary>
    Public Const gcZGT As String = "＞"
    Public Const gcZLT As String = "＜"
    Public Const gcPt As String = "pt"
    '-----------------------------------------
    ' テーブル関連の定数
    '-----------------------------------------
    '--- For Check 173(テーブル)
    Public Const gcNamHeader As String = "HEADER" ''内部ﾃｰﾌﾞﾙHD本体
    Public Const gcNamLoop As String = "LOOP" ''内部ﾃｰﾌﾞﾙLP本体
    ''' <summary>
    ''' FOTTER is the spelling shared by this constant and gcPropFooterEq, so input text must use
    ''' the same spelling to match.
    ''' </summary>
    Public Const gcNamFotter As String = "FOTTER" ''内部ﾃｰﾌﾞﾙLP本体
    Public Const gcNamTableE As String = "/TABLE"
    Public Const gcNamLeft As String = "LEFT"
    Public Const gcNamRight As String = "RIGHT"
    Public Const gcNamCenter As String = "CENTER"
    '-----------------------------------------
    ' 構造タグ
    '-----------------------------------------
    Public Const gcTagBaseFontSL As String = "<BASEFONT"
    Public Const gcTagPaperSL As String = "<PAPER"
    Public Const gcTagOutLineSL As String = "<OUTLINE"
    '<TABLE
    Public Const gcTagTableSL As String = "<TABLE"
    '<MATH
    Public Const gcTagMathSL As String = "<MATH"
    '<PROTECT
    Public Const gcTagProtectSL As String = "<PROTECT"
    '</PROTECT
    Public Const gcTagProtectEL As String = "</PROTECT"
    '<PROTECT><PRE
    Public Const gcTagProtectSAndPreSL As String = "<PROTECT><PRE"

    '注意　No.2176, 4003 機能拡張：<BR>対応
    Public Const gcTagBrS As String = "<BR>"

    Public Const gcTagOutLineS As String = "<OUTLINE>"
    Public Const gcTagOutLineE As String = "</OUTLINE>" '印字しない
    Public Const gcTagHeaderS As String = "<HEADER>"
    Public Const gcTagHeaderE As String = "</HEADER>"
    Public Const gcTagLoopS As String = "<LOOP>"
    Public Const gcTagLoopE As String = "</LOOP>"
    Public Const gcTagTableE As String = "</TABLE>"
    '-----------------------------------------
    ' 文字修飾タグ
    '-----------------------------------------
    Public Const gcTagSupS As String = "<SUP>" '上付き開始
    Public Const gcTagSupE As String = "</SUP>" '上付き終了
    Public Const gcTagSubS As String = "<SUB>" '下付き開始
    Public Const gcTagSubE As String = "</SUB>" '下付き終了
    Public Const gcTagBoxS As String = "<BOX>" '<BOX>囲みタグ(開始)
    Public Const gcTagBoxE As String = "</BOX>" '<BOX>囲みタグ(終了) '''’20130822

    Public Const gcTagMathE As String = "</MATH>"
    Public Const gcTagOverS As String = "<OVER>" '上線開始

    Public Const gcTagLineS As String = "<LINE>" '下線開始

    '-----------------------------------------
    ' 整列タグ
    '-----------------------------------------
    Public Const gcTagLeftS As String = "<LEFT>"
    Public Const gcTagLeftE As String = "</LEFT>"
    Public Const gcTagCenterS As String = "<CENTER>"
    Public Const gcTagCenterE As String = "</CENTER>"
    Public Const gcTagRightS As String = "<RIGHT>"
    Public Const gcTagRightE As String = "</RIGHT>"

    '---LandScape Orientation 
    Public Const gcTagBaseOrientPL As String = "<BASEORIENTL>"
    Public Const gcTagBaseOrientPS As String = "<BASEORIENTP>"
    '-----------------------------------------
    ' Tableリスト属性名定数
    '-----------------------------------------
    Public Const gcPropTl As String = "TL"
    Public Const gcPropTd As String = "TD"
    Public Const gcPropTi As String = "TI"
    Public Const gcPropToh As String = "TOH"
    Public Const gcPropTof As String = "TOF"
    Public Const gcPropColW As String = "COLWIDTH"
    '
    Public Const gcPropHeaderEq As String = "HEADER="
    Public Const gcPropFooterEq As String = "FOTTER="
    Public Const gcPropColWeq As String = "COLWIDTH="
    '
    Public Const gcPropTlEq As String = "TL="
    Public Const gcPropTdEq As String = "TD="
    Public Const gcPropTiEq As String = "TI="
    Public Const gcPropRowEq As String = "ROW="
    Public Const gcPropColEq As String = "COL="
    Public Const gcPropSRowEq As String = "SROW="
    Public Const gcPropERowEq As String = "EROW="
    Public Const gcPropSColEq As String = "SCOL="
    Public Const gcPropEColEq As String = "ECOL="
    Public Const gcPropAliEq As String = "ALIGN="

End Class
