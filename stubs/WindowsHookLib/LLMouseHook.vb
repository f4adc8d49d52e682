' Stand-in for WindowsHookLib's global low-level mouse hook, which needs Windows. This host has no
' taskbar to hook, so it keeps the installed state and raises no events.

''' <summary>
''' The event data of a mouse button; setting Handled keeps the click from the window under the
''' pointer.
''' </summary>
Public Class LLMouseEventArgs
    Inherits EventArgs
    Public Property Handled As Boolean
End Class

Public Class LLMouseHook
    Public Event MouseDown(ByVal sender As IntPtr, ByVal e As LLMouseEventArgs)
    Public Event MouseUp(ByVal sender As IntPtr, ByVal e As LLMouseEventArgs)

    Public ReadOnly Property State As Boolean

    Public Sub InstallHook(ByVal hook As Boolean)
        _State = hook
    End Sub

    Public Sub RemoveHook(ByVal unhook As Boolean)
        If unhook Then _State = False
    End Sub
End Class
