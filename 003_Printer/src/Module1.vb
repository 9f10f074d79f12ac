' Builds a C1PrintDocument preview from the tagged text lines held in mtTxtCtrl.buf: DrwTextOut
' splits each line into text runs and angle-bracket tags, DoTextControl and DoElgContorol act on
' the tags, and TextOut appends the runs to the open paragraph. Output passes through three shared
' buffers: runs go into paragraph m_Rp, ConFlush moves it into area m_Ra, and DocFlush moves the
' area into the document body, so a flush must be followed by NewBlockStart or NewAreaStart before
' more output. Tables (DrwTableOut, MakeDocT), fraction lines (DrwMathOut, DoMathContorol), images
' (ParseImage) and numbered headings (DrwOutLine, SetSectionNo) build their own render objects and
' add them to m_Ra. Width measurement depends on the ratios stored by SetBaseTextSize, and
' mtTxtCtrl flags use -1 for on and 0 for off.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Drawing.Printing
Imports C1.C1Preview
Imports Edit
Imports PrinterLib.PModuleX
Imports PrinterLib.mdlDefinesT

Partial Module Module1
#Region "プレビュー変数"
    ''' <summary>
    ''' Paragraph that currently receives text runs. ConFlush sets it to Nothing and it stays so
    ''' until NewBlockStart makes a new one, which is why every writer in TextOut tests IsNothing
    ''' before adding content.
    ''' </summary>
    Public m_Rp As RenderParagraph   '出力用段落バッファ
    ''' <summary>
    ''' Area that collects paragraphs, tables and images for the document body. DocFlush adds it to
    ''' the body and NewAreaStart replaces it; NewBlockStart reads its line spacing, so an area must
    ''' exist before the first paragraph is started.
    ''' </summary>
    Public m_Ra As RenderArea        '出力用エリアバッファ
    ''' <summary>
    ''' Holds a row of images laid out side by side. It is created only for an image with
    ''' ALIGN=LEFT\, then takes the next image whose alignment is not LEFT\, and is moved into m_Ra
    ''' and reset to Nothing once it holds two images.
    ''' </summary>
    Public m_RaG As RenderArea       '画像専用出力用エリアバッファ
    ''' <summary>
    ''' Table of contents that DrwOutLine fills with headings of level 3 or less when the page style
    ''' asks for a TOC.
    ''' </summary>
    Public m_Toc As RenderToc        '目次
#End Region

    ''' <summary>
    ''' Twips per inch; with InPOINT (points per inch) the two conversions below scale by 1440 / 72,
    ''' that is 20 twips per point.
    ''' </summary>
    Const InTWIPS As Short = 1440
    Const InPOINT As Short = 72

    '--<文字サイズ>---------------------------------------------------------------'
    ' 1-BASESIZE_TEXT_MULTI*,BASESIZE_TEXT*のテスト文字の大きさから
    '   各文字サイズを求めます。
    '---------------------------------------------------------------------------'
    Public Const BASESIZE_TEXT_MULTI As String = "あ"  'マルチバイト文字
    ''' <summary>
    ''' Half-width test character. GetTextWidth scales the GDI width of every single-byte character
    ''' by the ratio measured for this one, and the multibyte test character above plays the same
    ''' role for double-byte characters.
    ''' </summary>
    Public Const BASESIZE_TEXT As String = "0"
    ''' <summary>
    ''' The four sizes are filled by SetBaseTextSize: the plain ones hold widths measured precisely
    ''' in a generated document, the Grp ones hold GDI widths of the same characters, and
    ''' GetTextWidth multiplies each GDI width by base / Grp.
    ''' </summary>
    Public g_BaseTextSizeMulti As SizeF 'マルチバイト文字
    Public g_BaseGrpTextSizeMulti As SizeF
    Public g_BaseTextSize As SizeF
    Public g_BaseGrpTextSize As SizeF

    ''' <summary>
    ''' Largest side in pixels allowed by GetLimitSize; larger images are shrunk proportionally so
    ''' their longer side equals this value.
    ''' </summary>
    Private Const LIMIT_SIZE As Integer = 5000
    ''' <summary>
    ''' Module-level because MetafileCallback has no way to return data through its signature;
    ''' IsUnsupportedMetafile clears it, the enumeration may set it, and IsUnsupportedMetafile then
    ''' reads it back.
    ''' </summary>
    Private mUnsupportedMeta As Boolean '未サポートメタファイル

    '<AddErr>------------------------------------------------------------------'
    '   機能:  エラーの追加をします。                                         '
    '   来歴:  97/03/24                                                     '
    '--------------------------------------------------------------------------'
    Public Sub AddErr(ByVal nLineNo As Integer, ByVal strMsg As String)
        ' The count is raised first and the array resized to count entries with Preserve, so
        ' earlier errors stay in order and the new error lands at index count - 1. Each call
        ' reallocates the array.
        g_nErrCount = g_nErrCount + 1
        ReDim Preserve g_uErr(g_nErrCount - 1)
        g_uErr(g_nErrCount - 1).nLineNo = nLineNo
        g_uErr(g_nErrCount - 1).strMsg = strMsg
    End Sub

    '<DoOutLineTree>------------------------------------------------------------'
    '   機能:  アウトラインツリーを作成                                          '
    '---------------------------------------------------+----------------------'
    Public Sub DoOutLineTree()

    End Sub

    '<DoOutLineTreeSub>---------------------------------------------------------'
    '   機能:  アウトラインセクションから階層ツリーを出力                        '
    '---------------------------------------------------+----------------------'
    Private Sub DoOutLineTreeSub(ByRef pToc As CSection,
                                 ByVal nIndent As Short, ByRef pNodeH As System.Windows.Forms.TreeNode, ByRef nStPg As Object, ByRef nStY As Object)

        ' Headings deeper than level 2 are not walked.
        If nIndent > 2 Then Exit Sub

    End Sub

    '--<ExportHtmlTocSub>-------------------------------------------------------'
    '                                                                          '
    Private Sub ExportHtmlTocSub(ByRef fn As Short, ByRef pSec As CSection, ByVal nLevel As Short)
        ' Writes one section and then its children as indented HTML links to anchors named OUTLINE
        ' plus the running section number. Levels above 2 return here, so from a root of level 0
        ' at most three levels are written. Example: level 1, SecNoCnt 5 and text "Intro" give <p
        ' style="text-indent:2em;"><a href=#OUTLINE5>Intro</a></p>.
        If nLevel > 2 Then Exit Sub

        Dim wStr As String
        Dim i As Short

        wStr = "<p style=""text-indent:" & Trim(nLevel * 2) & "em;"">"
        wStr = wStr & "<a href=#OUTLINE" & Trim(CStr(pSec.SecNoCnt)) & ">"
        wStr = wStr & pSec.SecText & "</a></p>"
        PrintLine(fn, wStr)

        ' Children are written depth first right after their parent, so the HTML order follows the
        ' section tree.
        If pSec.ChildCnt > 0 And nLevel < 3 Then
            For i = 0 To pSec.ChildCnt - 1
                ExportHtmlTocSub(fn, pSec.Child(i), nLevel + 1)
            Next
        End If
    End Sub

    '--<GetHedFotMoji()>--------------------------------------------------------'
    '                                                                          '
    Public Sub GetHedFotMoji(ByRef HFsw As Short, ByRef HFstyle As String)

        Dim WstrGyo As String   '－＞改行までの文字列
        Dim wsw As Short        '－＞操作コントロール
        Dim MojiPos As Integer  '－＞操作コントロールの位置
        Dim SeekHead As String  '－＞検索する登録の始まりコントロール
        Dim SeekEnd As String   '－＞検索する登録の終わりコントロール
        Dim HFmoji() As String  '－＞ブロック出力
        Dim i As Integer

        ' The result has the form "left|center|right" and stays empty when no matching block is
        ' found, so a caller can test for "" to learn that the block is absent.
        HFstyle = ""
        If HFsw = 1 Then
            SeekHead = "<HEAD>"
            SeekEnd = "</HEAD>"
        Else
            SeekHead = "<FOTTER>"
            SeekEnd = "</FOTTER>"
        End If

        ' Three slots for the LEFT, CENTER and RIGHT parts; a part never given stays Nothing and
        ' concatenates as an empty string, so a block with only <CENTER>P</CENTER> yields "|P|".
        ReDim HFmoji(2)
        ' Scans the lines from 0 to n for one that, uppercased and stripped of blanks, equals the
        ' start tag, so "< head >" matches as well.
        For i = 0 To mtTxtCtrl.n
            WstrGyo = UCase(mtTxtCtrl.buf(i))
            MojiPos = WstrGyo.IndexOf("<") + 1

            If MojiPos <> 0 Then
                WstrGyo = CtrlMojiSpcCut(WstrGyo)
                If WstrGyo = SeekHead Then
                    Dim strStartWord As String
                    Dim strEndWord As String

                    ' wsw is the offset, from the start tag line, of the line being read.
                    wsw = 1
                    Dim strWrk As String
                    ' Reads the following lines until the end tag or the end of the buffer. Each
                    ' line is searched for all three parts, so one line may set several, and a
                    ' later line overwrites a part set earlier.
                    While WstrGyo <> SeekEnd
                        If (i + wsw) > mtTxtCtrl.n Then
                            Exit While
                        End If
                        WstrGyo = UCase(mtTxtCtrl.buf(i + wsw))
                        WstrGyo = CtrlMojiSpcCut(WstrGyo)

                        strStartWord = "<LEFT>"
                        strEndWord = "</LEFT>"
                        strWrk = GetCtrlVal(WstrGyo, strStartWord, strEndWord)
                        If strWrk <> "" Then
                            HFmoji(0) = HedFotMojiPro(strWrk)
                        End If
                        strStartWord = "<CENTER>"
                        strEndWord = "</CENTER>"
                        strWrk = GetCtrlVal(WstrGyo, strStartWord, strEndWord)
                        If strWrk <> "" Then
                            HFmoji(1) = HedFotMojiPro(strWrk)
                        End If
                        strStartWord = "<RIGHT>"
                        strEndWord = "</RIGHT>"
                        strWrk = GetCtrlVal(WstrGyo, strStartWord, strEndWord)
                        If strWrk <> "" Then
                            HFmoji(2) = HedFotMojiPro(strWrk)
                        End If

                        wsw = wsw + 1
                    End While
                    HFstyle = HFmoji(0) & "|" & HFmoji(1) & "|" & HFmoji(2)
                    ' Only the first matching block is used; later blocks of the same kind are
                    ' ignored.
                    Exit Sub
                End If
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Expands at most one field in a header or footer part: text before the first '&lt;' is kept,
    ''' the four characters after it choose DATE (today's date as text) or PAGE (the "%d"
    ''' placeholder that SetPageLayout looks for), and only the single character right after the
    ''' first '&gt;' is appended. Example: "P&lt;PAGE&gt;/" gives "P%d/". Text without '&lt;' is
    ''' returned unchanged.
    ''' </summary>
    Private Function HedFotMojiPro(ByVal wParam As String) As String
        Dim MojiPos As Integer
        Dim wGyo As String
        Dim wMoji As String
        Dim wDate As String

        wGyo = ""
        MojiPos = GetMojiPos(wParam, "<")

        ' Position 1 means the field starts the part, so no leading text is kept.
        Select Case MojiPos
            Case 0
                wGyo = wParam
                Return wGyo
            Case 1
            Case Else
                wGyo = wParam.Substring(0, MojiPos - 1)
        End Select
        ' MojiPos is the 1-based position of '<', so used as a 0-based index it points at the
        ' character after '<'.
        wMoji = wParam.Substring(MojiPos + 1 - 1, 4)
        If wMoji = "DATE" Then
            wDate = CStr(Today)
        ElseIf wMoji = "PAGE" Then
            wDate = "%d"
        Else
            wDate = ""
        End If
        wGyo = wGyo & wDate

        ' Chars takes a 0-based index, so the 1-based position of '>' addresses the character
        ' right after it; nothing is appended when '>' is the last character.
        MojiPos = GetMojiPos(wParam, ">")
        If MojiPos < Len(wParam) Then
            wMoji = wParam.Chars(MojiPos)
            wGyo = wGyo & wMoji
        End If

        Return wGyo
    End Function

    '--<PutHtmlText>-----------------------------------------------------------'
    '  Html文字列設定                                                          '
    '--------------------------------------------------------------------------'
    Private Function PutHtmlText(ByVal strLineBuf As String,
                                 ByVal bSup As Boolean,
                                 ByVal bSub As Boolean,
                                 ByVal bOver As Boolean,
                                 ByVal bUnder As Boolean) As String
        Dim wInd As Short
        Dim wInd2 As Short
        Dim ss As String

        ' Turns plain text into HTML for one decoration state: each CR-separated segment is
        ' wrapped in the overline, underline, sup and sub tags that are on, and segments are
        ' joined with <br>. Example with only bUnder: "ab", CR LF, "cd" gives the underline span
        ' around "ab", then <br>, then the span around "cd".
        If strLineBuf = "" Then
            Return ""
        Else
            strLineBuf = strLineBuf & vbNullString

            Dim wstr As String
            Dim wstrOut As String

            wstr = strLineBuf
            ' LF characters are dropped first so a CRLF pair ends one segment, not two.
            wstr = wstr.Replace(vbLf, "")
            wstrOut = ""
            wInd = 1
            Do
                ' wInd is 1-based; wInd2 is the 1-based position of the next CR, or 0 when none
                ' remains.
                wInd2 = wstr.IndexOf(vbCr, wInd - 1) + 1

                If wInd2 >= 1 Then
                    ss = wstr.Substring(wInd - 1, wInd2 - wInd)
                Else
                    ss = wstr.Substring(wInd - 1)
                End If

                If bOver Then
                    wstrOut = wstrOut & "<span style=""text-decoration:overline;"">"
                End If
                If bUnder Then
                    wstrOut = wstrOut & "<span style=""text-decoration:underline;"">"
                End If
                If bSup Then
                    wstrOut = wstrOut & "<sup>"
                End If
                If bSub Then
                    wstrOut = wstrOut & "<sub>"
                End If
                If ss <> "" Then
                    wstrOut = wstrOut + ss
                End If
                If bSub Then
                    wstrOut = wstrOut & "</sub>"
                End If
                If bSup Then
                    wstrOut = wstrOut & "</sup>"
                End If
                If bOver Then
                    wstrOut = wstrOut + "</span>"
                End If
                If bUnder Then
                    wstrOut = wstrOut + "</span>"
                End If

                If wInd2 >= 1 Then
                    wstrOut = wstrOut & "<br>"
                End If

                ' After a CR the loop goes on only if characters follow, so a trailing CR yields a
                ' final <br> but no empty wrapped segment.
                If wInd2 >= 1 Then
                    wInd = wInd2 + 1
                    If Len(wstr) >= wInd Then
                        Continue Do
                    End If
                End If
                Exit Do
            Loop
            Return wstrOut

        End If

    End Function

    ''' <summary>
    ''' Handles an image tag: reads the SRC, SIZE, ALIGN, BMP and EMFCHK attributes, resolves the
    ''' file against the print file's folder, turns the picture into a metafile or a 24-bit bitmap
    ''' and adds it as a RenderImage to m_Ra or to the image row m_RaG. The current drive and folder
    ''' are switched to the print file's folder and restored at both exits, so any new exit must
    ''' restore them too.
    ''' </summary>
    Private Sub ParseImage(ByVal strBuf As String)
        Dim CntrlMoji As String
        Dim strWrk As String
        Dim MojiPrWL As Integer
        Dim nAttrLen As Integer
        Dim strAttr As String
        Dim strValue As String = ""
        Dim strImagePath As String
        Dim strImageDir As String
        Dim strImagePathBitMap As String = ""
        Dim dblWidth As Double = 0
        Dim nHeight As Integer
        Dim wAlign As Integer

        Dim Result As Short
        Dim n_quotation As Integer
        Dim str_split As String
        Dim st_cnt As Integer
        Dim ch As String
        Dim sAli As String = ""
        Dim sWidth As String = ""
        Dim sBmp As String = ""
        Dim sEmfChk As String = ""

        Dim img_Mirror As Image
        Dim lBmp As Integer = 0
        Dim lEmfChk As Integer = 0
        Dim Msg As String
        Dim MsgText As String

        Dim strPathCur As String
        Dim strDriveCur As String = ""

        ' The folder current on the print file's drive is saved before changing to the print
        ' file's folder, so relative paths in the tag resolve from there.
        strDriveCur = Path.GetPathRoot(g_strPrnFilePath)
        strPathCur = CurDir(CChar(strDriveCur.Substring(0, 1)))
        ChDrive(strDriveCur.Substring(0, 1))
        ChDir(g_strPrnFilePath)

        MojiPrWL = Len(strBuf)
        nHeight = 0
        Result = 0
        strImagePath = ""
        sAli = ""
        sWidth = ""
        ' Scanning starts at position 2 to skip the opening '<' and stops at '>' or at the end of
        ' the text.
        st_cnt = 2
        Do While st_cnt <= MojiPrWL
            str_split = StrIncPost(strBuf, st_cnt)  '１文字ずつ取りだす
            If str_split = vbNullString Then
                Exit Do
            End If
            If str_split = ">" Then                'タグの終端記号判定
                Exit Do
            End If
            If Not IsWhite(str_split) Then         'スペース以外
                '過ぎた文字をもとに戻して、属性と値を取得
                StrDecPre(strBuf, st_cnt)
                strAttr = ParseAttribute(strBuf, st_cnt, nAttrLen)
                strValue = ParseValue(strBuf, st_cnt, nAttrLen)
                strAttr = UCase(Trim(strAttr))
                strValue = UCase(Trim(strValue))

                ' Names and values are uppercased and trimmed, so attribute names match in any
                ' case and the file name is later looked up without regard to case.
                If strAttr = "SRC" Then
                    strImagePath = strValue
                ElseIf strAttr = "SIZE" Then
                    sWidth = strValue
                ElseIf strAttr = "ALIGN" Then
                    sAli = strValue
                ElseIf strAttr = "BMP" Then
                    ' Val yields 0 for missing or non-numeric text, so BMP is honoured only for
                    ' the value 1 and EMFCHK for any non-zero value.
                    lBmp = Val(strValue)
                ElseIf strAttr = "EMFCHK" Then
                    lEmfChk = Val(strValue)
                End If
            End If
        Loop

        ' A path with a backslash is split into folder and file name; otherwise the folder comes
        ' from the print file path with a trailing backslash added. Example: "A.EMF" becomes the
        ' print folder plus "\A.EMF", while "IMG\A.EMF" keeps the folder "IMG".
        If strImagePath.IndexOf("\") >= 0 Then
            strImageDir = Path.GetDirectoryName(strImagePath)
            strImagePathBitMap = Path.GetFileName(strImagePath)
        Else
            strImageDir = ""
            strImagePathBitMap = strImagePath
        End If
        If strImageDir = "" Then
            strImageDir = g_strPrnFilePath
            If strImageDir.Substring(strImageDir.Length - 1, 1) <> "\" Then
                strImageDir = strImageDir & "\"
            End If
        End If   'ローカルパスが設定されていないなら、プリントファイルのパスを設定
        strImagePath = strImageDir & strImagePathBitMap
        ' タグは大文字にされているので、大文字小文字を区別するファイルシステムでは実際の名前を探す
        If Not File.Exists(strImagePath) AndAlso Directory.Exists(strImageDir) Then strImagePath = If(Directory.GetFiles(strImageDir).FirstOrDefault(Function(f) String.Equals(Path.GetFileName(f), strImagePathBitMap, StringComparison.OrdinalIgnoreCase)), strImagePath)

        ' A missing SRC or a missing file ends the tag quietly: no error is recorded and nothing
        ' is added to the document.
        If strImagePathBitMap = "" Or File.Exists(strImagePath) = False Then
            'ないならエラー、気にせずデフォルトでリターン
            ChDir(strPathCur)
            Exit Sub
        End If

        ' With BMP=1 and an EMF file, a bitmap of the same name is preferred when it exists: every
        ' "EMF" in the uppercased path becomes "BMP", so C:\DOC\A.EMF is tried as C:\DOC\A.BMP.
        If lBmp = 1 And strImagePath.Substring(strImagePath.Length - 3, 3).ToUpper = "EMF" Then
            strImagePathBitMap = strImagePath.ToUpper.Replace("EMF", "BMP")
            If File.Exists(strImagePathBitMap) Then
                strImagePath = strImagePathBitMap
            End If
        End If   '属性指定がＢＭＰならＢＭＰファイルを優先的に採用
        ' SIZE is a width in percent with an optional trailing '%', so "50%" and "50" both give
        ' 50; no SIZE gives 0.
        If sWidth = "" Then
            dblWidth = 0
        Else
            If sWidth.Substring(sWidth.Length - 1, 1) = "%" Then
                sWidth = sWidth.Substring(0, Len(sWidth) - 1)
                dblWidth = Val(sWidth)
            Else
                dblWidth = Val(sWidth)
            End If
        End If

        ' wAlign keeps its default 0 for a missing or unknown ALIGN, the same code as LEFT; only
        ' LEFT\ (code 3) changes how the image is placed.
        If sAli = "LEFT" Then
            wAlign = 0
        ElseIf sAli = "CENTER" Then
            wAlign = 1
        ElseIf sAli = "RIGHT" Then
            wAlign = 2
        ElseIf sAli = "LEFT\" Then
            wAlign = 3
        End If    '配置指定

        ' Unless an image row is open, the pending paragraph is first moved into the area so the
        ' image follows the text already written.
        If mtTxtCtrl.PicEvent = 0 Then
            ConFlush(mdlMain.frmPreview.c1PrintDocument1)
        End If

        '行頭図 left\の時にRenderAreaは画像専用
        If wAlign = 3 Then
            ' LEFT\ opens a new row area whose children are placed left to right; PicEvent -1
            ' keeps the next image from flushing the paragraph, and any other alignment resets it
            ' to 0.
            mtTxtCtrl.PicEvent = -1
            m_RaG = New RenderArea
            m_RaG.Stacking = StackingRulesEnum.BlockLeftToRight   '横に並べる
        End If
        If wAlign <> 3 Then
            mtTxtCtrl.PicEvent = 0
        End If

        '--- 画像関連 ---
        Dim rndImg As RenderImage
        '画像設定
        rndImg = New RenderImage

        Dim bUnsupportedMeta As Boolean = False

        Dim img As Image
        img = PrinterLib.PModuleX.CreateImage(strImagePath)

        ' Only EMF files with EMFCHK set are enumerated record by record; the result decides
        ' whether the EMF is redrawn as a metafile or rasterized below.
        If lEmfChk <> 0 AndAlso img.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Emf) Then
            'プレビューでEMF画像にエラーが出る問題への対応
            bUnsupportedMeta = IsUnsupportedMetafile(strImagePath)
        End If

        Dim imgMetafile As Image

        ' One of four conversions: WMF is used as loaded; an EMF without BMP=1 and without flagged
        ' records is redrawn into a new dual EMF/EMF+ metafile; a flagged EMF is rasterized with
        ' downscaling; everything else, including an EMF with BMP=1, is copied into a 24-bit
        ' bitmap at its own size.
        If img.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Wmf) Then
            imgMetafile = img
        ElseIf img.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Emf) And lBmp = 0 And Not bUnsupportedMeta Then
            Const kPLUSDUAL As System.Drawing.Imaging.EmfType = System.Drawing.Imaging.EmfType.EmfPlusDual

            Dim frameRect As RectangleF
            ' In landscape, EMFs wider than 6000 pixels get a frame one eighth of their size, so
            ' 8000 x 4000 becomes 1000 x 500; in portrait the frame keeps the full size.
            If Not mtPageStyle.bOrient Then
                frameRect = New RectangleF(0, 0, CSng(img.Width), CSng(img.Height))
            Else
                If img.Width > 6000 Then
                    frameRect = New RectangleF(0, 0, CSng(img.Width / 8), CSng(img.Height / 8))
                Else
                    frameRect = New RectangleF(0, 0, CSng(img.Width), CSng(img.Height))
                End If
            End If

            Dim frameUnit As System.Drawing.Imaging.MetafileFrameUnit = System.Drawing.Imaging.MetafileFrameUnit.Pixel
            Dim grRef As Graphics
            Dim hRefDC As IntPtr
            grRef = mdlMain.frmPreview.CreateGraphics()
            ' The preview form's device context is borrowed only to create the metafile and is
            ' released before anything is drawn into it.
            hRefDC = grRef.GetHdc()
            Dim mf As System.Drawing.Imaging.Metafile = New System.Drawing.Imaging.Metafile(hRefDC, frameRect, frameUnit, kPLUSDUAL)
            grRef.ReleaseHdc(hRefDC)

            Dim g As Graphics = Graphics.FromImage(mf)
            g.DrawImage(img, 0, 0, frameRect.Width, frameRect.Height)
            g.Dispose()
            ' The source image and the reference Graphics are disposed once the picture has been
            ' copied, so imgMetafile is the only image kept.
            img.Dispose()
            grRef.Dispose()
            imgMetafile = mf
        ElseIf bUnsupportedMeta Then
            '未サポートコマンドがあるEMFは、ビットマップに変換

            Dim co_w As Integer
            Dim co_h As Integer

            co_w = img.Width
            co_h = img.Height
            ' Images over 2000 pixels on either side are reduced: the width by 8 when over 6000,
            ' else by 2, and the height follows the original aspect ratio. Example: 2000 x 3000
            ' gives width 1000 and height 1.5 x 1000 = 1500.
            If co_w > 2000 Or co_h > 2000 Then
                If co_w > 6000 Then
                    co_w = co_w / 8
                Else
                    co_w = co_w / 2
                End If
                ' Assignment to Integer rounds the Double results of the divisions.
                co_h = (img.Height / img.Width) * co_w
            End If

            Dim bmp3 As Bitmap = New Bitmap(co_w, co_h,
                    System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            Dim g3 As Graphics = Graphics.FromImage(bmp3)
            ' Format24bppRgb (libgdiplus draws on no 16-bit format) has no alpha channel. Clearing to white first means areas the
            ' image does not cover end up white.
            g3.Clear(Color.White)
            g3.DrawImage(img, 0, 0, co_w, co_h)
            g3.Dispose()
            imgMetafile = bmp3
            img.Dispose()

        Else
            Dim co_w As Integer
            Dim co_h As Integer
            'EMFでないソースはビットマップに変換

            co_w = img.Width
            co_h = img.Height

            ' Non-EMF sources are copied at their original size onto a white 24-bit bitmap,
            ' without downscaling.
            Dim bmp3 As Bitmap = New Bitmap(co_w, co_h,
                    System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            Dim g3 As Graphics = Graphics.FromImage(bmp3)
            g3.Clear(Color.White)
            g3.DrawImage(img, 0, 0, img.Width, img.Height)
            g3.Dispose()
            imgMetafile = bmp3
            img.Dispose()

        End If

        rndImg.Image = imgMetafile

        ' The height follows the width through the kept aspect ratio; the width is the SIZE value
        ' written as a percentage, e.g. "50%".
        rndImg.Style.ImageAlign.KeepAspectRatio = True   '比率維持
        rndImg.Width = String.Format("{0}%", dblWidth)

        With rndImg.Style
            ' Alignment reads the ALIGN text, not wAlign, so LEFT\, unknown and missing values all
            ' centre the image.
            If sAli = "LEFT" Then
                .FlowAlign = FlowAlignEnum.Near
            ElseIf sAli = "RIGHT" Then
                .FlowAlign = FlowAlignEnum.Far
            Else
                .FlowAlign = FlowAlignEnum.Center
            End If
        End With

        ' An open row takes the image; when the row reaches two images it is moved into the area
        ' and cleared, so a LEFT\ image is paired with the next image whose alignment is not
        ' LEFT\.
        If Not m_RaG Is Nothing Then
            '行頭図
            m_RaG.Children.Add(rndImg)   '画像エリアに割り付け
            If m_RaG.Children.Count >= 2 Then
                m_Ra.Children.Add(m_RaG)
                m_RaG = Nothing
            End If
        Else
            ' Outside an image row in full mode, an image never shares an area with earlier
            ' content: a non-empty area is flushed to the body and a new one started first.
            If mtPageStyle.bFullMode And m_Ra.Children.Count > 0 Then
                DocFlush(mdlMain.frmPreview.c1PrintDocument1, False)
                NewAreaStart(mdlMain.frmPreview.c1PrintDocument1, False)
            End If

            m_Ra.Children.Add(rndImg)
        End If
        ' After a stand-alone image, or one that closes a row, a new paragraph is opened so
        ' following text goes below it; for a LEFT\ image no paragraph is opened here.
        If wAlign <> 3 Then
            NewBlockStart(mdlMain.frmPreview.c1PrintDocument1)
        End If

        ' Restores the folder saved on entry.
        ChDir(strPathCur)
    End Sub

    '<DrwTextOut>---------------------------------------------------------------'
    '   機能:   テキスト行の出力                                              '
    '--------------------------------------------------------------------------'
    Public Sub DrwTextOut(ByRef TextMoji As String)
        ' Writes one buffer line. Outside PRE, table, math and block-align modes, leading blanks
        ' are removed and an indent of Ind spaces (half that in HTML and VPPRN modes) is put in
        ' front of the first run. The line is then consumed from the left: each tag goes to
        ' DoTextControl and each text run to TextOut. A tag handler returning -1, or a '<' without
        ' '>', ends the line early; the latter is logged with AddErr.
        Dim MojiPos As Integer  '<位置
        Dim MojiLen As Integer
        Dim strBuf As String
        Dim WstrGyo As String   '字下げ文字列
        Dim wstrmoji As String  '出力文字列
        Dim LineFeed As Integer
        Dim intPR As Short

        ' Work is done on a copy so the caller's line is left unchanged; the orientation check
        ' further down reads the original.
        Dim wstrData As String = TextMoji

        intPR = 0
        WstrGyo = ""
        ' Example: Ind 4 gives four spaces in preview and print, two in HTML and VPPRN.
        If mtTxtCtrl.PRE = 0 And mtTxtCtrl.TblEvent = 0 And mtTxtCtrl.MathEvent = 0 And mtTxtCtrl.AlignEvent = 0 Then
            wstrData = TrimStartEx(wstrData)
            If g_nRunMode = ENUM_RUNMODE.HTML Or g_nRunMode = ENUM_RUNMODE.VPPRN Then
                WstrGyo = New String(CChar(Space(1)), CInt(mtTxtCtrl.Ind / 2))
            Else
                WstrGyo = New String(CChar(Space(1)), mtTxtCtrl.Ind)
            End If
        End If 'テキスト文字の制御文字追加字下げ

        '<の位置を検索
        MojiPos = GetMojiPos(wstrData, "<")

        If mtTxtCtrl.CtrlS Then
            MojiPos = -99
            LineFeed = wstrData.IndexOf("＜", 0) + 1 + 1
        ElseIf mtTxtCtrl.CtrlE Then
            MojiPos = -99
            LineFeed = wstrData.IndexOf("＞", 0) + 1 + 1
        Else
            ' LineFeed is the 1-based end of the current run: the position of the next '<', or 0
            ' when the line holds no tag.
            LineFeed = MojiPos
        End If

        ' Trace for "ab<SUP>c": the run "ab" is written, then "<SUP>" is handled as a tag, then no
        ' '<' remains so LineFeed becomes the remaining length plus 1 and "c" is written as the
        ' last run.
        If MojiPos <> 0 Then
            While Len(wstrData) <> 0
                Dim result As Boolean

                If MojiPos = 1 Then
                    '-------<文字制御文字判断>-----------------------------------------
                    MojiLen = wstrData.IndexOf(">", 0) + 1
                    If MojiLen <> 0 Then
                        strBuf = wstrData.Substring(0, MojiLen)

                        ' intPR travels into the tag handler as a Boolean and comes back as -1 or
                        ' 0; -1 means text has been written for this line, and BRSIZE clears it.
                        result = CBool(intPR)
                        Dim status As Short = DoTextControl(strBuf, result)
                        intPR = result

                        ' -1 means the tag handled the rest of the line or opened a block;
                        ' remaining text and the end-of-line steps below are skipped.
                        If status = -1 Then
                            Exit Sub
                        End If
                        LineFeed = MojiLen + 1
                    Else
                        ' Parsing stops at the unclosed tag, so text after it on the line is not
                        ' written.
                        AddErr(mtTxtCtrl.current, "タグの終端記号＞がありません。")
                        Exit Sub
                    End If
                Else
                    ' Full-width brackets in text are written as ASCII '<' and '>', which lets a
                    ' line show angle brackets without them being parsed as tags, because only the
                    ' ASCII '<' is searched for.
                    wstrmoji = wstrData.Substring(0, LineFeed - 1).Replace("＜", "<")
                    wstrmoji = wstrmoji.Replace("＞", ">")

                    mtTxtCtrl.CurX = mtTxtCtrl.CurX + TextOut(mdlMain.frmPreview.c1PrintDocument1, WstrGyo & wstrmoji)

                    ' The indent belongs only in front of the first run; intPR marks the line as
                    ' having written text.
                    WstrGyo = ""
                    intPR = -1
                End If

                wstrData = wstrData.Substring(LineFeed - 1)
                MojiPos = GetMojiPos(wstrData, "<")

                If mtTxtCtrl.CtrlS Then
                    MojiPos = -99
                    LineFeed = wstrData.IndexOf("＜", 0) + 1 + 1
                ElseIf mtTxtCtrl.CtrlE Then
                    MojiPos = -99
                    LineFeed = wstrData.IndexOf("＞", 0) + 1 + 1
                Else
                    LineFeed = MojiPos
                End If

                ' With no further tag the whole remainder is one run.
                If LineFeed = 0 Then
                    LineFeed = Len(wstrData) + 1
                End If

            End While

            '<ORIENTL> 行ごとの改行コントロールで削除しない命令
            If Trim(TextMoji) = "<ORIENTL>" Or Trim(TextMoji) = "<ORIENTP>" Then
                ' A line that is only an orientation tag counts as written text, except in VPPRN
                ' mode, so it gets the same line-end handling as a text line.
                If g_nRunMode <> ENUM_RUNMODE.VPPRN Then
                    intPR = -1
                End If
            End If

        ElseIf wstrData <> vbNullString Or (wstrData = vbNullString And mtTxtCtrl.PRE = -1) Then
            ' A line without tags is written when non-empty; an empty line is written only inside
            ' PRE, so blank lines are kept there and dropped elsewhere.
            wstrmoji = wstrData.Replace("＜", "<")
            wstrmoji = wstrmoji.Replace("＞", ">")

            mtTxtCtrl.CurX = mtTxtCtrl.CurX + TextOut(mdlMain.frmPreview.c1PrintDocument1, WstrGyo & wstrmoji)

            WstrGyo = ""
            intPR = -1
        End If

        Dim col As RenderObjectCollection
        col = mdlMain.frmPreview.c1PrintDocument1.Body.Children

        ' In PRE every written line ends with an explicit CRLF, so lines stay separate inside the
        ' paragraph.
        If mtTxtCtrl.PRE = -1 And intPR = -1 Then
            m_Rp.Content.Add(New ParagraphText(vbCrLf))
        End If

        '「行ごとの改行」コントロールが無い場合は改行
        If intPR = -1 And Not wstrData = vbNullString Then
            mtTxtCtrl.RP = -1
        End If

        ' BR is cleared only when both global print flags are set.
        If (mtTxtCtrl.BR = -1 Or mtTxtCtrl.PRE = -1) And g_bln_PrnRpFlg And g_bln_PrnBxFlg Then
            mtTxtCtrl.BR = 0
        End If
        col = Nothing

        '<BR>
        If mtTxtCtrl.nBrSizeEvent > 0 AndAlso g_nRunMode <> ENUM_RUNMODE.VPPRN Then
        End If
    End Sub

    '--<DoTextControl>---------------------------------------------------------------'
    '   機能:  制御文字の処理                                                 '
    '   来歴:  97/03/21                                                       '
    '--------------------------------------------------------------------------'
    Public Function DoTextControl(ByRef CtrlMoji As String, ByRef MojiPr As Boolean) As Short
        ' Returns -1 when a tag opens a block or consumes the whole line, telling DrwTextOut to
        ' stop, and 0 otherwise. CtrlMoji is ByRef and is uppercased in place, so the caller's
        ' copy of the tag changes too. Tags not listed here, such as IMG or INDENTNO, go to
        ' DoElgContorol.
        Dim WstrGyo As String   '－＞改行までの文字列
        Dim CntrlMoji As String
        Dim strWork As String
        Dim CtrlW As String

        CtrlMoji = UCase(CtrlMoji)
        Select Case CtrlMoji
            ' HEAD and FOTTER only set their flags and stop the line; the block contents are read
            ' separately by GetHedFotMoji.
            Case "<HEAD>"
                DoTextControl = -1
                mtTxtCtrl.HedEvent = -1
                Exit Function
            Case "</HEAD>"
                mtTxtCtrl.HedEvent = 0
            Case "<FOTTER>"
                DoTextControl = -1
                mtTxtCtrl.FotEvent = -1
                Exit Function
            Case "</FOTTER>"
                mtTxtCtrl.FotEvent = 0
            ' A line that is exactly <CENTER> once blanks are removed starts block alignment and
            ' returns -1. With other text on the line only that line is aligned: SingleAlignEvent
            ' 1, 2 and 3 stand for left, centre and right, and TextOut gives such a line its own
            ' paragraph.
            Case "<CENTER>"
                CntrlMoji = UCase(mtTxtCtrl.buf(mtTxtCtrl.current))
                CntrlMoji = CtrlMojiSpcCut(CntrlMoji)
                If CntrlMoji <> "<CENTER>" Then
                    '1行単位の場合
                    strWork = GetCtrlCutMoji(mtTxtCtrl.buf(mtTxtCtrl.current))
                    '行内もしくは１行単位でのALIGN="CENTER"
                    mtTxtCtrl.SingleAlignEvent = 2
                Else
                    DoTextControl = -1
                    mtTxtCtrl.AlignEvent = -1
                    Exit Function
                End If
            Case "</CENTER>"
                mtTxtCtrl.SingleAlignEvent = 0
            Case "<LEFT>"
                CntrlMoji = UCase(mtTxtCtrl.buf(mtTxtCtrl.current))
                CntrlMoji = CtrlMojiSpcCut(CntrlMoji)
                If CntrlMoji <> "<LEFT>" Then
                    '1行単位の場合
                    strWork = GetCtrlCutMoji(mtTxtCtrl.buf(mtTxtCtrl.current))
                    '行内もしくは１行単位でのALIGN="LEFT"
                    mtTxtCtrl.SingleAlignEvent = 1
                Else
                    DoTextControl = -1
                    mtTxtCtrl.AlignEvent = -1
                    Exit Function
                End If

            Case "</LEFT>"
                mtTxtCtrl.SingleAlignEvent = 0
            Case "<RIGHT>"
                CntrlMoji = UCase(mtTxtCtrl.buf(mtTxtCtrl.current))
                CntrlMoji = CtrlMojiSpcCut(CntrlMoji)
                If CntrlMoji <> "<RIGHT>" Then
                    '1行単位の場合
                    strWork = GetCtrlCutMoji(mtTxtCtrl.buf(mtTxtCtrl.current))
                    '行内もしくは１行単位でのALIGN="RIGHT"
                    mtTxtCtrl.SingleAlignEvent = 3
                Else
                    DoTextControl = -1
                    mtTxtCtrl.AlignEvent = -1
                    Exit Function
                End If
            Case "</RIGHT>"
                mtTxtCtrl.SingleAlignEvent = 0
            Case "<BR>"
                ' Adds a line break to the open paragraph; the BR flag is set even when no
                ' paragraph is open.
                If Not IsNothing(m_Rp) Then
                    m_Rp.Content.Add(New ParagraphText(vbCrLf))
                End If
                mtTxtCtrl.BR = -1
            Case "<RP>"
                ' A page break is made only if content was written since the last break and this
                ' is not the last line, so a repeated <RP>, or one on the last line, adds no empty
                ' page. The area gets BreakAfter, is flushed with bOut so an empty paragraph is
                ' kept, and a fresh area is started.
                If mtTxtCtrl.RP = -1 And mtTxtCtrl.current < mtTxtCtrl.n Then
                    '改ページ改行時に改行を出力する
                    m_Ra.BreakAfter = BreakEnum.Page 'Raへの改ページ命令
                    DocFlush(mdlMain.frmPreview.c1PrintDocument1, True)
                    NewAreaStart(mdlMain.frmPreview.c1PrintDocument1, False)
                    mtTxtCtrl.RP = 0
                    DoTextControl = -1
                    Exit Function
                End If
            Case "<PRE>"
                ' PRE text is not indented.
                mtTxtCtrl.PRE = -1
                mtTxtCtrl.Ind = 0
            Case "</PRE>"
                mtTxtCtrl.PRE = 0
            Case "<SUP>"
                mtTxtCtrl.bSuper = True
            Case "</SUP>"
                mtTxtCtrl.bSuper = False
            Case "<SUB>"
                mtTxtCtrl.bSub = True
            Case "</SUB>"
                mtTxtCtrl.bSub = False
            Case "<UPL>"
                mtTxtCtrl.bOverln = True
            Case "</UPL>"
                mtTxtCtrl.bOverln = False
            Case "<UDL>"
                mtTxtCtrl.bUnderln = True
            Case "</UDL>"
                mtTxtCtrl.bUnderln = False
            Case Else
                ' The remaining tags are tested with StrCompLenR for TABLE, MATH, PROTECT,
                ' BASEFONT and OUTLINE and compared exactly for the orientation and FULLMODE tags.
                ' A table tag sets TblEvent and clears BR and PRE; the table itself is built by
                ' DrwTableOut and MakeDocT.
                If StrCompLenR(CtrlMoji, 0, "<TABLE") = 0 Then
                    mtTxtCtrl.RP = -1
                    DoTextControl = -1
                    mtTxtCtrl.TblEvent = -1
                    mtTxtCtrl.BR = 0
                    mtTxtCtrl.PRE = 0
                    Exit Function
                ElseIf StrCompLenR(CtrlMoji, 0, "<MATH") = 0 Then
                    mtTxtCtrl.RP = -1
                    DoTextControl = -1
                    mtTxtCtrl.MathEvent = -1
                    Exit Function
                ElseIf StrCompLenR(CtrlMoji, 0, "<PROTECT") = 0 Then
                    '<PROTECT>
                    DoTextControl = -1
                    ' The raw current line is checked for <PROTECT><PRE so that PRE takes effect
                    ' from the next line.
                    CtrlW = mtTxtCtrl.buf(mtTxtCtrl.current)
                    CtrlW = CtrlMojiSpcCut(CtrlW)
                    If StrCompLenR(CtrlW, 0, "<PROTECT><PRE") = 0 Then
                        '次行から前の余白なし
                        mtTxtCtrl.PRE = -1
                        mtTxtCtrl.Ind = 0
                    End If
                    mtTxtCtrl.ProEvent = -1
                    ' Protected content gets its own area: the current area is flushed and one
                    ' with protect split behaviour is started; </PROTECT> below closes it with a
                    ' normal area.
                    DocFlush(mdlMain.frmPreview.c1PrintDocument1, False)
                    NewAreaStart(mdlMain.frmPreview.c1PrintDocument1, True)
                    Exit Function
                ElseIf StrCompLenR(CtrlMoji, 0, "</PROTECT") = 0 Then
                    DoTextControl = -1
                    mtTxtCtrl.ProEvent = 0
                    DocFlush(mdlMain.frmPreview.c1PrintDocument1, False)
                    NewAreaStart(mdlMain.frmPreview.c1PrintDocument1, False)
                    Exit Function
                ElseIf StrCompLenR(CtrlMoji, 0, "<BASEFONT") = 0 Then
                    '<BASEFONT SIZE=7>
                    '<BASEFONT FONT="ＭＳ　Ｐ明朝，HG丸ゴシック-M-PRO">
                    DoTextControl = -1
                    Exit Function
                ElseIf CtrlMoji = "<BASEORIENTL>" Then
                    ' The orientation is changed only when it differs from the current one, since
                    ' ChangeOrient also flushes the area and starts a new one.
                    If mtPageStyle.bOrient = False Then
                        ChangeOrient(mdlMain.frmPreview.c1PrintDocument1, True)
                    End If
                    DoTextControl = -1
                    Exit Function
                ElseIf CtrlMoji = "<BASEORIENTP>" Then
                    If mtPageStyle.bOrient = True Then
                        ChangeOrient(mdlMain.frmPreview.c1PrintDocument1, False)
                    End If
                    DoTextControl = -1
                    Exit Function
                ElseIf CtrlMoji = "<FULLMODE>" Then

                    DoTextControl = -1
                    Exit Function
                ElseIf StrCompLenR(CtrlMoji, 0, "<OUTLINE") = 0 Then
                    '<OUTLINE SEC="3">
                    mtTxtCtrl.OutLineEvent = -1
                    DoTextControl = -1
                    Exit Function
                Else
                    ' Every other tag is tried against the keyword list in DoElgContorol, which
                    ' logs it when nothing matches.
                    DoElgContorol(CtrlMoji, MojiPr)
                End If
        End Select

        ' Tags handled above without an early exit return 0, so DrwTextOut continues with the rest
        ' of the line.
        DoTextControl = 0
    End Function

    '<DoElgContorol>------------------------------------------------------------'
    '   機能:  コントロールの解析処理                                          '
    '   来歴:  97/03/21                                                       '
    '--------------------------------------------------------------------------'
    Public Sub DoElgContorol(ByRef CtrlMoji As String, ByRef MojiPr As Boolean)
        ' Removes blanks, strips the first and last characters, then compares growing prefixes of
        ' the rest with the keywords, so the first keyword equal to a prefix wins. Example: "<IMG
        ' SRC=A.BMP>" becomes "IMGSRC=A.BMP", which matches IMGSRC at 6 characters. A tag matching
        ' no keyword is logged with AddErr.
        Dim wMoji As String
        Dim CP As Integer
        Dim StartPos As Short
        Dim MatchMoji As String
        Dim MatchMoji2 As String
        Dim WstrGyo As String   '－＞改行までの文字列
        Dim CntrlMoji As String
        Dim BrSize As Short
        Dim FntSize As Short
        Dim wInd As Short
        Dim WkStr As String
        Dim Result As Short

        MatchMoji = "" : MatchMoji2 = ""
        CntrlMoji = CtrlMojiSpcCut(CtrlMoji)
        wMoji = CntrlMoji.Substring(0, Len(CntrlMoji) - 1).Substring(1)
        Result = 0
        For CP = 1 To Len(wMoji)
            MatchMoji = wMoji.Substring(0, CP)
            Select Case MatchMoji
                ' The original tag, with its blanks, is passed on so ParseImage can separate the
                ' attributes.
                Case "IMGSRC"
                    mtTxtCtrl.RP = -1
                    ParseImage(CtrlMoji)
                    Result = -1
                    Exit For
                Case "INDENTNO"
                    Dim i As Short
                    ' Substring(9) skips "INDENTNO=" and the indent is twice the number:
                    ' "INDENTNO=3" sets Ind 6, which DrwTextOut writes as six spaces, or three in
                    ' HTML and VPPRN.
                    i = Val(wMoji.Substring(9))
                    mtTxtCtrl.Ind = Len("00") * i
                    Result = -1
                    Exit For
                Case "BRSIZE"
                    ' The size is stored as 999 plus the value so NewBlockStart and MakeDocT can
                    ' recognise a pending request as any value over 999; BRSIZE=2 is stored as
                    ' 1001.
                    BrSize = Val(GetCtrlVal(wMoji & ">", "BRSIZE=", ">"))

                    ' Outside VPPRN the pending paragraph is flushed and MojiPr cleared so the
                    ' line is not counted as written text; in VPPRN only sizes above 1 are
                    ' recorded.
                    If g_nRunMode <> ENUM_RUNMODE.VPPRN Then
                        ConFlush(mdlMain.frmPreview.c1PrintDocument1)
                        MojiPr = False

                        mtTxtCtrl.nBrSizeEvent = 999 + BrSize
                        mtTxtCtrl.BR = -1
                    ElseIf BrSize > 0 And BrSize <> 1 Then
                        mtTxtCtrl.nBrSizeEvent = 999 + BrSize
                    End If
                    Result = -1
                    Exit For
                Case "FONTSIZE"
                    '<FONTSIZE SIZE=7>
                    Result = -1
                    Exit For
                ' ORIENTL and ORIENTP only set flags here.
                Case "ORIENTL"
                    mtTxtCtrl.OrientLEvent = True
                    Result = -1
                    Exit For
                Case "ORIENTP"
                    mtTxtCtrl.OrientPEvent = True
                    Result = -1
                    Exit For
                ' FONTSIZE and PAPER are accepted without action, so they are not reported as
                ' unknown.
                Case "PAPER"
                    Result = -1
                    Exit For
            End Select
        Next

        ' Result stays 0 only when no prefix matched a keyword.
        If Result = 0 Then
            AddErr(mtTxtCtrl.current, "一致する制御文字がありません。")
        End If
    End Sub


    '--<DoProControl>----------------------------------------------------------'
    '   備考:  プロテクト処理                                                 '
    '--------------------------------------------------------------------------'
    Public Sub DoProControl()

    End Sub

    '--<GetPtToTs>-------------------------------------------------------------'
    '   機能:  ポイント数をトウイップス数に変換します                          '
    '   返値:  トウイップス数                                                 '
    '   来歴:  97/03/19                                                       '
    '--------------------------------------------------------------------------'
    Public Function GetPtToTs(ByRef Xpoint As Object) As Object
        ' Points to twips: 12 pt x 1440 / 72 = 240 twips. The Object argument is computed with
        ' late binding.
        GetPtToTs = (Xpoint * InTWIPS) / InPOINT
    End Function

    '--<GetTsToPt>-------------------------------------------------------------'
    '   機能:  トウイップス数をポイント数に変換します。                        '
    '   返値:  ポイント数                                                     '
    '   来歴:  97/03/20                                                       '
    '--------------------------------------------------------------------------'
    Public Function GetTsToPt(ByRef Xtwips As Object) As Object
        ' Twips to points: 240 x 72 / 1440 = 12 pt.
        GetTsToPt = (Xtwips * InPOINT) / InTWIPS
    End Function

    '<Headng>-------------------------------------------------------------------'
    '   機能:   改ページ判定                                                  '
    '   来歴:  96/08/02                                                       '
    '--------------------------------------------------------------------------'
    Public Sub Headng(ByRef Xtwips As Integer)

        ' Starts a new page when the given vertical position no longer fits the printable height
        ' of the page settings.
        Dim FeedOut As Boolean
        Dim Y2twips As Integer
        Y2twips = Xtwips

        With mdlMain.frmPreview.c1PrintDocument1
            FeedOut = False

            ' VPPRN counts only 80 percent of each margin, leaving more room. Example: height 297
            ' with top 15 and bottom 5 gives a limit of 277 normally and 297 - 12 - 4 = 281 in
            ' VPPRN.
            If g_nRunMode = ENUM_RUNMODE.VPPRN Then
                With .PageLayout.PageSettings
                    If Y2twips > .Height.Value - .TopMargin.Value * 0.8 - .BottomMargin.Value * 0.8 Then
                        FeedOut = True
                    End If
                End With
            Else
                With .PageLayout.PageSettings
                    If Y2twips > .Height.Value - .TopMargin.Value - .BottomMargin.Value Then
                        FeedOut = True
                    End If
                End With
            End If

            ' BreakBefore on the current area moves it to a new page before it is flushed; a new
            ' area follows and RP is cleared, so an <RP> right after does not add another page.
            If FeedOut = True Then
                m_Ra.BreakBefore = BreakEnum.Page 'Raへの改ページ命令
                DocFlush(mdlMain.frmPreview.c1PrintDocument1, True)
                NewAreaStart(mdlMain.frmPreview.c1PrintDocument1, False)
                mtTxtCtrl.RP = 0
            End If
        End With
    End Sub

    '<GetMojiPos>---------------------------------------------------------------'
    '   機能:  文字コード位置を設定                                           '
    '   来歴:  1997.05.12                                                     '
    '--------------------------------------------------------------------------'
    Public Function GetMojiPos(ByVal SrcMoji As String, ByVal ChkMoji As String) As Integer
        ' Returns the 1-based position of ChkMoji, or 0 when absent, matching the 1-based
        ' arithmetic of its callers. It also clears CtrlS and CtrlE on every call, so those flags
        ' hold only until the next call here.
        mtTxtCtrl.CtrlS = False
        mtTxtCtrl.CtrlE = False
        GetMojiPos = SrcMoji.IndexOf(ChkMoji, 0) + 1
    End Function

    '--<CtrlMojiSpcCut>--------------------------------------------------------'
    '   機能:   コントロール文字列内スペース削り                              '
    '   備考:   例：＜　ｂｒ　＞                                              '
    '                                                                         '
    '       入力                                                              '
    '           CtrlMoji : コントロール文字列                                 '
    '       出力:                                                             '
    '           スペース削りコントロール文字列                                '
    '--------------------------------------------------------------------------'
    Public Function CtrlMojiSpcCut(ByRef CtrlMoji As String) As String
        ' Removes every half-width space, full-width space and tab anywhere in the text, so "< b r
        ' >" becomes "<br>"; case is not changed and an empty input returns "".
        Dim wMoji As String
        Dim wInd As Short
        Dim wLen As Short
        Dim wStr As String = ""

        Dim I_N As String()


        wMoji = LTrim(RTrim(CtrlMoji))
        wLen = Len(wMoji)
        ReDim I_N(wLen)
        For wInd = 1 To wLen
            ' I_N holds each kept character at its 1-based position; index 0 is unused.
            If wMoji.Substring(wInd - 1, 1) = " " Or wMoji.Substring(wInd - 1, 1) = "　" Or wMoji.Substring(wInd - 1, 1) = vbTab Then
                I_N(wInd) = ""
            Else
                I_N(wInd) = wMoji.Substring(wInd - 1, 1)
            End If

            wStr = wStr & I_N(wInd)
        Next

        Return wStr
    End Function

    '<DrwMathOut>---------------------------------------------------------------'
    '   機能:  式文字出力                                                     '
    '   来歴:  97/04/18                                                       '
    '--------------------------------------------------------------------------'
    Public Sub DrwMathOut()
        '式定義用
        Dim BX As String    '<BOX></BOX>制御文字
        ' Reads the lines after a MATH tag until one equal to </MATH>. A line containing <BOX> is
        ' split into columns of plain text and fractions written as
        ' <BOX>numerator<OVER>denominator</BOX> and drawn by DoMathContorol; any other line goes
        ' through DrwTextOut. mtTxtCtrl.current follows each line and is left just past the
        ' </MATH> line.
        Dim OV As String    '<OVER>制御文字

        Dim MoBuf As String

        Dim MathMoji As String  '処理中の行
        Dim MathMojiWork As String '処理中の行（大文字）
        Dim wMonSup As String   '行内分数定義文字列

        ' Indexed (row, column): row 1 the numerator, row 2 either plain text or "<LINE>" for a
        ' fraction, row 3 the denominator; index 0 is unused, so at most w columns fit.
        Dim ref_Math_MoDef(,) As String '行内分数定義格納
        Dim MD_N As Short       '処理行数
        Dim nBox As Short       '分数定義の列数
        Dim MojiPos As Integer  '<位置

        Dim MoDefLine As Short  '分数文字処理行数
        Dim MoDefLine_Pp As Short   '分数文字処理行数ワーク
        Dim nCurLine As Integer     '現在のテキストラインを一時保管する

        Dim w As Short = 30

        '分数定義配列Dim設定
        ReDim ref_Math_MoDef(3, w)

        '現在のテキストラインを記録
        nCurLine = mtTxtCtrl.current
        BX = "<BOX>"
        OV = "<OVER>"

        '行数カウントへ
        MD_N = 1
        ImportLib.g_bln_PrnBxFlg = False
        Do

            'テキストラインを追う
            MathMoji = mtTxtCtrl.buf(nCurLine + MD_N)
            mtTxtCtrl.current = nCurLine + MD_N
            MathMojiWork = UCase(MathMoji)
            If CtrlMojiSpcCut(MathMojiWork) = "</MATH>" Then   '終端確認
                Exit Do
            End If

            '初回、<BOX>さがし
            nBox = 0
            wMonSup = BX
            ' Searches use the uppercased copy while text is cut from the original, so tag names
            ' match in any case and the written text keeps its case.
            MojiPos = GetMojiPos(MathMojiWork, wMonSup)

            If MojiPos <> 0 Then
                '<BOX>を見つけたら定義配列クリア
                MoDefLine = 1
                While MoDefLine <> 3 + 1
                    For MoDefLine_Pp = 1 To w
                        ref_Math_MoDef(MoDefLine, MoDefLine_Pp) = ""
                    Next
                    MoDefLine = MoDefLine + 1
                End While


                ' Each pass fills one column. Trace for "a<BOX>1<OVER>2</BOX>b": column 1 is the
                ' text "a", column 2 the fraction 1 over 2 with "<LINE>" in row 2, column 3 the
                ' remaining text "b", so nBox ends at 3. A line starting with <BOX> gives an empty
                ' first text column.
                While MathMojiWork <> ""

                    nBox = nBox + 1
                    ref_Math_MoDef(1, nBox) = "NULL"
                    ref_Math_MoDef(2, nBox) = "NULL"
                    ref_Math_MoDef(3, nBox) = "NULL"

                    MojiPos = GetMojiPos(MathMojiWork, wMonSup)

                    If MojiPos <> 0 Then
                        If wMonSup = "<BOX>" And MojiPos >= 1 Then

                            MoBuf = MathMoji.Substring(0, MojiPos - 1)
                            ref_Math_MoDef(1, nBox) = ""
                            ref_Math_MoDef(2, nBox) = MoBuf
                            ref_Math_MoDef(3, nBox) = ""
                            MathMoji = MathMoji.Substring(MojiPos + Len(wMonSup) - 1)
                            MathMojiWork = UCase(MathMoji)
                            wMonSup = OV

                        ElseIf wMonSup = OV Then

                            MoBuf = MathMoji.Substring(0, MojiPos - 1)
                            ref_Math_MoDef(1, nBox) = MoBuf
                            ref_Math_MoDef(2, nBox) = "<LINE>"
                            MathMoji = MathMoji.Substring(MojiPos + Len(wMonSup) - 1)
                            MathMojiWork = UCase(MathMoji)
                            wMonSup = "</BOX>"
                            MojiPos = GetMojiPos(MathMojiWork, wMonSup)

                            If MojiPos <> 0 Then
                                MoBuf = MathMoji.Substring(0, MojiPos - 1)
                                ref_Math_MoDef(3, nBox) = MoBuf
                                MathMoji = MathMoji.Substring(MojiPos + Len(wMonSup) - 1)
                                MathMojiWork = UCase(MathMoji)
                            End If
                            wMonSup = BX
                        End If
                    Else
                        '分数以外の残り
                        ref_Math_MoDef(1, nBox) = ""
                        ref_Math_MoDef(2, nBox) = MathMoji
                        ref_Math_MoDef(3, nBox) = ""
                        MathMojiWork = ""
                    End If
                End While

                '<BOX>行を編集
                DoMathContorol(3, nBox, ref_Math_MoDef)

            Else
                ' Lines without a fraction inside the block are written as ordinary text.
                DrwTextOut(MathMoji)
            End If

            MD_N = MD_N + 1
        Loop
        ' Leaves current on the line after </MATH> so the caller resumes there.
        mtTxtCtrl.current = nCurLine + MD_N
    End Sub

    '<DoMathContorol>-----------------------------------------------------------'
    '   機能:  分数定義１行の出力（分子の下に横線、その下に分母）              '
    '       入力                                                              '
    '           nRow    : 定義の行数（1:分子 2:<LINE>か本文 3:分母）           '
    '           nBox    : 定義の列数                                           '
    '           BoxD    : 分数定義                                             '
    '--------------------------------------------------------------------------'
    Public Sub DoMathContorol(ByVal nRow As Short, ByVal nBox As Short, ByRef BoxD As String(,))
        ' Lays out one formula line as a two-row table with one column per entry. A fraction puts
        ' the numerator above the denominator, both centred, with a 1-pixel bottom border on the
        ' numerator cell as the bar; a text column spans both rows so it sits vertically centred.
        Dim doc As C1PrintDocument = mdlMain.frmPreview.c1PrintDocument1
        Dim rt As RenderTable
        Dim i As Short
        Dim wCol As Double
        Dim wTotal As Double = 0

        ' The open paragraph is moved into the area first so the formula comes after the text
        ' before it.
        ConFlush(doc)

        ' 分数は２行（分子・分母）、本文は２行を結合して上下中央に置く
        rt = New RenderTable
        With rt
            .Style.TextAlignVert = AlignVertEnum.Center
            .Style.WordWrap = False
            ' The indent is converted from characters with g_BaseWidth / gc_ChangeCharWidth, as
            ' MakeDocT does for tables.
            .Style.Padding.Left = New Unit(g_BaseWidth * mtTxtCtrl.Ind / gc_ChangeCharWidth, doc.DefaultUnit)
            .Cols.Count = nBox
            .Rows.Count = 2
            For i = 1 To nBox
                ' Each column is as wide as its widest part plus one base character width of
                ' space.
                wCol = txtWidPro(nRow, i, BoxD) + g_BaseWidth
                .Cols(i - 1).Width = New Unit(wCol, doc.DefaultUnit)
                wTotal = wTotal + wCol
                If BoxD(2, i) = "<LINE>" Then
                    .Cells(0, i - 1).RenderObject = GetContent(BoxD(1, i), True)
                    .Cells(1, i - 1).RenderObject = GetContent(BoxD(3, i), True)
                    .Cells(0, i - 1).Style.TextAlignHorz = AlignHorzEnum.Center
                    .Cells(1, i - 1).Style.TextAlignHorz = AlignHorzEnum.Center
                    '横線
                    .Cells(0, i - 1).Style.GridLines.Bottom = New LineDef(New Unit(1, UnitTypeEnum.Pixel), Color.Black)
                Else
                    .Cells(0, i - 1).SpanRows = 2
                    .Cells(0, i - 1).RenderObject = GetContent(BoxD(2, i), True)
                End If
            Next
            ' The table width is the sum of the columns plus the indent padding.
            .Width = New Unit(wTotal + g_BaseWidth * mtTxtCtrl.Ind / gc_ChangeCharWidth, doc.DefaultUnit)
        End With

        m_Ra.Children.Add(rt)
        NewBlockStart(doc)
    End Sub

    '<DrwOutLine>--------------------------------------------------------------'
    '   機能:  アウトラインをカウントする                                     '
    '   来歴: 2000.7.6                                                        '
    '---------------------------------------------------------------------------'
    Public Sub DrwOutLine(ByRef nCount As Integer)
        ' Collects an outline heading, which may span several lines, from <OUTLINE SEC=n> to
        ' </OUTLINE>, numbers it through SetSectionNo, and adds the numbered title as a paragraph,
        ' as a document outline entry and as a TOC entry. The first buffer line is then replaced
        ' by the numbered title and the joined lines are blanked; nCount comes back on the last
        ' line consumed.
        Dim strTarget As String
        Dim strOut As String
        Dim sSeq As String = ""
        Dim wChar As String = ""
        Dim i As Integer, nTagPos As Integer, nStart As Integer
        Dim nStartBak As Integer, nPos As Integer
        Dim nIndent As Integer
        Dim bCrLf As Boolean  'True:改行コード

        Dim nTxtEnd As Integer
        Dim strTitle As String, sNewTitle As String


        Dim pSec As CSection
        Dim pt As ParagraphText

        Dim new_s As String

        strOut = ""
        wChar = ""
        pt = New ParagraphText

        Dim wstr As String

        nStartBak = nCount
        strTarget = mtTxtCtrl.buf(nCount)


        ' Lines are appended until the text contains the closing tag or the end of the buffer is
        ' reached.
        While nCount < mtTxtCtrl.n
            nTxtEnd = strTarget.IndexOf("</OUTLINE>", 0, StringComparison.CurrentCultureIgnoreCase) + 1
            If nTxtEnd <> 0 Then
                Exit While
            End If
            nCount = nCount + 1
            strTarget = strTarget & mtTxtCtrl.buf(nCount)
        End While

        '改行コードと<BR>を取り除く
        wstr = ""
        nPos = 1
        While nPos <= Len(strTarget)
            wChar = strTarget.Substring(nPos - 1, 1)

            bCrLf = False
            ' CR and LF are dropped so the joined heading is one line.
            bCrLf = bCrLf Or (Asc(wChar) = 13)   '改行コードは除く
            bCrLf = bCrLf Or (Asc(wChar) = 10)

            If bCrLf Then
                nPos = nPos + 1
            End If
            If bCrLf Then
                Continue While
            End If

            ' <BR> is skipped in any case.
            If StrCompLenR(strTarget, nPos - 1, "<BR>", StringComparison.CurrentCultureIgnoreCase) = 0 Then
                nPos = nPos + 4
                Continue While
            End If

            wstr = wstr + wChar
            nPos = nPos + 1
        End While

        strTarget = wstr

        ' Positions are 1-based. Example "<OUTLINE SEC=2>Intro</OUTLINE>": the tag starts at 1,
        ' '=' is at 13, '>' at 15 and the closing tag at 21, so the level is the text between '='
        ' and '>', "2", and the title is the 5 characters after '>', "Intro".
        nTagPos = strTarget.IndexOf("<OUTLINE", 0, StringComparison.CurrentCultureIgnoreCase) + 1
        nStart = strTarget.IndexOf(">", nTagPos - 1, StringComparison.CurrentCultureIgnoreCase) + 1
        nTxtEnd = strTarget.IndexOf("</OUTLINE>", nStart + 1 - 1, StringComparison.CurrentCultureIgnoreCase) + 1
        nPos = strTarget.IndexOf("=", nTagPos - 1, StringComparison.CurrentCultureIgnoreCase) + 1
        sSeq = strTarget.Substring(nPos + 1 - 1, nStart - nPos - 1)
        nIndent = Val(sSeq)

        ' A closing tag right after '>' gives an empty title.
        If nTxtEnd - nStart - 1 >= 0 Then
            strTitle = strTarget.Substring(nStart + 1 - 1, nTxtEnd - nStart - 1)
        Else
            strTitle = ""
        End If


        pSec = SetSectionNo(nIndent, strTitle, strOut)
        sNewTitle = strOut

        '<TT>等を cut
        new_s = GetCtrlCutMoji(sNewTitle)

        ' Only preview and print modes add the heading to the document and to the outline tree.
        If g_nRunMode <> ENUM_RUNMODE.VPPRN AndAlso g_nRunMode <> ENUM_RUNMODE.HTML Then
            pt.Text = new_s
            MakeOutLine(mdlMain.frmPreview.c1PrintDocument1, nIndent, new_s, pt)

            '段落に設定
            m_Rp.Content.Add(pt)
            m_Rp.Content.Add(New ParagraphText(vbCrLf))
        End If


        ' Only levels 1 to 3 go into the TOC, each with one line of space above.
        If mtPageStyle.bToc And nIndent <= 3 Then

            m_Toc.AddItem(new_s.Trim, pt, nIndent)

            m_Toc.Children(m_Toc.Children.Count - 1).Style.Spacing.Top = New Unit(1, UnitTypeEnum.Line)
        End If


        ' Rewriting the buffer lets later passes read the numbered heading and find the joined
        ' lines empty.
        mtTxtCtrl.buf(nStartBak) = sNewTitle
        For i = nStartBak + 1 To nCount
            mtTxtCtrl.buf(i) = ""
        Next
    End Sub

    Private Sub MakeOutLine(ByVal doc As C1PrintDocument, ByVal lv As Short, ByVal Caption As String, ByVal pt As ParagraphText)
        ' Level 1 is added at top level, level 2 under the last top-level entry and level 3 under
        ' that entry's last child. When the parent is missing, or the level is anything else, no
        ' entry is added.
        Select Case lv
            Case 1
                doc.Outlines.Add(Caption, pt)
            Case 2
                With doc
                    If .Outlines.Count = 0 Then
                        Exit Sub
                    End If
                    With .Outlines(.Outlines.Count - 1).Children
                        .Add(Caption, pt)
                    End With
                End With
            Case 3
                With doc
                    If .Outlines.Count = 0 Then
                        Exit Sub
                    End If
                    With .Outlines(.Outlines.Count - 1)
                        If .Children.Count = 0 Then
                            Exit Sub
                        End If
                        With .Children(.Children.Count - 1).Children
                            .Add(Caption, pt)
                        End With
                    End With
                End With
            Case Else
        End Select

    End Sub

    Private Function txtWidPro(ByVal Row As Short, ByVal Column As Short, ByRef BoxD As String(,)) As Integer
        ' Width of one column: the widest of rows 1 to Row after tags are removed, measured in the
        ' base font; "<LINE>" markers are skipped. The Double result is rounded to Integer on
        ' return.
        Dim txtWid As Double = 0
        Dim WstrGyo As String
        Dim i As Short

        txtWid = 0
        For i = 1 To Row
            If BoxD(i, Column) <> "<LINE>" Then
                WstrGyo = GetCtrlCutMoji(BoxD(i, Column))
                Dim wWid As Double = GetTextWidth(WstrGyo, mtPageStyle.BaseFont, BaseFontSize)
                If wWid > txtWid Then
                    txtWid = wWid
                End If
            End If
        Next

        Return txtWid
    End Function

    Public Sub DrwAlignOut()
        Dim CntrlMoji As String
        Dim strWrk As String

        CntrlMoji = UCase(mtTxtCtrl.buf(mtTxtCtrl.current))
        strWrk = CtrlMojiSpcCut(CntrlMoji)
    End Sub

    '*****************************************************************************'
    '   機能:    テーブルを出力                                                  '
    '   返値:    なし                                                            '
    '   来歴:  1997.06.16                                                        '
    '*****************************************************************************'
    Public Sub DrwTableOut(ByRef CtrlMoji As String)
        ' Parses the table tag in the order ROW, COL, then optional ALIGN, HEADER and FOTTER,
        ' after uppercasing and removing blanks. Each key cuts the text forward, so the keys must
        ' appear in this order. Example "<TABLE ROW=3, COL=4>": ROW reads "3" up to the comma, COL
        ' finds no comma and reads "4" up to '>'. The table is then built by MakeDocT from the
        ' buffer starting at the current line.
        Dim i As Integer
        Dim mojiLen As Integer
        Dim CntrlMoji As String
        Dim wAlign As String
        Dim wHeader As Short
        Dim wFotter As Short
        Dim TblRow As Short
        Dim TblCol As Short
        Dim Workcurpoint As Integer
        Dim TblW() As Short
        Dim TblFA() As Short

        CntrlMoji = UCase(CtrlMoji)
        CntrlMoji = CtrlMojiSpcCut(CntrlMoji)

        ' ROW must be followed by a comma, since its value is read up to the next ','.
        mojiLen = GetMojiPos(CntrlMoji, "ROW=")
        CntrlMoji = CntrlMoji.Substring(mojiLen + "ROW=".Length - 1)
        mojiLen = GetMojiPos(CntrlMoji, ",")
        TblRow = Val(CntrlMoji.Substring(0, mojiLen - 1))

        mojiLen = GetMojiPos(CntrlMoji, "COL=")
        CntrlMoji = CntrlMoji.Substring(mojiLen + "COL=".Length - 1)
        mojiLen = GetMojiPos(CntrlMoji, ",")

        ' COL is the last key when no comma follows it.
        If mojiLen <> 0 Then
            TblCol = Val(CntrlMoji.Substring(0, mojiLen - 1))
        Else
            mojiLen = GetMojiPos(CntrlMoji, ">")
            TblCol = Val(CntrlMoji.Substring(0, mojiLen - 1))
        End If

        mojiLen = GetMojiPos(CntrlMoji, "ALIGN=")
        If mojiLen <> 0 Then
            CntrlMoji = CntrlMoji.Substring(mojiLen + "ALIGN=".Length - 1)
            mojiLen = GetMojiPos(CntrlMoji, ",")
            If mojiLen <> 0 Then
                wAlign = CntrlMoji.Substring(0, mojiLen - 1)
            Else
                mojiLen = GetMojiPos(CntrlMoji, ">")
                wAlign = CntrlMoji.Substring(0, mojiLen - 1)
            End If
        End If

        wHeader = 0
        mojiLen = GetMojiPos(CntrlMoji, "HEADER=")

        If mojiLen <> 0 Then
            CntrlMoji = CntrlMoji.Substring(mojiLen + "HEADER=".Length - 1)
            mojiLen = GetMojiPos(CntrlMoji, ",")
            If mojiLen <> 0 Then
                wHeader = Val(CntrlMoji.Substring(0, mojiLen - 1))
            Else
                mojiLen = GetMojiPos(CntrlMoji, ">")
                wHeader = Val(CntrlMoji.Substring(0, mojiLen - 1))
            End If

            ReDim TblW(wHeader)
        End If

        wFotter = 0
        mojiLen = GetMojiPos(CntrlMoji, "FOTTER=")

        If mojiLen <> 0 Then
            CntrlMoji = CntrlMoji.Substring(mojiLen - 1 + "FOTTER=".Length)
            mojiLen = GetMojiPos(CntrlMoji, ",")
            If mojiLen <> 0 Then
                wFotter = Val(CntrlMoji.Substring(0, mojiLen - 1))
            Else
                mojiLen = GetMojiPos(CntrlMoji, ">")
                wFotter = Val(CntrlMoji.Substring(0, mojiLen - 1))
            End If

            ReDim TblFA(wFotter)
        End If

        '表データに制御文字を追加
        wtTblL.Row = TblRow
        wtTblL.Col = TblCol

        i = 0

        Workcurpoint = mtTxtCtrl.current
        wtTCell.HL = 0 : wtTCell.HD = 0 : wtTCell.LL = 0 : wtTCell.LD = 0 : wtTCell.FL = 0 : wtTCell.FD = 0

        If mtTxtCtrl.ProEvent = 0 Then
        End If

        ' Pending text is moved into the area so the table follows it.
        ConFlush(mdlMain.frmPreview.c1PrintDocument1)

        MakeDocT(mdlMain.frmPreview.c1PrintDocument1, Workcurpoint, CntrlMoji, TblRow, TblCol)

        If mtTxtCtrl.ProEvent = 0 Then
        End If

        ' A fresh paragraph receives the text after the table.
        NewBlockStart(mdlMain.frmPreview.c1PrintDocument1)

    End Sub

    '*****************************************************************************'
    '   機能:    テーブルの列情報の解析                                          '
    '*****************************************************************************'
    Private Function GetColInfo(ByVal CurLine As Integer, ByVal wParam As String, ByRef tcl As List(Of TblColInfo)) As Long

        Dim tc As TblColInfo
        Dim ln As Long
        Dim pos As Short
        tcl.Clear()

        ln = 1
        Do
            wParam = mtTxtCtrl.buf(CurLine + ln)
            wParam = UCase(wParam)
            ' An empty line is replaced by a dummy tag so it parses as no spec.
            If wParam = "" Then wParam = "<0123456789>"
            wParam = CtrlMojiSpcCut(wParam)
            pos = GetMojiPos(wParam, "</TABLE>")
            If pos <> 0 Then Exit Do

            ln += 1
            tc.Width = 0 : tc.SCol = 0 : tc.ECol = 0

            pos = GetMojiPos(wParam, "COLWIDTH=")
            If pos <> 0 Then
                wParam = wParam.Substring(pos + "COLWIDTH=".Length - 1)
                pos = GetMojiPos(wParam, ",")
                If pos <> 0 Then
                    tc.Width = Val(wParam.Substring(0, pos - 1))
                    pos = GetMojiPos(wParam, "SCOL=")
                    If pos <> 0 Then
                        wParam = wParam.Substring(pos + "SCOL=".Length - 1)
                        pos = GetMojiPos(wParam, ",")
                        tc.SCol = Val(wParam.Substring(0, pos - 1))
                        pos = GetMojiPos(wParam, "ECOL=")
                        wParam = wParam.Substring(pos + "ECOL=".Length - 1)
                        If pos <> 0 Then
                            pos = GetMojiPos(wParam, ">")
                            tc.ECol = Val(wParam.Substring(0, pos - 1))
                            tcl.Add(tc)
                        End If
                    End If
                End If
            End If
        Loop While wParam <> "</TABLE>"

        Return ln

    End Function
    '*****************************************************************************'
    '   機能: TABLE情報を取得                                                    '
    '*****************************************************************************'
    Private Sub GetTableInfo(ByVal CurLine As Integer, ByVal wParam As String,
                             ByRef htl As List(Of TlInfo), ByRef htd As List(Of TdInfo),
                             ByRef ltl As List(Of TlInfo), ByRef ltd As List(Of TdInfo),
                             ByRef ftl As List(Of TlInfo), ByRef ftd As List(Of TdInfo),
                             ByRef ohtd As List(Of TdInfo), ByRef oftd As List(Of TdInfo),
                             ByRef tr As Trows)
        ' Walks the table lines from the TABLE tag to </TABLE> and sorts them into header, loop
        ' and footer lists. HEADER, LOOP and FOTTER lines switch the section; TOH and TOF lines
        ' are full-width rows above and below the table; TL lines describe borders, TD and TI
        ' lines text and image cells. tr collects the lowest and highest cell row of each section,
        ' and current is moved to each line read.
        Dim ln As Long
        Dim pos As Short
        Dim nTblMode As tblMode

        htl.Clear() : htd.Clear() : ltl.Clear() : ltd.Clear() : ftl.Clear() : ftd.Clear()
        ohtd.Clear() : oftd.Clear()

        Const MAXROWS As Short = 9999
        ' Starts begin at the MAXROWS sentinel and ends at 0, so the first cell of a section sets
        ' both.
        tr.hS = MAXROWS : tr.hE = 0 : tr.lS = MAXROWS : tr.lE = 0 : tr.fS = MAXROWS : tr.fE = 0

        Dim tl As TlInfo
        Dim td As TdInfo

        ln = 0
        Do
            wParam = mtTxtCtrl.buf(CurLine + ln)
            mtTxtCtrl.current = CurLine + ln

            ' <TABLE ROW="2" COL="1">
            ' <HEADER LINE=9>
            ' <PROTECT>
            ' 　行上
            ' 　項目
            ' <PROTECT>
            '   </PROTECT>
            '   TL=1, SROW=1, SCOL=1, EROW=1, ECOL=10
            '   TD=ＮＯ,ROW=1,COL= 4
            ' <LOOP>
            '   TL=1, SROW=1, SCOL=1, EROW=2, ECOL=10
            ' 行下
            ' 続く、
            ' </LOOP>
            ' <FOTTER>
            Dim tmp As String = wParam
            ' tmp keeps the original case so cell text and image paths are taken unchanged, while
            ' keys and numbers are read from the uppercased copy.
            wParam = wParam.ToUpper
            If wParam = "" Then wParam = "<0123456789>"
            wParam = CtrlMojiSpcCut(wParam)
            ' Drops the first and last characters, the brackets, leaving e.g.
            ' "TL=1,SROW=1,SCOL=1,EROW=1,ECOL=10".
            wParam = Mid(Mid(wParam, 1, Len(wParam) - 1), 2)
            ' The section stays in force until the next HEADER, LOOP or FOTTER line.
            If StrCompLenR(wParam, 0, "HEADER") = 0 Then
                nTblMode = tblMode.eHeader
            ElseIf StrCompLenR(wParam, 0, "LOOP") = 0 Then
                nTblMode = tblMode.eLoop
            ElseIf StrCompLenR(wParam, 0, "FOTTER") = 0 Then
                nTblMode = tblMode.eFotter
            ElseIf StrCompLenR(wParam, 0, "TOH") = 0 Then
                ' The row text runs from the first '=' to the next ',' of the original line.
                td.Data = GetCtrlVal(tmp, "=", ",")
                td.Row = Val(GetCtrlVal(wParam, "ROW=", ","))
                td.Ali = GetCtrlVal(wParam, "ALIGN=", "")
                ohtd.Add(td)

            ElseIf StrCompLenR(wParam, 0, "TOF") = 0 Then
                td.Data = GetCtrlVal(tmp, "=", ",")
                td.Row = Val(GetCtrlVal(wParam, "ROW=", ","))
                td.Ali = GetCtrlVal(wParam, "ALIGN=", "")
                oftd.Add(td)

            ElseIf StrCompLenR(wParam, 0, "TL") = 0 Then
                ' TL=9 , SROW=1 , SCOL=1 , EROW=1 , ECOL=2
                tl.Line = Val(GetCtrlVal(wParam, "TL=", ","))
                tl.SRow = Val(GetCtrlVal(wParam, "SROW=", ","))
                tl.SCol = Val(GetCtrlVal(wParam, "SCOL=", ","))
                tl.ERow = Val(GetCtrlVal(wParam, "EROW=", ","))
                tl.ECol = Val(GetCtrlVal(wParam, "ECOL=", ""))
                ' Example "TL=9,SROW=1,SCOL=1,EROW=1,ECOL=2": border code 9 over row 1, columns 1
                ' to 2; ECOL is read to the end of the text. The spec goes to the list of the
                ' current section.
                Select Case nTblMode
                    Case tblMode.eHeader
                        htl.Add(tl)
                    Case tblMode.eLoop
                        ltl.Add(tl)
                    Case tblMode.eFotter
                        ftl.Add(tl)
                End Select

            ElseIf StrCompLenR(wParam, 0, "TD") = 0 Or StrCompLenR(wParam, 0, "TI") = 0 Then
                If StrCompLenR(wParam, 0, "TD") = 0 Then
                    td.Ext = Enum_Td.Td
                    ' Text is taken from the original line when "TD=" appears there in capitals;
                    ' otherwise, e.g. for a lowercase key, it comes from the uppercased copy.
                    pos = GetMojiPos(tmp, "TD=")
                    If pos <> 0 Then
                        td.Data = GetCtrlVal(tmp, "TD=", ",")
                    Else
                        '＜TD=9007*,ROW=1,SCOL= 2,ECOL= 1,ALIGN=LEFT＞
                        td.Data = GetCtrlVal(wParam, "TD=", ",")
                    End If
                Else
                    td.Ext = Enum_Td.Ti
                    pos = GetMojiPos(tmp, "TI=")
                    If pos <> 0 Then
                        td.Data = GetCtrlVal(tmp, "TI=", ",")
                    Else
                        '＜TI=D:\VBNET\X4A5D1.BMP*,ROW=1,SCOL= 2,ECOL= 1,ALIGN=RIGHT＞
                        td.Data = GetCtrlVal(wParam, "TI=", ",")
                    End If
                    ' A missing image file leaves empty data, which TableContentOut writes as a
                    ' blank text cell.
                    If IO.File.Exists(td.Data) = False Then
                        td.Data = ""
                    End If
                End If
                ' ROW, SCOL and ECOL must each be followed by a comma, since GetCtrlVal reads up
                ' to it; ALIGN is read to the end.
                td.Row = Val(GetCtrlVal(wParam, "ROW=", ","))
                td.SCol = Val(GetCtrlVal(wParam, "SCOL=", ","))
                td.ECol = Val(GetCtrlVal(wParam, "ECOL=", ","))
                td.Ali = GetCtrlVal(wParam, "ALIGN=", "")
                Select Case nTblMode
                    Case tblMode.eHeader
                        ' Example: header cells on rows 2, 1 and 3 leave hS 1 and hE 3.
                        tr.hS = IIf(td.Row < tr.hS, td.Row, tr.hS)
                        tr.hE = IIf(td.Row > tr.hE, td.Row, tr.hE)
                        htd.Add(td)
                    Case tblMode.eLoop
                        tr.lS = IIf(td.Row < tr.lS, td.Row, tr.lS)
                        tr.lE = IIf(td.Row > tr.lE, td.Row, tr.lE)
                        ltd.Add(td)
                    Case tblMode.eFotter
                        tr.fS = IIf(td.Row < tr.fS, td.Row, tr.fS)
                        tr.fE = IIf(td.Row > tr.fE, td.Row, tr.fE)
                        ftd.Add(td)
                End Select
            End If
            ln += 1
        Loop While wParam <> "/TABLE"

        ' A header or footer without cells gets start 0 instead of the sentinel; its end is
        ' already 0.
        tr.hS = IIf(tr.hS = MAXROWS, 0, tr.hS) : tr.fS = IIf(tr.fS = MAXROWS, 0, tr.fS)

    End Sub
    '*****************************************************************************'
    '   機能: Table Document作成                                                 '
    '*****************************************************************************'
    Private Sub MakeDocT(ByVal doc As C1PrintDocument, ByVal CurLine As Integer, ByVal wParam As String, ByVal mei As Short, ByVal ncols As Short)
        ' Builds the table for the current TABLE block and adds it to m_Ra. Row numbers from the
        ' block are shifted down by the number of TOH rows, which sit at the top as single cells
        ' spanning all columns; TOF rows are written below the body rows. Column widths are shares
        ' of the table width taken from the COLWIDTH specs, and the header rows are marked to
        ' repeat on every page.
        Dim lc As Long
        Dim i As Short
        Dim cols As List(Of TblColInfo)

        Dim tl_H As List(Of TlInfo)
        Dim td_H As List(Of TdInfo)
        Dim tl_L As List(Of TlInfo)
        Dim td_L As List(Of TdInfo)
        Dim tl_F As List(Of TlInfo)
        Dim td_F As List(Of TdInfo)
        Dim htd As List(Of TdInfo)
        Dim ftd As List(Of TdInfo)
        Dim tr As Trows

        Dim colcol As Short
        Dim TotalRows As Integer = 0
        Dim Lscell As Short
        Dim TableWidth As Integer = 0
        Dim rt As RenderTable

        'CurLine  テキスト行位置ポインタ
        'wParam   テーブル始まりの制御コード<>
        'mei      繰り返し表単位の行数
        'ncols    col数

        rt = New RenderTable
        If mtTxtCtrl.nBrSizeEvent > 0 Then  '改行指定がある場合は改行しない
            ' A pending BRSIZE is used here as negative top spacing, e.g. BRSIZE=2 (stored as
            ' 1001) gives -1/2 line, and is then cleared so NewBlockStart does not apply it again.
            rt.Style.Spacing.Top = New Unit(-1 / (mtTxtCtrl.nBrSizeEvent - 999), UnitTypeEnum.Line)
            mtTxtCtrl.nBrSizeEvent = 0
        Else
            rt.Style.Spacing.Top = New Unit(0.2, UnitTypeEnum.Line)   '枠線とのスペース
        End If
        rt.Style.MeasureTrailingSpaces = True

        cols = New List(Of TblColInfo)
        lc = GetColInfo(CurLine, wParam, cols)

        tl_H = New List(Of TlInfo)
        td_H = New List(Of TdInfo)
        tl_L = New List(Of TlInfo)
        td_L = New List(Of TdInfo)
        tl_F = New List(Of TlInfo)
        td_F = New List(Of TdInfo)
        htd = New List(Of TdInfo)
        ftd = New List(Of TdInfo)
        ' GetTableInfo reads the same block again from the TABLE line and leaves current on the
        ' </TABLE> line.
        GetTableInfo(CurLine, wParam, tl_H, td_H, tl_L, td_L, tl_F, td_F, htd, ftd, tr)

        ' Lscell is the row offset for all sections: block row r lands on table row Lscell + r.
        Lscell = htd.Count
        Dim lastRow As Integer = ftd.Count
        ' Total rows = TOH rows plus the ROW value of the tag.
        TotalRows = Lscell + mei

        TableWidth = GetTableWidth(cols)

        Dim baseUnit As Unit = New Unit(1, UnitTypeEnum.Point)
        ' One point in the document's default unit, e.g. about 0.3528 when the unit is
        ' millimetres.
        Dim UnitParcent As Double = baseUnit.ConvertUnit(doc.DefaultUnit)
        With rt
            With .Style
                .TextAlignVert = AlignVertEnum.Center
                .ShapeLine = New LineDef(New Unit(0.1, UnitTypeEnum.Point), Color.Black)
                .WordWrap = False
                If mtTxtCtrl.Ind > 0 Then
                    .Padding.Left = New Unit(g_BaseWidth * mtTxtCtrl.Ind / gc_ChangeCharWidth, doc.DefaultUnit)
                Else
                    .Padding.Left = New Unit(g_BaseWidth * 0.1 / gc_ChangeCharWidth, doc.DefaultUnit)
                End If
            End With
            ' Width = (column units + indent) scaled to the document unit by g_BaseWidth /
            ' gc_ChangeCharWidth, plus 2 points for each of the cols.Count + 1 column edges.
            .Width = New Unit(((TableWidth + mtTxtCtrl.Ind) * g_BaseWidth / gc_ChangeCharWidth * 1.0) + (cols.Count + 1) * 2 * UnitParcent, doc.DefaultUnit)
            .Cols.Count = ncols
            .Rows.Count = TotalRows
        End With

        'header
        If htd.Count > 0 Then
            ' TOH rows are written only when the block has any.
            MakeDocT_Th(rt, ncols, htd)
        End If
        ' Rows Lscell + hS to Lscell + hE repeat at the top of every page. Without header cells hS
        ' and hE are both 0, so row Lscell alone is marked.
        With rt.RowGroups(Lscell + tr.hS, tr.hE - tr.hS + 1)
            .Header = TableHeaderEnum.All
        End With

        'common
        TableContentOut(Lscell, rt, tl_H, td_H)
        TableContentOut(Lscell, rt, tl_L, td_L)
        TableContentOut(Lscell, rt, tl_F, td_F)

        'setting column width
        With rt
            For i = 0 To cols.Count - 1
                For colcol = cols(i).SCol To cols(i).ECol
                    ' Each column gets its share of the table width: with width 10 on columns 0
                    ' and 1 and 20 on column 2, TableWidth is 40, so column 0 gets a quarter and
                    ' column 2 half. With no specs the loop does not run.
                    .Cols(colcol).Width = New Unit(cols(i).Width / TableWidth * .Width.Value, doc.DefaultUnit)
                Next
            Next
        End With

        ' footer
        If ftd.Count > 0 Then
            ' TOF rows start at row TotalRows, after the TOH rows and body rows.
            MakeDocT_Tf(rt, TotalRows, ncols, ftd)
        End If

        If mtTxtCtrl.Ind > 0 Then
        End If


        Dim DummyLine As Double
        DummyLine = 0.005
        ' A bottom spacing of at least 0.005 line is kept.
        If rt.Style.Spacing.Bottom.Value < DummyLine Then
            rt.Style.Spacing.Bottom = New Unit(DummyLine, UnitTypeEnum.Line)
        End If

        '段落に設定
        m_Ra.Children.Add(rt)

    End Sub

    '<DummyLineFeed>-----------------------------------------------------------'
    Private Sub DummyLineFeed(ByVal LineCount As Integer, Optional ByVal bMath As Boolean = False)
        ' Adds LineCount + 1 line breaks as one paragraph in the area, since the loop runs from 0
        ' to LineCount inclusive; it does nothing unless it is for a formula or the text is
        ' indented.
        Dim rt As RenderParagraph
        Dim loops As Integer

        If (bMath = False) And (mtTxtCtrl.Ind = 0) Then Exit Sub

        rt = New RenderParagraph

        For loops = 0 To LineCount
            rt.Content.Add(New ParagraphText(vbCrLf))
        Next

        m_Ra.Children.Add(rt)
    End Sub

    Private Function GetTableWidth(ByVal tcl As List(Of TblColInfo)) As Integer
        ' Sum of width times column count of each spec: width 10 on columns 0 to 1 and 20 on
        ' column 2 give 10 x 2 + 20 x 1 = 40. This is the divisor for the column shares in
        ' MakeDocT.
        Dim tc As TblColInfo
        Dim clm As Short = 0
        Dim wid As Integer = 0
        For Each tc In tcl
            clm = tc.ECol - tc.SCol + 1
            wid = wid + tc.Width * clm
        Next
        Return wid
    End Function

    Private Sub MakeDocT_Th(ByVal rt1 As RenderTable, ByVal ncols As Integer, ByVal ohtd As List(Of TdInfo))

        ' Writes the TOH rows at the top: each row is one cell spanning all columns with its text
        ' and alignment, and an unrecognised alignment leaves the default. Top, side and vertical
        ' lines of these rows are cleared; with a single TOH row its bottom line stays.
        Dim row As Integer = ohtd.Count
        Dim i As Integer
        With rt1
            With .RowGroups(0, row)
                .Header = TableHeaderEnum.None
                With .Style.GridLines
                    .Top = LineDef.Empty
                    .Vert = LineDef.Empty
                    .Left = LineDef.Empty
                    .Right = LineDef.Empty
                    If row > 1 Then
                        .Bottom = LineDef.Empty
                    End If
                End With
            End With
            ' With more than one TOH row the clearing extends over the following row groups as
            ' well.
            If row > 1 Then
                With .RowGroups(1, row)
                    With .Style.GridLines
                        .All = LineDef.Empty
                    End With
                End With
            End If
            If row > 2 Then
                With .RowGroups(row - 1, row)
                    With .Style.GridLines
                        .Top = LineDef.Empty
                        .Vert = LineDef.Empty
                        .Left = LineDef.Empty
                        .Right = LineDef.Empty
                    End With
                End With
            End If
            For i = 0 To row - 1
                With .Cells(i, 0)
                    .SpanCols = ncols
                    .RenderObject = GetContent(ohtd(i).Data, False)
                    Select Case ohtd(i).Ali
                        Case "LEFT"
                            .Style.TextAlignHorz = AlignHorzEnum.Left
                        Case "RIGHT"
                            .Style.TextAlignHorz = AlignHorzEnum.Right
                        Case "CENTER"
                            .Style.TextAlignHorz = AlignHorzEnum.Center
                    End Select
                End With
            Next

        End With

    End Sub

    Private Sub MakeDocT_Tf(ByVal rt1 As RenderTable, ByVal AllRows As Integer, ByVal ncols As Integer, ByVal oftd As List(Of TdInfo))

        ' Writes the TOF rows from AllRows down, one spanning cell each. Vertical, side and bottom
        ' lines are removed while the top line stays, separating them from the body.
        Dim row As Integer = oftd.Count
        Dim i As Long
        With rt1
            With .RowGroups(AllRows, row)
                .Footer = TableFooterEnum.None
                With .Style.GridLines
                    .Vert = LineDef.Empty
                    .Left = LineDef.Empty
                    .Right = LineDef.Empty
                    .Bottom = LineDef.Empty
                End With
            End With

            ' The row index is AllRows + i, so the footer rows follow directly after the body
            ' rows.
            For i = 0 To row - 1
                With .Cells(AllRows + i, 0)
                    .SpanCols = ncols
                    .RenderObject = GetContent(oftd(i).Data, False)
                    Select Case oftd(i).Ali
                        Case "LEFT"
                            .Style.TextAlignHorz = AlignHorzEnum.Left
                        Case "RIGHT"
                            .Style.TextAlignHorz = AlignHorzEnum.Right
                        Case "CENTER"
                            .Style.TextAlignHorz = AlignHorzEnum.Center
                    End Select
                End With
            Next
        End With

    End Sub


    Private Sub TableContentOut(ByVal thc As Short, ByVal rt1 As RenderTable, ByVal tll As List(Of TlInfo), ByVal tdl As List(Of TdInfo))
        ' Applies one section to the table in four passes: borders from the TL specs, cell
        ' contents from the TD and TI specs, spans for merged boxes, then a blank paragraph in
        ' every visible empty cell. thc is the row offset of the TOH rows.
        Dim clm As Integer
        Dim row As Integer
        Dim cnt As Integer
        Dim ch As Integer
        Dim rowdata As Integer
        Dim cel As Integer
        Dim tl As TlInfo
        Dim td As TdInfo
        Dim tlspn As List(Of TlInfo) = New List(Of TlInfo)

        row = 0
        clm = 0
        cnt = 0
        ch = 0
        cel = 0

        For Each tl In tll
            ' A box with code 9 around one row and at most one cell is treated as a merged cell:
            ' it gets code 9 on its first cell and is remembered in tlspn so it spans later. Other
            ' code 9 boxes are outlined cell by cell.
            If tl.Line = 9 Then
                cnt = 0
                For Each td In tdl
                    If td.Row >= tl.SRow And td.Row <= tl.ERow And
                       td.SCol >= tl.SCol And td.SCol <= tl.ECol And
                       td.ECol >= tl.SCol And td.ECol <= tl.ECol Then
                        cnt += 1
                    End If
                Next

                If cnt <= 1 And tl.SRow = tl.ERow Then
                    SetGridLines(tl.Line, rt1.Cells(thc + tl.SRow, tl.SCol).Style.GridLines)
                    tlspn.Add(tl)
                Else
                    ' Each cell gets flags only for the box edges it lies on: 2048 top, 256
                    ' bottom, 512 left, 1024 right, so inner edges stay free. Example: a box over
                    ' rows 1 to 2 and columns 0 to 1 gives 2560 (top and left) to cell (1,0) and
                    ' 1280 (bottom and right) to cell (2,1).
                    For row = tl.SRow To tl.ERow
                        For clm = tl.SCol To tl.ECol
                            ch = 0
                            '複数行にわたる線はtl.SrowかtlErowで出力する
                            If row = tl.SRow Then ch = ch Or 2048   '上側細線
                            If row = tl.ERow Then ch = ch Or 256    '下側細線
                            '複数列にわたる線はtl.Scolかtlecolで出力する
                            If clm = tl.SCol Then ch = ch Or 512    '左側細線
                            If clm = tl.ECol Then ch = ch Or 1024   '右側細線

                            SetGridLines(ch, rt1.Cells(thc + row, clm).Style.GridLines)
                        Next clm
                    Next row
                End If
            Else
                ' All other codes apply the same border to every cell of the range.
                For row = tl.SRow To tl.ERow
                    For clm = tl.SCol To tl.ECol
                        SetGridLines(tl.Line, rt1.Cells(thc + row, clm).Style.GridLines)
                    Next clm
                Next row
            End If
        Next

        '段落を設定
        For Each td In tdl
            ' A cell inside a merged box is moved to the box's first row, where the spanning cell
            ' lives.
            rowdata = td.Row
            For Each tl In tlspn
                If td.Row >= tl.SRow And td.Row <= tl.ERow And
                     td.SCol >= tl.SCol And td.SCol <= tl.ECol And
                     td.ECol >= tl.SCol And td.ECol <= tl.ECol Then
                    rowdata = tl.SRow
                    Exit For
                End If
            Next
            With rt1.Cells(thc + rowdata, td.SCol)
                ' Text cells, and image cells whose file was not found, get a paragraph; other
                ' image cells get the picture.
                If td.Ext = Enum_Td.Td Or td.Data = "" Then
                    .RenderObject = GetContent(td.Data, True)
                Else
                    .RenderObject = New RenderImage(CreateImage(td.Data))
                End If
                '複数列にわたるセル
                If td.ECol - td.SCol > 0 Then
                    .SpanCols = (td.ECol - td.SCol) + 1
                End If
                ' Alignment is set on the content when there is one, otherwise on the cell.
                If Not .RenderObject Is Nothing Then
                    .RenderObject.Style.TextAlignHorz = GetAli(td.Ali)
                Else
                    .Style.TextAlignHorz = GetAli(td.Ali)
                End If
            End With
        Next

        '縦にわたる罫線
        For Each tl In tlspn
            ' The merged box spans all its rows and, when wider than one column, its columns.
            With rt1.Cells(thc + tl.SRow, tl.SCol)
                .SpanRows = tl.ERow - tl.SRow + 1
                If tl.ECol - tl.SCol > 0 Then
                    .SpanCols = (tl.ECol - tl.SCol) + 1
                End If
            End With
        Next

        'セルスパンがある場合もrenderobjectを設定
        For row = 0 To rt1.Rows.Count - 1
            clm = 0
            ' Cells covered by a span are skipped by jumping SpanCols columns, so only visible
            ' cells get the blank paragraph; a SpanCols of 0 or less counts as 1.
            Do While clm < rt1.Cols.Count
                If rt1.Cells(row, clm).RenderObject Is Nothing Then
                    rt1.Cells(row, clm).RenderObject = GetContent(" ", True)
                End If
                If rt1.Cells(row, clm).SpanCols <= 0 Then
                    clm += 1
                Else
                    clm += rt1.Cells(row, clm).SpanCols
                End If
            Loop
        Next

        ' A non-zero table row spacing option fixes every row at 1.5 base line heights.
        If mtPageStyle.TblRowSpc <> 0 Then
            For row = 0 To rt1.Rows.Count - 1
                rt1.Rows(row).Height = g_BaseHeight * 1.5
            Next
        End If

    End Sub

    Private Function GetAli(ByVal sAli As String) As AlignHorzEnum
        ' Exact, case-sensitive comparison; anything other than LEFT or RIGHT, including an empty
        ' value, centres.
        If String.Compare(sAli, "LEFT") = 0 Then
            Return AlignHorzEnum.Left
        ElseIf String.Compare(sAli, "RIGHT") = 0 Then
            Return AlignHorzEnum.Right
        Else
            Return AlignHorzEnum.Center
        End If
    End Function
    Private Sub SetBorders(ByVal nLine As Short, ByRef bd As IBorders)
        ' Sets 1-pixel black borders for a line code: 1 bottom, 2 left, 3 right, 6 top and bottom,
        ' 9 all four sides, 11 four sides and inner lines, 16 top. Other codes are read as bit
        ' flags, 256 bottom, 512 left, 1024 right, 2048 top, so 0 or an unlisted small code draws
        ' nothing.
        Dim cLDS As Unit = New Unit(1, UnitTypeEnum.Pixel)
        Dim ldh As LineDef = New LineDef(cLDS, Color.Black)

        Select Case nLine
            Case 1    '下側細線
                bd.Bottom = ldh
            Case 2    '左側細線
                bd.Left = ldh
            Case 3    '右側細線
                bd.Right = ldh
            Case 6    '上下細線
                bd.Top = ldh
                bd.Bottom = ldh

            Case 9    '周囲細線
                bd.Top = ldh
                bd.Bottom = ldh
                bd.Left = ldh
                bd.Right = ldh
            Case 11    '全枠細線
                bd.Top = ldh
                bd.Bottom = ldh
                bd.Left = ldh
                bd.Right = ldh
                bd.All = ldh
            Case 16    '上側細線
                bd.Top = ldh
            Case Else
                If (nLine And 256) <> 0 Then     '下側
                    bd.Bottom = ldh
                End If
                If (nLine And 512) <> 0 Then     '左側
                    bd.Left = ldh
                End If
                If (nLine And 1024) <> 0 Then    '右側
                    bd.Right = ldh
                End If
                If (nLine And 2048) <> 0 Then    '上側
                    bd.Top = ldh
                End If
        End Select
    End Sub


    Private Sub SetGridLines(ByVal nLine As Short, ByRef bd As IGridLines)
        ' Same codes as SetBorders plus codes with a 3-pixel line: 5 thick bottom, 8 thin top and
        ' thick bottom, 10 thick on all sides, 17 thick top, 18 thick left, 19 thick right; 4 and
        ' 7 act like 1 and 6. The flags TableContentOut builds (0 or sums of 256 to 2048) match no
        ' listed code, so they reach the bit branch.
        Dim cLDS As Unit = New Unit(1, UnitTypeEnum.Pixel)
        Dim cLDT As Unit = New Unit(3, UnitTypeEnum.Pixel)
        Dim ldh As LineDef = New LineDef(cLDS, Color.Black)
        Dim ldHv As LineDef = New LineDef(cLDT, Color.Black)

        Select Case nLine
            Case 1, 4    '下側細線
                bd.Bottom = ldh
            Case 2    '左側細線
                bd.Left = ldh
            Case 3    '右側細線
                bd.Right = ldh
            Case 5   '下側太線
                bd.Bottom = ldHv
            Case 6, 7    '上下細線
                bd.Top = ldh
                bd.Bottom = ldh
            Case 8    '上側細線、下側太線
                bd.Top = ldh
                bd.Bottom = ldHv
            Case 9    '周囲細線
                bd.Top = ldh
                bd.Bottom = ldh
                bd.Left = ldh
                bd.Right = ldh
            Case 10    '周囲太線
                bd.Top = ldHv
                bd.Bottom = ldHv
                bd.Left = ldHv
                bd.Right = ldHv
            Case 11    '全枠細線
                bd.Top = ldh
                bd.Bottom = ldh
                bd.Left = ldh
                bd.Right = ldh
                bd.All = ldh
            Case 16    '上側細線
                bd.Top = ldh
            Case 17   '上側太線
                bd.Top = ldHv
            Case 18   '左側太線
                bd.Left = ldHv
            Case 19   '右側太線
                bd.Right = ldHv

            ' Example: 2560 is 2048 + 512, drawing the top and left edges.
            Case Else
                If (nLine And 256) <> 0 Then     '下側
                    bd.Bottom = ldh
                End If
                If (nLine And 512) <> 0 Then     '左側
                    bd.Left = ldh
                End If
                If (nLine And 1024) <> 0 Then    '右側
                    bd.Right = ldh
                End If
                If (nLine And 2048) <> 0 Then    '上側
                    bd.Top = ldh
                End If
        End Select
    End Sub


    Private Function GetContent(ByVal TextMoji As String, Optional ByVal bBlankOut As Boolean = False) As RenderParagraph
        ' Turns cell text into a paragraph in the base font, writing <SUP>...</SUP> and
        ' <SUB>...</SUB> runs as superscript and subscript. After the last such run, text from the
        ' next <BR> on is not written. Example: "H<SUB>2</SUB>O" gives "H", a subscript "2", then
        ' "O".
        Dim i As Integer = 0
        Dim p As RenderParagraph
        Dim ss As String
        Dim startpos As Integer
        Dim sup As Integer, sub_ As Integer


        startpos = 0
        sup = 0 : sub_ = 0
        p = New RenderParagraph
        With p
            .Style.Font = New System.Drawing.Font(mtPageStyle.BaseFont, CSng(BaseFontSize))
            .Style.MeasureTrailingSpaces = True
        End With

        Do
            sup = TextMoji.IndexOf("<SUP>", startpos, StringComparison.CurrentCultureIgnoreCase)
            sub_ = TextMoji.IndexOf("<SUB>", startpos, StringComparison.CurrentCultureIgnoreCase)

            ' When both tags remain, i is -1 if <SUB> comes first, which sends control to the
            ' subscript branch; with only <SUB> present sup is -1 and the same happens.
            If sup >= 0 And sub_ >= 0 Then
                i = IIf(sub_ < sup, -1, sup)
            Else
                i = sup
            End If

            If i >= 0 Then
                p.Content.Add(New ParagraphText(TextMoji.Substring(startpos, i - startpos)))

                Dim j As Integer
                j = TextMoji.IndexOf("</SUP>", startpos, StringComparison.CurrentCultureIgnoreCase)
                If j >= 0 Then
                    p.Content.Add(New ParagraphText(TextMoji.Substring(i + "<SUP>".Length, j - (i + "<SUP>".Length)), TextPositionEnum.Superscript))
                    startpos = j + "</SUP>".Length
                Else
                    ' An opening tag without its closing tag is skipped, and the text after it is
                    ' written as plain text.
                    startpos = i + "<SUP>".Length
                End If

            Else
                i = sub_
                If i >= 0 Then
                    p.Content.Add(New ParagraphText(TextMoji.Substring(startpos, i - startpos)))

                    Dim j As Integer
                    j = TextMoji.IndexOf("</SUB>", startpos, StringComparison.CurrentCultureIgnoreCase)
                    If j >= 0 Then
                        p.Content.Add(New ParagraphText(TextMoji.Substring(i + "<SUB>".Length, j - (i + "<SUB>".Length)), TextPositionEnum.Subscript))
                        startpos = j + "</SUB>".Length
                    Else
                        startpos = i + "<SUB>".Length
                    End If

                Else
                    '<Fragmentバグ対応 ---------------------------------------->
                    i = TextMoji.IndexOf("<BR>", startpos, StringComparison.CurrentCultureIgnoreCase)
                    ' After the last tag, text up to the first <BR>, or to the end, is written and
                    ' startpos jumps to the end, ending the loop.
                    If i >= 0 Then
                        If Not bBlankOut Then
                            p.Content.Add(New ParagraphText(TextMoji.Substring(startpos, i - startpos)))
                        Else
                            ss = TextMoji.Substring(startpos, i - startpos)
                            ' With bBlankOut an empty remainder becomes one space, so an empty
                            ' cell text still gives a non-empty paragraph; "" itself yields one
                            ' space.
                            ss = IIf(ss = "", Space(1), ss)
                            p.Content.Add(New ParagraphText(ss))
                        End If
                    Else
                        If Not bBlankOut Then
                            p.Content.Add(New ParagraphText(TextMoji.Substring(startpos)))
                        Else
                            ss = TextMoji.Substring(startpos)
                            ss = IIf(ss = "", Space(1), ss)
                            p.Content.Add(New ParagraphText(ss))
                        End If
                    End If
                    startpos += TextMoji.Substring(startpos).Length
                End If

            End If
        Loop While startpos < TextMoji.Length

        Return p

    End Function

    ''' <summary>
    ''' Resizes the global table arrays from the counts in wtTCell; ReDim without Preserve clears
    ''' earlier content. Index 0 of each array is unused, so a count n holds items 1 to n.
    ''' </summary>
    Private Sub DimSetPro(ByVal TblCol As Short)

        '--<TblWidth設定>-----------------------------------------------------'
        '何列　０列は使わない
        ReDim wtTCell.CellWidth(TblCol)

        '--<罫線出力関連>-------------------------------------------------------'

        ReDim wtTblL.HCellSR(wtTCell.HL)
        ReDim wtTblL.HCellER(wtTCell.HL)
        ReDim wtTblL.HCellSC(wtTCell.HL)
        ReDim wtTblL.HCellEC(wtTCell.HL)
        ReDim wtTblL.HCellLT(wtTCell.HL)
        ReDim wtTblL.LCellSR(wtTCell.LL)
        ReDim wtTblL.LCellER(wtTCell.LL)
        ReDim wtTblL.LCellSC(wtTCell.LL)
        ReDim wtTblL.LCellEC(wtTCell.LL)
        ReDim wtTblL.LCellLT(wtTCell.LL)
        ReDim wtTblL.FCellSR(wtTCell.FL)
        ReDim wtTblL.FCellER(wtTCell.FL)
        ReDim wtTblL.FCellSC(wtTCell.FL)
        ReDim wtTblL.FCellEC(wtTCell.FL)
        ReDim wtTblL.FCellLT(wtTCell.FL)
        '--<データー基本設定>-------------------------------------------------'
        'ヘッダーデータ
        ReDim wtTblC.HCellD(wtTCell.HD)
        ReDim wtTblC.HCellR(wtTCell.HD)
        ReDim wtTblC.HCellSC(wtTCell.HD)
        ReDim wtTblC.HCellEC(wtTCell.HD)
        ReDim wtTblC.HCellAL(wtTCell.HD)
        'ロードデータ
        ReDim wtTblC.LCellD(wtTCell.LD)
        ReDim wtTblC.LCellR(wtTCell.LD)
        ReDim wtTblC.LCellSC(wtTCell.LD)
        ReDim wtTblC.LCellEC(wtTCell.LD)
        ReDim wtTblC.LCellAL(wtTCell.LD)
        'フッターデータ
        ReDim wtTblC.FCellD(wtTCell.FD)
        ReDim wtTblC.FCellR(wtTCell.FD)
        ReDim wtTblC.FCellSC(wtTCell.FD)
        ReDim wtTblC.FCellEC(wtTCell.FD)
        ReDim wtTblC.FCellAL(wtTCell.FD)

    End Sub
    '<DoTblOutContorol>-------------------------------------------------------'
    '                                                                         '
    Public Sub DoTblOutContorol(ByRef TblCol As Short, ByRef CurLine As Integer, ByRef TblOutN As Short, ByRef TblOut() As Short)

    End Sub

    Public Function GetTextCtrl(ByRef CtrlMoji As String, ByRef No As Integer) As Short
        ' Finds the first line from No to n that, uppercased and with blanks removed, equals
        ' CtrlMoji, so the caller must pass the tag in that form, e.g. "</TABLE>". On a match
        ' current is set and -1 returned; otherwise 0 is returned and current is left unchanged.
        Dim wstr As String
        Dim ln As Integer
        Dim pos As Short
        Dim Result As Short

        Result = 0

        For ln = No To mtTxtCtrl.n
            wstr = UCase(mtTxtCtrl.buf(ln))
            pos = wstr.IndexOf("<", 0) + 1
            If pos <> 0 Then
                wstr = CtrlMojiSpcCut(wstr)
                If wstr = CtrlMoji Then
                    mtTxtCtrl.current = ln
                    Result = -1
                    Exit For
                End If
            End If
        Next ln
        GetTextCtrl = Result

    End Function

    Public Function GetCtrlCutMoji(ByVal CtrlMoji As String) As String
        ' Removes every complete <...> tag and keeps the other characters: "a<B>c" gives "ac". A
        ' '<' with no later '>' is dropped by itself.
        Dim pos As Short
        Dim pe As Short
        Dim sw As Boolean

        Dim ss As StringBuilder
        ss = New StringBuilder
        ss.Length = 0

        sw = False
        pos = 1
        While pos <= Len(CtrlMoji)
            If StrCompLenR(CtrlMoji, pos - 1, "<") = 0 Then
                pe = GetMojiPos(CtrlMoji.Substring(pos - 1), ">")
                If pe <> 0 Then
                    ' The skip is the tag length: the text between '<' and '>' plus the two
                    ' brackets, e.g. 3 for "<B>".
                    pos = pos + Len(GetCtrlVal(CtrlMoji.Substring(pos - 1), "<", ">")) + 2
                Else
                    pos += 1
                End If
            Else
                ss.Append(CtrlMoji.Substring(pos - 1, 1))
                pos += 1
            End If
        End While

        Return ss.ToString
    End Function
    '文字列のコントロール文字列はカット、但し余分なスペースは作ってしまう。’<filedatecourse><BRSIZE=3>.*<BRSIZE=1>'--><filedatecourse>.
    Public Function GetCtrlCutMoji(ByVal CtrlMoji As String, ByVal CutStr As String) As String
        ' Removes each span from CutStr to the next '>' inclusive and keeps everything else: with
        ' CutStr "<BRSIZE", "x<BRSIZE=3>y" becomes "xy". Each occurrence of CutStr is expected to
        ' be followed by a '>'.
        Dim TargetPoint As Integer
        Dim pos_e As Integer
        Dim Point_S As Short

        Dim strBuilder As StringBuilder = New StringBuilder()
        strBuilder.Clear()
        Point_S = 1
        While Point_S <= CtrlMoji.Length
            pos_e = CtrlMoji.IndexOf(CutStr, Point_S - 1) + 1
            If pos_e >= 1 Then
                If pos_e > Point_S Then
                    strBuilder.Append(CtrlMoji.Substring(Point_S - 1, pos_e - Point_S))
                End If

                ' TargetPoint is the 1-based position of '>' counted from the match, so pos_e +
                ' TargetPoint is the first character after the tag.
                TargetPoint = GetMojiPos(CtrlMoji.Substring(pos_e - 1, CtrlMoji.Length - pos_e + 1), ">")
                Point_S = pos_e + TargetPoint

            Else
                strBuilder.Append(CtrlMoji.Substring(Point_S - 1, CtrlMoji.Length - Point_S + 1))
                Exit While
            End If
        End While

        Return strBuilder.ToString

    End Function

    Public Function GetCtrlCutMoji(ByVal CtrlMoji As String, ByVal CutStrS As String, ByVal CutStrE As String) As String
        ' Removes the markers CutStrS and CutStrE and keeps the text between them,
        ' case-sensitively: with "<SUB>" and "</SUB>", "a<SUB>b</SUB>c" gives "abc". A start
        ' marker without an end marker is kept together with the rest of the text.
        Dim TargetPoint As Integer
        Dim pos_e As Integer
        Dim Point_S As Short

        Dim strBuilder As StringBuilder = New StringBuilder()
        strBuilder.Clear()
        Point_S = 1
        While Point_S <= CtrlMoji.Length

            pos_e = CtrlMoji.IndexOf(CutStrS, Point_S - 1) + 1
            If pos_e < 1 Then
                Exit While
            End If
            If pos_e > Point_S Then
                strBuilder.Append(CtrlMoji.Substring(Point_S - 1, pos_e - Point_S))
            End If
            TargetPoint = CtrlMoji.IndexOf(CutStrE, pos_e) + 1
            If TargetPoint >= 1 Then
                strBuilder.Append(CtrlMoji.Substring((pos_e + CutStrS.Length - 1), TargetPoint - pos_e - CutStrS.Length))
                ' The next start skips the end marker by CutStrS.Length + 1 characters, which
                ' equals the end marker's length when it is the closing form of the start marker,
                ' as with <SUB> and </SUB>.
                Point_S = TargetPoint + CutStrS.Length + 1
            Else
                Point_S = pos_e
                Exit While
            End If
        End While
        If Point_S <= CtrlMoji.Length Then
            strBuilder.Append(CtrlMoji.Substring((Point_S - 1), CtrlMoji.Length - Point_S + 1))
        End If

        Return strBuilder.ToString

    End Function

    Public Function GetHalfCount(ByVal CtrlMoji As String, ByVal CutStrS As String, ByVal CutStrE As String) As Integer
        ' Counts the characters enclosed between marker pairs, ignoring case: "a<SUB>bc</SUB>"
        ' with "<SUB>" and "</SUB>" gives 2. It advances past each end marker the same way as the
        ' three-argument GetCtrlCutMoji.
        Dim pos_e As Integer
        Dim Point_S As Short
        Dim cnt As Integer = 0

        Point_S = 1
        While Point_S <= CtrlMoji.Length

            pos_e = CtrlMoji.IndexOf(CutStrS, Point_S - 1, StringComparison.CurrentCultureIgnoreCase) + 1
            If pos_e < 1 Then
                Exit While
            End If
            Dim pos_e2 As Integer
            pos_e2 = CtrlMoji.IndexOf(CutStrE, pos_e, StringComparison.CurrentCultureIgnoreCase) + 1
            If pos_e2 >= 1 Then

                cnt += pos_e2 - pos_e - CutStrS.Length
                Point_S = pos_e2 + CutStrS.Length + 1
            Else
                Exit While
            End If
        End While

        Return cnt

    End Function

    Public Function GetCtrlVal(ByRef wParam As String, ByRef wCtrl As String, ByRef wSarc As String) As String
        ' Returns the text after the first wCtrl up to the first wSarc following it, e.g.
        ' ("ROW=2,COL=3", "ROW=", ",") gives "2". Returns "" when wCtrl is absent and the whole
        ' rest when wSarc is ""; a given wSarc must occur after wCtrl. The ByRef arguments are not
        ' changed, and GetMojiPos clears CtrlS and CtrlE as a side effect.
        Dim MojiPos As Short
        Dim wstr As String
        Dim ss As String

        MojiPos = GetMojiPos(wParam, wCtrl)
        If MojiPos = 0 Then
            Return ""
        End If

        wstr = wParam.Substring(MojiPos + wCtrl.Length - 1)

        If wSarc <> "" Then
            MojiPos = GetMojiPos(wstr, wSarc)
            ss = wstr.Substring(0, MojiPos - 1)
        Else
            ss = wstr.Substring(0)
        End If

        Return ss

    End Function

    Public Sub DoTableContorol()

    End Sub


    '<SetSectionNo>------------------------------------------------------------'
    '   機能:   セクション見出し設定                                           '
    '       入力                                                              '
    '           nLevel            : 見出し行レベル                             '
    '           strSecTitle       : 見出しレベル以降の文字列                   '
    '       出力                                                              '
    '           strDestTitle      : セクション番号付き文字列                   '
    '--------------------------------------------------------------------------'

    Private Function SetSectionNo(ByVal nLevel As Short, ByVal strSecTitle As String, ByRef strDestTitle As String) As CSection
        ' Numbers a heading of level nLevel (1-based), adds it to the section tree and returns the
        ' new section. strDestTitle gets the leading blanks (kept only in PRE), the number and the
        ' title; the section's SecText holds the number and title without leading blanks.
        Dim strMoji As String
        Dim wChar As String
        Dim nInd As Short
        Dim i As Short
        Dim wTemplate As CSection
        Dim wBuf As StringBuilder
        Dim pos As Short
        Dim wSecTitle As String = ""
        Dim wSecSpace As String = ""
        wBuf = New StringBuilder

        nInd = nLevel - 1
        If nInd < 0 Then
            nInd = 0
        End If
        ' A counter at -1 is being used for the first time: level 1 starts at the page style's
        ' start number, deeper levels at 0; otherwise the counter is raised by 1. Deeper counters
        ' are reset to 0 below, so the first subheading after a heading gets 1. Example with start
        ' number 1: 1, then 1.1, 1.2, then 2 and 2.1.
        If g_nSecNo(nInd) = -1 Then
            If nInd = 0 Then
                g_nSecNo(nInd) = mtPageStyle.nSecStNo
            Else
                g_nSecNo(nInd) = 0
            End If    'オプションより開始番号を取得
        Else
            g_nSecNo(nInd) = g_nSecNo(nInd) + 1
        End If

        '下位階層を０クリアー
        For i = nInd + 1 To 9
            ' Resets the deeper levels; the counters cover ten levels, 0 to 9.
            g_nSecNo(i) = 0
        Next

        '番号累計を＋１
        g_nSecTotal = g_nSecTotal + 1

        'セクションバッファ設定
        If nInd = 0 Or g_nSecBufCnt = 0 Then
            ' A level 1 heading, or the first heading of any level, starts a new root in
            ' g_pSecBuf.
            g_nSecBufCnt = g_nSecBufCnt + 1
            ReDim Preserve g_pSecBuf(g_nSecBufCnt - 1)
            g_pSecBuf(g_nSecBufCnt - 1) = New CSection
            wTemplate = g_pSecBuf(g_nSecBufCnt - 1)
        Else
            'g_nSecBufCnt番目のセクションから表示階層-1のノードを特定

            wTemplate = g_pSecBuf(g_nSecBufCnt - 1)

            ' Deeper headings descend from the last root through the last child nInd - 1 times and
            ' add a child there, so every level in between must already have a section.
            For i = 1 To nInd - 1
                wTemplate = wTemplate.Child(wTemplate.ChildCnt - 1)
            Next

            '表示階層で子ノードを追加
            wTemplate = wTemplate.AddChild

        End If

        wTemplate.SecNo = g_nSecNo(nInd)
        wTemplate.SecNoCnt = g_nSecTotal
        wTemplate.SecLine = mtTxtCtrl.current

        strMoji = ""
        ' Level 1 numbers are framed by the two configured strings; deeper numbers are joined with
        ' dots, so counters 2 and 3 give "2.3"; one space separates the number from the title.
        If mtPageStyle.bOutline Then   'アウトラインタグ使用オプションが有効なら
            If nInd = 0 Then   '一階層目ならば
                strMoji = mtPageStyle.sSecStr1 & Trim(CStr(g_nSecNo(nInd))) & mtPageStyle.sSecStr2  '節見出し設定オプションを設定
            Else
                For i = 0 To nInd - 1
                    strMoji = strMoji & Trim(CStr(g_nSecNo(i))) & "."
                Next i
                strMoji = strMoji & Trim(CStr(g_nSecNo(nInd)))
            End If
            strMoji = strMoji & " "    '見出し番号とテキストの区切りは半角空白１個
        End If

        'テキストのスペースカット
        wSecSpace = ""
        ' Leading blanks are collected separately and the rest is right-trimmed; an all-blank
        ' title leaves wSecTitle empty.
        For pos = 1 To Len(strSecTitle)
            wChar = strSecTitle.Substring(pos - 1, 1)

            If (wChar = " ") Or (wChar = "　") Or (wChar = vbTab) Then
                wSecSpace = wSecSpace + wChar
            Else
                wSecTitle = RTrim(strSecTitle.Substring(pos - 1))
                Exit For
            End If
        Next

        'PRE中
        If mtTxtCtrl.PRE = 0 Then
            ' Outside PRE the leading blanks are dropped.
            wSecSpace = ""
        End If

        'プレビューバッファ設定
        With wBuf
            .Clear() : .Append(strMoji) : .Append(wSecTitle)
            wTemplate.SecText = .ToString

            '表示用文字列設定
            strDestTitle = wSecSpace & strMoji & wSecTitle

            .Clear() : .Append(wSecSpace) : .Append(strMoji) : .Append(wSecTitle)
            strDestTitle = .ToString
        End With


        SetSectionNo = wTemplate
    End Function

    '*****************************************************************************'
    '   機能:  定義された並びにソーティングする(Lineデータ)                      '
    '   返り値: なし                                                             '
    '*****************************************************************************'
    Public Sub SortTblData(ByRef TblN As Short)
        ' Sorts the loop line specs 1 to TblN by start row, then within each run of equal start
        ' rows by start column, swapping all five parallel arrays together through the one-slot
        ' buffer wTblL. Example: start rows 2, 1, 2 with start columns 5, 3, 1 end as rows 1, 2, 2
        ' with columns 3, 1, 5.
        Dim i As Short, j As Short, k As Short
        Dim m As Short, tmp As Short
        Dim nPos As Short, nStart As Short, nEnd As Short
        Dim wTblL As TableLineForm

        ReDim wTblL.LCellSR(1)
        ReDim wTblL.LCellER(1)
        ReDim wTblL.LCellSC(1)
        ReDim wTblL.LCellEC(1)
        ReDim wTblL.LCellLT(1)
        ' Selection sort: k is the index of the smallest start row from i on, and that spec is
        ' swapped into place i.
        For i = 1 To TblN
            tmp = wtTblL.LCellSR(i)
            k = i
            For j = i + 1 To TblN
                If wtTblL.LCellSR(j) < tmp Then
                    tmp = wtTblL.LCellSR(j)
                    k = j
                End If
            Next j

            wTblL.LCellSR(1) = wtTblL.LCellSR(i)
            wTblL.LCellER(1) = wtTblL.LCellER(i)
            wTblL.LCellSC(1) = wtTblL.LCellSC(i)
            wTblL.LCellEC(1) = wtTblL.LCellEC(i)
            wTblL.LCellLT(1) = wtTblL.LCellLT(i)

            wtTblL.LCellSR(i) = wtTblL.LCellSR(k)
            wtTblL.LCellER(i) = wtTblL.LCellER(k)
            wtTblL.LCellSC(i) = wtTblL.LCellSC(k)
            wtTblL.LCellEC(i) = wtTblL.LCellEC(k)
            wtTblL.LCellLT(i) = wtTblL.LCellLT(k)

            wtTblL.LCellSR(k) = wTblL.LCellSR(1)
            wtTblL.LCellER(k) = wTblL.LCellER(1)
            wtTblL.LCellSC(k) = wTblL.LCellSC(1)
            wtTblL.LCellEC(k) = wTblL.LCellEC(1)
            wtTblL.LCellLT(k) = wTblL.LCellLT(1)
        Next

        '同じ開始行の中で開始列順に並べる
        nPos = 1 : nEnd = 0
        ' Walks runs of equal start rows; nStart and nEnd bound each run before it is sorted by
        ' column.
        nStart = wtTblL.LCellSR(nPos)
        Do
            If TblN <= nPos Then
                Exit Do
            End If
            m = wtTblL.LCellSR(nPos)
            Do
                If TblN <= nPos Then
                    Exit Do
                End If
                nPos = nPos + 1
            Loop While m = wtTblL.LCellSR(nPos)

            nStart = nEnd + 1
            ' 最後の行まで同じ開始行なら、最後の行も含める
            nEnd = IIf(m = wtTblL.LCellSR(nPos), nPos, nPos - 1)
            ' Same selection sort as above, limited to the run and keyed on the start column.
            For i = nStart To nEnd
                tmp = wtTblL.LCellSC(i)
                k = i
                For j = i + 1 To nEnd
                    If wtTblL.LCellSC(j) < tmp Then
                        tmp = wtTblL.LCellSC(j)
                        k = j
                    End If
                Next j

                wTblL.LCellSR(1) = wtTblL.LCellSR(i)
                wTblL.LCellER(1) = wtTblL.LCellER(i)
                wTblL.LCellSC(1) = wtTblL.LCellSC(i)
                wTblL.LCellEC(1) = wtTblL.LCellEC(i)
                wTblL.LCellLT(1) = wtTblL.LCellLT(i)

                wtTblL.LCellSR(i) = wtTblL.LCellSR(k)
                wtTblL.LCellER(i) = wtTblL.LCellER(k)
                wtTblL.LCellSC(i) = wtTblL.LCellSC(k)
                wtTblL.LCellEC(i) = wtTblL.LCellEC(k)
                wtTblL.LCellLT(i) = wtTblL.LCellLT(k)

                wtTblL.LCellSR(k) = wTblL.LCellSR(1)
                wtTblL.LCellER(k) = wTblL.LCellER(1)
                wtTblL.LCellSC(k) = wTblL.LCellSC(1)
                wtTblL.LCellEC(k) = wTblL.LCellEC(1)
                wtTblL.LCellLT(k) = wTblL.LCellLT(1)
            Next i
        Loop
    End Sub

    '*****************************************************************************'
    '   機能:  TableDataの定義をセットする(OLD)                                  '
    '   Globals:wtTblDataセット                                                   '
    '*****************************************************************************'
    Public Sub SetTblData(ByRef TblN As Short, ByRef TblD As Short, ByRef TblType As Short, ByRef TblOrgX As Integer, ByRef TblOrgY As Integer)
        ' For each line spec of one section (TblType 1 header, 2 loop, 3 footer) computes its
        ' place from cumulative column widths and row counts, passes it to SetTableXY, stores a
        ' line-type label, and lists in CDn the data items that fall inside the spec. Index 0 of
        ' X1 and Y1 holds the table origin and X2 and Y2 the largest extent found; CDn is shrunk
        ' at the end to the largest item count of any spec.
        Dim i As Short, j As Short, k As Short

        Dim data As String
        Dim Bwith As Short, BHight As Short, LBHight As Short

        Dim wCellWidth As Short
        Dim wCellHeight As Short
        Dim wCellD As String
        Dim wCellAlign As String
        Dim SNo As Integer, eNo As Integer, n As Integer

        Dim wwCellR As Short
        Dim wCellSC As Short, wCellEC As Short

        '--<データー基本設定>-------------------------------------------------'
        ReDim wtTblData.X1(TblN)
        ReDim wtTblData.X2(TblN)
        ReDim wtTblData.Y1(TblN)
        ReDim wtTblData.Y2(TblN)
        ReDim wtTblData.CLT(TblN)
        ReDim wtTblData.CDn(TblN, TblD)
        ReDim wtTblData.D(TblD)
        ReDim wtTblData.DC(TblD)
        ReDim wtTblData.DX(TblD)
        ReDim wtTblData.DY(TblD)
        ReDim wtTblData.AL(TblD)

        Dim SR(TblN), ER(TblN), SC(TblN), EC(TblN) As Object

        wtTblData.X1(0) = TblOrgX
        wtTblData.Y1(0) = TblOrgY
        wtTblData.X2(0) = 0
        wtTblData.Y2(0) = 0

        Dim MaxData As Short = 0

        For i = 1 To TblN
            Select Case TblType
                Case 1
                    SR(i) = wtTblL.HCellSR(i)
                    ER(i) = wtTblL.HCellER(i)
                    SC(i) = wtTblL.HCellSC(i)
                    EC(i) = wtTblL.HCellEC(i)
                Case 2
                    SR(i) = wtTblL.LCellSR(i)
                    ER(i) = wtTblL.LCellER(i)
                    SC(i) = wtTblL.LCellSC(i)
                    EC(i) = wtTblL.LCellEC(i)
                Case 3
                    SR(i) = wtTblL.FCellSR(i)
                    ER(i) = wtTblL.FCellER(i)
                    SC(i) = wtTblL.FCellSC(i)
                    EC(i) = wtTblL.FCellEC(i)
            End Select

            '-----<Column数セット>----------------------------------------------'
            Dim FCellWidth As Short
            Dim FCellHeight As Short
            wCellWidth = 0
            ' The width before the spec sums columns 1 to SC and the span sums SC + 1 to EC + 1,
            ' since CellWidth is 1-based. Example: SC 2, EC 3 and widths 5, 6, 7, 8 give 5 + 6 =
            ' 11 before and 7 + 8 = 15 across.
            For j = 0 To SC(i) - 1
                wCellWidth = wCellWidth + wtTCell.CellWidth(j + 1)
            Next
            FCellWidth = 0
            For j = SC(i) To EC(i)
                FCellWidth = FCellWidth + wtTCell.CellWidth(j + 1)
            Next

            wCellHeight = 0
            ' The height before the spec is SR rows, and the spec covers ER - SR + 1 rows.
            For j = 0 To SR(i) - 1
                wCellHeight = wCellHeight + 1
            Next
            FCellHeight = 0
            For j = SR(i) To ER(i)

                FCellHeight = FCellHeight + 1
            Next
            'Columnからデーターのセットを行なう
            'x1,y1,x2,y2

            SetTableXY(i, wCellWidth, wCellHeight, FCellWidth, FCellHeight)

            Select Case TblType
                Case 1
                    wtTblData.CLT(i) = SetTableLineType(wtTblL.HCellLT(i))
                Case 2
                    wtTblData.CLT(i) = SetTableLineType(wtTblL.LCellLT(i))
                Case 3
                    wtTblData.CLT(i) = SetTableLineType(wtTblL.FCellLT(i))
            End Select
            '----<データー設定>----------------------------------------'

            Dim nCh As Short = 0
            For j = 1 To TblD
                '-----<Data番号、Column、Row>----------------------------------'
                wCellD = ""
                wCellAlign = ""
                Dim wCellLine As Short = 0
                Select Case TblType
                    Case 1
                        wwCellR = wtTblC.HCellR(j)
                        wCellSC = wtTblC.HCellSC(j)
                        wCellEC = wtTblC.HCellEC(j)
                        wCellD = wtTblC.HCellD(j)

                        wCellAlign = wtTblC.HCellAL(j)
                    Case 2
                        wwCellR = wtTblC.LCellR(j)
                        wCellSC = wtTblC.LCellSC(j)
                        wCellEC = wtTblC.LCellEC(j)
                        wCellD = wtTblC.LCellD(j)

                        wCellAlign = wtTblC.LCellAL(j)
                    Case 3
                        wwCellR = wtTblC.FCellR(j)
                        wCellSC = wtTblC.FCellSC(j)
                        wCellEC = wtTblC.FCellEC(j)
                        wCellD = wtTblC.FCellD(j)

                        wCellAlign = wtTblC.FCellAL(j)
                End Select
                wCellLine = wwCellR - SR(i)

                '与えられたRowColが複数列、複数行にわたる時はその始末をすること。
                If (wwCellR >= SR(i) And wwCellR <= ER(i)) And (wCellSC >= SC(i) And wCellEC <= EC(i)) Then
                    ' An item is inside when its row lies in SR to ER and its columns in SC to EC;
                    ' wCellLine is its row counted from the spec's first row.
                    SetTableD(i, j, wCellD, wCellAlign, wCellLine, FCellWidth)
                    nCh = nCh + 1
                    wtTblData.CDn(i, nCh) = j
                End If
            Next j

            ' MaxData keeps the largest number of items found in one spec, for the final shrink of
            ' CDn.
            If nCh > MaxData Then MaxData = nCh

            If wtTblData.X2(i) > wtTblData.X2(0) Then
                wtTblData.X2(0) = wtTblData.X2(i)
            End If
            If wtTblData.Y2(i) > wtTblData.Y2(0) Then
                wtTblData.Y2(0) = wtTblData.Y2(i)
            End If

        Next i

        ' Only the last dimension changes, which ReDim Preserve allows.
        ReDim Preserve wtTblData.CDn(TblN, MaxData)

    End Sub

    '-------<SetTableXY>--------------------------------------------------------'
    '                                                                         '
    Public Sub SetTableXY(ByRef No As Short, ByRef BeforWidth As Short, ByRef BrforHeight As Short, ByRef CellWidth As Short, ByRef CellHeight As Short)

    End Sub

    '-------<SetTableD>---------------------------------------------------------'
    '                                                                         '
    Public Sub SetTableD(ByRef No As Short, ByRef Cell As Short, ByRef CellD As String, ByRef Align As String, ByRef pos As Short, ByRef CellWidth As Short)

    End Sub

    '-------<SetTableLineType>--------------------------------------------------'
    '                                                                         '
    Public Function SetTableLineType(ByRef LT As Short) As String
        ' Returns a readable label for a line code; codes not listed, including 9 and 11, get the
        ' surrounding-line label.
        Dim wSetTableLineType As String
        Select Case LT
            Case 0    '罫線なし
                wSetTableLineType = "罫線無し(TL=0)"

            Case 1  '下側細線
                wSetTableLineType = "下側細線(TL=1)"

            Case 2  '左側細線
                wSetTableLineType = "左側細線(TL=2)"

            Case 3  '右側細線
                wSetTableLineType = "右側細線(TL=3)"

            Case 6  '上下細線
                wSetTableLineType = "上下細線(TL=6)"

            Case 16  '上側細線
                wSetTableLineType = "上側細線(TL=16)"

            Case Else
                wSetTableLineType = "周囲細線(TL=9,11)"
        End Select

        SetTableLineType = wSetTableLineType
    End Function

    Private Sub DrawCellLinePro(ByVal i As Integer, ByVal CurX As Integer, ByVal CurY As Integer, ByVal wCLTx0 As Integer, ByVal wCLTy0 As Integer, ByVal wCLTx1 As Integer, ByVal wCLTy1 As Integer, ByVal wCLTx2 As Integer, ByVal wCLTy2 As Integer)
        Dim wCLT As Integer
    End Sub

    '<TextOut>----------------------------------------------------------------'
    '   機能:   文字列を段落バッファに出力                                    '
    '   返値:   文字列のポイント数                                            '
    '   来歴:   1997.05.12                                                   '
    'V1.20 1998/11/05 HTML作成処理追加                                       '
    '--------------------------------------------------------------------------'
    Private Function TextOut(ByRef vp As C1PrintDocument, ByVal strBuf As String) As Double
        ' In HTML mode builds the run wrapped in the underline, overline, sup and sub tags that
        ' are on; in preview and print modes appends it to m_Rp with its decoration, opening a
        ' paragraph when none is open; VPPRN writes nothing here. Returns 0 in every mode.
        Dim WriteFlag As Boolean = False
        Dim CntrlMoji As String = ""
        Dim ln As Integer
        Dim tmp As Double
        Dim pos As Short, pos2 As Short


        tmp = 0

        If g_nRunMode <> ENUM_RUNMODE.VPPRN Then
            If g_nRunMode = ENUM_RUNMODE.HTML Then
                CntrlMoji = ""
                If mtTxtCtrl.bUnderln Then
                    CntrlMoji = CntrlMoji & "<span style=""text-decoration:underline;"">"
                End If
                If mtTxtCtrl.bOverln Then
                    CntrlMoji = CntrlMoji & "<span style=""text-decoration:overline;"">"
                End If
                If mtTxtCtrl.bSuper Then
                    CntrlMoji = CntrlMoji + "<sup>"
                End If
                If mtTxtCtrl.bSub Then
                    CntrlMoji = CntrlMoji + "<sub>"
                End If
                CntrlMoji = CntrlMoji + strBuf
                If mtTxtCtrl.bSub Then
                    CntrlMoji = CntrlMoji + "</sub>"
                End If
                If mtTxtCtrl.bSuper Then
                    CntrlMoji = CntrlMoji + "</sup>"
                End If
                If mtTxtCtrl.bOverln Then
                    CntrlMoji = CntrlMoji + "</span>"
                End If
                If mtTxtCtrl.bUnderln Then
                    CntrlMoji = CntrlMoji + "</span>"
                End If
            Else   'プリント

                ' The aligned line gets a paragraph of its own. Pending text is flushed first,
                ' the line is added with its alignment and its style below, and it is flushed
                ' again, so the alignment does not spread to neighbouring text.
                If mtTxtCtrl.SingleAlignEvent <> 0 Then
                    '1行単位の場合
                    ' 待避していた段落を追加してから処理する
                    '１行ALIGN時改ページ→後の文字が先に印字されていた問題の対処

                    ConFlush(mdlMain.frmPreview.c1PrintDocument1)
                    ' ConFlush leaves m_Rp Nothing, so a fresh paragraph is needed before the
                    ' alignment can be set.
                    If IsNothing(m_Rp) Then
                        NewBlockStart(mdlMain.frmPreview.c1PrintDocument1)
                    End If
                    If mtTxtCtrl.SingleAlignEvent = 1 Then
                        m_Rp.Style.TextAlignHorz = AlignHorzEnum.Left
                    ElseIf mtTxtCtrl.SingleAlignEvent = 2 Then
                        m_Rp.Style.TextAlignHorz = AlignHorzEnum.Center
                    Else
                        m_Rp.Style.TextAlignHorz = AlignHorzEnum.Right   '右寄せ追加
                    End If
                End If

                ' Each run is written once: underline takes the superscript or subscript
                ' position with it, and overline is written as plain text.
                If mtTxtCtrl.bOverln And Not (mtTxtCtrl.bUnderln Or mtTxtCtrl.bSuper Or mtTxtCtrl.bSub) Then
                    ' Unlike the other writing branches, this one leaves RP unchanged.
                    If IsNothing(m_Rp) Then
                        NewBlockStart(mdlMain.frmPreview.c1PrintDocument1)
                    End If
                    Dim txt As ParagraphText = New ParagraphText(strBuf)
                    m_Rp.Content.Add(txt)
                    WriteFlag = True
                End If

                ' Underline is written first when combined with superscript or subscript, and
                ' WriteFlag keeps the later branches from writing the run again.
                If mtTxtCtrl.bUnderln Then
                    If IsNothing(m_Rp) Then
                        NewBlockStart(mdlMain.frmPreview.c1PrintDocument1)
                    End If
                    Dim txt As ParagraphText = New ParagraphText(strBuf, IIf(mtTxtCtrl.bSuper, TextPositionEnum.Superscript, IIf(mtTxtCtrl.bSub, TextPositionEnum.Subscript, TextPositionEnum.Normal)))
                    txt.Style.FontUnderline = True
                    m_Rp.Content.Add(txt)
                    WriteFlag = True
                    'アンダーライン問題
                    mdlDefines.mtTxtCtrl.RP = -1
                End If

                ' Superscript and subscript are used only when nothing has been written yet.
                If mtTxtCtrl.bSuper And Not WriteFlag Then
                    If IsNothing(m_Rp) Then
                        NewBlockStart(mdlMain.frmPreview.c1PrintDocument1)
                    End If
                    m_Rp.Content.Add(New ParagraphText(strBuf, TextPositionEnum.Superscript))
                    WriteFlag = True
                    mdlDefines.mtTxtCtrl.RP = -1

                End If

                If mtTxtCtrl.bSub And Not WriteFlag Then
                    If IsNothing(m_Rp) Then
                        NewBlockStart(mdlMain.frmPreview.c1PrintDocument1)
                    End If
                    m_Rp.Content.Add(New ParagraphText(strBuf, TextPositionEnum.Subscript))
                    WriteFlag = True
                    mdlDefines.mtTxtCtrl.RP = -1

                End If

                If WriteFlag = False Then
                    If IsNothing(m_Rp) Then
                        NewBlockStart(mdlMain.frmPreview.c1PrintDocument1)
                    End If

                    m_Rp.Content.Add(New ParagraphText(strBuf, TextPositionEnum.Normal))
                    mtTxtCtrl.RP = -1
                End If

                If mtTxtCtrl.SingleAlignEvent <> 0 Then
                    ConFlush(mdlMain.frmPreview.c1PrintDocument1)
                    ' The paragraph from NewBlockStart has the default alignment, so the next line
                    ' is not aligned.
                    NewBlockStart(mdlMain.frmPreview.c1PrintDocument1)
                    mtTxtCtrl.RP = -1
                End If
            End If
        End If

        TextOut = tmp
    End Function

    Public Function GetRowValuePos(ByVal strFindWord As String,
                                   ByVal strBuf As String,
                                   ByRef lValuePos As Integer,
                                   ByRef lValueLen As Integer,
                                   ByRef sOrgRow As String) As Integer

        ' Finds strFindWord ignoring case, then the '=' after it, and returns the number up to the
        ' next ','; it also returns the value's 1-based position, its length and its text.
        ' Example: ("ROW", "TD=X,ROW=12,COL=1") gives 12 with position 10 and length 2. Returns -1
        ' when the word or the '=' is missing; the value must be followed by a comma.
        Dim pos As Integer

        pos = strBuf.IndexOf(strFindWord, 0, StringComparison.CurrentCultureIgnoreCase) + 1

        If pos = 0 Then
            GetRowValuePos = -1
            Exit Function
        End If

        pos = strBuf.IndexOf("=", pos - 1, StringComparison.CurrentCultureIgnoreCase) + 1
        If pos = 0 Then
            GetRowValuePos = -1
            Exit Function
        End If

        lValuePos = pos + 1
        Dim pe As Integer
        pe = strBuf.IndexOf(",", lValuePos - 1, StringComparison.CurrentCultureIgnoreCase) + 1
        lValueLen = pe - pos - 1
        sOrgRow = strBuf.Substring(lValuePos - 1, lValueLen)
        GetRowValuePos = CInt(sOrgRow)
    End Function

    '<ChangeOrient>-------------------------------------------------------------'
    '   機能:  改ページを行い用紙の向きを変更する                              '
    '   来歴:  1997.05.12                                                     '
    '--------------------------------------------------------------------------'
    Public Sub ChangeOrient(ByVal doc As C1PrintDocument, ByVal bLandscape As Boolean)
        ' Keeps the current paper size and changes only the orientation.
        ChangePageSize(doc, mtPageStyle.PaperSize, bLandscape)
    End Sub

    Private Sub ChangePageSize(ByVal doc As C1PrintDocument, ByVal NewSize As Integer,
                               ByVal bLandscape As Boolean)
        '改ページ
        Dim LayoutChangeNewPage As LayoutChangeNewPage = New LayoutChangeNewPage

        ' The new layout, with header, footer and margins from SetPageLayout, is attached to the
        ' current area as LayoutChangeAfter, so it takes effect after that area; the area is then
        ' flushed and a fresh one started.
        With LayoutChangeNewPage
            .PageLayout = New PageLayout
            .PageLayout.PageSettings = New C1PageSettings
            With .PageLayout.PageSettings
                .Landscape = bLandscape
                .PaperKind = NewSize
            End With
            SetPageLayout(.PageLayout)
        End With

        m_Ra.LayoutChangeAfter = LayoutChangeNewPage
        DocFlush(doc, True)
        NewAreaStart(doc)

    End Sub

    '<ConFlush>------------------------------------------------------------'
    '   機能:   段落バッファの内容をエリアバッファに割り当てる               '
    '           20151105改行文字が２回でないと抜けない問題の対処             '
    '--------------------------------------------------------------------------'
    Public Sub ConFlush(ByVal doc As C1PrintDocument)

        ' Moves the paragraph into the area only if it has content, and leaves m_Rp Nothing in
        ' every case, so the next writer must start a new paragraph.
        If Not IsNothing(m_Rp) Then
            If m_Rp.Content.Count > 0 Then
                'テキスト余分出力対策
                m_Ra.Children.Add(m_Rp)
            End If
            m_Rp = Nothing
        End If
    End Sub

    Public Sub NewBlockStart(ByVal doc As C1PrintDocument)
        ' Each paragraph starts with the area's line spacing. A pending BRSIZE (nBrSizeEvent over
        ' 999) sets the spacing to Fix(100 / size) percent and the top spacing to -(1 - 1 / size)
        ' line, then is cleared: BRSIZE=2 gives 50 and -0.5 line, BRSIZE=3 gives 33 and about
        ' -0.667. Otherwise the top spacing is 0.01 line.
        m_Rp = New RenderParagraph

        Dim vs As Double = m_Ra.Style.LineSpacing
        If mtTxtCtrl.nBrSizeEvent > 999 Then
            vs = Fix(1 / (mtTxtCtrl.nBrSizeEvent - 999) * 100)
            m_Rp.Style.Spacing.Top = New Unit(-(1 - 1 / (mtTxtCtrl.nBrSizeEvent - 999)), UnitTypeEnum.Line)
            mtTxtCtrl.nBrSizeEvent = 0
        Else
            m_Rp.Style.Spacing.Top = New Unit(0.01, UnitTypeEnum.Line)
        End If
        m_Rp.Style.LineSpacing = vs
    End Sub
    '<DocFlush> -------------------------------------------------------------'
    '   機能:   ページバッファの内容をドキュメントバッファに割り当てる        '
    '--------------------------------------------------------------------------'
    Public Sub DocFlush(ByVal doc As C1PrintDocument, Optional ByVal bOut As Boolean = False)
        ' With bOut an empty paragraph gets an empty run so it is still added; each caller passing
        ' True has just put a page break or layout change on m_Ra, and an area without children
        ' would not reach the body.
        If bOut = True Then

            If Not IsNothing(m_Rp) AndAlso m_Rp.Content.Count = 0 Then
                m_Rp.Content.Add(New ParagraphText(""))
            End If
        End If

        ' m_Rp and m_Ra are not reset here; every call in this module is followed by NewAreaStart.
        If Not IsNothing(m_Rp) AndAlso m_Rp.Content.Count > 0 Then
            m_Ra.Children.Add(m_Rp)
        End If

        ' An area without children is not added.
        If Not IsNothing(m_Ra) AndAlso m_Ra.Children.Count > 0 Then
            doc.Body.Children.Add(m_Ra)
        End If

    End Sub

    '<NewAreaStart>--------------------------------------------------------'
    '   機能:   エリアバッファを作る                                         '
    '--------------------------------------------------------------------------'
    Public Sub NewAreaStart(ByVal doc As C1PrintDocument, Optional ByVal bProtect As Boolean = False)
        ' A new area takes the document's line spacing; a protected area gets SplitIfLarge in
        ' addition to SplitIfNeeded. A paragraph is started at once, so text can be written
        ' without another call.
        m_Ra = New RenderArea
        m_Ra.Style.LineSpacing = doc.Style.LineSpacing    '現在の行間隔を設定
        With m_Ra
            .SplitVertBehavior = IIf(bProtect, SplitBehaviorEnum.SplitIfNeeded Or SplitBehaviorEnum.SplitIfLarge, SplitBehaviorEnum.SplitIfNeeded)
        End With
        NewBlockStart(doc)
    End Sub

    '<SetPageLayout>------------------------------------------------------'
    Public Sub SetPageLayout(ByVal pl As PageLayout)
        ' Fills a page layout: the page number goes in the header when the header style contains
        ' "%d", otherwise in the footer, which holds a single space when neither contains it;
        ' alignment comes from GetPageAli. It also sets the document's base font and line spacing,
        ' the margins, and optionally a page frame overlay.
        Dim i As Integer
        Dim bPageNoOut As Boolean = False

        '総ページNoは%T
        With pl
            ' "[[PageNo]]" is the document's tag expression for the current page number.
            i = mtPageStyle.Hstyle.IndexOf("%d")
            If i >= 0 Then
                .PageHeader = New RenderText("[[PageNo]]")
                With .PageHeader.Style
                    .TextAlignHorz = GetPageAli(mtPageStyle.Hstyle, i)
                    .Font = New Font(mtPageStyle.HFfont, mtPageStyle.HFfsize)
                End With
                bPageNoOut = True
            End If
            ' When the footer has no "%d", i is -1, so GetPageAli aligns left if the style
            ' contains "||" and centres otherwise.
            If bPageNoOut = False Then
                i = mtPageStyle.Fstyle.IndexOf("%d")
                If i >= 0 Then
                    .PageFooter = New RenderText("[[PageNo]]")   ' PageNo
                Else
                    .PageFooter = New RenderText(" ")
                End If

                With .PageFooter.Style
                    .TextAlignHorz = GetPageAli(mtPageStyle.Fstyle, i)
                    .Font = New Font(mtPageStyle.HFfont, mtPageStyle.HFfsize)
                End With
            End If

        End With

        'BaseFont
        With mdlMain.frmPreview.c1PrintDocument1.Style
            .Font = New Font(mtPageStyle.BaseFont, CSng(BaseFontSize))
            .LineSpacing = 105
        End With

        '余白
        With pl.PageSettings
            ' Margins: top 15 mm, left 5 mm on A3 and the configured LMargin otherwise, right and
            ' bottom 5 mm; full mode sets all of them to 0.
            .TopMargin = "15mm"
            If .PaperKind = PaperKind.A3 Then
                .LeftMargin = "5mm"
            Else
                .LeftMargin = mtPageStyle.LMargin.ToString + "mm"
            End If

            .RightMargin = "5mm"
            .BottomMargin = "5mm"

            If mtPageStyle.bFullMode Then   'オプションによる再設定
                .BottomMargin = 0
                .TopMargin = 0
                .RightMargin = 0
                .LeftMargin = 0
            End If

            'ページ枠出力
            If mtPageStyle.ページ罫線 Then
                Dim oly As RenderArea = New RenderArea

                With oly
                    If pl.PageSettings.PaperKind = PaperKind.A3 Then
                        .X = "5mm"
                    Else
                        ' The frame starts 5 mm left of the text margin but never closer than 5 mm
                        ' to the edge: LMargin 20 gives 15 mm, LMargin 8 gives 5 mm. It starts
                        ' lower when the page number is in the header.
                        .X = Math.Max(5, mtPageStyle.LMargin - 5).ToString + "mm"
                    End If
                    If bPageNoOut Then
                        .Y = "15mm"
                    Else
                        .Y = "10mm"
                    End If
                    .Height = "100%"
                    .Width = "100%"
                    .Style.Borders.All = LineDef.Default
                End With
                pl.Overlay = oly
            End If

        End With
    End Sub

    '<GetPageAli>---------------------------------------------------------------'
    '   機能:   日付、ページ番号の寄せ指定を返す                              '
    '   備考:   sStyle 内でページNo指定文字位置(nPagePos)が||より右ならば右寄せ、'
    '           左なら左寄せ、||が無ければ中央.                               '
    '--------------------------------------------------------------------------'
    Private Function GetPageAli(ByVal sStyle As String, ByVal nPagePos As Integer) As AlignHorzEnum
        ' Example: "left||%d" has "||" at 4 and "%d" at 6, so right; "%d||x" has "%d" at 0, so
        ' left; without "||" the text is centred.
        Dim nCenter As Integer
        nCenter = sStyle.IndexOf("||")
        If sStyle.IndexOf("||") >= 0 Then
            '||がある場合は||で分割した右側なら右寄せ、左側なら左寄せ
            If nCenter < nPagePos Then
                Return AlignHorzEnum.Right
            Else
                Return AlignHorzEnum.Left
            End If
        Else
            Return AlignHorzEnum.Center    '||がない場合は中央寄せ
        End If
    End Function

    '--<GetTextWidth>----------------------------------------------------------'
    '   機能:  文字列の幅取得                                                 '
    '   返値:  文字列の幅                                                     '
    '       入力                                                              '
    '           ss                : 文字列                                    '
    '           sFontName         : フォント名                                 '
    '           dFontSize         : フォントサイズ                             '
    '--------------------------------------------------------------------------'
    Public Function GetTextWidth(ByVal ss As String, ByVal sFontName As String, ByVal dFontSize As Double,
                                 Optional ByVal bPrecisely As Boolean = False) As Double
        ' Returns the width of ss. With bPrecisely the text is laid out in a throwaway document
        ' and the character boxes of its first fragment are summed; otherwise each character is
        ' measured by GDI and scaled by the ratio SetBaseTextSize stored for the base characters.
        Dim wOneChar As Integer
        Dim wTotal As Double

        ' 一時生成したドキュメントで計測
        If bPrecisely Then
            Dim myRP As RenderParagraph
            Dim myFg As RenderParagraphFragment
            Dim RectF As RectangleD

            Dim ut As Unit
            Dim myDoc As C1PrintDocument

            myRP = New RenderParagraph
            myDoc = New C1PrintDocument
            myDoc.DefaultUnit = mdlMain.frmPreview.c1PrintDocument1.DefaultUnit
            myDoc.ResolvedUnit = mdlMain.frmPreview.c1PrintDocument1.ResolvedUnit

            With myRP
                .Style.Font = New Font(sFontName, dFontSize)
                .Content.Add(New ParagraphText(ss))
            End With

            With myDoc
                .Body.Children.Add(myRP)
                .Generate()
            End With

            ' Only the first fragment is read.
            myFg = myRP.Fragments(0)
            wTotal = 0
            For wOneChar = 0 To myRP.TextLength - 1
                RectF = myFg.GetCharRect(wOneChar)
                ut = New Unit(RectF.Width, mdlMain.frmPreview.c1PrintDocument1.ResolvedUnit)
                wTotal = wTotal + ut.Value
            Next wOneChar
        Else
            'GDI関数で文字ごとの幅を計算

            Dim myEnc As Encoding = Encoding.GetEncoding("Shift_JIS")
            ' The Shift_JIS byte count decides which ratio applies: one byte uses the half-width
            ' ratio, two bytes the multibyte ratio.
            Dim EmsFont As Font = New System.Drawing.Font(sFontName, dFontSize)
            ' 計測環境と同じものを使用

            Dim grMeasure As Graphics = mdlMain.frmPreview.CreateGraphics()

            ' GDI measures in the unit the document uses; other units leave the page unit at its
            ' default.
            Select Case mdlMain.frmPreview.c1PrintDocument1.DefaultUnit
                Case UnitTypeEnum.Mm
                    grMeasure.PageUnit = GraphicsUnit.Millimeter
                Case UnitTypeEnum.Inch
                    grMeasure.PageUnit = GraphicsUnit.Inch
                Case UnitTypeEnum.Pixel
                    grMeasure.PageUnit = GraphicsUnit.Pixel
                Case UnitTypeEnum.Point
                    grMeasure.PageUnit = GraphicsUnit.Point
            End Select

            Dim sfMeasure As StringFormat = New StringFormat
            sfMeasure.Alignment = StringAlignment.Near
            sfMeasure.LineAlignment = StringAlignment.Center
            sfMeasure.FormatFlags = StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoClip

            Dim strMS As String
            Dim tMS As SizeF
            Dim dblMS As Double

            wTotal = 0
            For wOneChar = 0 To ss.Length - 1
                strMS = ss.Substring(wOneChar, 1)
                tMS = grMeasure.MeasureString(strMS, EmsFont, 9999, sfMeasure)
                dblMS = 0
                ' Example: if "0" measures 2.0 by GDI and 2.1 precisely, a half-width character
                ' measured as 4.0 counts as 4.0 x 2.1 / 2.0 = 4.2.
                If myEnc.GetByteCount(strMS) = 1 Then
                    dblMS = g_BaseTextSize.Width * (tMS.Width / g_BaseGrpTextSize.Width)
                Else
                    dblMS = g_BaseTextSizeMulti.Width * (tMS.Width / g_BaseGrpTextSizeMulti.Width)
                End If
                wTotal = wTotal + dblMS
            Next wOneChar
            grMeasure.Dispose()

        End If

        Return wTotal

    End Function
    'テキスト文字の高さの計測
    Public Function GetTextHeght(ByVal ss As String, ByVal sFontName As String, ByVal dFontSize As Double) As Double
        ' Measures the whole string with GDI and scales by the stored base heights.
        ' SetBaseTextSize stores the GDI height in both, so after it the ratio is 1 and the GDI
        ' height is returned.
        Dim EmsFont As Font = New System.Drawing.Font(sFontName, dFontSize)
        Dim grMeasure As Graphics = mdlMain.frmPreview.CreateGraphics()

        Select Case mdlMain.frmPreview.c1PrintDocument1.DefaultUnit
            Case UnitTypeEnum.Mm
                grMeasure.PageUnit = GraphicsUnit.Millimeter
            Case UnitTypeEnum.Inch
                grMeasure.PageUnit = GraphicsUnit.Inch
            Case UnitTypeEnum.Pixel
                grMeasure.PageUnit = GraphicsUnit.Pixel
            Case UnitTypeEnum.Point
                grMeasure.PageUnit = GraphicsUnit.Point
        End Select

        Dim sz As SizeF = grMeasure.MeasureString(ss, EmsFont)
        Dim wTotal As Double = g_BaseTextSize.Height * (sz.Height / g_BaseGrpTextSize.Height)
        grMeasure.Dispose()
        Return wTotal
    End Function

    Public Function TrimStartEx(ByVal wStr As String) As String
        ' Removes leading half-width spaces, full-width spaces and tabs only; trailing blanks
        ' stay.
        Dim wChar() As Char = {" "c, "　"c, ControlChars.Tab}
        Return wStr.TrimStart(wChar)
    End Function

    '<SetBaseTextSize>----------------------------------------------------------'
    '   機能:  基準文字（BASESIZE_TEXT, BASESIZE_TEXT_MULTI）の大きさを求める   '
    '          g_Base*TextSize* はドキュメント上の大きさ、g_BaseGrp* は画面     '
    '          （GDI）で計った大きさ。GetTextWidth/GetTextHeght はこの比で換算  '
    '--------------------------------------------------------------------------'
    Public Sub SetBaseTextSize()
        ' Must run before GetTextWidth is used without bPrecisely, and the sizes it stores belong
        ' to the base font and size current at the call.
        Dim sGrp As SizeF
        Dim sGrpMulti As SizeF

        ' 比を 1 にしておくと GetTextWidth/GetTextHeght は GDI の値そのものを返す
        g_BaseTextSize = New SizeF(1, 1)
        g_BaseGrpTextSize = g_BaseTextSize
        g_BaseTextSizeMulti = g_BaseTextSize
        g_BaseGrpTextSizeMulti = g_BaseTextSize

        sGrp = New SizeF(GetTextWidth(BASESIZE_TEXT, mtPageStyle.BaseFont, BaseFontSize), GetTextHeght(BASESIZE_TEXT, mtPageStyle.BaseFont, BaseFontSize))
        sGrpMulti = New SizeF(GetTextWidth(BASESIZE_TEXT_MULTI, mtPageStyle.BaseFont, BaseFontSize), GetTextHeght(BASESIZE_TEXT_MULTI, mtPageStyle.BaseFont, BaseFontSize))

        g_BaseGrpTextSize = sGrp
        g_BaseGrpTextSizeMulti = sGrpMulti
        ' Heights reuse the GDI values, so the height ratio in GetTextHeght stays 1; only the
        ' widths come from the precise layout.
        g_BaseTextSize = New SizeF(GetTextWidth(BASESIZE_TEXT, mtPageStyle.BaseFont, BaseFontSize, True), sGrp.Height)
        g_BaseTextSizeMulti = New SizeF(GetTextWidth(BASESIZE_TEXT_MULTI, mtPageStyle.BaseFont, BaseFontSize, True), sGrpMulti.Height)
    End Sub

    Public Sub SetBaseLineSpace()
        ' Lays out two short paragraphs in a throwaway millimetre document and stores the test
        ' font's height at 6 dpi in g_BaseLineSpace.
        Dim EmsFont As Font = New System.Drawing.Font("ＭＳ 明朝", 10)

        Dim doc As C1PrintDocument
        doc = New C1PrintDocument
        doc.DefaultUnit = UnitTypeEnum.Mm
        doc.ResolvedUnit = UnitTypeEnum.Mm
        Dim dummy1 As RenderParagraph = New RenderParagraph
        With dummy1
            .Name = "rp1"
            .Style.Font = EmsFont
            .Content.Add(New ParagraphText("ああああ"))
        End With

        Dim dummy2 As RenderParagraph = New RenderParagraph
        With dummy2
            .Name = "rp2"
            .Style.Font = EmsFont
            .Content.Add(New ParagraphText("いいいいい"))
        End With

        With doc
            .Body.Children.Add(dummy1)
            .Body.Children.Add(dummy2)
            .Generate()

            g_BaseLineSpace = dummy1.Style.Font.GetHeight(6)
            Dim rl1 As RectangleD = .Body.Children("rp2").Fragments(0).Bounds
            Dim rl2 As RectangleD = .Body.Children("rp1").Fragments(0).Bounds
            Dim size As Double = rl1.Top - rl2.Bottom
        End With
    End Sub

    Public Sub GetLimitSize(ByVal OrgW As Integer, ByVal OrgH As Integer, ByRef NewW As Integer, ByRef NewH As Integer)
        '定数LIMIT_SIZE以内に収まるサイズを返す
        If OrgW > LIMIT_SIZE Or OrgH > LIMIT_SIZE Then
            ' Both sides are divided by the larger of the two ratios, so the longer side becomes
            ' LIMIT_SIZE and the aspect ratio is kept. Example: 10000 x 4000 gives ratios 2 and
            ' 0.8, so 5000 x 2000.
            Dim wRateW As Double = OrgW / LIMIT_SIZE
            Dim wRateH As Double = OrgH / LIMIT_SIZE

            If wRateW >= wRateH Then
                NewW = OrgW / wRateW
                NewH = OrgH / wRateW
            Else
                NewW = OrgW / wRateH
                NewH = OrgH / wRateH
            End If
        Else
            NewW = OrgW
            NewH = OrgH
        End If
    End Sub

    Public Function GetCtrlCutMoji2(ByVal CtrlMoji As String, ByVal CutStrS As String, ByVal CutStrE As String) As String
        ' Removes each span from CutStrS to CutStrE together with the text inside, ignoring case,
        ' and keeps the rest; positions are 0-based. Example: "a<SUB>b</SUB>c" gives "ac". A start
        ' marker without an end marker is kept with all text after it.
        Dim TargetPoint As Integer
        Dim pos_e As Integer
        Dim Point_S As Short
        Dim cnt As Integer = 0

        Dim strBuilder As StringBuilder = New StringBuilder()
        Point_S = 0
        strBuilder.Clear()

        While Point_S <= CtrlMoji.Length
            TargetPoint = CtrlMoji.IndexOf(CutStrS, Point_S, StringComparison.CurrentCultureIgnoreCase)
            If TargetPoint >= 0 Then
                strBuilder.Append(CtrlMoji.Substring(Point_S, TargetPoint - Point_S))

                pos_e = CtrlMoji.IndexOf(CutStrE, TargetPoint, StringComparison.CurrentCultureIgnoreCase)

                If pos_e >= 0 Then
                    cnt = cnt + pos_e - TargetPoint - CutStrS.Length
                    ' As in the other cutters, skipping CutStrS.Length + 1 characters passes the
                    ' end marker when it is the closing form of the start marker.
                    Point_S = pos_e + CutStrS.Length + 1
                Else
                    strBuilder.Append(CtrlMoji.Substring(TargetPoint))
                    Exit While
                End If

            Else
                strBuilder.Append(CtrlMoji.Substring(Point_S, CtrlMoji.Length - Point_S))
                Exit While
            End If
        End While

        Return strBuilder.ToString

    End Function

    ''' <summary>
    ''' Counts half-width spaces only; full-width spaces and tabs are not counted.
    ''' </summary>
    Private Function GetBlankCount(ByVal ss As String) As Object
        Dim cBlank As Object = 0
        Dim i As Integer

        For i = 0 To ss.Length - 1
            If ss.Substring(i, 1) = " " Then
                cBlank = cBlank + 1
            End If
        Next
        GetBlankCount = cBlank
    End Function

    '-------<IsUnsupportedMetafile>---------------------------------------------'
    '未サポートメタコマンドを判別                                              '
    '戻り値 未サポートメタコマンドがある場合 True                              '
    '*****************************************************************************'
    Private Function IsUnsupportedMetafile(ByVal strFile As String) As Boolean

        ' Enumerates the metafile's records against a Graphics on a bitmap of its size and returns
        ' whether MetafileCallback saw one of the flagged record types. The flag is cleared first
        ' because it is module-level and would otherwise carry over from the previous file.
        mUnsupportedMeta = False

        Dim grMetafile As System.Drawing.Imaging.Metafile
        grMetafile = New System.Drawing.Imaging.Metafile(strFile)

        Dim gr As Graphics
        Dim callbackMeta As System.Drawing.Graphics.EnumerateMetafileProc
        callbackMeta = New System.Drawing.Graphics.EnumerateMetafileProc(AddressOf MetafileCallback)
        Dim destPoint As Point
        destPoint = New Point(0, 0)

        Dim bm As Bitmap
        bm = New Bitmap(grMetafile.Width, grMetafile.Height)
        gr = Graphics.FromImage(bm)

        ' メタファイルをコマンドごとに列挙
        gr.EnumerateMetafile(grMetafile, destPoint,
                             callbackMeta)

        ' The metafile, graphics and bitmap exist only for the enumeration and are disposed before
        ' returning.
        grMetafile.Dispose()
        gr.Dispose()
        bm.Dispose()

        Return mUnsupportedMeta

    End Function

    '<MetafileCallback>---------------------------------------------------------'
    '  コールバック関数                                                         '
    '  戻り値  列挙を続ける場合 True                                           '
    '引数:EMFに含まれるコマンド種別                                            '
    '     コマンドのフラグ                                                     '
    '     データーサイズ                                                       '
    '     データー本体へのポインタ                                             '
    '     メタファイルを出力するグラフィックスオブジェクト                     '
    '--------------------------------------------------------------------------'
    Private Function MetafileCallback(ByVal recordType As System.Drawing.Imaging.EmfPlusRecordType, ByVal flags As Integer, ByVal dataSize As Integer, ByVal data As IntPtr, ByVal callbackData As System.Drawing.Imaging.PlayRecordCallback) As Boolean

        ' Flags four EMF record types: FillRgn, StrokePath, SetROP2 and SetMetaRgn. The records
        ' are not played, since callbackData is never invoked, so nothing is drawn on the bitmap.
        If recordType = System.Drawing.Imaging.EmfPlusRecordType.EmfFillRgn Or
           recordType = System.Drawing.Imaging.EmfPlusRecordType.EmfStrokePath Or
           recordType = System.Drawing.Imaging.EmfPlusRecordType.EmfSetROP2 Or
           recordType = System.Drawing.Imaging.EmfPlusRecordType.EmfSetMetaRgn Then

            mUnsupportedMeta = True
        End If

        ' Returning True continues the enumeration, so every record is visited.
        Return True
    End Function

End Module
