' Emulates the byte-oriented string functions LenB, LeftB, MidB and RightB by measuring and
' slicing text as Shift_JIS bytes, and clears a picture box's image. Every byte helper encodes the
' whole string, slices the byte array and decodes the slice back.
Imports System.Text
Imports System.Drawing.Image

Public Class VB6Convert
  Public Shared Function LenB(ByVal stTarget As String) As Integer

    Return (Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget))

  End Function
  Public Shared Function LeftB(ByVal stTarget As String, ByVal iByteSize As Integer) As String

    Return (MidB(stTarget, 1, iByteSize))

  End Function
  Public Shared Function MidB(ByVal stTarget As String, ByVal iStart As Integer) As String
    Dim bytes As Byte()
    Dim enc As Encoding

    '結果文字列を宣言
    enc = Encoding.GetEncoding("Shift_JIS")

    'すべてのバイトを取得
    bytes = enc.GetBytes(stTarget)

    '文字列を返す
    Return (enc.GetString(bytes, iStart - 1, bytes.Length - iStart + 1))

  End Function

  ''' <summary>
  ''' iStart is a 1-based byte offset and iByteSize a byte count, so MidB("abcd", 2, 2) decodes
  ''' bytes 1..2 and returns "bc"; a range past the encoded length raises from GetString.
  ''' </summary>
  Public Shared Function MidB(ByVal stTarget As String, ByVal iStart As Integer, ByVal iByteSize As Integer) As String
    Dim bytes As Byte()
    Dim enc As Encoding

    '結果文字列を宣言
    enc = Encoding.GetEncoding("Shift_JIS")

    '必要なバイトを取得
    bytes = enc.GetBytes(stTarget)

    '文字列を返す
    Return (enc.GetString(bytes, iStart - 1, iByteSize))

  End Function
  ''' <summary>
  ''' Takes the last iByteSize encoded bytes, so iByteSize must not exceed LenB(stTarget).
  ''' </summary>
  Public Shared Function RightB(ByVal stTarget As String, ByVal iByteSize As Integer) As String
    Dim bytes As Byte()
    Dim enc As Encoding

    '結果文字列を宣言
    enc = Encoding.GetEncoding("Shift_JIS")

    '全バイトを取得
    bytes = enc.GetBytes(stTarget)

    '文字列を返す
    Return (enc.GetString(bytes, bytes.Length - iByteSize, iByteSize))

  End Function
  ''' <summary>
  ''' Disposes the image before detaching it so its GDI resources are released; afterwards pic.Image
  ''' is Nothing.
  ''' </summary>
  Public Shared Sub PcitureCls(ByVal pic As System.Windows.Forms.PictureBox)
    If pic.Image IsNot Nothing Then
      pic.Image.Dispose()
      pic.Image = Nothing
    End If
  End Sub


End Class
