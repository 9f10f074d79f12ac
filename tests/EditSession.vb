Imports System.Reflection
Imports Edit
Imports Printer

''' <summary>
''' テスト用: 印刷ファイルで編集ツール (frmEdit) を、印刷プレビューの 編集 ボタンから開き、操作する。
''' </summary>
Friend Module EditSession

    ''' <summary>
    ''' lines の印刷ファイル a.spf を dir に書いてプレビューで開き、EditInPreview で body をしてからプレビューを閉じる。
    ''' </summary>
    Friend Sub EditFile(ByVal dir As String, ByVal lines() As String, ByVal body As Action(Of frmEdit), Optional ByVal answer As String = "No")
        ' The Try closes the preview even when the edit throws.
        Dim pv As Preview = OpenPreview(WritePrintFile(dir, "a.spf", lines))
        Try
            EditInPreview(pv, body, answer)
        Finally
            pv.Close()
        End Try
    End Sub

    ''' <summary>
    ''' プレビューの 編集 を押し、プログラムと同じく ShowDialog で開いた frmEdit で body をする。まだ開いて
    ''' いれば 編集終了 で閉じ、変更の問いに answer (body が失敗した時は いいえ)。body の失敗と、画面の
    ''' 処理 (ボタンのクリックなど) で起きた例外はその後で投げる。
    ''' </summary>
    Friend Sub EditInPreview(ByVal pv As Preview, ByVal body As Action(Of frmEdit), Optional ByVal answer As String = "No")
        ' The handler keeps only the first UI exception, but a failure from body overwrites
        ' whatever is held.
        Dim failure As Exception = Nothing
        ' 処理されない例外は Mono ではメッセージループを終わらせ、テストが止まったままになる
        Dim onError As New Threading.ThreadExceptionEventHandler(Sub(s, e) If failure Is Nothing Then failure = e.Exception)
        ' Exceptions raised by the editor's handlers during the modal loop are caught here and
        ' rethrown after the editor has closed.
        AddHandler Application.ThreadException, onError
        ' The callback returns False for any window other than frmEdit and True once frmEdit is
        ' seen.
        Using d As New UiDriver(Function(f)
                                    If Not TypeOf f Is frmEdit Then Return False
                                    ' BeginInvoke queues body to run on the editor's own message
                                    ' loop after the callback returns. Pump then lets the form
                                    ' finish showing before body touches it.
                                    f.BeginInvoke(New Action(Sub()
                                                                 Dim fn As frmEdit = CType(f, frmEdit)
                                                                 Pump()
                                                                 Try
                                                                     body(fn)
                                                                 Catch ex As Exception
                                                                     failure = ex
                                                                 End Try
                                                                 ' If body left the editor open, the close button is
                                                                 ' pressed while a second driver answers the change
                                                                 ' question. It answers with answer, or with No after
                                                                 ' a failure, so a failing test saves nothing.
                                                                 If fn.Visible Then
                                                                     Using m As New UiDriver(Function(g) g.GetType().Name = "MessageBoxForm" AndAlso UiDriver.Click(g, If(failure Is Nothing, answer, "No")))
                                                                         fn.cmdClose.PerformClick()
                                                                     End Using
                                                                 End If
                                                             End Sub))
                                    Return True
                                End Function)
            ' The editor is opened modally from this click, so the call returns only after the
            ' editor closes.
            pv.cmdEdit.PerformClick()
        End Using
        ' The handler is removed before any rethrow, so it never outlives this call.
        RemoveHandler Application.ThreadException, onError
        ' ExceptionDispatchInfo rethrows the captured exception with its original stack trace.
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>編集ツールのパレット (frmEdit の非公開の mEditTool)。</summary>
    Friend Function Tool(ByVal fn As frmEdit) As frmEditTool
        Return CType(Member(fn, "mEditTool"), frmEditTool)
    End Function

    ''' <summary>
    ''' 選択する。Mono の RichTextBox は Select の長さを置く前に SelectionChanged を起こすので、
    ''' そのハンドラーがするパレットの更新をもう一度する。
    ''' </summary>
    Friend Sub Sel(ByVal fn As frmEdit, ByVal start As Integer, ByVal length As Integer)
        fn.rtbEdit.Select(start, length)
        Tool(fn).UpdateWindow(fn.rtbEdit)
    End Sub

    ''' <summary>本文の改行 (CR LF) を | にしたもの。</summary>
    Friend Function TextOf(ByVal fn As frmEdit) As String
        ' For example, "abc" CR LF "def" CR LF becomes "abc|def|", the form every test compares
        ' against.
        Return fn.rtbEdit.Text.Replace(vbCrLf, "|")
    End Function

    ''' <summary>見出しツリーのノードをクリックする。</summary>
    Friend Sub ClickNode(ByVal fn As frmEdit, ByVal node As TreeNode)
        ' OnNodeMouseClick is protected, so it is called through reflection with a single left
        ' click at 0,0.
        Invoke(fn.tvOutline, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0))
    End Sub

    ''' <summary>非公開のフィールドかプロパティの値。</summary>
    Friend Function Member(ByVal o As Object, ByVal name As String) As Object
        Const bf As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        ' Fields are searched before properties. If neither exists, GetProperty returns Nothing
        ' and the call throws.
        Dim f As FieldInfo = o.GetType().GetField(name, bf)
        If f IsNot Nothing Then Return f.GetValue(o)
        Return o.GetType().GetProperty(name, bf).GetValue(o)
    End Function

    ''' <summary>非公開のメソッドを呼ぶ。</summary>
    Friend Sub Invoke(ByVal o As Object, ByVal name As String, ByVal ParamArray args() As Object)
        ' Only non-public instance methods are searched, so a public method of that name is not
        ' found.
        o.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(o, args)
    End Sub

    Friend Sub Pump()
        ' Ten rounds of DoEvents with 5 ms sleeps, about 50 ms in all, let queued messages run
        ' before the test acts.
        For i As Integer = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Next
    End Sub
End Module
