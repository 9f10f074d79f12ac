Imports System.IO
Imports Printer
Imports PrinterLib
Imports PrinterLib.mdlDefinesT
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>パック済み .prn の保存と読み込み (DocumentSave / DocumentOpen)。</summary>
Public Class PackedPrnTests

    ''' <summary>
    ''' These tests share the program's global state (mtTxtCtrl.buf, g_nRunMode, g_strPrnFile,
    ''' g_strPrnFilePath), which is why the assembly attribute turns off parallel test runs.
    ''' </summary>
    <Fact>
    Public Sub DocumentSaveThenOpen_GivesTheTextAndBothPicturesBack()
        Dim dir As String = NewFolder()
        Dim png1 As Byte() = WritePicture(dir, "p1.png", Color.Red)
        Dim png2 As Byte() = WritePicture(dir, "p2.png", Color.Blue)
        ' The shared text buffer and run mode are reset before reading, since earlier tests leave
        ' them set.
        mtTxtCtrl.buf = New List(Of String)
        g_nRunMode = ENUM_RUNMODE.runmodePreview
        g_strPrnFile = WritePrintFile(dir, "a.spf", "本文の1行目<BR>", "<IMG SRC=""p1.png"" SIZE=50% ALIGN=CENTER>", "<IMG SRC=""p2.png"" SIZE=50% ALIGN=LEFT>")
        ' ReadPrnFile reads g_strPrnFile into the buffer. DocumentSave then packs the text and the
        ' pictures it names into the single .prn file.
        ReadPrnFile()
        Dim prn As String = WinPath(Path.Combine(dir, "a.prn"))
        Assert.Equal(0, DocumentSave(prn))

        ' Reopening unpacks into g_strPrnFilePath, and the pictures are compared byte for byte
        ' with the ones written above.
        Assert.Equal(0, DocumentOpen(prn, False))

        Assert.Equal("本文の1行目<BR>", mtTxtCtrl.buf(0))
        Assert.Equal(png1, File.ReadAllBytes(Path.Combine(g_strPrnFilePath, "p1.png")))
        Assert.Equal(png2, File.ReadAllBytes(Path.Combine(g_strPrnFilePath, "p2.png")))
        AppExit()
    End Sub

    <Fact>
    Public Sub DocumentSave_WithAMissingPicture_WritesTheWholeFile()
        Dim dir As String = NewFolder()
        mtTxtCtrl.buf = New List(Of String)
        g_nRunMode = ENUM_RUNMODE.runmodePreview
        ' none.png is never written, so the save has to carry on past a picture it cannot read.
        g_strPrnFile = WritePrintFile(dir, "a.spf", "本文<BR>", "<IMG SRC=""none.png"">", "後の行<BR>")
        ReadPrnFile()
        Dim prn As String = WinPath(Path.Combine(dir, "a.prn"))
        Assert.Equal(0, DocumentSave(prn))

        Assert.Equal(0, DocumentOpen(prn, False))

        ' buf(2) is the third line, which shows the line after the missing picture survived.
        Assert.Equal("後の行<BR>", mtTxtCtrl.buf(2))
        ' 無かった図は無いまま (空のファイルにすると、レイアウトで読めずに落ちる)
        Assert.False(File.Exists(Path.Combine(g_strPrnFilePath, "none.png")))
        AppExit()
    End Sub

    <Fact>
    Public Sub DocumentOpen_OfAFileWithoutThePackedHeader_SaysSoFromThePreview()
        Dim dir As String = NewFolder()
        ' A plain print file given a .prn name, so it lacks the packed header.
        Dim spf As String = WritePrintFile(dir, "b.prn", "本文<BR>")
        Assert.Equal(-1, DocumentOpen(spf, False))
        ' 開く ボタン (bModePrev = True) からはメッセージが出る
        Using d As New UiDriver(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso UiDriver.Click(f, "OK"))
            Assert.Equal(-1, DocumentOpen(spf, True))
            Assert.Contains("b.prnはSOGOオリジナルファイルではありません。", d.Shown.Single())
        End Using
        ' A file that does not exist gives 1, not the -1 returned for a wrong header.
        Assert.Equal(1, DocumentOpen(WinPath(Path.Combine(dir, "none.prn")), False))
    End Sub

    <Fact>
    Public Sub DocumentOpen_DecodesNoPictureOutsideItsOwnFolder()
        Dim dir As String = NewFolder()
        Dim b64 As String = Convert.ToBase64String(New Byte() {1, 2, 3})
        ' Packed content written by hand: the header line, the text, then names with data. One
        ' name climbs out of the folder with ..\ and one stays inside, and both carry the same
        ' three bytes.
        Dim prn As String = WritePrintFile(dir, "c.prn", "DORBEBEX_ORIGINAL_FILE", "10000", "1", "<IMG SRC=""中.png"">", "2",
                                           "..\外.png", "1", b64, "中.png", "1", b64)
        mtTxtCtrl.buf = New List(Of String)
        g_nRunMode = ENUM_RUNMODE.runmodePreview
        g_bFirstTime = False                ' 起動直後と同じく、作業フォルダはまだ無い

        Assert.Equal(0, DocumentOpen(prn, False))

        ' The ..\ name must leave no file in the temp folder. The plain name is still decoded into
        ' g_strPrnFilePath.
        Assert.False(File.Exists(Path.Combine(Path.GetTempPath(), "外.png")))
        Assert.Equal({CByte(1), CByte(2), CByte(3)}, File.ReadAllBytes(Path.Combine(g_strPrnFilePath, "中.png")))
        AppExit()
    End Sub

End Class
