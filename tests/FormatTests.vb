Imports System.IO
Imports Printer
Imports Xunit

''' <summary>書式ダイアログ (Form3): 変更の反映、書式保存、左余白の検査、バージョン情報。</summary>
Public Class FormatTests

    <Fact>
    Public Sub ChangedOptions_ReLayOutThePreviewAtTheChosenFontSize()
        ' Opens the sample through the same steps as Sub Main, so before holds the default layout,
        ' which includes its table of contents page.
        Dim pv As Preview = OpenPreview(ExampleFile())
        Dim before As List(Of String) = PageTexts(pv)
        Dim shownSize As String = ""
        ' The driver calls this for each visible form it has not yet answered. Returning False for
        ' anything but Form3 leaves that form for a later tick. Each press of cmdFormat shows a
        ' new Form3 object, so both dialogs reach this code.
        Using d As New UiDriver(Function(f)
                                    If Not TypeOf f Is Form3 Then Return False
                                    ' Queued with BeginInvoke so the Tick handler returns before
                                    ' OK or Cancel closes the dialog and the preview is laid out
                                    ' again.
                                    f.BeginInvoke(New Action(Sub()
                                                                 With CType(f, Form3)
                                                                     ' shownSize also marks the phase. It is empty for
                                                                     ' the first dialog and "-" once that dialog has been
                                                                     ' answered. After the second dialog it holds that
                                                                     ' dialog's font size.
                                                                     If shownSize = "" Then
                                                                         .chkTOC.Checked = False
                                                                         .chkSection.Checked = False
                                                                         .cmbFontSize.SelectedItem = "16pt"
                                                                         ' Set before the click, so the next Form3 takes the
                                                                         ' read-back branch instead of changing the options
                                                                         ' again.
                                                                         shownSize = "-"
                                                                         .CmdOk.PerformClick()
                                                                     Else
                                                                         ' 次に開いた書式にも選んだ大きさが出る
                                                                         shownSize = .cmbFontSize.Text
                                                                         ' Cancel on the second dialog, so the size and page
                                                                         ' checks below see only what the first dialog's OK
                                                                         ' produced.
                                                                         .CmdCancel.PerformClick()
                                                                     End If
                                                                 End With
                                                             End Sub))
                                    Return True
                                End Function)
            ' Each press shows Form3 modally, and the timer ticks inside its loop. So each call
            ' returns only after the driver has closed that dialog, and the two dialogs run one
            ' after the other.
            pv.cmdFormat.PerformClick()
            pv.cmdFormat.PerformClick()
        End Using
        Dim after As List(Of String) = PageTexts(pv)
        ' Everything is read before Close, because the document and the controls belong to the
        ' form.
        Dim laidOutSize As Single = pv.c1PrintDocument1.Style.Font.Size
        Dim enabled As Boolean = pv.Enabled
        ' Find with True searches nested controls. Index 0 throws if no control by that name
        ' exists.
        Dim shown As Boolean = pv.Controls.Find("c1PrintPreviewControl1", True)(0).Visible
        pv.Close()

        ' The sample gives three pages by default: contents, body, and the table and picture page.
        Assert.Equal(3, before.Count)
        ' 目次のページが無くなり、見出しの節番号も付かない
        Assert.StartsWith("概要これは本文の1行目です。", after(0))
        Assert.DoesNotContain(after, Function(t) t.Contains("目　次"))
        ' 16.0F is the font size the preview document itself uses, matching the "16pt" chosen in
        ' the first dialog.
        Assert.Equal(16.0F, laidOutSize)
        Assert.Equal("16pt", shownSize)
        ' The preview is still enabled and its preview control still visible after two modal
        ' dialogs.
        Assert.True(enabled)
        Assert.True(shown)
    End Sub

    <Fact>
    Public Sub SaveStyle_StoresTheSettingsThatTheNextStartReads()
        ' CallMain reaches the private ReadRegFormat by reflection. It loads the stored format
        ' into globals such as g_nLeftMargin, and saved keeps that value for restoring.
        CallMain("ReadRegFormat")
        Dim saved As Short = g_nLeftMargin
        Try
            ' Answered directly in the Tick handler. Cancel closes the dialog without OK, so only
            ' the save button can have stored 27.
            Using d As New UiDriver(Function(f)
                                        If Not TypeOf f Is Form3 Then Return False
                                        With CType(f, Form3)
                                            .TextMargin.Text = "27"
                                            .CmdSaveStyle.PerformClick()
                                            .CmdCancel.PerformClick()
                                        End With
                                        Return True
                                    End Function)
                Using fm As New Form3
                    fm.LoadMode = 1
                    fm.ShowDialog()
                End Using
            End Using
            ' Zeroing the global first proves that the 27 comes from reading the stored settings,
            ' not from a value left in memory.
            g_nLeftMargin = 0
            CallMain("ReadRegFormat")
            Assert.Equal(27, g_nLeftMargin)
        Finally
            ' Runs even when the assertion fails, so later tests and runs get the previous stored
            ' margin back.
            g_nLeftMargin = saved
            WriteRegFormat()
        End Try
    End Sub

    <Fact>
    Public Sub LeftMarginOfZeroOrOverThirty_GetsItsMessageAndTheDialogStays()
        Dim messages As New List(Of String)
        Dim stays As New List(Of Boolean)
        Using d As New UiDriver(Function(f)
                                    ' On Mono a message box is a form whose type is named
                                    ' MessageBoxForm. Its text is recorded and OK pressed during a
                                    ' tick of the message box's own modal loop.
                                    If f.GetType().Name = "MessageBoxForm" Then
                                        messages.Add(UiDriver.TextOf(f))
                                        Return UiDriver.Click(f, "OK")
                                    End If
                                    If Not TypeOf f Is Form3 Then Return False
                                    ' メッセージはモーダルなので、Tick の外 (BeginInvoke) で押す
                                    f.BeginInvoke(New Action(Sub()
                                                                 With CType(f, Form3)
                                                                     ' Trace: "0" is expected to give the message asking
                                                                     ' for a left margin, and "31" is one past the 0–30
                                                                     ' mm range in the second message.
                                                                     For Each m In {"0", "31"}
                                                                         .TextMargin.Text = m
                                                                         ' Each OK blocks until a later tick dismisses the
                                                                         ' message box, so stays is filled only after that
                                                                         ' message has been answered.
                                                                         .CmdOk.PerformClick()
                                                                         ' Visible is still True after OK with a bad margin,
                                                                         ' which shows the dialog did not close.
                                                                         stays.Add(.Visible)
                                                                     Next
                                                                     ' Cancel ends ShowDialog. Without it the test would
                                                                     ' wait on the modal dialog.
                                                                     .CmdCancel.PerformClick()
                                                                 End With
                                                             End Sub))
                                    Return True
                                End Function)
            Using fm As New Form3
                fm.LoadMode = 1
                fm.ShowDialog()
                Assert.Equal(0, fm.GetEndState)
            End Using
        End Using

        ' Both bad values left the dialog open.
        Assert.Equal({True, True}, stays)
        Assert.Equal(2, messages.Count)
        Assert.Contains("左余白を設定してください", messages(0))
        Assert.Contains("左余白は0mm～30mmの間で設定してください", messages(1))
    End Sub

    <Fact>
    Public Sub VersionInfo_OpensFromThePreviewAndFromTheFormatDialog()
        Dim pv As Preview = OpenPreview(ExampleFile())
        Dim abouts As New List(Of String)
        Using d As New UiDriver(Function(f)
                                    ' The about box is closed right after its text is read.
                                    ' Returning True marks it as answered, so it is not counted
                                    ' again.
                                    If TypeOf f Is frmAbout Then
                                        abouts.Add(UiDriver.TextOf(f))
                                        f.Close()
                                        Return True
                                    End If
                                    If Not TypeOf f Is Form3 Then Return False
                                    ' cmdVer opens frmAbout from inside Form3 and blocks until a
                                    ' later tick closes it. Only then does Cancel run.
                                    f.BeginInvoke(New Action(Sub()
                                                                 CType(f, Form3).cmdVer.PerformClick()
                                                                 CType(f, Form3).CmdCancel.PerformClick()
                                                             End Sub))
                                    Return True
                                End Function)
            ' The first about box comes from the preview's own button and the second from the
            ' format dialog, so abouts gets two entries.
            pv.cmdVer.PerformClick()
            pv.cmdFormat.PerformClick()
        End Using
        pv.Close()

        Assert.Equal(2, abouts.Count)
        ' Each about text must hold the Printer assembly's version in the same form.
        Assert.All(abouts, Sub(t) Assert.Contains("バージョン " & GetType(Preview).Assembly.GetName().Version.ToString(), t))
    End Sub

End Class
