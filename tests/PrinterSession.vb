Imports System.IO
Imports System.Reflection
Imports Printer
Imports PrinterLib.mdlDefinesT

''' <summary>テスト用: Sub Main と同じ手順で印刷ファイルを読み、プレビュー画面を開く。</summary>
Friend Module PrinterSession

    ''' <summary>example/sample.spf (README の例) の \ 区切りの名前。</summary>
    Public Function ExampleFile() As String
        ' Goes four folders up from the test assembly's folder to reach example/sample.spf.
        ' WinPath makes it a \ name as the program expects.
        Return WinPath(Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(PrinterSession).Assembly.Location), "..", "..", "..", "..", "example", "sample.spf")))
    End Function

    ''' <summary>mdlMain の Private な手続きを呼ぶ。</summary>
    Public Function CallMain(ByVal name As String, ByVal ParamArray args() As Object) As Object
        ' Finds the private static method in Printer.mdlMain. If the name is wrong, GetMethod
        ' gives Nothing and Invoke throws.
        Return GetType(Preview).Assembly.GetType("Printer.mdlMain").GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, args)
    End Function

    ''' <summary>読み込みからレイアウトまで (書式ダイアログは OK のまま)。プレビューは表示済み。</summary>
    Public Function OpenPreview(ByVal spf As String) As Preview
        ' Resets the same globals that a start from Sub Main would set, because earlier tests
        ' leave them changed.
        mtTxtCtrl.buf = New List(Of String)
        g_nRunMode = ENUM_RUNMODE.runmodePreview
        g_strPrnFile = spf
        g_strPrnFilePath = Path.GetDirectoryName(spf)
        CallMain("ReadRegFormat")
        ' -1 means the file has no packed header, so it is read as a plain print file.
        If DocumentOpen(g_strPrnFile, False) = -1 Then ReadPrnFile()
        SetRadicalX()
        SetPageStyleValue()
        mtPageStyle.PreView = True
        frmPreview = New Preview
        ' Show followed by DoEvents lets the form's load and layout run before the preview is
        ' returned.
        frmPreview.Show()
        Application.DoEvents()
        Return frmPreview
    End Function

    ''' <summary>生成されたページごとの文字列。</summary>
    Public Function PageTexts(ByVal pv As Preview) As List(Of String)
        Dim texts As New List(Of String)
        ' One string per generated page, in page order.
        For i As Integer = 0 To pv.c1PrintDocument1.Pages.Count - 1
            texts.Add(pv.c1PrintDocument1.Pages(i).GetText())
        Next
        Return texts
    End Function
End Module
