Imports System.IO
Imports Xunit

Public Class ZiplibTests

    <Fact>
    Public Sub CompressThenUncompressRestoresFilesAndFolders()
        ' A fresh GUID in "N" form, 32 hex digits with no hyphens, gives each run its own folder,
        ' so runs never share files.
        Dim work As String = Path.Combine(Path.GetTempPath(), "ziplib-" & Guid.NewGuid().ToString("N"))
        Dim src As String = Path.Combine(work, "src")
        Directory.CreateDirectory(Path.Combine(src, "docs"))
        File.WriteAllText(Path.Combine(src, "readme.txt"), "top level")
        ' The bytes 0 and 255 are the extremes, so the check below shows binary content comes back
        ' byte for byte.
        File.WriteAllBytes(Path.Combine(src, "docs", "data.bin"), New Byte() {0, 200, 7, 255})
        Dim zip As String = Path.Combine(work, "update.zip")

        ' Two files in different folders are packed, so the round trip also has to rebuild the
        ' docs subfolder.
        Assert.True(Ziplib.Compress(New String() {Path.Combine(src, "readme.txt"), Path.Combine(src, "docs", "data.bin")}, zip))

        ' Compress keeps each path after its first three characters (the drive, on Windows).
        Dim dest As String = Path.Combine(work, "out") & "/"
        Directory.CreateDirectory(dest)
        Assert.True(Ziplib.Uncompress(zip, dest))
        ' For example, a source of C:\Temp\ziplib-x\src comes back under dest as
        ' Temp\ziplib-x\src, because the first three characters "C:\" are dropped.
        Dim kept As String = Path.Combine(dest, src.Substring(3))
        Assert.Equal("top level", File.ReadAllText(Path.Combine(kept, "readme.txt")))
        Assert.Equal(New Byte() {0, 200, 7, 255}, File.ReadAllBytes(Path.Combine(kept, "docs", "data.bin")))
        Directory.Delete(work, True)
    End Sub

    <Fact>
    Public Sub UncompressMakesTheZipsFolderEntries()
        Dim work As String = Path.Combine(Path.GetTempPath(), "ziplib-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(work)
        Dim zip As String = Path.Combine(work, "update.zip")
        ' The archive is built directly with System.IO.Compression, so the test can choose entry
        ' names that Compress would never write.
        Using archive As New Compression.ZipArchive(File.Create(zip), Compression.ZipArchiveMode.Create)
            ' A name ending in "/" is a folder entry with no data, so only the folder itself can
            ' come from it.
            archive.CreateEntry("empty/")
            Using w As New StreamWriter(archive.CreateEntry("docs/a.txt").Open())
                w.Write("inner")
            End Using
        End Using

        Ziplib.Uncompress(zip, work & "/")
        ' The empty folder has to exist even though no file in the zip lies inside it.
        Assert.True(Directory.Exists(Path.Combine(work, "empty")))
        Assert.Equal("inner", File.ReadAllText(Path.Combine(work, "docs", "a.txt")))
        Directory.Delete(work, True)
    End Sub

    <Fact>
    Public Sub UncompressRefusesAnEntryThatLeavesTheFolder()
        Dim work As String = Path.Combine(Path.GetTempPath(), "ziplib-" & Guid.NewGuid().ToString("N"))
        Dim dest As String = Path.Combine(work, "temp")
        Directory.CreateDirectory(dest)
        Dim zip As String = Path.Combine(work, "update.zip")
        Using archive As New Compression.ZipArchive(File.Create(zip), Compression.ZipArchiveMode.Create)
            ' This entry name resolves to work, one level above dest, and not to a place inside
            ' dest.
            archive.CreateEntry("../vse7.exe").Open().Close()
        End Using

        ' Uncompress has to throw here rather than return False.
        Assert.ThrowsAny(Of Exception)(Sub() Ziplib.Uncompress(zip, dest & "/"))
        ' The file check looks in work itself, so it shows that nothing was written outside dest
        ' before the throw.
        Assert.False(File.Exists(Path.Combine(work, "vse7.exe")))
        Directory.Delete(work, True)
    End Sub

    <Fact>
    Public Sub UncompressOfAMissingZipThrows()
        Dim missing As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".zip")
        ' A zip that does not exist ends in an exception, not in a False result.
        Assert.ThrowsAny(Of Exception)(Sub() Ziplib.Uncompress(missing, Path.GetTempPath()))
    End Sub

End Class
