''' <summary>
''' 処理中の表示。呼び出し側が Label1.Text を設定して Show し、終わったら Close する。
''' </summary>
Friend Class frmWait

End Class
