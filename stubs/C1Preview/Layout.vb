' ComponentOne のプレビュー部品 C1.C1Preview の代替 (stand-in): ページ割り付け (Generate の中身)。
Namespace C1.C1Preview

    Friend MustInherit Class PageItem
        Public MustOverride Sub Draw(ByVal g As Graphics)
    End Class

    Friend Class TextItem
        Inherits PageItem
        Public Text As String
        Public Sub New(ByVal text As String)
            Me.Text = text
        End Sub
        Public Overrides Sub Draw(ByVal g As Graphics)
        End Sub
    End Class

    Friend Class DocLayout
        Private m_doc As C1PrintDocument
        Public Sub New(ByVal doc As C1PrintDocument)
            m_doc = doc
        End Sub
        Public Sub Run()
        End Sub
    End Class

End Namespace
