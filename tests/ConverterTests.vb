Imports System.IO
Imports System.Text
Imports Printer
Imports PrinterLib.mdlDefinesT
Imports Xunit

''' <summary>
''' Word/PDF/HTML/Excel 変換の受け渡し (connect.dat)。ボタンは保護 (InitProtectProg) で使えないままなので、
''' 手続きを直接呼ぶ。
''' </summary>
Public Class ConverterTests

    ''' <summary>
    ''' The test writes an empty WINWORD.EXE into a fresh folder and registers it as the
    ''' Word.Document open command, in quotes and followed by /n. ChkWordInst must return True and
    ''' write back only the bare path.
    ''' </summary>
    <Fact>
    Public Sub WordInstall_IsFoundFromTheQuotedOpenCommand()
        Dim exe As String = Path.Combine(NewFolder(), "WINWORD.EXE")
        File.WriteAllText(exe, "")
        Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("Word.Document\shell\open\command")
            k.SetValue("", """" & exe & """ /n")
        End Using
        Try
            ' args is an array so that CallMain can return the procedure's written-back first
            ' argument to the test. It starts as an empty string.
            Dim args As Object() = {""}
            Assert.True(CBool(CallMain("ChkWordInst", args)))
            Assert.Equal(exe, args(0))
        Finally
            ' The whole Word.Document tree is removed in Finally, so the key does not carry over
            ' into later tests even when an assertion fails.
            Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree("Word.Document")
        End Try
    End Sub

    <Fact>
    Public Sub ConnectData_HoldsTheSettingsInTheirOrder()
        ' InitProtectProg runs first, and the test requires g_bPrtProg to be False before the
        ' converter settings are set.
        CallMain("InitProtectProg")
        Assert.False(g_bPrtProg)
        Dim dir As String = NewFolder()
        g_strPrnFilePath = WinPath(dir)
        g_nLeftMargin = 12
        g_strSecForm(0) = "第"
        g_strSecForm(1) = "章"
        BaseFontSize = 10.5

        ' Both calls write the same connect.dat, so each result is read straight after its own
        ' call.
        ConnectConverter(ENUM_RUNMODE.WORDMODE, 4, "\tmp\出力.doc", 1)
        Dim word As String() = File.ReadAllLines(Path.Combine(dir, "connect.dat"), TestFiles.SJis)
        ConnectXlsConv(4, "\tmp\出力.xls", 0)
        Dim excel As String() = File.ReadAllLines(Path.Combine(dir, "connect.dat"), TestFiles.SJis)

        ' Of the 24 lines, index 5 holds the left margin 12, indexes 8 and 10 the section prefix
        ' and suffix, 21 the output path, 22 the base font size and 23 the last argument. Numeric
        ' lines are trimmed, so padding is allowed. Excel's file must match Word's in the first 21
        ' lines.
        Assert.Equal(24, word.Length)
        Assert.Equal("12", word(5).Trim())
        Assert.Equal("第", word(8))
        Assert.Equal("章", word(10))
        Assert.Equal("\tmp\出力.doc", word(21))
        Assert.Equal("10.5", word(22).Trim())
        Assert.Equal("1", word(23).Trim())
        Assert.Equal(word.Take(21), excel.Take(21))
        Assert.Equal("\tmp\出力.xls", excel(21))
        Assert.Equal("0", excel(23).Trim())
    End Sub

    <Fact>
    Public Sub WordOrExcelOutput_TurnsOffWhatOnlyPrintingUses()
        CallMain("InitProtectProg")
        ' The preview run mode is set before Form3 is created and shown.
        g_nRunMode = ENUM_RUNMODE.RUNMODE_PRTPVIEW
        Dim states As New List(Of Boolean())
        Using fm As New Form3
            fm.LoadMode = 0
            fm.Show()
            ' 保護で Word/Excel は選べないので、テストが選んだことにする
            Assert.False(fm.OptionWord.Enabled)
            ' Each option is checked in turn, and six enabled states are recorded right after it,
            ' in the order the expected arrays below follow.
            For Each opt As RadioButton In {fm.OptionWord, fm.OptionExcel, fm.OptionPrt}
                opt.Checked = True
                states.Add({fm._FrameA_1.Enabled, fm._FrameA_2.Enabled, fm._FrameA_4.Enabled, fm.TextMargin.Enabled, fm._FrameA_3.Enabled, fm.cmbFontSize.Enabled})
            Next
        End Using

        ' Word keeps only _FrameA_3 and the font size box enabled, and Excel disables all six.
        ' Checking printing last shows that switching back enables all six again.
        Assert.Equal({False, False, False, False, True, True}, states(0))
        Assert.Equal({False, False, False, False, False, False}, states(1))
        Assert.Equal({True, True, True, True, True, True}, states(2))
    End Sub

End Class
