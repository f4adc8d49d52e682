Imports System.IO
Imports System.Text

''' <summary>
''' Writes Shell Link (.lnk) files for the tests: a header with HasLinkInfo and a LinkInfo whose
''' local base path is the target.
''' </summary>
Public Module Shortcuts

    Public Sub WriteLnk(ByVal lnkPath As String, ByVal target As String)
        Dim path As Byte() = Encoding.UTF8.GetBytes(target & vbNullChar)
        Dim volumeId As Byte() = {&H11, 0, 0, 0, 3, 0, 0, 0, 0, 0, 0, 0, &H10, 0, 0, 0, 0}
        Dim infoHeader As Integer = &H1C
        Dim basePathOffset As Integer = infoHeader + volumeId.Length
        Dim suffixOffset As Integer = basePathOffset + path.Length
        Dim infoSize As Integer = suffixOffset + 1
        Using w As New BinaryWriter(File.Create(lnkPath))
            w.Write(&H4C)
            w.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray())
            w.Write(&H2)
            w.Write(New Byte(&H4C - 24 - 1) {})
            w.Write(infoSize)
            w.Write(infoHeader)
            w.Write(1)
            w.Write(infoHeader)
            w.Write(basePathOffset)
            w.Write(0)
            w.Write(suffixOffset)
            w.Write(volumeId)
            w.Write(path)
            w.Write(CByte(0))
        End Using
    End Sub

End Module
