Imports System
Imports java.io
Imports java.util
Imports System.IO.Stream
Imports java.util.zip
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices

''' <summary>
''' Zip helpers built on the java.io and java.util.zip stream types. Every error is rethrown as a
''' plain Exception that carries only the message.
''' </summary>
Public Class Ziplib

    ''' <summary>
    ''' Extracts each entry in archive order: directory entries become folders and file entries are
    ''' streamed to disk. It returns True on success and throws otherwise.
    ''' </summary>
    Public Shared Function Uncompress(ByVal strZipFileName As String, ByVal strLocation As String) As Boolean
        Dim fis As FileInputStream = Nothing
        Dim zis As ZipInputStream = Nothing
        Try
            fis = New FileInputStream(strZipFileName)
            zis = New ZipInputStream(fis)
            Dim zenter As ZipEntry
            Dim bRetVal As Boolean = True

            ' The buffer is SByte because the Java stream read and write methods take signed
            ' bytes. An upper bound of 1024 gives 1025 elements.
            Dim bytes(1024) As SByte
            ' The root is built the same way as each entry path below, so the StartsWith test
            ' compares two full paths normalised by the same GetFullPath call.
            Dim strRoot As String = IO.Path.GetFullPath(strLocation.Replace("\", "/"))

            Do While True
                zenter = zis.getNextEntry()
                If zenter Is Nothing Then
                    Exit Do
                End If
                ' An entry is written only inside strLocation.
                If Not IO.Path.GetFullPath(strLocation.Replace("\", "/") + zenter.getName).StartsWith(strRoot) Then
                    Throw New Exception("The update holds a file outside its folder: " + zenter.getName)
                End If

                If zenter.isDirectory = True Then
                    If Not My.Computer.FileSystem.DirectoryExists(strLocation + zenter.getName) Then
                        My.Computer.FileSystem.CreateDirectory(strLocation + zenter.getName)
                    End If
                Else
                    Dim fos As New FileOutputStream(strLocation.Replace("\", "/") + zenter.getName)

                    Dim n As Integer

                    Do While True
                        ' read returns bytes of the current entry only and returns -1 at the end
                        ' of that entry, which ends this inner loop.
                        n = zis.read(bytes)
                        If n < 0 Then
                            Exit Do
                        End If
                        fos.write(bytes, 0, n)
                    Loop
                    fos.close()
                End If
            Loop

            Return bRetVal

        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            ' The zip stream is closed before the file stream it wraps. Closing both here releases
            ' the archive whether or not extraction succeeded.
            If zis IsNot Nothing Then zis.close()
            If fis IsNot Nothing Then fis.close()
        End Try
    End Function

    ''' <summary>
    ''' Writes each listed file as one entry of a new archive and returns True once all of them are
    ''' written.
    ''' </summary>
    Public Shared Function Compress(ByVal strFileNames() As String, ByVal strZipFileName As String) As Boolean
        Dim bRetVal As Boolean = False
        Try

            Dim fos As New FileOutputStream(strZipFileName)
            Dim zos As New ZipOutputStream(fos)


            Dim strfile As String
            For Each strfile In strFileNames
                Dim fis As New FileInputStream(strfile)

                ' Substring(3) drops the first three characters of the path, for example
                ' "C:\app\a.txt" becomes the entry name "app/a.txt".
                Dim ze As New ZipEntry(strfile.Substring(3).Replace("\", "/"))

                zos.putNextEntry(ze)

                Dim bytes(1024) As SByte

                Dim n As Integer

                Do While True
                    n = fis.read(bytes)
                    If n < 0 Then
                        Exit Do
                    End If
                    zos.write(bytes, 0, n)
                Loop
                ' closeEntry finishes this entry's data before the next putNextEntry starts
                ' another.
                zos.closeEntry()
                fis.close()
            Next
            ' The zip stream is closed before the file stream so the archive's closing records are
            ' written through to the file.
            zos.close()
            fos.close()
            bRetVal = True

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return bRetVal
    End Function


End Class
