' DocuWorks Toolkit (FujiXerox.DocuWorks.Toolkit) の代替 (stand-in)。DocuWorks はこの機械に無いため、
' 入っていない機械と同じに答える: 情報は空文字列。mdlDocuWorks.CheckDocuWokrs が呼ぶ。
Namespace FujiXerox.DocuWorks.Toolkit
    Public Class Xdwapi
        Public Shared Function XDW_GetInformation(ByVal index As Integer, ByRef value As String) As Integer
            value = ""
            Return -1
        End Function
    End Class
End Namespace
