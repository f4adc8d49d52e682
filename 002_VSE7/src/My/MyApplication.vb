Namespace My

    Partial Friend Class MyApplication
        ''' <summary>
        ''' Set only inside the first-run block below, and read only by the all-users copy loops
        ''' that follow it.
        ''' </summary>
        Private alluserprogpath As String

        ''' <summary>
        ''' Runs once per application start and mirrors the current user's Start Menu programs
        ''' folder, then the all-users one, into "All Programs" beside the executable.
        ''' </summary>
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' Copies only once: after "All Programs" exists beside the executable, later starts
            ' skip this block.
            If Not My.Computer.FileSystem.DirectoryExists(My.Application.Info.DirectoryPath & "\All Programs") Then
                ' GetDirectories lists only top-level subfolders. CopyDirectory then copies each
                ' one whole, so nested menu folders come along.
                For Each dirpath As String In My.Computer.FileSystem.GetDirectories(Environment.GetFolderPath(Environment.SpecialFolder.Programs))
                    Dim dirinfo As New System.IO.DirectoryInfo(dirpath)
                    ' DirectoryInfo.Name is the last path segment, so "...\Programs\Accessories"
                    ' maps to "<exe folder>\All Programs\Accessories".
                    Dim targetpath As String = My.Application.Info.DirectoryPath & "\All Programs\" & dirinfo.Name
                    My.Computer.FileSystem.CopyDirectory(dirpath, targetpath, True)
                Next
                ' Loose top-level entries are handled here because the directory loop above skips
                ' them.
                For Each filepath As String In My.Computer.FileSystem.GetFiles(Environment.GetFolderPath(Environment.SpecialFolder.Programs))
                    Dim fileinfo As New System.IO.FileInfo(filepath)
                    Dim targetpath As String = My.Application.Info.DirectoryPath & "\All Programs\" & fileinfo.Name
                    My.Computer.FileSystem.CopyFile(filepath, targetpath, True)
                Next
                ' The lowercased OS name lets "Microsoft Windows Vista Business" match "vista".
                ' Every other OS name takes the CommonPrograms branch.
                If My.Computer.Info.OSFullName.ToLower().Contains("vista") Then
                    ' Example: "c:\windows\system32" becomes
                    ' "c:\ProgramData\Microsoft\Windows\Start Menu\Programs"; the lowercasing lets
                    ' the match ignore case.
                    alluserprogpath = Replace(Environment.GetFolderPath(Environment.SpecialFolder.System).ToLower(), "windows\system32", "ProgramData\Microsoft\Windows\Start Menu\Programs")
                Else
                    ' The all-users Start Menu programs, e.g. "...\All Users\Start Menu\Programs".
                    alluserprogpath = Environment.GetFolderPath(Environment.SpecialFolder.CommonPrograms)
                End If
                ' Runs after the per-user copy, and with overwrite on, same-named all-users
                ' entries replace per-user ones.
                For Each dirpath As String In My.Computer.FileSystem.GetDirectories(alluserprogpath)
                    ' Mirrors the per-user directory loop, but reads from the all-users path
                    ' chosen above.
                    Dim dirinfo As New System.IO.DirectoryInfo(dirpath)
                    Dim targetpath As String = My.Application.Info.DirectoryPath & "\All Programs\" & dirinfo.Name
                    My.Computer.FileSystem.CopyDirectory(dirpath, targetpath, True)
                Next
                ' Mirrors the per-user file loop, but reads from the all-users path chosen above.
                For Each filepath As String In My.Computer.FileSystem.GetFiles(alluserprogpath)
                    Dim fileinfo As New System.IO.FileInfo(filepath)
                    Dim targetpath As String = My.Application.Info.DirectoryPath & "\All Programs\" & fileinfo.Name
                    My.Computer.FileSystem.CopyFile(filepath, targetpath, True)
                Next
            End If
        End Sub
    End Class

End Namespace
