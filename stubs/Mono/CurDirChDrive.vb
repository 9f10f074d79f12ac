'*************************************************************************************************
'   Stand-in (代替) for Microsoft.VisualBasic's CurDir(Drive) and ChDrive(Drive), which throw
'   ArgumentException under Mono for the root "/" that Path.GetPathRoot gives here. Compiled into
'   the projects whose files call them, so that their calls find these first; any other drive is
'   passed on to Microsoft.VisualBasic unchanged.
'   There are no drives here: for "/" CurDir gives the current folder (the root when that folder has
'   been removed) and ChDrive does nothing.
'*************************************************************************************************
Module CurDirChDrive

    Public Function CurDir(ByVal Drive As String) As String
        If Drive = "/" Then
            ' Windows では使用中のカレントフォルダは消せずに残るが、ここでは消える。そのときはルート。
            Try
                Return Microsoft.VisualBasic.FileSystem.CurDir()
            Catch ex As System.IO.IOException
                Return Drive
            End Try
        End If
        Return Microsoft.VisualBasic.FileSystem.CurDir(Drive)
    End Function

    Public Sub ChDrive(ByVal Drive As String)
        If Drive = "/" Then Return
        Microsoft.VisualBasic.FileSystem.ChDrive(Drive)
    End Sub

End Module
