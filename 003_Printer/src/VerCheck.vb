' Looks up where a separate version-check tool is installed, then launches it with the calling
' application's name and window handle. The install folder comes from the Setup section of an INI
' file, and the tool's executable name is appended to it. The function returns True only when a
' process was actually started.
Imports System.IO
Imports System.Text

Module VerCheck

    Private Const VER_CHECK_INI As String = "SGVerCheck.INI"
    Private Const VER_CHECK_EXE As String = "VerCheck.EXE"
    Private Const MAX_PATH As Short = 260S
    Private Const INSTALL_PATH As String = "InstallPath"


    Public Function RunVerCheck(ByVal strAppName As String, ByVal hWnd As Integer) As Boolean
        Dim cAns As Integer
        Dim sbBuf As New StringBuilder(MAX_PATH)
        Dim strAry As String
        Dim strChk As String
        Dim strErr As String

        strErr = "バージョン情報確認ツールがインストールされていません。"

        ' バージョン確認用iniファイルから
        ' バージョン情報確認ツールのインストールパスを取得
        ImportLib.GetPrivateProfileString("Setup", INSTALL_PATH, "XXX", sbBuf, sbBuf.Capacity, VER_CHECK_INI)

        ' "XXX" is the default passed to GetPrivateProfileString, so getting it back means the
        ' InstallPath key (or the INI file) was not found. A bare file name like this is resolved
        ' by the Win32 API in the Windows directory.
        Dim strPath As String = sbBuf.ToString()

        ' バージョン情報確認ツールがインストールされていない場合は関数を抜ける
        If strPath = "XXX" Then
            ' Returns False without checking for or starting anything.
            Return False
        End If

        ' キーパラメータの値を取得
        strAry = String.Format("{0} {1}", strAppName, hWnd)

        ' バージョン情報確認ツールのフルパスの取得
        With sbBuf
            .Clear()
            .Append(strPath)
            .Append("\")
            .Append(VER_CHECK_EXE)
        End With
        strChk = sbBuf.ToString  'ﾌﾙﾊﾟｽ={サーバー名}\PRODATA\SG\SEIKYU\VerCheck\VerCheck.EXE

        '既にインストールされている場合
        If System.IO.File.Exists(strChk) Then
            ' cAns keeps its initial 0 when the executable is missing, so the function then
            ' returns False.
            cAns = System.Diagnostics.Process.Start(strChk, strAry).Id
        End If

        RunVerCheck = CBool(IIf(cAns <> &H0, True, False))
    End Function

End Module
