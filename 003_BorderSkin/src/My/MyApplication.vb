Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The splash screen shows at start when the tray menu's "Splash Screen" is checked.
        ''' </summary>
        Protected Overrides Sub OnCreateSplashScreen()
            If Settings.ShowSplash Then Me.SplashScreen = Global.BorderSkin.SplashScreen
        End Sub
    End Class

End Namespace
