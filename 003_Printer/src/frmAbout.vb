''' <summary>
''' バージョン情報。プログラム名とバージョンはアセンブリ情報から表示する。
''' </summary>
Friend Class frmAbout

    Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        With My.Application.Info
            lblTitle.Text = .Title
            ' Version is the assembly version, shown in full, such as 1.0.0.0.
            lblVersion.Text = "バージョン " & .Version.ToString
        End With
    End Sub

End Class
