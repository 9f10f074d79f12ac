Imports System.IO
Imports System.Text

''' <summary>テスト用の印刷ファイルと画像を一時フォルダに作る。</summary>
Public Module TestFiles
    ''' <summary>
    ''' Shift_JIS (code page 932), used for every print file these helpers write.
    ''' </summary>
    Public ReadOnly SJis As Encoding = Encoding.GetEncoding(932)

    ''' <summary>新しい一時フォルダ (/ 区切り)。</summary>
    Public Function NewFolder() As String
        ' Eight hex characters of a new GUID give each call its own folder. The folders are not
        ' deleted afterwards.
        Dim d As String = Path.Combine(Path.GetTempPath(), "prtest" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>プログラムが使う \ 区切りの名前にする。</summary>
    Public Function WinPath(ByVal p As String) As String
        ' Only / is replaced. A name that already uses \ comes back unchanged.
        Return p.Replace("/", "\")
    End Function

    ''' <summary>Shift_JIS の印刷ファイルを書き、その \ 区切りの名前を返す。</summary>
    Public Function WritePrintFile(ByVal folder As String, ByVal name As String, ByVal ParamArray lines() As String) As String
        ' Lines are joined with CRLF, and one more is appended, so the last line also ends with a
        ' line break.
        File.WriteAllText(Path.Combine(folder, name), String.Join(vbCrLf, lines) & vbCrLf, SJis)
        Return WinPath(Path.Combine(folder, name))
    End Function

    ''' <summary>小さな PNG を書き、そのバイト列を返す。</summary>
    Public Function WritePicture(ByVal folder As String, ByVal name As String, ByVal color As Color) As Byte()
        ' A 24×16 picture filled with one colour. The bytes returned are read back from disk, so
        ' they equal the saved file exactly.
        Using bmp As New Bitmap(24, 16)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(color)
            End Using
            bmp.Save(Path.Combine(folder, name), Imaging.ImageFormat.Png)
        End Using
        Return File.ReadAllBytes(Path.Combine(folder, name))
    End Function
End Module
