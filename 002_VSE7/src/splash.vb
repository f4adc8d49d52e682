' Finds the taskbar's Start button window when the form loads, then installs a low-level mouse
' hook so that clicks on that button show or hide menu_form. On systems whose OS name contains
' "xp", the handle is looked up under Shell_TrayWnd. Otherwise it is taken as a top-level window
' of class BUTTON. Each release on the button flips the visibility flag, and hiding the menu also
' hides icon_form. The splash form hides itself on load and again on the first Timer1 tick, after
' which the timer stops.
Imports System.Runtime.InteropServices.Marshal
Imports imageprocessing.imgWorks
Imports WindowsHookLib
Public NotInheritable Class splash
    Private Declare Ansi Function FindWindow Lib "user32" Alias "FindWindowA" (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpClassName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpWindowName As String) As Integer

    Private Declare Ansi Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz1 As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz2 As String) As Integer
    Dim tWnd As IntPtr = 0
    Dim bWnd As IntPtr = 0
    Public WithEvents mousehook As New LLMouseHook
    ''' <summary>
    ''' Set only in mousehook_MouseUp, it records the last toggle rather than reading
    ''' menu_form.Visible.
    ''' </summary>
    Public visibility As Boolean

    Private Sub splash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If My.Computer.Info.OSFullName.ToLower.Contains("xp") Then
            Me.tWnd = FindWindow("Shell_TrayWnd", Nothing)
            ' bWnd is still 0 here, so FindWindowEx returns the first BUTTON child of the tray
            ' window.
            Me.bWnd = FindWindowEx(Me.tWnd, Me.bWnd, "BUTTON", Nothing)
        Else
            Me.bWnd = FindWindow("BUTTON", Nothing)
        End If
        ' The hook is installed only after bWnd is known, because both mouse handlers compare
        ' against it.
        mousehook.InstallHook(True)
        Me.Visible = False
        Timer1.Start()
    End Sub

    Private Sub mousehook_MouseUp(ByVal sender As System.IntPtr, ByVal e As LLMouseEventArgs) Handles mousehook.MouseUp
        ' sender is the window handle the hook reports, so only clicks on the stored button toggle
        ' the menu.
        If (sender = bWnd) Then
            e.Handled = True
            If Not Me.visibility Then
                menu_form.Visible = True
                Me.visibility = True
                menu_form.Activate()
            Else
                menu_form.Visible = False
                Me.visibility = False
                icon_form.Visible = False
            End If
        End If
    End Sub

    Private Sub mousehook_MouseDown(ByVal sender As System.IntPtr, ByVal e As LLMouseEventArgs) Handles mousehook.MouseDown
        ' The press is marked handled as well as the release, so neither half of a click on the
        ' button is left unhandled.
        If sender = bWnd Then
            e.Handled = True
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Visible = False
        Timer1.Stop()
    End Sub
End Class

Public Interface IItem
    ReadOnly Property Title() As String
    ReadOnly Property Description() As String
End Interface
