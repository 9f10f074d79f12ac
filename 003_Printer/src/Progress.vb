''' <summary>
''' プレビュー作成・印刷処理の進行表示。ProgressBar1 と Label1 は呼び出し側が更新する。
''' </summary>
Friend Class Progress

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' 表示を隠すだけで、処理は続く
        Me.Hide()
    End Sub

End Class
