''' <summary>
''' テスト用: Printer.exe の Sub Main をこのプロセスの引数で走らせ (Environment.GetCommandLineArgs が
''' そのまま Printer の引数になる)、開いたフォームの文字列を "FORM " に続けて標準出力に書く。
''' 環境変数 HOST_CLICK (| 区切り) のうち、フォームにある最初のボタンを押し、無ければ閉じる。
''' 待ち表示 (frmWait、Progress) はプログラム自身が閉じるので、書くだけにする。
''' </summary>
Module Host
    Sub Main()
        Dim clicks As String() = (If(Environment.GetEnvironmentVariable("HOST_CLICK"), "")).Split("|"c)
        Using New UiDriver(Function(f As Form)
                               Console.WriteLine("FORM " & f.GetType().Name & " " & UiDriver.TextOf(f).Replace(vbCrLf, " ").Replace(vbLf, " "))
                               If f.GetType().Name = "frmWait" OrElse f.GetType().Name = "Progress" Then Return True
                               If Not clicks.Any(Function(c) c <> "" AndAlso UiDriver.Click(f, c)) Then f.Close()
                               Return True
                           End Function)
            GetType(Printer.Cover).Assembly.EntryPoint.Invoke(Nothing, Nothing)
        End Using
        Console.WriteLine("END")
    End Sub
End Module
