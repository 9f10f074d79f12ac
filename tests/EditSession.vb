Imports System.Reflection
Imports Edit

''' <summary>
''' テスト用: 印刷ファイルで編集ツール (frmEdit) を、印刷プレビューの cmdEdit_Click と同じ設定で開き、操作する。
''' </summary>
Friend Module EditSession

    ''' <summary>lines の印刷ファイル a.spf を dir に書き、それで frmEdit を開く (見出しツリーは secs)。</summary>
    Friend Function OpenEditor(ByVal dir As String, ByVal lines() As String, ByVal ParamArray secs() As CSection) As frmEdit
        Dim fn As New frmEdit()
        With fn
            .PrnFileName = WritePrintFile(dir, "a.spf", lines)
            .FontName = "ＭＳ 明朝"
            .FontSize = 10.5
            .HelpFile = ""
            .g_pSecBuf.AddRange(secs)
            .Show()
        End With
        Pump()
        Return fn
    End Function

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
        Return fn.rtbEdit.Text.Replace(vbCrLf, "|")
    End Function

    ''' <summary>見出しツリーの上位のノード i をクリックする。</summary>
    Friend Sub ClickNode(ByVal fn As frmEdit, ByVal i As Integer)
        Invoke(fn.tvOutline, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(fn.tvOutline.Nodes(i), MouseButtons.Left, 1, 0, 0))
    End Sub

    ''' <summary>編集を捨てて閉じる (変更の問いには No)。</summary>
    Friend Sub CloseEditor(ByVal fn As frmEdit)
        Using d As New UiDriver(Function(f) UiDriver.Click(f, "No"))
            fn.cmdClose.PerformClick()
        End Using
        fn.Dispose()
    End Sub

    ''' <summary>非公開のフィールドかプロパティの値。</summary>
    Friend Function Member(ByVal o As Object, ByVal name As String) As Object
        Const bf As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim f As FieldInfo = o.GetType().GetField(name, bf)
        If f IsNot Nothing Then Return f.GetValue(o)
        Return o.GetType().GetProperty(name, bf).GetValue(o)
    End Function

    ''' <summary>非公開のメソッドを呼ぶ。</summary>
    Friend Sub Invoke(ByVal o As Object, ByVal name As String, ByVal ParamArray args() As Object)
        o.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(o, args)
    End Sub

    Friend Sub Pump()
        For i As Integer = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Next
    End Sub
End Module
