' Stand-in for WindowsHookLib's global low-level mouse hook, which needs Windows. While installed,
' it watches the X pointer on its own display connection (libX11), polled every 10 ms, and raises
' MouseDown and MouseUp on button 1's press and release, with the top-level window under the
' pointer as sender (0 over the bare desktop). It only watches: Handled cannot keep a click from
' other windows here.

''' <summary>
''' The event data of a mouse button; setting Handled keeps the click from the window under the
''' pointer.
''' </summary>
Public Class LLMouseEventArgs
    Inherits EventArgs
    Public Property Handled As Boolean
End Class

Public Class LLMouseHook
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (ByVal display As IntPtr) As IntPtr
    Private Declare Function XQueryPointer Lib "libX11.so.6" (ByVal display As IntPtr, ByVal w As IntPtr, ByRef root As IntPtr, ByRef child As IntPtr,
        ByRef rootX As Integer, ByRef rootY As Integer, ByRef winX As Integer, ByRef winY As Integer, ByRef mask As UInteger) As Boolean
    Private Const Button1Mask As UInteger = &H100

    Public Event MouseDown(ByVal sender As IntPtr, ByVal e As LLMouseEventArgs)
    Public Event MouseUp(ByVal sender As IntPtr, ByVal e As LLMouseEventArgs)

    Public ReadOnly Property State As Boolean

    Private WithEvents Poll As New System.Windows.Forms.Timer With {.Interval = 10}
    Private Display As IntPtr
    Private Pressed As Boolean

    Public Sub InstallHook(ByVal hook As Boolean)
        _State = hook
        If Display = IntPtr.Zero Then Display = XOpenDisplay(IntPtr.Zero)
        Poll.Enabled = hook AndAlso Display <> IntPtr.Zero
    End Sub

    Public Sub RemoveHook(ByVal unhook As Boolean)
        If unhook Then
            _State = False
            Poll.Stop()
        End If
    End Sub

    Private Sub Poll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Poll.Tick
        Dim root, child As IntPtr, rootX, rootY, winX, winY As Integer, mask As UInteger
        If Not XQueryPointer(Display, XDefaultRootWindow(Display), root, child, rootX, rootY, winX, winY, mask) Then Return
        Dim down As Boolean = (mask And Button1Mask) <> 0
        If down = Pressed Then Return
        Pressed = down
        If down Then RaiseEvent MouseDown(child, New LLMouseEventArgs) Else RaiseEvent MouseUp(child, New LLMouseEventArgs)
    End Sub
End Class
