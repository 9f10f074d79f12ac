' Startup and file handling for a print and preview tool. Main turns the command line into a run
' mode and a print file, loads layout settings from the registry, then takes one of two paths.
' With no usable file it opens an empty Preview. Otherwise it loads the file through DocumentOpen
' or ReadPrnFile into mtTxtCtrl.buf, scans it with SetRadicalX, asks for confirmation through
' Form3, maps the settings with SetPageStyleValue and shows Preview through Action. DocumentSave
' packs a print file and its images into one container of text lines, and DocumentOpen unpacks
' that container into fresh temp folders. The methods share module-level globals (g_strPrnFile,
' g_strPrnFilePath, g_bFirstTime, mtTxtCtrl, mtPageStyle), so call order matters. ConnectConverter
' and ConnectXlsConv write connect.dat in the field order that ReadConnectData reads back.
Imports System.IO
Imports System.Text
Imports PrinterLib
Imports PrinterLib.mdlDefinesT

Module mdlMain
    Public DbgCount As Short
    ''' <summary>
    ''' Top-level registry key name given to CRegistry.SetRegistryKey. ReadRegFormat and
    ''' WriteRegFormat both pair it with REG_APPNAME, so changing either value stops saved settings
    ''' from being found.
    ''' </summary>
    Const REG_COMPANY = "株式会社 綜合システム"
    Const REG_APPNAME = "出力ツールVer1"
    ''' <summary>
    ''' Section under which every setting below is stored; each REG_ name that follows is one value
    ''' name in that section.
    ''' </summary>
    Const REG_SETTINGSECTION = "Settings"
    Const REG_FONTFACE = "FontFace"
    Const REG_LINESPACE = "LineSpace"
    Const REG_PAGENUM = "PageNum"
    Const REG_PAGENUMPOS = "PageNumPos"
    Const REG_PAGEBORDER = "PageBorder"
    Const REG_LEFTMARGIN = "LeftMargin"
    Const REG_TOC = "TOC"
    Const REG_SECTION = "SectionNumber"
    Const REG_SECSTR1 = "SectionStr1"
    Const REG_SECNUM = "SectionNum"
    Const REG_SECSTR2 = "SectionStr2"
    Const REG_COVER As String = "COVER"
    ''' <summary>
    ''' Created in Main before anything else. ActionPreview and ActionPrint set its MainForm and run
    ''' it, so they need Main to have run first.
    ''' </summary>
    Dim m_AppContext As ApplicationContext
    Public frmPreview As Preview
    ''' <summary>
    ''' Sets the shared preview flag before the Preview form is built, then runs the message loop on
    ''' the shared context. Application.Run blocks until the main form closes, so the caller resumes
    ''' only after the window is gone.
    ''' </summary>
    Public Sub ActionPreview()
        mtPageStyle.PreView = True
        frmPreview = New Preview
        m_AppContext.MainForm = frmPreview
        Application.Run(m_AppContext)
    End Sub
    ''' <summary>
    ''' Same sequence as ActionPreview; only the PreView flag differs (False here).
    ''' </summary>
    Public Sub ActionPrint()
        mtPageStyle.PreView = False
        frmPreview = New Preview
        m_AppContext.MainForm = frmPreview
        Application.Run(m_AppContext)
    End Sub
    Public Sub ActionExport()
    End Sub
    ''' <summary>
    ''' Empties and removes the folder in g_strPrnFilePath, but only when g_bFirstTime is True
    ''' (ReadPrnFile made a temp copy) or g_nTmpFileKill is nonzero; otherwise it returns without
    ''' touching anything.
    ''' </summary>
    Public Sub AppExit()
        Dim strPath As String
        Dim strFile As String

        If g_bFirstTime = False And g_nTmpFileKill = 0 Then
            Return
        End If
        ' Moves the current directory to the drive root so the process is not sitting inside the
        ' folder it is about to remove; Windows will not delete a folder that is some process's
        ' current directory.
        strPath = Path.GetPathRoot(g_strPrnFilePath)
        ChDir(strPath)
        ' From here on a locked or already missing file is skipped silently instead of stopping
        ' the cleanup.
        On Error Resume Next
        For Each strFile In Directory.GetFiles(g_strPrnFilePath, "*.*")
            File.Delete(strFile)
        Next
        ' Drops the last character of the path; for a folder from GetTempPath that character is
        ' the trailing backslash, e.g. "C:\Temp\sgprn0\" becomes "C:\Temp\sgprn0".
        RmDir(g_strPrnFilePath.Substring(0, g_strPrnFilePath.Length - 1))
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Looks up the word processor's executable in two registry places in turn and returns True at
    ''' the first candidate that exists on disk; strWordExe is set only on success and is ""
    ''' otherwise.
    ''' </summary>
    Private Function ChkWordInst(ByRef strWordExe As String) As Boolean

        Dim strCheck As String
        Dim strUpper As String
        Dim nSemic As Short
        Dim bAlpha As Boolean
        Dim n As Short
        Dim m As Short

        ChkWordInst = False
        strCheck = ""
        For m = 1 To 2
            strCheck = TrimEx(GetRegWinWord(m))
            ' The +1 makes the position 1-based, so 0 means "not found" and the candidate is
            ' skipped.
            nSemic = strCheck.IndexOf("WINWORD.EXE", StringComparison.CurrentCultureIgnoreCase) + 1
            If nSemic <> 0 Then
                ' Cuts off everything after the executable name, dropping command arguments.
                ' Example: zero-based index 20 gives nSemic 21 and length 21+11-1 = 31, keeping
                ' characters 0 to 30, which end with "WINWORD.EXE".
                strCheck = strCheck.Substring(0, nSemic + "WINWORD.EXE".Length - 1)
                strUpper = UCase(strCheck.Substring(0, 1))
                bAlpha = False
                ' Checks whether the first character is an uppercase A to Z (Chr 65 to 90); a
                ' drive letter passes, a leading quote does not.
                For n = 1 To 26
                    If strUpper = Chr(64 + n) Then
                        bAlpha = True
                        Exit For
                    End If
                Next
                ' A value like "\"C:\...\WINWORD.EXE\" /n" still begins with a quote after the
                ' cut, so exactly one leading character is removed to leave a plain path for
                ' File.Exists.
                If bAlpha = False Then
                    strCheck = strCheck.Substring(1)
                End If
                ChkWordInst = File.Exists(strCheck)
                If ChkWordInst = True Then
                    Exit For
                End If
            End If
        Next
        strWordExe = ""
        If ChkWordInst = True Then
            strWordExe = strCheck
        End If
    End Function
    ''' <summary>
    ''' レジストリから WINWORD.EXE のパスを取得する。m = 1 は App Paths、m = 2 は Word 文書の
    ''' 開くコマンド。見つからないときは "" を返す。
    ''' </summary>
    Private Function GetRegWinWord(ByVal m As Short) As String
        Dim strKey As String
        Dim hKey As Microsoft.Win32.RegistryKey

        If m = 1 Then
            strKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Winword.exe"
            hKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strKey)
        Else
            strKey = "Word.Document\shell\open\command"
            hKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(strKey)
        End If
        GetRegWinWord = ""
        If Not (hKey Is Nothing) Then
            ' GetValue with an empty name reads the key's default value; the second "" is returned
            ' when that value is absent.
            GetRegWinWord = CStr(hKey.GetValue("", ""))
            hKey.Close()
        End If
    End Function
    ''' <summary>
    ''' Dispatches on g_nRunMode; only print and preview start a window, and every other mode
    ''' returns without doing anything.
    ''' </summary>
    Public Sub Action()
        Select Case g_nRunMode
            Case ENUM_RUNMODE.runmodePrint
                ActionPrint()
            Case ENUM_RUNMODE.runmodePreview
                ActionPreview()
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Writes the current layout settings to connect.dat next to the print file, then starts the
    ''' converter with a mode digit and the print file path. The 24 lines must stay in the order
    ''' ReadConnectData reads them, or every later field shifts.
    ''' </summary>
    Sub ConnectConverter(ByVal nRunMode As ENUM_RUNMODE, ByVal nSelVer As Short, strExpFile As String, nTmpKill As Short)
        Dim strIni As String
        Dim nFile As Short
        Dim strExecute As String

        strIni = g_strPrnFilePath
        ' Appends a backslash unless StrCompLenR reports that the path already ends in one, so
        ' "connect.dat" can be added directly.
        If StrCompLenR(strIni, strIni.Length - 1, "\") <> 0 Then
            strIni = strIni + "\"
        End If
        strIni = strIni + "connect.dat"
        nFile = FreeFile()
        FileOpen(nFile, strIni, OpenMode.Output)
        PrintLine(nFile, g_nFontTypeFace)
        PrintLine(nFile, g_nTableLineSpace)
        PrintLine(nFile, g_nPageBorder)
        PrintLine(nFile, g_nPageNum)
        PrintLine(nFile, g_nPageNumPos)
        PrintLine(nFile, g_nLeftMargin)
        PrintLine(nFile, g_nToc)
        PrintLine(nFile, g_nSection)
        PrintLine(nFile, g_strSecForm(0))
        PrintLine(nFile, g_nSecNumFirst)
        PrintLine(nFile, g_strSecForm(1))
        PrintLine(nFile, g_nCover)
        PrintLine(nFile, g_strFontNmCover)
        PrintLine(nFile, g_strCvrKouji)
        PrintLine(nFile, g_strCvrSekkeisyo)
        PrintLine(nFile, g_strCvrHiduke)
        PrintLine(nFile, g_strCvrKaisya)
        PrintLine(nFile, g_fFontSzKouji)
        PrintLine(nFile, g_fFontSzSekkeisyo)
        PrintLine(nFile, g_fFontSzHiduke)
        PrintLine(nFile, g_fFontSzKaisya)
        PrintLine(nFile, strExpFile)
        PrintLine(nFile, BaseFontSize)
        PrintLine(nFile, nTmpKill)
        FileClose(nFile)
        strExecute = g_strPrtProg
        ' g_strPrtProg not ending in "exe" is treated as a folder, e.g. "C:\Tools" becomes
        ' "C:\Tools\WordConv5.exe", while "C:\Tools\conv.exe" is used as is.
        If (StrCompLenR(strExecute, strExecute.Length - "exe".Length, "exe", StringComparison.CurrentCultureIgnoreCase) <> 0) Then
            If StrCompLenR(strExecute, strExecute.Length - "\".Length, "\") <> 0 Then
                strExecute = strExecute + "\"
            End If
            strExecute = strExecute + "WordConv5.exe"
        End If
        ' When the converter is missing, the method returns silently; connect.dat has already been
        ' written by then.
        If File.Exists(strExecute) = False Then
            Return
        End If

        Dim ret As Integer
        Dim tErg As String
        tErg = " "
        ' Maps the run mode to the converter's first argument: CtrlPrint gives 2, ConvPreview
        ' gives 3, ConvPrint gives 4. Any other mode returns without launching anything.
        Select Case nRunMode
            Case ENUM_RUNMODE.runmodeCtrlPrint
                tErg = tErg + "2"
            Case ENUM_RUNMODE.runmodeConvPreview
                tErg = tErg + "3"
            Case ENUM_RUNMODE.runmodeConvPrint
                tErg = tErg + "4"
            Case Else
                Return
        End Select
        tErg = tErg + " " + g_strPrnFile
        ' The command becomes, e.g., "C:\Tools\WordConv5.exe 3 C:\Temp\sgprn0\doc.prn". Shell
        ' returns the process id without waiting for the converter to finish.
        ret = Shell(strExecute + tErg, AppWinStyle.NormalFocus)
    End Sub

    ''' <summary>
    ''' Same connect.dat content as ConnectConverter, but it launches ExcelConv5.exe and passes only
    ''' the print file path, with no mode digit.
    ''' </summary>
    Sub ConnectXlsConv(nSelVer As Short, strExpFile As String, nTmpKill As Short)
        Dim strIni As String
        Dim nFile As Short
        Dim strExecute As String
        Dim strShortName As String
        Dim strErg As String
        Dim ret As Integer


        Dim shortPath As StringBuilder
        Dim pathLength As Integer

        strIni = g_strPrnFilePath

        ' Reads the last character directly, so it expects a non-empty g_strPrnFilePath.
        If strIni.Substring(strIni.Length - 1, 1) <> "\" Then
            strIni = strIni + "\"
        End If
        strIni = strIni + "connect.dat"

        nFile = FreeFile()
        FileOpen(nFile, strIni, OpenMode.Output)
        PrintLine(nFile, g_nFontTypeFace)
        PrintLine(nFile, g_nTableLineSpace)
        PrintLine(nFile, g_nPageBorder)
        PrintLine(nFile, g_nPageNum)
        PrintLine(nFile, g_nPageNumPos)
        PrintLine(nFile, g_nLeftMargin)
        PrintLine(nFile, g_nToc)
        PrintLine(nFile, g_nSection)
        PrintLine(nFile, g_strSecForm(0))
        PrintLine(nFile, g_nSecNumFirst)
        PrintLine(nFile, g_strSecForm(1))
        PrintLine(nFile, g_nCover)
        PrintLine(nFile, g_strFontNmCover)
        PrintLine(nFile, g_strCvrKouji)
        PrintLine(nFile, g_strCvrSekkeisyo)
        PrintLine(nFile, g_strCvrHiduke)
        PrintLine(nFile, g_strCvrKaisya)
        PrintLine(nFile, g_fFontSzKouji)
        PrintLine(nFile, g_fFontSzSekkeisyo)
        PrintLine(nFile, g_fFontSzHiduke)
        PrintLine(nFile, g_fFontSzKaisya)
        PrintLine(nFile, strExpFile)
        PrintLine(nFile, BaseFontSize)
        PrintLine(nFile, nTmpKill)
        FileClose(nFile)

        strExecute = g_strPrtProg
        If (StrCompLenR(strExecute, strExecute.Length - "exe".Length, "exe", StringComparison.CurrentCultureIgnoreCase) <> 0) Then
            If StrCompLenR(strExecute, strExecute.Length - "\".Length, "\") <> 0 Then
                strExecute = strExecute + "\"
            End If
            strExecute = strExecute + "ExcelConv5.exe"
        End If

        strShortName = ""
        ' When nSelVer is 3, the converter gets the short (8.3) form of the path. GetShortPathName
        ' returns the copied length, or 0 on failure, in which case the argument stays "".
        If nSelVer = 3 Then
            ' Buffer capacity of 1023 characters; that capacity is passed as the size limit to
            ' GetShortPathName.
            shortPath = New StringBuilder(1023)
            pathLength = ImportLib.GetShortPathName(g_strPrnFile, shortPath, shortPath.Capacity)
            If pathLength <> 0 Then strShortName = shortPath.ToString()
        Else
            strShortName = g_strPrnFile
        End If
        If File.Exists(strExecute) Then
            strErg = " "
            strErg = strErg + " " + strShortName
            ' The argument string is two spaces and then the file name, e.g.
            ' "C:\Tools\ExcelConv5.exe  C:\PROGRA~1\doc.prn". The launch does not wait for the
            ' converter.
            ret = Shell(strExecute + strErg, AppWinStyle.NormalFocus, False)
        End If
    End Sub

    ''' <summary>
    ''' Unpacks a container file written by DocumentSave. Returns 1 if the file is missing or a
    ''' runtime error occurs, -1 if the header line does not match (Main then reads it as a plain
    ''' print file), and 0 on success. The layout is: header line, version, count N and N text
    ''' lines, then count M and M image blocks, each made of the stored name, a line count K and K
    ''' encoded lines.
    ''' </summary>
    Function DocumentOpen(strOpenFile As String, bModePrev As Boolean) As Short
        Dim FreeNumPrn As Short
        Dim FreeNumConv As Short
        Dim FreeNumImg As Short
        Dim strHead As String
        Dim stImgFFn As String
        Dim strImgName As String
        Dim stBuff As String
        Dim stTmp As String
        Dim nLines As Integer
        Dim nLineImg As Integer
        Dim stDum As String
        Dim nLine As Integer
        Dim ndum As Integer
        Dim strDelFile As String
        Dim strDrive As String = ""
        Dim frmWait As New frmWait
        Dim sw As StringBuilder
        Dim version As Double
        Dim tPath As String

        'Fファイルが存在しない場合
        If File.Exists(strOpenFile) = False Then
            DocumentOpen = 1
            Return DocumentOpen
        End If

        ' Any runtime error from here on jumps to L0, which closes both handles and returns 1.
        On Error GoTo L0
        'Fプレビュー処理
        If bModePrev = True Then
            frmWait.Label1.Text = "読み込み中..."
            frmWait.Show()
        End If
        ' Lets the wait window paint before the blocking file work starts.
        System.Windows.Forms.Application.DoEvents()

        'Fテンポラリパス取得
        tPath = GetTempPath()

        'Fテンポラライパス取得
        stTmp = tPath + "sgprn.tmp"      ' テンポラリファイル名
        'Fイメージテンポラライパス取得
        stImgFFn = tPath + "sgimg.tmp"  ' 画像テンポラリファイル名

        '印刷ファイル生成
        FreeNumPrn = FreeFile()         ' 一時プリントファイル
        ' FreeFile is called again only after this FileOpen, so the print and input handles get
        ' different numbers.
        FileOpen(FreeNumPrn, stTmp, OpenMode.Output) '    出力

        'Fjamファイルオープン
        FreeNumConv = FreeFile()        ' 変換ファイル
        FileOpen(FreeNumConv, strOpenFile, OpenMode.Input) '    入力

        'Fデータヘッダ部取得
        strHead = LineInput(FreeNumConv)
        ' The header is compared without regard to case. On a mismatch, both files are closed, the
        ' staging file and its folder are removed, and -1 is returned. The message box is shown
        ' only in preview mode.
        If String.Compare(strHead, "DORBEBEX_ORIGINAL_FILE", StringComparison.CurrentCultureIgnoreCase) <> 0 Then
            FileClose(FreeNumConv)
            FileClose(FreeNumPrn)
            On Error Resume Next
            File.Delete(stTmp)
            ' tPath always ends in a backslash (from GetTempPath), so dropping the last character
            ' gives the bare folder name for RmDir.
            RmDir(tPath.Substring(0, tPath.Length - 1))
            On Error GoTo 0
            If bModePrev = True Then
                sw = New StringBuilder()
                frmWait.Close()
                sw.Clear()
                sw.Append(Path.GetFileName(strOpenFile))
                sw.Append("はSOGOオリジナルファイルではありません。")
                MessageBox.Show(sw.ToString(), "印刷プレビュー", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Return -1
        End If

        'Fデータバージョン取得
        Input(FreeNumConv, version)

        'F通常テキスト部
        Input(FreeNumConv, nLines)
        ' Copies the N text lines verbatim into the staging print file; a count of 0 copies
        ' nothing.
        For nLine = 0 To nLines - 1
            stBuff = LineInput(FreeNumConv)
            PrintLine(FreeNumPrn, stBuff)
        Next

        'F画像テキスト部
        Input(FreeNumConv, nLineImg)
        ' Each image block is written to the same sgimg.tmp. Opening it for Output truncates the
        ' file, so each pass holds only the current block before decoding. nLines is reused here
        ' as the block's line count.
        For nLine = 0 To nLineImg - 1
            strImgName = LineInput(FreeNumConv) ' 格納する仮ファイル名取得
            FreeNumImg = FreeFile()
            FileOpen(FreeNumImg, stImgFFn, OpenMode.Output)
            Input(FreeNumConv, nLines)
            For ndum = 0 To nLines - 1
                stDum = LineInput(FreeNumConv)
                PrintLine(FreeNumImg, stDum)
            Next ndum
            FileClose(FreeNumImg)

            ' ファイルネームをつくる
            stBuff = tPath + strImgName

            ' デコード
            If nLines > 0 AndAlso IsInsideFolder(tPath, stBuff) Then
                ' Reached only when tPath plus the stored name resolves to a path strictly inside
                ' tPath. Names that lead elsewhere, such as ones with ".." or a rooted path, are
                ' not decoded, nor is a picture that was missing when the file was saved (no
                ' lines).
                ImportLib.DecodeFile(stImgFFn, stBuff)
            End If

        Next nLine
        ' Both handles are closed before ReadPrnFile reopens the staging file for reading.
        FileClose(FreeNumConv)

        FileClose(FreeNumPrn)

        'Fワーク画像ファイル削除処理
        On Error GoTo 0
        ' If a previous ReadPrnFile left a temp copy (g_bFirstTime True), that folder is emptied
        ' and removed now, before the globals are repointed and its path is lost.
        If g_bFirstTime = True Then
            On Error Resume Next
            strDrive = Path.GetPathRoot(g_strPrnFilePath)

            For Each strDelFile In Directory.GetFiles(g_strPrnFilePath, "*.*")
                File.Delete(strDelFile)
            Next
            RmDir(g_strPrnFilePath.Substring(0, g_strPrnFilePath.Length - 1))
            On Error GoTo 0
        End If
        ' Repoints the globals at the staging file, so ReadPrnFile reads it. g_strPrnFilePath
        ' comes from GetDirectoryName and therefore has no trailing backslash.
        g_strPrnFile = stTmp            'T現在の印刷ファイル
        If g_strPrnFile.IndexOf("\") >= 0 Then
            g_strPrnFilePath = Path.GetDirectoryName(g_strPrnFile)
        Else
            g_strPrnFilePath = ""
        End If

        ' In preview, print and single modes, ReadPrnFile copies the text and images into a second
        ' new temp folder and repoints g_strPrnFile there. That is why the staging folder tPath
        ' can be deleted right after.
        ReadPrnFile()                            'F印刷ファイル読み込み
        On Error Resume Next
        strDrive = Path.GetPathRoot(g_strPrnFilePath)
        ' Errors are ignored while clearing the staging folder and its decoded images; the handler
        ' stays active until the On Error GoTo 0 below.
        For Each strDelFile In Directory.GetFiles(tPath, "*.*")
            File.Delete(strDelFile)
        Next
        RmDir(tPath.Substring(0, tPath.Length - 1))

        On Error GoTo 0
        If bModePrev = True Then
            'Fプレビューアプリケーションを表示する
            frmWait.Close()
        End If
        DocumentOpen = 0
        Exit Function
' Error exit: closes both files and the wait window, then returns 1, the same code Main gets for a
' missing file.
L0:
        FileClose(FreeNumConv)
        FileClose(FreeNumPrn)
        If bModePrev = True Then
            frmWait.Close()
        End If
        DocumentOpen = 1

    End Function
    ''' <summary>
    ''' Packs the current print file and every image it references into one container in the format
    ''' DocumentOpen reads. Returns 0 on success, or 1 if g_strPrnFile is missing or any runtime
    ''' error occurs.
    ''' </summary>
    Public Function DocumentSave(strSaveFile As String) As Short
        Dim FreeNumSave As Short
        Dim FreeNumLoad As Short
        Dim stBuf As New List(Of String)
        Dim cnt As Integer
        Dim cnt2 As Integer
        Dim lngImgCount As Integer
        Dim lngTagCount As Integer
        Dim lngS As Integer
        Dim lngE As Integer
        Dim strImgTag As String
        Dim strImgFName As List(Of String)
        Dim frmWait As frmWait

        strImgFName = New List(Of String)

        If File.Exists(g_strPrnFile) = False Then
            Return 1
        End If

        frmWait = New frmWait
        frmWait.Label1.Text = "保存中..."
        frmWait.Show()
        System.Windows.Forms.Application.DoEvents()
        On Error GoTo L0

        FreeNumLoad = FreeFile()
        FileOpen(FreeNumLoad, g_strPrnFile, OpenMode.Input)
        stBuf.Clear()
        strImgFName.Clear()
        lngTagCount = 0
        lngImgCount = 0
        While Not EOF(FreeNumLoad)
            stBuf.Add(LineInput(FreeNumLoad))
            ' Only the first "<img" on each line is found, so at most one image is recorded per
            ' line.
            lngS = stBuf(lngTagCount).IndexOf("<img", StringComparison.CurrentCultureIgnoreCase) + 1
            If lngS > 0 Then
                ' Searches for ">" from the character after "<". Example: "ab<img src=x.png>"
                ' gives lngS 3 and lngE 17, so Substring(2, 15) is "<img src=x.png>".
                lngE = stBuf(lngTagCount).IndexOf(">", lngS - 1 + 1, StringComparison.CurrentCultureIgnoreCase) + 1

                strImgTag = stBuf(lngTagCount).Substring(lngS - 1, lngE - lngS + 1)
                strImgFName.Add(PModuleX.GetImgFileName(strImgTag))

                lngImgCount = lngImgCount + 1
            End If
            lngTagCount = lngTagCount + 1
        End While
        FileClose(FreeNumLoad)

        FreeNumSave = FreeFile()
        FileOpen(FreeNumSave, strSaveFile, OpenMode.Output)

        PrintLine(FreeNumSave, "DORBEBEX_ORIGINAL_FILE")
        ' Version field written as the fixed value 10000; DocumentOpen reads it back into its
        ' version variable.
        PrintLine(FreeNumSave, "10000")
        PrintLine(FreeNumSave, lngTagCount)
        For cnt = 0 To lngTagCount - 1
            PrintLine(FreeNumSave, stBuf(cnt))
        Next

        PrintLine(FreeNumSave, lngImgCount)

        ' Every recorded name is written, even when its image file no longer exists. EncodeImgFile
        ' then yields 0 lines, and DocumentOpen skips decoding a block with no lines.
        For cnt = 0 To lngImgCount - 1
            PrintLine(FreeNumSave, strImgFName(cnt))

            ' EncodeImgFile clears stBuf and overwrites lngTagCount with the encoded line count.
            ' The text lines must therefore be fully written before this loop begins.
            EncodeImgFile(strImgFName(cnt), lngTagCount, stBuf)

            PrintLine(FreeNumSave, lngTagCount)
            For cnt2 = 0 To lngTagCount - 1
                PrintLine(FreeNumSave, stBuf(cnt2))
            Next
        Next

        FileClose(FreeNumSave)
        frmWait.Close()
        On Error GoTo 0
        Return 0
' Error exit: closes both handles and the wait window and returns 1.
L0:
        FileClose(FreeNumLoad)
        FileClose(FreeNumSave)
        frmWait.Close()
        Return 1
    End Function

    ''' <summary>
    ''' Encodes one image into text lines for DocumentSave. It changes the current drive and folder
    ''' to g_strPrnFilePath so a relative image name resolves there. If the image or the encoded
    ''' output is missing, it returns an empty list and a count of 0.
    ''' </summary>
    Private Sub EncodeImgFile(strImgFile As String, ByRef nLineCnt As Integer, strLineBuf As List(Of String))
        Dim strPwd As String
        Dim strEnc As String
        Dim strDrive As String = ""
        Dim fnum As Short

        strDrive = Path.GetPathRoot(g_strPrnFilePath)
        strPwd = CurDir(strDrive.Substring(0, 1))
        ' Takes the drive letter from the path root, e.g. root "C:\" gives "C".
        ChDrive(strDrive.Substring(0, 1))
        ChDir(g_strPrnFilePath)

        ' Fixed scratch file for the encoder output. A leftover copy is deleted first so an old
        ' result is never read back as this image.
        strEnc = g_strPrnFilePath + "\ImgTmp.$$_"
        If File.Exists(strEnc) = True Then
            File.Delete(strEnc)
        End If

        strLineBuf.Clear()
        nLineCnt = 0
        If File.Exists(strImgFile) = True Then
            ImportLib.EncodeFile(strImgFile, strEnc)
            If File.Exists(strEnc) = True Then
                fnum = FreeFile()
                FileOpen(fnum, strEnc, OpenMode.Input)
                nLineCnt = 0
                While Not EOF(fnum)
                    strLineBuf.Add(LineInput(fnum))
                    nLineCnt = nLineCnt + 1
                End While
                FileClose(fnum)
            End If
        End If
    End Sub
    ''' <summary>
    ''' True only when strTarget's full path is longer than strBase's and starts with it. A trailing
    ''' separator is added to the base so that "C:\tmp\sgprn1" does not match "C:\tmp\sgprn10\x".
    ''' Equal paths and malformed paths give False.
    ''' </summary>
    Private Function IsInsideFolder(strBase As String, strTarget As String) As Boolean
        Try
            Dim strFullBase As String = Path.GetFullPath(strBase)
            If Not strFullBase.EndsWith(Path.DirectorySeparatorChar) Then strFullBase += Path.DirectorySeparatorChar
            Dim strFull As String = Path.GetFullPath(strTarget)
            Return strFull.Length > strFullBase.Length AndAlso strFull.StartsWith(strFullBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Creates a new, uniquely named working folder under the system temp folder and returns it
    ''' with a trailing backslash. Every call makes another folder, and the caller is responsible
    ''' for deleting it.
    ''' </summary>
    Private Function GetTempPath() As String
        Dim strPath As String
        Dim n As Integer
        strPath = System.IO.Path.GetTempPath()
        strPath = TrimEx(strPath)
        If strPath.Substring(strPath.Length - 1, 1) <> "\" Then
            strPath += "\"
        End If
        n = 0
        While True
            ' Probes sgprn0, sgprn1 and so on; if sgprn0 and sgprn1 exist, sgprn2 is created and
            ' "...\Temp\sgprn2\" is returned.
            If Directory.Exists(strPath + "sgprn" + n.ToString.Trim) Then
                n = n + 1
            Else
                Exit While
            End If
        End While
        strPath += "sgprn" + n.ToString.Trim
        MkDir(strPath)
        GetTempPath = strPath + "\"
    End Function

    ''' <summary>
    ''' Finds the file named after the first "=" in an image tag, copies it and its companion files
    ''' into strDestPath, and returns the tag rewritten to the quoted bare file name. It returns the
    ''' tag unchanged when the source file is missing, and "" when the name is blank.
    ''' </summary>
    Private Function ImgFileCopy(strDestPath As String, strSrcPath As String, strImgTag As String) As String
        Dim BuffString As String
        Dim BuffFilePath As String
        Dim nPos As Integer
        Dim cnt As Integer
        Dim S As String
        Dim E As String
        Dim strWk As String
        Dim FilePath As String
        Dim FileName As String
        Dim strDrive As String = ""
        Dim dir As String

        strDrive = Path.GetPathRoot(strSrcPath)
        dir = CurDir(strDrive.Substring(0, 1))
        ChDrive(strDrive.Substring(0, 1))
        ' Makes strSrcPath the current folder so a relative name in the tag, such as "pics\a.png",
        ' resolves against the print file's folder.
        ChDir(strSrcPath)

        nPos = strImgTag.IndexOf("=", StringComparison.CurrentCultureIgnoreCase) + 1
        S = ""
        E = ""
        ' cnt is the 1-based position just after "=". The loop skips characters IsWhite accepts;
        ' an opening quote means the value ends at the next quote, otherwise it ends at a comma.
        cnt = nPos + 1
        While cnt < Len(strImgTag)
            strWk = strImgTag.Substring(cnt - 1, 1)
            If S = "" Then
                If Not IsWhite(strWk) Then
                    If strWk = """" Then
                        S = """"
                    Else
                        S = ","
                        E = strWk
                    End If
                End If
            Else
                If S <> strWk Then
                    E = E + strWk
                ElseIf S = strWk Then
                    Exit While
                End If
            End If
            cnt = cnt + 1
        End While
        ' Splits the value into folder and name. A value without a backslash leaves the folder
        ' empty, and the source folder is used instead.
        If String.Compare(E, "") = 0 Then
            BuffFilePath = ""
            FileName = ""
        ElseIf E.IndexOf("\") >= 0 Then
            BuffFilePath = Path.GetDirectoryName(E)
            FileName = Path.GetFileName(E)
        Else
            BuffFilePath = ""
            FileName = E
        End If
        If BuffFilePath = "" Then
            BuffFilePath = strSrcPath
        End If
        If BuffFilePath.Substring(BuffFilePath.Length - 1, 1) <> "\" Then
            BuffFilePath = BuffFilePath + "\"
        End If
        ' A blank name turns the whole tag into "", so ReadPrnFile's splice removes the tag from
        ' the line.
        If String.Compare(FileName.Trim, "") = 0 Then
            strImgTag = ""
        Else
            E = BuffFilePath + FileName
            If File.Exists(E) = False Then
                ImgFileCopy = strImgTag
                Exit Function
            End If
            If strDestPath.Substring(strDestPath.Length - 1, 1) <> "\" Then
                strDestPath = strDestPath + "\"
            End If
            ' File.Delete does not throw for a missing file, so this clears any earlier copy
            ' before File.Copy, which would otherwise refuse to overwrite.
            File.Delete(strDestPath + FileName)
            File.Copy(E, strDestPath + FileName)
            ' Sibling files with the same base name are copied when present; for "a.png" those are
            ' a.BMP, a.EMF and a.WMF. An EMF or WMF image brings its .BMP along.
            If Path.GetExtension(E).ToUpper = ".PNG" Then
                Dim ledDirectory As String
                Dim FName As String
                Dim errstr As String = ""
                ledDirectory = Path.GetDirectoryName(E)
                FName = Path.GetFileNameWithoutExtension(E)
                RepFileCopy(ledDirectory, FName, strDestPath, ".BMP")
                RepFileCopy(ledDirectory, FName, strDestPath, ".EMF")
                RepFileCopy(ledDirectory, FName, strDestPath, ".WMF")
            End If
            If Path.GetExtension(E).ToUpper = ".EMF" Or Path.GetExtension(E).ToUpper = ".WMF" Then
                Dim ledDirectory As String
                Dim FName As String
                Dim errstr As String = ""
                ledDirectory = Path.GetDirectoryName(E)
                FName = Path.GetFileNameWithoutExtension(E)
                RepFileCopy(ledDirectory, FName, strDestPath, ".BMP")
            End If
            FileName = """" + FileName + """"
            ' Splices the quoted name over the original value. Example: for <img
            ' src="pics\a.png">, nPos is 9 and cnt stops at 21, giving <img src="a.png">.
            strImgTag = strImgTag.Substring(0, nPos) + FileName + strImgTag.Substring(cnt + 1 - 1)
        End If
        ' Restores the current folder that was saved before the ChDir above.
        Directory.SetCurrentDirectory(dir)

        ImgFileCopy = strImgTag
    End Function

    ''' <summary>
    ''' Copies DirectoryName\FileTittle+DotExt to DestPath, overwriting any existing copy; a missing
    ''' source is skipped. DestPath must already end in a backslash.
    ''' </summary>
    Private Sub RepFileCopy(DirectoryName As String, FileTittle As String, DestPath As String, DotExt As String)
        Dim fName As String
        fName = DirectoryName + "\" + FileTittle + DotExt
        If File.Exists(fName) Then
            File.Copy(fName, DestPath + FileTittle + DotExt, True)
        End If
    End Sub
    ''' <summary>
    ''' Resets the protected-program path and flag. Main copies g_bPrtProg into g_bWordConv and
    ''' g_bExcelConv, so both end up False.
    ''' </summary>
    Private Sub InitProtectProg()
        'Fプロテクトからの実行かどうかを調べる
        g_strPrtProg = ""
        g_bPrtProg = False
    End Sub
    ''' <summary>
    ''' Records whether the word processor is installed and where its executable is, using
    ''' ChkWordInst.
    ''' </summary>
    Public Sub InitWord()

        g_bWordInst = ChkWordInst(g_strWordExe)

    End Sub
    Public Sub Main()
        ' Created first because ActionPreview and ActionPrint run through this context.
        m_AppContext = New System.Windows.Forms.ApplicationContext

        'Fテキスト首相をインスタンス化
        mtTxtCtrl.buf = New List(Of String)
        '起動引数処理
        ParseCmdParam(g_nRunMode, g_strPrnFile)
        ' The print file's folder becomes g_strPrnFilePath; a bare file name, or no file in single
        ' mode, gives "".
        If g_strPrnFile.IndexOf("\") >= 0 Then
            g_strPrnFilePath = Path.GetDirectoryName(g_strPrnFile)
        Else
            g_strPrnFilePath = ""
        End If

        'レジストリ読み込み
        ReadRegFormat()

        '出力ファイルの自動削除
        g_nTmpFileKill = 0

        'Fモード判定
        If g_nRunMode = ENUM_RUNMODE.runmodeConvPrint Or g_nRunMode = ENUM_RUNMODE.runmodeConvPreview _
         Or g_nRunMode = ENUM_RUNMODE.runmodeCtrlPrint Then
            ' Converter modes are refused when they come in on the command line: a message is
            ' shown, AppExit cleans up, and End terminates the process.
            MessageBox.Show("不正なファイルが使用されました。")
            AppExit()
            End
        End If

        Call InitWord()

        Call InitProtectProg()

        g_bWordConv = False
        ' GetTypeFromProgID returns Nothing when the application is not registered. Conversion is
        ' enabled only if it is registered and g_bPrtProg is True.
        If Not (GetTypeFromProgID("Word.Application") Is Nothing) Then
            g_bWordConv = g_bPrtProg
        Else
            g_bWordConv = False
        End If

        g_bExcelConv = False
        If Not (GetTypeFromProgID("Excel.Application") Is Nothing) Then
            g_bExcelConv = g_bPrtProg
        Else
            g_bExcelConv = False
        End If

        ' The help file is used only if it sits in the executable's folder; otherwise
        ' g_strHelpFile stays "".
        If File.Exists(My.Application.Info.DirectoryPath & "\Printer.chm") Then
            g_strHelpFile = My.Application.Info.DirectoryPath & "\Printer.chm"
        Else
            g_strHelpFile = ""
        End If

        'Fモード別処理
        If g_nRunMode = ENUM_RUNMODE.runmodeSingleProc Then
            ' Single mode uses fixed defaults, a 10.5 pt base font, and runs Preview directly
            ' instead of through m_AppContext. Main returns once the window closes.
            BaseFontSizeConst = 10.5        'F $設定読み込み時は10.5
            BaseFontSize = BaseFontSizeConst        'F  @文字コントロール時の固定値

            mtTxtCtrl.n = 100

            'Fプレビュー関連クラスの初期化（サイズにかかわらず）
            mtPageStyle.HFfsize = BaseFontSize
            mtPageStyle.PreView = True          'ﾌﾟﾚﾋﾞｭｰ表示
            mtPageStyle.Hstyle = ""
            mtPageStyle.Fstyle = ""
            mtPageStyle.BaseFont = "ＭＳ 明朝"
            g_SimpleFlag = True

            g_nPrnFileType = ENUM_FILETYPE.filetypeIsCs

            '単独モード(プレビュー表示)
            frmPreview = New Preview
            m_AppContext.MainForm = frmPreview
            Call VerCheck.RunVerCheck("Printer", frmPreview.Handle.ToInt32)
            Application.Run(frmPreview)
            Exit Sub
        End If

        Dim frm As New frmWait
        frm.Show()
        System.Windows.Forms.Application.DoEvents()     'T[02/09/16 追加]
        ' A return of -1 means the file is a plain print file, which ReadPrnFile reads directly.
        ' Every other result, including 1, marks it as the container type.
        If DocumentOpen(g_strPrnFile, False) = -1 Then
            g_nPrnFileType = ENUM_FILETYPE.filetypeIsCs

            ReadPrnFile()                       'F印刷ファイル読み込み
        Else
            g_nPrnFileType = ENUM_FILETYPE.filetypeIsJam
        End If

        ' Must run after the text is in mtTxtCtrl.buf, because it scans that buffer for control
        ' lines.
        SetRadicalX()

        frm.Close()

        If g_nRunMode = ENUM_RUNMODE.runmodePreview Or g_nRunMode = ENUM_RUNMODE.runmodePrint Then
            Dim scr As Short
            Dim frm3 As New Form3
            frm3.LoadMode = 0  'Load Form3
            frm3.ShowDialog()
            ' An end state of 0 means the user cancelled in Form3; temp files are removed and Main
            ' returns without printing.
            scr = frm3.GetEndState
            frm3.Dispose()
            System.Windows.Forms.Application.DoEvents()     'T[02/09/16 追加]

            If scr = 0 Then
                '実印刷処理を取り消した場合終了する
                AppExit()
            End If
            If scr = 0 Or g_nRunMode = ENUM_RUNMODE.runmodeCtrlPrint Then
                Exit Sub
            End If
        End If

        ' SetPageStyleValue resets Hstyle and Fstyle and sets BaseFont again, so it overrides what
        ' SetRadicalX put there; the order of these two calls decides which values win.
        SetPageStyleValue()

        Action()

        ' Runs only after Action's message loop has returned, so the temp copy stays in place
        ' while the window is open.
        If g_nTmpFileKill <> 0 Then
            AppExit()
        End If

    End Sub
    'Fクラスモジュール処理
    'Fエクスポート処理
    Function OnExport(ByRef cmnDlg As Object, nSaveMode As Short) As String
        Dim strTitle As String
        Dim strFilt As String
        Dim FnameInit As String
        Dim BaseDir As String
        Dim strWork As String

        If nSaveMode = ENUM_SAVEMODE.savemodeHtml Then
            strTitle = "HTML形式で保存"
            strFilt = "WEBページ HTML (*.html)|*.html"
            FnameInit = ".html"
        ElseIf nSaveMode = ENUM_SAVEMODE.savemodePdf Then
            strTitle = "PDF形式で保存"
            strFilt = "PDFファイル (*.pdf)|*.pdf"
            FnameInit = ".pdf"
        ElseIf nSaveMode = ENUM_SAVEMODE.savemodeJss Then
            strTitle = "ファイル名を付けて保存"
            strFilt = "SOGOｵﾘｼﾞﾅﾙﾌｧｲﾙ (*.prn)|*.prn|印刷ファイル (*.spf)|*.spf"
            FnameInit = ".prn"

        ElseIf nSaveMode = ENUM_SAVEMODE.savemodeWord Then
            ' GetOfficeVersion starts and then quits an instance of the application to read its
            ' version. Version 2007 or later offers the newer format first.
            If GetOfficeVersion(ENUM_WORDEXCEL.Defines_Word) >= ENUM_OFFICEVERSION.OfficeVer_2007 Then
                strTitle = "Word形式で保存"
                strFilt = "Word 文書 (*.docx)|*.docx|Word 97-2003 文書(*.doc)|*.doc"
                FnameInit = ".docx"
            Else
                strTitle = "Word形式で保存"
                strFilt = "Word 文書 (*.doc)|*.doc"
                FnameInit = ".doc"
            End If

        ElseIf nSaveMode = ENUM_SAVEMODE.savemodeEdit Then
            strTitle = "ファイル名を付けて保存"
            strFilt = "SOGOｵﾘｼﾞﾅﾙﾌｧｲﾙ (*.prn)|*.prn"
            FnameInit = ".prn"

        ElseIf nSaveMode = ENUM_SAVEMODE.savemodeSpf Then
            strTitle = "ファイル名を付けて保存"
            strFilt = "印刷ファイル (*.spf)|*.spf"
            FnameInit = ".spf"

        ElseIf nSaveMode = ENUM_SAVEMODE.Excel_Xlxs Then
            If GetOfficeVersion(ENUM_WORDEXCEL.Defines_Excel) >= ENUM_OFFICEVERSION.OfficeVer_2007 Then
                strTitle = "Excel形式で保存"
                strFilt = "Excel ブック (*.xlsx)|*.xlsx|Excel 97-2003 ブック(*.xls)|*.xls"
                FnameInit = ".xlsx"
            Else
                strTitle = "Excel形式で保存"
                strFilt = "Excel文書 (*.xls)|*.xls"
                FnameInit = ".xls"
            End If
        ElseIf nSaveMode = -1 Then
            strTitle = "ファイルを開く"
            strFilt = "SOGOｵﾘｼﾞﾅﾙﾌｧｲﾙ (*.prn)|*.prn|印刷ファイル (*.spf)|*.spf"
            FnameInit = ".prn"
        Else
            strTitle = "ファイルを開く"
            strFilt = "SOGOｵﾘｼﾞﾅﾙﾌｧｲﾙ (*.prn)|*.prn"
            FnameInit = ".prn"
        End If

        ' Properties are set late bound, so setting one the dialog lacks raises an error and ends
        ' in "". ShowReadOnly is set only in open mode and OverwritePrompt only in save modes.
        On Error GoTo L0
        OnExport = ""
        With cmnDlg
            .Title = strTitle
            If nSaveMode = -1 Then
                .ShowReadOnly = False
            End If
            .DereferenceLinks = False
            If nSaveMode <> -1 Then
                .OverwritePrompt = True
            End If
            .Filter = strFilt
            .FilterIndex = 1
            .DefaultExt = FnameInit
            ' Clearing FileName first means a cancelled dialog returns "" rather than a name from
            ' an earlier use.
            .FileName = ""
            .ShowDialog()             'Fファイル名はユーザーコントロール＆ﾀﾞｲｱﾛｸﾞより取得
            OnExport = .FileName
        End With

        On Error GoTo 0
        Exit Function
L0:
        OnExport = ""

    End Function

    ''' <summary>
    ''' Reads connect.dat back into the globals, field for field in the order the Connect methods
    ''' wrote them. A missing file leaves every global unchanged.
    ''' </summary>
    Private Sub ReadConnectData()
        Dim strIni As String
        Dim nFile As Short

        strIni = g_strPrnFilePath
        If StrCompLenR(strIni, strIni.Length - 1, "\") <> 0 Then
            strIni = strIni + "\"
        End If
        strIni = strIni + "connect.dat"
        If File.Exists(strIni) = False Then
            Exit Sub
        End If
        nFile = FreeFile()
        FileOpen(nFile, strIni, OpenMode.Input)
        Input(nFile, g_nFontTypeFace)
        Input(nFile, g_nTableLineSpace)
        Input(nFile, g_nPageBorder)
        Input(nFile, g_nPageNum)
        Input(nFile, g_nPageNumPos)
        Input(nFile, g_nLeftMargin)
        Input(nFile, g_nToc)
        Input(nFile, g_nSection)
        ' The section strings and the export path use LineInput so commas and spaces survive;
        ' Input would stop at the first comma and shift every later field.
        g_strSecForm(0) = LineInput(nFile)
        Input(nFile, g_nSecNumFirst)
        g_strSecForm(1) = LineInput(nFile)
        Input(nFile, g_nCover)
        Input(nFile, g_strFontNmCover)
        Input(nFile, g_strCvrKouji)
        Input(nFile, g_strCvrSekkeisyo)
        Input(nFile, g_strCvrHiduke)
        Input(nFile, g_strCvrKaisya)
        Input(nFile, g_fFontSzKouji)
        Input(nFile, g_fFontSzSekkeisyo)
        Input(nFile, g_fFontSzHiduke)
        Input(nFile, g_fFontSzKaisya)
        g_strExportFile = LineInput(nFile)
        Input(nFile, BaseFontSize)
        Input(nFile, g_nTmpFileKill)

        FileClose(nFile)
        ' The export folder is derived the same way as the print folder; a bare name gives "".
        If g_strExportFile.IndexOf("\") >= 0 Then
            g_strExportPath = Path.GetDirectoryName(g_strExportFile)
        Else
            g_strExportPath = ""
        End If
    End Sub

    ''' <summary>
    ''' Loads g_strPrnFile line by line into mtTxtCtrl.buf. In preview, print and single modes it
    ''' also writes a same-named copy into a new temp folder, copies each line's image there,
    ''' normalizes spaces and tabs, and repoints g_strPrnFile and g_strPrnFilePath to the copy.
    ''' </summary>
    Public Sub ReadPrnFile()

        Dim FreeNum As Short
        Dim FreeNumPrn As Short
        Dim strComTag As String
        Dim strTag As String
        Dim nLine As Integer
        Dim nETPos As Integer
        Dim nSTPos As Integer
        Dim strImgTagName As String
        Dim strBuf As String
        Dim strTmpDir As String = ""
        Dim strPrnDir As String

        ' Reset first, so a missing file leaves a count of 0 and the buffer untouched.
        mtTxtCtrl.n = 0

        If File.Exists(g_strPrnFile) = False Then
            Exit Sub
        End If
        ' Keeps the original path, because g_strPrnFile is repointed to the temp copy before the
        ' source is opened.
        strBuf = g_strPrnFile
        If strBuf.IndexOf("\") >= 0 Then
            strPrnDir = Path.GetDirectoryName(strBuf)
        Else
            strPrnDir = ""
        End If

        If g_nRunMode = ENUM_RUNMODE.runmodePreview Or g_nRunMode = ENUM_RUNMODE.runmodePrint Or g_nRunMode = ENUM_RUNMODE.runmodeSingleProc Then
            strTmpDir = GetTempPath()
            ' Example: "D:\work\doc.prn" becomes "C:\...\Temp\sgprn1\doc.prn". g_strPrnFilePath is
            ' set to the folder with its trailing backslash.
            g_strPrnFile = strTmpDir + Path.GetFileName(g_strPrnFile)
            'T[03/02/10 165]
            g_strPrnFilePath = strTmpDir
        End If

        FreeNum = FreeFile()
        FileOpen(FreeNum, strBuf, OpenMode.Input)
        If g_nRunMode = ENUM_RUNMODE.runmodePreview Or g_nRunMode = ENUM_RUNMODE.runmodePrint Or g_nRunMode = ENUM_RUNMODE.runmodeSingleProc Then
            FreeNumPrn = FreeFile()
            FileOpen(FreeNumPrn, g_strPrnFile, OpenMode.Output)
        End If

        'F画像添付タグの後に続く文字列
        mtTxtCtrl.buf.Clear()

        nLine = 0
        While Not EOF(FreeNum)
            'F一行追加する
            mtTxtCtrl.buf.Add(LineInput(FreeNum))
            If g_nRunMode = ENUM_RUNMODE.runmodePreview Or g_nRunMode = ENUM_RUNMODE.runmodePrint Or g_nRunMode = ENUM_RUNMODE.runmodeSingleProc Then
                nSTPos = mtTxtCtrl.buf(nLine).IndexOf("<img", StringComparison.CurrentCultureIgnoreCase) + 1
                If nSTPos > 0 Then
                    nETPos = mtTxtCtrl.buf(nLine).IndexOf(">", nSTPos - 1 + 1, StringComparison.CurrentCultureIgnoreCase) + 1
                    ' Same position arithmetic as DocumentSave; only the first tag on a line is
                    ' rewritten, with paths resolved against the source folder.
                    strImgTagName = mtTxtCtrl.buf(nLine).Substring(nSTPos - 1, nETPos - nSTPos + 1)
                    strImgTagName = ImgFileCopy(strTmpDir, strPrnDir, strImgTagName)
                    'T置換する
                    mtTxtCtrl.buf(nLine) = mtTxtCtrl.buf(nLine).Substring(0, nSTPos - 1) & strImgTagName & mtTxtCtrl.buf(nLine).Substring(nETPos + 1 - 1)
                End If

                ' A full-width space becomes two half-width spaces and a tab becomes four spaces.
                ' This happens only in the copying modes, so in other modes the buffer keeps the
                ' original characters.
                mtTxtCtrl.buf(nLine) = mtTxtCtrl.buf(nLine).Replace("　", "  ")
                mtTxtCtrl.buf(nLine) = mtTxtCtrl.buf(nLine).Replace(vbTab, "    ")
                PrintLine(FreeNumPrn, mtTxtCtrl.buf(nLine))
            End If
            nLine = nLine + 1
        End While
        ' Stores the last index, not the count: 3 lines give 2, and an empty file gives -1.
        ' SetRadicalX loops from 0 to n inclusive.
        mtTxtCtrl.n = nLine - 1

        If g_nRunMode = ENUM_RUNMODE.runmodePreview Or g_nRunMode = ENUM_RUNMODE.runmodePrint Or g_nRunMode = ENUM_RUNMODE.runmodeSingleProc Then
            FileClose(FreeNumPrn)
        End If
        FileClose(FreeNum)

        ' True only when a temp copy was made; AppExit and DocumentOpen use this flag to decide
        ' whether that folder must be deleted.
        g_bFirstTime = False
        If g_nRunMode = ENUM_RUNMODE.runmodePreview Or g_nRunMode = ENUM_RUNMODE.runmodePrint Or g_nRunMode = ENUM_RUNMODE.runmodeSingleProc Then
            g_bFirstTime = True
        End If
    End Sub


    ''' <summary>
    ''' Maps the saved settings onto mtPageStyle: font face, table row spacing, page number
    ''' position, border, margin, contents, outline numbering and section strings.
    ''' </summary>
    Public Sub SetPageStyleValue()

        If g_nFontTypeFace = ENUM_FONTTYPEFACE.fontMincho Then
            mtPageStyle.BaseFont = "ＭＳ 明朝"
        Else
            mtPageStyle.BaseFont = "ＭＳ ゴシック"
        End If

        'Fテーブル行間隔
        If g_nTableLineSpace = ENUM_LINESPACE.linespcNarrow Then
            mtPageStyle.TblRowSpc = 0.0F
        Else
            mtPageStyle.TblRowSpc = 0.5F
        End If

        'Fページ番号設定処理
        mtPageStyle.Hstyle = ""
        mtPageStyle.Fstyle = ""
        ' Page number patterns are three fields separated by "|", with %d in the chosen field.
        ' Bottom center gives Fstyle "|%d|" and Hstyle "". With numbering off, or an unknown
        ' position, both stay "".
        If g_nPageNum <> 0 Then     'Fページ番号あり
            Select Case g_nPageNumPos
                Case ENUM_PAGENUMPOS.pagenumTopLeft                    'Fページ番号の設定－左上
                    mtPageStyle.Hstyle = "%d||"
                Case ENUM_PAGENUMPOS.pagenumTopCenter                    'Fページ番号の設定－中央上
                    mtPageStyle.Hstyle = "|%d|"
                Case ENUM_PAGENUMPOS.pagenumTopRight                    'Fページ番号の設定－右上
                    mtPageStyle.Hstyle = "||%d"
                Case ENUM_PAGENUMPOS.pagenumBtmLeft                    'Fページ番号の設定－左下
                    mtPageStyle.Fstyle = "%d||"
                Case ENUM_PAGENUMPOS.pagenumBtmCenter                    'Fページ番号の設定－中央下
                    mtPageStyle.Fstyle = "|%d|"
                Case ENUM_PAGENUMPOS.pagenumBtmRight                    'Fページ番号の設定－右下
                    mtPageStyle.Fstyle = "||%d"
                Case Else
            End Select
        End If

        'Jページ罫線設定処理
        If g_nPageBorder = 0 Then
            mtPageStyle.ページ罫線 = False
        Else
            mtPageStyle.ページ罫線 = True
        End If

        '左マージンの設定
        mtPageStyle.LMargin = g_nLeftMargin

        '目次の設定
        mtPageStyle.bToc = (g_nToc <> 0)

        '表紙の設定
        mtPageStyle.bCover = False

        '見出しの設定
        mtPageStyle.bOutline = (g_nSection <> 0)
        ' With the registry defaults, the section strings are "第" and "章" and the first number is
        ' 1.
        mtPageStyle.sSecStr1 = g_strSecForm(0)
        mtPageStyle.nSecStNo = g_nSecNumFirst
        mtPageStyle.sSecStr2 = g_strSecForm(1)
    End Sub

    ''' <summary>
    ''' Scans the loaded lines for control tags and sets the base font size, paper size,
    ''' orientation, full mode and header and footer on mtPageStyle. It ends by resetting the read
    ''' position RP to 0.
    ''' </summary>
    Public Sub SetRadicalX()
        Dim Ctrl As String
        Dim sTop_Hstyle As String
        Dim sTop_Fstyle As String
        Dim bOrient As Boolean
        Dim bFullMode As Boolean
        Dim nTmp As Short
        Dim n As Integer
        Dim i As Short
        Dim start1 As String, end1 As String

        sTop_Hstyle = ""
        sTop_Fstyle = ""

        mtPageStyle.BaseFont = mdlTools.GetFontName(g_nFontTypeFace)

        BaseFontSizeConst = 10.5       '@文字コントロール時の固定値
        ' In converter modes BaseFontSize is left alone, so a value read from connect.dat is kept;
        ' in all other modes it follows the 10.5 default or the tag found below.
        If ((g_nRunMode <> ENUM_RUNMODE.runmodeCtrlPrint) And (g_nRunMode <> ENUM_RUNMODE.runmodeConvPreview) And (g_nRunMode <> ENUM_RUNMODE.runmodeConvPrint)) Then
            BaseFontSize = BaseFontSizeConst
        End If

        For n = 0 To mtTxtCtrl.n
            Ctrl = UCase(mtTxtCtrl.buf(n))
            ' i is 0 when the line has no "<", which skips the tag checks.
            i = Ctrl.IndexOf("<", 0) + 1
            If i <> 0 Then
                Ctrl = CtrlMojiSpcCut(Ctrl)
                ' The first line whose processed, uppercased text begins with "<BASEFONT" wins.
                ' Val of the text GetCtrlVal extracts between "SIZE=" and ">" gives the size, and
                ' Val of non-numeric text gives 0.
                If (StrCompLenR(Ctrl, 0, "<BASEFONT")) = 0 Then ' <BASEFONT
                    start1 = "SIZE="
                    end1 = ">"
                    BaseFontSizeConst = Val(GetCtrlVal(Ctrl, start1, end1))
                    If ((g_nRunMode <> ENUM_RUNMODE.runmodeCtrlPrint) And (g_nRunMode <> ENUM_RUNMODE.runmodeConvPreview) And (g_nRunMode <> ENUM_RUNMODE.runmodeConvPrint)) Then
                        BaseFontSize = BaseFontSizeConst
                    End If
                    Exit For
                End If
            End If
        Next n

        'tpaper size
        For n = 0 To mtTxtCtrl.n
            Ctrl = UCase(mtTxtCtrl.buf(n))
            i = Ctrl.IndexOf("<", 0) + 1
            If i <> 0 Then
                Ctrl = CtrlMojiSpcCut(Ctrl)
                If (StrCompLenR(Ctrl, 0, "<PAPER")) = 0 Then
                    end1 = "SIZE="
                    start1 = ">"

                    ' Arguments are passed as ("SIZE=", ">"), the same order as for BASEFONT, even
                    ' though the variable names are swapped.
                    PaperSize = Val(GetCtrlVal(Ctrl, end1, start1))
                    Exit For
                End If
            End If
        Next n
        ' No PAPER tag, or a non-numeric size, gives 0 and falls back to A4, so the PaperSize
        ' check below always passes afterwards.
        If PaperSize = 0 Then
            PaperSize = Vs8PageSize.pprA4
        End If
        bOrient = False
        For n = 0 To mtTxtCtrl.n
            Ctrl = UCase(mtTxtCtrl.buf(n))
            ' Orientation and full mode need the whole line to equal the tag exactly after
            ' uppercasing; leading text or spaces do not match.
            If Ctrl = "<BASEORIENTL>" Then
                bOrient = True
                Exit For
            End If
        Next n
        bFullMode = False
        For n = 0 To mtTxtCtrl.n
            Ctrl = UCase(mtTxtCtrl.buf(n))
            If Ctrl = "<FULLMODE>" Then
                bFullMode = True
                Exit For
            End If
        Next n

        nTmp = 1
        GetHedFotMoji(nTmp, sTop_Hstyle)
        nTmp = 2
        GetHedFotMoji(nTmp, sTop_Fstyle)

        mtPageStyle.Hstyle = sTop_Hstyle
        mtPageStyle.Fstyle = sTop_Fstyle

        ' Header and footer always use an 8 pt gothic font, whatever the body font is.
        mtPageStyle.HFfont = "ＭＳ ゴシック"
        mtPageStyle.HFfsize = 8

        mtPageStyle.bOrient = bOrient
        mtPageStyle.bFullMode = bFullMode
        If (PaperSize <> 0) Then
            mtPageStyle.PaperSize = PaperSize
        End If
        mtTxtCtrl.RP = 0
        ImportLib.g_bln_PrnBxFlg = True
    End Sub

    ''' <summary>
    ''' Reads the run mode from the first argument and the print file from the rest, falling back to
    ''' single mode and showing one message on any problem. GetCommandLineArgs puts the executable
    ''' at index 0, so a UBound of 0 means no arguments were given.
    ''' </summary>
    Private Sub ParseCmdParam(ByRef nMode As ENUM_RUNMODE, ByRef strPrnFile As String)

        Dim strCmd() As String
        Dim nCnt As Short
        Dim n As Integer
        Dim nStat As Boolean
        Dim strErrMsg As String
        Dim strFnm As String
        Dim sw As StringBuilder
        Dim sSpace As String

        strErrMsg = ""
        strFnm = ""
        sw = New StringBuilder()
        sSpace = ""

        'コマンドラインオプション
        On Error Resume Next
        strCmd = Environment.GetCommandLineArgs()
        nCnt = UBound(strCmd)

        nStat = False
        If nCnt = 0 Then
            nMode = ENUM_RUNMODE.runmodeSingleProc
            strPrnFile = ""
        ElseIf nCnt >= 2 Then
            Select Case Val(strCmd(1))
                Case ENUM_RUNMODE.runmodePrint
                    nMode = ENUM_RUNMODE.runmodePrint
                Case ENUM_RUNMODE.runmodePreview
                    nMode = ENUM_RUNMODE.runmodePreview
                Case ENUM_RUNMODE.runmodeCtrlPrint
                    nMode = ENUM_RUNMODE.runmodeCtrlPrint
                Case ENUM_RUNMODE.runmodeConvPreview
                    nMode = ENUM_RUNMODE.runmodeConvPreview
                Case ENUM_RUNMODE.runmodeConvPrint
                    nMode = ENUM_RUNMODE.runmodeConvPrint
                Case Else
                    nStat = True
                    strErrMsg = "第1引数に誤りがあるため単独モードで起動します。"
                    nMode = ENUM_RUNMODE.runmodeSingleProc
            End Select

            sw.Clear()
            ' Rejoins arguments 2 and up with single spaces, so an unquoted path split by the
            ' shell is rebuilt: "C:\My" and "Docs\a.prn" become "C:\My Docs\a.prn".
            For n = 2 To nCnt
                With sw
                    .Append(sSpace)
                    .Append(strCmd(n))
                End With
                sSpace = Space(1)
            Next

            strFnm = sw.ToString

        Else
            nStat = True
            strErrMsg = "コマンドライン引数の数が不正なため、単独モードで起動します。"
            nMode = ENUM_RUNMODE.runmodeSingleProc
        End If

        If nMode <> ENUM_RUNMODE.runmodeSingleProc Then
            'Fファイルの存在チェック
            If File.Exists(strFnm) = False Then
                nStat = True            'Fファイルが存在しない時単独モードで起動
                strErrMsg = "第2引数で指定されたファイル名が不正です。" + vbCrLf
                strErrMsg = strErrMsg + "単独モードで起動します。"

                nMode = ENUM_RUNMODE.runmodeSingleProc
                strPrnFile = ""
            Else
                strPrnFile = strFnm     'Fファイルが存在した時だけ設定
            End If
        End If

        If nStat = True Then
            MessageBox.Show(strErrMsg, "印刷・プレビュー", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Hand)
            nStat = False
        End If

        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Loads the layout settings into the globals. The third argument of each call is the fallback
    ''' passed to CRegistry: Mincho, narrow rows, page numbers at bottom center, margin 20, contents
    ''' and outline on, "第"/1/"章", and no border or cover.
    ''' </summary>
    Private Sub ReadRegFormat()

        Dim cReg As CRegistry

        cReg = New CRegistry()

        cReg.Initialize(REG_APPNAME)
        cReg.SetRegistryKey(0, REG_COMPANY)

        g_nFontTypeFace = cReg.GetProfileInt(REG_SETTINGSECTION, REG_FONTFACE, ENUM_FONTTYPEFACE.fontMincho)
        g_nTableLineSpace = cReg.GetProfileInt(REG_SETTINGSECTION, REG_LINESPACE, ENUM_LINESPACE.linespcNarrow)

        g_nPageNum = cReg.GetProfileInt(REG_SETTINGSECTION, REG_PAGENUM, 1)
        g_nPageNumPos = cReg.GetProfileInt(REG_SETTINGSECTION, REG_PAGENUMPOS, ENUM_PAGENUMPOS.pagenumBtmCenter)
        g_nLeftMargin = cReg.GetProfileInt(REG_SETTINGSECTION, REG_LEFTMARGIN, 20)
        g_nToc = cReg.GetProfileInt(REG_SETTINGSECTION, REG_TOC, 1)
        g_nSection = cReg.GetProfileInt(REG_SETTINGSECTION, REG_SECTION, 1)
        g_strSecForm(0) = cReg.GetProfileString(REG_SETTINGSECTION, REG_SECSTR1, "第")
        g_nSecNumFirst = cReg.GetProfileInt(REG_SETTINGSECTION, REG_SECNUM, 1)
        g_strSecForm(1) = cReg.GetProfileString(REG_SETTINGSECTION, REG_SECSTR2, "章")
        g_nPageBorder = cReg.GetProfileInt(REG_SETTINGSECTION, REG_PAGEBORDER, 0)

        g_nCover = cReg.GetProfileInt(REG_SETTINGSECTION, REG_COVER, 0)

    End Sub

    ''' <summary>
    ''' Saves the same values ReadRegFormat loads, under the same keys. CreateSubKey runs first so
    ''' the key exists before anything is written.
    ''' </summary>
    Public Sub WriteRegFormat()

        Dim cReg As CRegistry

        cReg = New CRegistry()

        cReg.Initialize(REG_APPNAME)
        cReg.SetRegistryKey(0, REG_COMPANY)
        cReg.CreateSubKey()

        cReg.WriteProfileInt(REG_SETTINGSECTION, REG_FONTFACE, g_nFontTypeFace)
        cReg.WriteProfileInt(REG_SETTINGSECTION, REG_LINESPACE, g_nTableLineSpace)

        cReg.WriteProfileInt(REG_SETTINGSECTION, REG_PAGENUM, g_nPageNum)
        cReg.WriteProfileInt(REG_SETTINGSECTION, REG_PAGENUMPOS, g_nPageNumPos)
        cReg.WriteProfileInt(REG_SETTINGSECTION, REG_LEFTMARGIN, g_nLeftMargin)
        cReg.WriteProfileInt(REG_SETTINGSECTION, REG_TOC, g_nToc)
        cReg.WriteProfileInt(REG_SETTINGSECTION, REG_SECTION, g_nSection)
        ' Each section string is written twice, first as "" and then as its value, so the stored
        ' result is the global's current text.
        cReg.WriteProfileString(REG_SETTINGSECTION, REG_SECSTR1, "")
        cReg.WriteProfileString(REG_SETTINGSECTION, REG_SECSTR1, g_strSecForm(0))
        cReg.WriteProfileInt(REG_SETTINGSECTION, REG_SECNUM, g_nSecNumFirst)
        cReg.WriteProfileString(REG_SETTINGSECTION, REG_SECSTR2, "")
        cReg.WriteProfileString(REG_SETTINGSECTION, REG_SECSTR2, g_strSecForm(1))
        cReg.WriteProfileInt(REG_SETTINGSECTION, REG_PAGEBORDER, g_nPageBorder)
        cReg.WriteProfileInt(REG_SETTINGSECTION, REG_COVER, g_nCover)

    End Sub

    ''' <summary>
    ''' Returns the constant gc_ConvVerNo, whatever nCallMode is.
    ''' </summary>
    Public Function SelWordVerCall(nCallMode As Short) As Short
        SelWordVerCall = gc_ConvVerNo
    End Function

    ''' <summary>
    ''' Ticks elapsed since midnight today: at 01:00:00 this is 3600 s × 10,000,000 =
    ''' 36,000,000,000.
    ''' </summary>
    Private Function TicksOfToday() As Long

        Dim dtToday As DateTime
        Dim dtTheDay As DateTime

        dtToday = DateTime.Now
        dtTheDay = New System.DateTime(dtToday.Year, dtToday.Month, dtToday.Day, 0, 0, 0)
        Return dtToday.Ticks - dtTheDay.Ticks
    End Function

    ''' <summary>
    ''' Cover file path in the executable's folder, e.g. "C:\App\表紙.CIF".
    ''' </summary>
    Public Function GetCoverFilePath() As String
        Dim sb As StringBuilder

        sb = New StringBuilder()

        Call sb.Clear()
        Call sb.Append(Application.StartupPath)
        Call sb.Append("\")
        Call sb.Append("表紙.CIF")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Starts the application by ProgID, reads its Version property late bound, maps the exact
    ''' string to an enum value, then quits and releases the instance. An unknown kind returns
    ''' OfficeVer_0000 without starting anything, and a version string not in the list also gives
    ''' OfficeVer_0000.
    ''' </summary>
    Public Function GetOfficeVersion(nKind As Integer) As ENUM_OFFICEVERSION

        Dim ret As ENUM_OFFICEVERSION = ENUM_OFFICEVERSION.OfficeVer_0000
        Dim app As Object
        Dim ver As Object
        Dim app_type As System.Type
        Dim wk As String

        If nKind = ENUM_WORDEXCEL.Defines_Word Then
            wk = "Word.Application"
        ElseIf nKind = ENUM_WORDEXCEL.Defines_Excel Then
            wk = "Excel.Application"
        Else
            Return ret
        End If
        app_type = GetTypeFromProgID(wk)
        app = Activator.CreateInstance(app_type)
        If IsNothing(app) = True Then Return ret

        Dim app_version As Object = app.GetType.InvokeMember("Version", Reflection.BindingFlags.GetProperty, Nothing, app, Nothing)
        Dim now As String = app_version.ToString()
        ' 11.0:Office 2003
        ' 12.0:Office 2007
        ' 14.0:Office 2010
        ' 15.0:Office 2013
        ' 16.0:Office 2016
        If "11.0".Equals(now) Then
            ret = ENUM_OFFICEVERSION.OfficeVer_2003
        ElseIf "12.0".Equals(now) Then
            ret = ENUM_OFFICEVERSION.OfficeVer_2007
        ElseIf "14.0".Equals(now) Then
            ret = ENUM_OFFICEVERSION.OfficeVer_2010
        ElseIf "15.0".Equals(now) Then
            ret = ENUM_OFFICEVERSION.OfficeVer_2013
        ElseIf "16.0".Equals(now) Then
            ret = ENUM_OFFICEVERSION.OfficeVer_2016
        End If

        app.Quit()
        MRComObject(app)

        Return ret

    End Function

    ''' <summary>
    ''' Releases a COM reference: FinalReleaseComObject when force is set, otherwise one
    ''' ReleaseComObject. The Finally block always sets the caller's variable to Nothing, even for
    ''' non-COM objects or on the early Exit Sub.
    ''' </summary>
    Public Sub MRComObject(Of T As Class)(ByRef objCom As T, Optional force As Boolean = False, Optional VarName As String = "")
        ' Fixed at False, so none of the diagnostic message boxes below are shown.
        Dim IsDebug As Boolean = False

        If objCom Is Nothing Then
            If IsDebug Then MessageBox.Show("Nothing です。")
            Exit Sub
        End If
        Try
            If System.Runtime.InteropServices.Marshal.IsComObject(objCom) Then
                Dim ret As Integer
                If force Then
                    ret = System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objCom)
                Else
                    ret = System.Runtime.InteropServices.Marshal.ReleaseComObject(objCom)
                End If
                If IsDebug Then
                    If ret <> 0 Then
                        Try
                            MessageBox.Show(TypeName(objCom) & " 要調査！ デクリメントされていません。")
                        Catch ex As Exception
                            MessageBox.Show(" 要調査！ デクリメントされていません。")
                        End Try
                        Exit Sub
                    End If
                End If
            Else
                If IsDebug Then MessageBox.Show("ComObject ではありませんので、解放処理の必要はありません。")
            End If
        Finally
            objCom = Nothing
        End Try
    End Sub

End Module
