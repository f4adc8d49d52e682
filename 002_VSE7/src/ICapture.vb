''' <summary>
''' Screen captures for the menu's glass background.
''' </summary>
Public Module ICapture

    ''' <summary>
    ''' What the screen shows inside the window's bounds.
    ''' </summary>
    Public Function Window(ByVal handle As IntPtr) As Image
        Dim bounds As Rectangle = Control.FromHandle(handle).Bounds
        Dim capture As New Bitmap(bounds.Width, bounds.Height)
        Using g As Graphics = Graphics.FromImage(capture)
            g.CopyFromScreen(bounds.Location, Point.Empty, bounds.Size)
        End Using
        Return capture
    End Function

End Module
