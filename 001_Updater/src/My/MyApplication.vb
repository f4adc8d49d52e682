Namespace My
    
    Partial Friend Class MyApplication
        
        ''' <summary>
        ''' Runs before the form loads. With no network, it launches vse7.exe and ends the updater,
        ''' so no download is ever attempted.
        ''' </summary>
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Global.Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            If My.Computer.Network.IsAvailable = False Then
                Process.Start(My.Application.Info.DirectoryPath & "\vse7.exe")
                End
            End If
        End Sub
    End Class
End Namespace
