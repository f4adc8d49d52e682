''' <summary>
''' Fades the form in over 250 ms when it loads and fades it out over 200 ms while it closes, using
''' AnimateWindow's blend.
''' </summary>
Public Class SplashScreen

    Private Sub SplashScreen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        WinAPI.AnimateWindow(Handle, 200, WinAPI.AW_BLEND Or WinAPI.AW_HIDE)
    End Sub

    Private Sub SplashScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        WinAPI.AnimateWindow(Handle, 250, WinAPI.AW_BLEND)
    End Sub

End Class
