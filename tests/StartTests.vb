Imports System.IO
Imports Xunit

''' <summary>
''' 起動の仕方ごとの動き。Printer.exe の Sub Main を tests/Host が引数付きで走らせ、出たフォームを記録する。
''' </summary>
Public Class StartTests

    ''' <summary>Host を走らせ、出たフォームの行 ("FORM 型名 文字列") を返す。</summary>
    Friend Shared Function Run(ByVal click As String, ByVal ParamArray args() As String) As List(Of String)
        ' Host's build output, found relative to the test assembly's folder.
        Dim host As String = Path.Combine(Path.GetDirectoryName(GetType(StartTests).Assembly.Location), "..", "..", "..", "Host", "bin", "Debug", "net48", "Host.exe")
        ' Run under mono. Each argument is quoted so that paths with spaces stay one argument.
        Dim psi As New ProcessStartInfo("mono", """" & host & """ " & String.Join(" ", args.Select(Function(a) """" & a & """"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        ' HOST_CLICK holds the captions, separated by |, that Host tries to click on each form.
        psi.EnvironmentVariables("HOST_CLICK") = click
        Using p As Process = Process.Start(psi)
            Dim lines As New List(Of String)
            ' Output is read to its end before WaitForExit, so a full pipe cannot block the child
            ' process.
            While Not p.StandardOutput.EndOfStream
                lines.Add(p.StandardOutput.ReadLine())
            End While
            ' Fails if Host takes longer than 60 seconds to exit.
            Assert.True(p.WaitForExit(60000))
            ' Only the FORM lines are returned; END and other output are dropped.
            Return lines.Where(Function(l) l.StartsWith("FORM ")).ToList()
        End Using
    End Function

    <Fact>
    Public Sub NoFile_OpensTheEmptyPreview()
        Dim forms = Run("OK")
        Assert.Single(forms)
        Assert.StartsWith("FORM Preview 印刷プレビュー", forms(0))
    End Sub

    <Fact>
    Public Sub WrongArguments_SayWhyThenOpenTheEmptyPreview()
        Dim spf As String = WritePrintFile(NewFolder(), "a.spf", "本文<BR>")
        ' Each case pairs the arguments with text expected in the first form. That form is a
        ' message, followed by the empty preview.
        For Each c In {({"1"}, "コマンドライン引数の数が不正なため"),
                       ({"9", spf}, "第1引数に誤りがあるため単独モードで起動します。"),
                       ({"1", WinPath(Path.Combine(NewFolder(), "none.spf"))}, "第2引数で指定されたファイル名が不正です。")}
            Dim forms = Run("OK", c.Item1)
            Assert.Equal(2, forms.Count)
            Assert.Contains(c.Item2, forms(0))
            Assert.StartsWith("FORM Preview ", forms(1))
        Next
    End Sub

    <Fact>
    Public Sub ControlAndConverterModes_AreRefused()
        Dim spf As String = WritePrintFile(NewFolder(), "a.spf", "本文<BR>")
        ' Modes 2, 3 and 4 each give one refusal message and no preview.
        For Each mode In {"2", "3", "4"}
            Dim forms = Run("OK", mode, spf)
            Assert.Single(forms)
            Assert.Contains("不正なファイルが使用されました。", forms(0))
        Next
    End Sub

    <Fact>
    Public Sub PreviewMode_ShowsTheFormatDialogThenThePreview()
        Dim dir As String = NewFolder()
        WritePicture(dir, "p.png", Color.Green)
        Dim spf As String = WritePrintFile(dir, "a.spf", "<OUTLINE SEC=1>概要</OUTLINE>", "本文<BR>", "<IMG SRC=""p.png"" SIZE=50% ALIGN=CENTER>")
        ' Click strips & and compares the start of the text, so "O K" matches the format dialog's
        ' button. frmWait and Progress lines are dropped, since Host only logs them.
        Dim forms = Run("O K", "1", spf).Where(Function(l) Not l.StartsWith("FORM frmWait") AndAlso Not l.StartsWith("FORM Progress")).ToList()
        Assert.Equal(2, forms.Count)
        Assert.StartsWith("FORM Form3 書式", forms(0))
        Assert.StartsWith("FORM Preview ", forms(1))
    End Sub

    <Fact>
    Public Sub PrintMode_ShowsTheFormatDialogThenThePrintDialogAndPrints()
        ' cups-pdf は印刷した人の (passwd の) ホームの PDF フォルダに書く
        Dim pdfDir As String = Path.Combine(File.ReadAllLines("/etc/passwd").Select(Function(l) l.Split(":"c)).First(Function(a) a(0) = Environment.UserName)(5), "PDF")
        Dim before As Integer = If(Directory.Exists(pdfDir), Directory.GetFiles(pdfDir).Length, 0)
        Dim spf As String = WritePrintFile(NewFolder(), "a.spf", "印刷する本文<BR>")
        ' The first caption answers the format dialog, and "OK" answers the print dialog.
        Dim forms = Run("O K|OK", "0", spf).Where(Function(l) Not l.StartsWith("FORM frmWait") AndAlso Not l.StartsWith("FORM Progress")).ToList()
        Assert.Equal(2, forms.Count)
        Assert.StartsWith("FORM Form3 書式", forms(0))
        Assert.Contains("Print range", forms(1))
        ' 仮想プリンタ PDF (cups-pdf) が ~/PDF に書く
        Dim sw As Stopwatch = Stopwatch.StartNew()
        ' Polls every 500 ms for up to 30 s until the number of files in the PDF folder changes.
        While sw.ElapsedMilliseconds < 30000 AndAlso If(Directory.Exists(pdfDir), Directory.GetFiles(pdfDir).Length, 0) = before
            Threading.Thread.Sleep(500)
        End While
        Assert.Equal(before + 1, Directory.GetFiles(pdfDir).Length)
    End Sub

End Class
