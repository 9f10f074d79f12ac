' Asks the DocuWorks toolkit for its version text and checks whether the product is present and
' whether its major version reaches cDwVer, reporting the outcome as an eDocuInstalled value.
Imports FujiXerox.DocuWorks.Toolkit

Module mdlDocuWorks

    Public Enum eDocuInstalled
        Installed = 0
        NotInstalled = -1
        OutOfVersion = -2
        UnKnown = -9
    End Enum

    Public Const cDwVer As Integer = 7
    Public Const sDwName As String = "DocuWorks Printer"

    '-------------------------------------------------------------------------------
    '   機能： DocuWorksのインストールをチェックする
    '   引数： 無し
    '   戻値： eDocuInstalled.OutOfVersion/eDocuInstalled.Installed/eDocuInstalled.NotInstalled/eDocuInstalled.UnKnown
    '   備考： DocuWorksの機能が使用できるバージョンかも取得する
    '-------------------------------------------------------------------------------
    Public Function CheckDocuWokrs() As eDocuInstalled
        Dim idx As Integer = 0
        Dim dwVer As Integer
        Dim sInfo As String = ""

        Xdwapi.XDW_GetInformation(1, sInfo)
        If sInfo = "" Then
            'Not Installed
            Return eDocuInstalled.NotInstalled
        End If

        ' Only the text before the first dot is parsed as the major version: "8.0" gives 8 and
        ' Installed, "6.1" gives OutOfVersion, and text with no dot, such as "8", or with a
        ' non-numeric prefix gives UnKnown.
        idx = sInfo.IndexOf(".")
        If idx >= 0 Then
            If Integer.TryParse(sInfo.Substring(0, idx), dwVer) Then
                ' The comparison is inclusive, so version 7 itself counts as installed.
                If dwVer >= cDwVer Then
                    'installed
                    Return eDocuInstalled.Installed
                Else
                    'バージョンエラー
                    Return eDocuInstalled.OutOfVersion
                End If
            Else
                'UnKnown
                Return eDocuInstalled.UnKnown
            End If
        Else
            'UnKnown
            Return eDocuInstalled.UnKnown
        End If
    End Function

End Module
