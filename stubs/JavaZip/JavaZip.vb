' Stand-in for J#'s java.io and java.util.zip, which are not to be had here. Only the members
' that the Updater's Ziplib calls, with its SByte buffers; the zip work is handed on to
' System.IO.Compression.
Imports System.IO
Imports System.IO.Compression

Namespace Global.java.io

    Public Class FileInputStream
        Friend ReadOnly Stream As Stream

        Public Sub New(ByVal name As String)
            Stream = File.OpenRead(name)
        End Sub

        ''' <summary>Returns the count read, or -1 at the end, as Java does.</summary>
        Public Function read(ByVal b As SByte()) As Integer
            Dim n As Integer = Stream.Read(DirectCast(CObj(b), Byte()), 0, b.Length)
            Return If(n = 0, -1, n)
        End Function

        Public Sub close()
            Stream.Dispose()
        End Sub
    End Class

    Public Class FileOutputStream
        Friend ReadOnly Stream As Stream

        ''' <summary>The file's folder is made when it is missing, since a zip need not list its folders.</summary>
        Public Sub New(ByVal name As String)
            Dim folder As String = Path.GetDirectoryName(Path.GetFullPath(name))
            Directory.CreateDirectory(folder)
            Stream = File.Create(name)
        End Sub

        Public Sub write(ByVal b As SByte(), ByVal off As Integer, ByVal len As Integer)
            Stream.Write(DirectCast(CObj(b), Byte()), off, len)
        End Sub

        Public Sub close()
            Stream.Dispose()
        End Sub
    End Class

End Namespace

Namespace Global.java.util.zip

    Public Class ZipEntry
        Friend ReadOnly Name As String

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public Function getName() As String
            Return Name
        End Function

        Public Function isDirectory() As Boolean
            Return Name.EndsWith("/")
        End Function
    End Class

    Public Class ZipInputStream
        Private ReadOnly Archive As ZipArchive
        Private ReadOnly Entries As IEnumerator(Of ZipArchiveEntry)
        Private Current As Stream

        Public Sub New(ByVal input As Global.java.io.FileInputStream)
            Archive = New ZipArchive(input.Stream, ZipArchiveMode.Read, True)
            Entries = Archive.Entries.GetEnumerator()
        End Sub

        ''' <summary>The next entry, or Nothing after the last.</summary>
        Public Function getNextEntry() As ZipEntry
            If Current IsNot Nothing Then Current.Dispose()
            Current = Nothing
            If Not Entries.MoveNext() Then Return Nothing
            Dim entry As New ZipEntry(Entries.Current.FullName)
            If Not entry.isDirectory() Then Current = Entries.Current.Open()
            Return entry
        End Function

        ''' <summary>Reads the current entry: the count read, or -1 at its end.</summary>
        Public Function read(ByVal b As SByte()) As Integer
            If Current Is Nothing Then Return -1
            Dim n As Integer = Current.Read(DirectCast(CObj(b), Byte()), 0, b.Length)
            Return If(n = 0, -1, n)
        End Function

        Public Sub close()
            If Current IsNot Nothing Then Current.Dispose()
            Archive.Dispose()
        End Sub
    End Class

    Public Class ZipOutputStream
        Private ReadOnly Archive As ZipArchive
        Private Current As Stream

        Public Sub New(ByVal output As Global.java.io.FileOutputStream)
            Archive = New ZipArchive(output.Stream, ZipArchiveMode.Create, True)
        End Sub

        Public Sub putNextEntry(ByVal e As ZipEntry)
            closeEntry()
            Current = Archive.CreateEntry(e.getName()).Open()
        End Sub

        Public Sub write(ByVal b As SByte(), ByVal off As Integer, ByVal len As Integer)
            Current.Write(DirectCast(CObj(b), Byte()), off, len)
        End Sub

        Public Sub closeEntry()
            If Current IsNot Nothing Then Current.Dispose()
            Current = Nothing
        End Sub

        Public Sub close()
            closeEntry()
            Archive.Dispose()
        End Sub
    End Class

End Namespace
