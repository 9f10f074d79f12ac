' Holds cover page settings for four items, each with its text, an output flag and a font size,
' plus a shared font name, and saves or loads them as UTF-8 XML through XmlSerializer.
Option Explicit On 

Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

Public Class Cover


    ''' <summary>
    ''' FontSize is kept as text; the constructor sets "28" or "18".
    ''' </summary>
    Public Structure CoverItem
        Dim ItemValue As String
        Dim Out As Boolean
        Dim FontSize As String
    End Structure

    Const defFontSz1 As Double = 28
    Const defFontSz2 As Double = 18
    Const defFontNm As String = "ＭＳ 明朝"
    ''' <summary>
    ''' XmlSerializer writes these public fields; the constants are not serialized.
    ''' </summary>
    Public Ver As Integer = 1
    Public FontName As String = defFontNm
    Public Kouji As CoverItem
    Public Sekkeisyo As CoverItem
    Public Hiduke As CoverItem
    Public Kaisya As CoverItem

    Public Sub New()
        Kouji.ItemValue = ""
        Kouji.Out = True
        Kouji.FontSize = CStr(defFontSz1)

        Sekkeisyo.ItemValue = ""
        Sekkeisyo.Out = True
        Sekkeisyo.FontSize = CStr(defFontSz1)


        Hiduke.ItemValue = ""
        Hiduke.Out = True
        Hiduke.FontSize = CStr(defFontSz2)

        Kaisya.ItemValue = ""
        Kaisya.Out = True
        Kaisya.FontSize = CStr(defFontSz2)
    End Sub

    Public Sub Save(ByVal FileName As String)
        Dim xmlserialize As New XmlSerializer(GetType(Cover))
        ' False overwrites any existing file, and UTF8Encoding(False) writes no byte-order mark.
        Dim sw As New System.IO.StreamWriter(FileName, False, New System.Text.UTF8Encoding(False))

        xmlserialize.Serialize(sw, Me)
        sw.Close()
    End Sub
    Public Sub Read(ByVal FileName As String)
        Dim xmlserialize As New XmlSerializer(GetType(Cover))
        Dim sr As New System.IO.StreamReader(FileName, New System.Text.UTF8Encoding(False))
        Dim loaded As Cover
        Try
            ' XmlSerializer builds the object with the parameterless constructor, so elements
            ' missing from the file keep its defaults.
            loaded = DirectCast(xmlserialize.Deserialize(sr), Cover)
        Finally
            sr.Close()
        End Try
        ' Only the font name and the four items are copied into this instance; Ver keeps its
        ' current value.
        With loaded
            FontName = .FontName
            Kouji = .Kouji
            Sekkeisyo = .Sekkeisyo
            Hiduke = .Hiduke
            Kaisya = .Kaisya
        End With
    End Sub
End Class
