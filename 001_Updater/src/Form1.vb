Imports System.Net.WebClient

Public Class Form1
    Private updateinfopath As String = "http://updates.example/updates/vse7/versioninfo.txt"
    Private dlfile As String = My.Application.Info.DirectoryPath + "\versioninfo.txt"
    Private zipped_update_path As String = My.Application.Info.DirectoryPath + "\update.zip"

    ''' <summary>
    ''' Runs when the update zip has downloaded. It unpacks the zip into a temp folder and copies
    ''' its top-level files and folders over the application folder. It then deletes the temp folder
    ''' and the zip, and hands over to vse7.exe. Any exception along the way, including a download
    ''' error, is shown in a message box and the updater stays open.
    ''' </summary>
    Private Sub DlUpdateComplete(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        Try
            ' Rethrowing the download error sends it to the same Catch block as the unpacking and
            ' copy failures, so all of them are reported the same way.
            If e.Error IsNot Nothing Then Throw e.Error
            My.Computer.FileSystem.CreateDirectory(My.Application.Info.DirectoryPath + "\temp")
            ' The trailing backslash is required because Uncompress appends each entry name
            ' directly to this path.
            Ziplib.Uncompress(zipped_update_path, My.Application.Info.DirectoryPath + "\temp\")

            My.Application.DoEvents()

            For Each foundFile As String In My.Computer.FileSystem.GetFiles( _
            My.Application.Info.DirectoryPath + "\temp")

                Dim fileinfo As New System.IO.FileInfo(foundFile)
                ' Passing True overwrites files that already exist, which the update needs in
                ' order to replace installed files.
                My.Computer.FileSystem.CopyFile(foundFile, My.Application.Info.DirectoryPath + "\" + fileinfo.Name, True)

            Next foundFile

            For Each foundDirectory As String In My.Computer.FileSystem.GetDirectories( _
             My.Application.Info.DirectoryPath + "\temp")
                Dim dirinfo As New System.IO.DirectoryInfo(foundDirectory)
                ' Each subfolder is copied as a whole, overwriting existing contents, so nested
                ' files arrive through this loop rather than the file loop above.
                My.Computer.FileSystem.CopyDirectory(foundDirectory, My.Application.Info.DirectoryPath + "\" + dirinfo.Name, True)

            Next foundDirectory

            ' Removing the temp folder and the zip after copying means the next update unpacks
            ' into an empty folder.
            My.Computer.FileSystem.DeleteDirectory(My.Application.Info.DirectoryPath + "\temp", FileIO.DeleteDirectoryOption.DeleteAllContents)
            My.Computer.FileSystem.DeleteFile(zipped_update_path)

            If MsgBox("Update succesfully installed", MsgBoxStyle.Information) = MsgBoxResult.Ok Then
                ' The same empty noupdate.conf is written on every path in this form that starts
                ' vse7.exe, and End then stops the updater at once.
                My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath + "\noupdate.conf", "", False)
                Process.Start(My.Application.Info.DirectoryPath + "\vse7.exe")
                End
            End If
        Catch f As Exception
            MsgBox(f.Message, MsgBoxStyle.Critical)
        End Try

    End Sub
    ''' <summary>
    ''' Runs when versioninfo.txt has downloaded. Its first line is a four-part version and its
    ''' second line is the URL of the update zip. The remote version is compared with the product
    ''' version of the local vse7.exe, and the user is offered the download only when it counts as
    ''' newer.
    ''' </summary>
    Private Sub DlComplete(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        If e.Error IsNot Nothing Then
            MsgBox(e.Error.Message, MsgBoxStyle.Critical)
            Exit Sub
        End If
        Dim str As String = My.Computer.FileSystem.ReadAllText(dlfile)
        ' The Trim calls below remove any line-break characters left on each piece after the
        ' split.
        Dim strvsplit() As String = str.Split(vbCrLf)
        Dim verstr As String = strvsplit.GetValue(0).ToString.Trim
        Dim verspl() As String = verstr.Split(".")
        ' Each part converts implicitly from String to Integer. A version with fewer than four
        ' parts, such as "1.2.3", makes GetValue(3) throw. A non-numeric part throws a cast error.
        ' Neither is caught in this method.
        Dim ver_maj As Integer = verspl.GetValue(0)
        Dim ver_min As Integer = verspl.GetValue(1)
        Dim ver_rev As Integer = verspl.GetValue(2)
        Dim ver_build As Integer = verspl.GetValue(3)


        Dim vse7version As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(My.Application.Info.DirectoryPath + "\vse7.exe")

        If (vse7version.ProductMajorPart < ver_maj) Or (vse7version.ProductMajorPart <= ver_maj And vse7version.ProductMinorPart < ver_min) Or (vse7version.ProductMajorPart <= ver_maj And vse7version.ProductMinorPart <= ver_min And vse7version.ProductBuildPart < ver_rev) Then
            If MsgBox("Found new update: " & ver_maj & "." & ver_min & "." & ver_rev & "." & ver_build & vbCrLf & "Ready to install?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' A new client is created for each download, and its completion event runs
                ' DlUpdateComplete.
                Dim updateClient As New Net.WebClient()
                AddHandler updateClient.DownloadFileCompleted, AddressOf DlUpdateComplete
                Dim zipuri As New Uri(strvsplit.GetValue(1).ToString.Trim)
                Try
                    ' The download is asynchronous, so this Try only catches errors raised while
                    ' starting it. Network errors arrive later in e.Error.
                    updateClient.DownloadFileAsync(zipuri, zipped_update_path)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                End Try
            Else
                My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath + "\noupdate.conf", "", False)
                Process.Start(My.Application.Info.DirectoryPath + "\vse7.exe")
                End
            End If
        Else
            MsgBox("No updates found.", MsgBoxStyle.Information)
            My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath + "\noupdate.conf", "", False)
            Process.Start(My.Application.Info.DirectoryPath + "\vse7.exe")
            End
        End If

    End Sub
    ''' <summary>
    ''' The update check starts as soon as the form loads.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim tempClient As New Net.WebClient()
        AddHandler tempClient.DownloadFileCompleted, AddressOf DlComplete
        Dim updateuri As New Uri(updateinfopath)
        Try

            tempClient.DownloadFileAsync(updateuri, dlfile)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Repeats the same check as Form1_Load on demand, with DlComplete handling the result.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim tempClient As New Net.WebClient()
        AddHandler tempClient.DownloadFileCompleted, AddressOf DlComplete
        Dim updateuri As New Uri(updateinfopath)
        Try
            tempClient.DownloadFileAsync(updateuri, dlfile)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
End Class
