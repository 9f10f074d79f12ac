Imports System.IO
Imports System.Text

'*************************************************************************************************
'   ImportLib.vb - Edit / Printer 共通の定義モジュール
'   ・リッチテキストボックスへ送るメッセージ番号と構造体
'   ・印刷ファイルの状態フラグ
'   ・パック形式 (.prn) に画像を入れるためのエンコード／デコード
'   Win32 API (SendMessage など) は stubs\Win32 の同名モジュール (Partial) に置く。
'*************************************************************************************************
Partial Public Module ImportLib

    '--- リッチテキストボックスのメッセージ番号 (Win32)
    Public Const EM_CANPASTE As Integer = &H432
    Public Const EM_CANUNDO As Integer = &HC6
    Public Const EM_CANREDO As Integer = &H455
    Public Const EM_EXGETSEL As Integer = &H434
    Public Const EM_EXSETSEL As Integer = &H437
    Public Const EM_GETMODIFY As Integer = &HB8
    Public Const EM_GETSELTEXT As Integer = &H43E
    Public Const EM_LINEFROMCHAR As Integer = &HC9
    Public Const EM_LINEINDEX As Integer = &HBB
    Public Const EM_LINELENGTH As Integer = &HC1
    Public Const EM_REDO As Integer = &H454
    Public Const EM_SETMODIFY As Integer = &HB9
    Public Const EM_UNDO As Integer = &HC7

    ''' <summary>
    ''' A character range; cpMin is the first position and cpMax the position after the last.
    ''' </summary>
    Public Structure CHARRANGE
        Public cpMin As Integer
        Public cpMax As Integer
    End Structure

    ''' <summary>
    ''' Text to find (strText) and the range it is looked for in (chrg).
    ''' </summary>
    Public Structure FINDTEXT
        Public chrg As CHARRANGE
        Public strText As String
    End Structure

    Public Structure POINTAPI
        Public x As Integer
        Public y As Integer
    End Structure

    '--- 印刷フラグ (Module1.DrwTextOut が参照する)
    Public g_bln_PrnBxFlg As Boolean
    Public g_bln_PrnRpFlg As Boolean

    '--- エンコード後の１行の文字数
    Private Const ENCODE_LINE_LEN As Integer = 76

    '************************************************************
    '   機能：ファイルをテキスト行へエンコードする
    '   引数：strSrcFile  ：元のファイル (フォルダなしの名前はカレントフォルダ)
    '         strDstFile  ：書き出すテキストファイル (上書き)
    ' -----------------------------------------------
    '   各行は Base64 の文字 (A-Z a-z 0-9 + / =) だけで ENCODE_LINE_LEN 文字ずつ。
    '   LineInput / PrintLine でそのまま読み書きできる。
    '************************************************************
    Public Sub EncodeFile(ByVal strSrcFile As String, ByVal strDstFile As String)
        Dim bytData() As Byte
        Dim strData As String
        Dim sb As New StringBuilder
        Dim i As Integer

        bytData = File.ReadAllBytes(strSrcFile)
        strData = Convert.ToBase64String(bytData)
        For i = 0 To strData.Length - 1 Step ENCODE_LINE_LEN
            sb.Append(strData.Substring(i, Math.Min(ENCODE_LINE_LEN, strData.Length - i)))
            sb.Append(vbCrLf)
        Next
        File.WriteAllText(strDstFile, sb.ToString, Encoding.ASCII)
    End Sub

    '************************************************************
    '   機能：EncodeFile のテキスト行を元のファイルに戻す
    '   引数：strSrcFile  ：エンコードされたテキストファイル
    '         strDstFile  ：書き出すファイル (上書き)
    ' -----------------------------------------------
    '   行末の CR/LF と空白は読み飛ばす。
    '************************************************************
    Public Sub DecodeFile(ByVal strSrcFile As String, ByVal strDstFile As String)
        Dim strData As String

        strData = File.ReadAllText(strSrcFile, Encoding.ASCII)
        File.WriteAllBytes(strDstFile, Convert.FromBase64String(strData))
    End Sub

End Module
