' Provides a borderless, layered popup window that sits beside another top-level window and shows
' part of its skin. The constructor turns the form into a tool-style popup owned by the parent
' handle. UpdateLayered pushes pixels from a skin buffer onto it with per-pixel alpha. EnterState
' hands a mouse press over to the parent, so the parent's own move or size handling runs.
Option Compare Text
Public Class SkinBorder

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handle of the decorated window; EnterState and the subclasses send every message to it.
    ''' </summary>
    Public hWndParent As IntPtr
    Public Type As Globals.BorderID

    Sub New(ByVal SkinType As Globals.BorderID, ByVal CursorsType As Cursor, ByVal hWnd As IntPtr)
        MyBase.New()

        Type = SkinType                                                                                             'Type of border
        hWndParent = hWnd                                                                                           'Set hWndParent To hWnd
        ' The cursor is applied only when the parent has a sizing frame, so a fixed-size parent
        ' keeps the default cursor over its border.
        If CBool(WinAPI.GetWindowLong(hWndParent, WinAPI.GWL_STYLE) And WinAPI.WindowStyles.WS_SIZEFRAME) Then       'Set cursor types
            Me.Cursor = CursorsType
        End If
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None                                                                                                                         'No borders
        ' Overwrites the whole style with the popup bit alone, dropping any caption or frame the
        ' form would otherwise get.
        WinAPI.SetWindowLong(Me.Handle, WinAPI.GWL_STYLE, New IntPtr(WinAPI.WindowStyles.WS_POPUP))                                                                                       'No parent Forms
        ' The layered bit is what lets UpdateLayered paint this window; the tool-window bit keeps
        ' it out of the taskbar.
        WinAPI.SetWindowLong(Me.Handle, WinAPI.GWL_EXSTYLE, New IntPtr(WinAPI.ExtendedWindowStyles.WS_EX_LAYERED Or WinAPI.ExtendedWindowStyles.WS_EX_TOOLWINDOW Or WinAPI.ExtendedWindowStyles.WS_EX_NOPARENTNOTIFY))   'Set NoParentNotify, Layered, NotShowsInTaskBar styles
        WinAPI.SetWindowLong(Me.Handle, -8, hWnd)                                                                                                                                       'Sets the Owner for this form to the designated parent form

    End Sub

    ''' <summary>
    ''' Capture is released first so the parent can take the non-client press, and the parent is
    ''' activated before the message. A code such as Caption makes the parent's default handling
    ''' start a window move.
    ''' </summary>
    Public Sub EnterState(ByVal HitTest As WinAPI.HitTestValues)
        WinAPI.ReleaseCapture()                                                                                                                      'Release mouse click
        GlobalFunc.WinActivate(hWndParent)                                                                                                           'Activation Parent Form
        WinAPI.SendMessageTimeout(hWndParent, WinAPI.WM_NCLBUTTONDOWN, New IntPtr(HitTest), IntPtr.Zero, WinAPI.SendMessageTimeOutFlags.SMTO_NORMAL, 0, IntPtr.Zero)   'Send system message
    End Sub

    Public Sub UpdateLayered(ByVal Skin As BSSkin, ByVal Pos As Point, ByVal SrcRect As Rectangle)
        ' The window moves to Pos in screen coordinates and takes the size of SrcRect. Pixels are
        ' copied from the source buffer starting at SrcRect's corner, so SrcRect (0,30,200,8)
        ' shows a 200 by 8 strip taken 30 pixels down.
        WinAPI.UpdateLayeredWindow(Me.Handle, Skin.Buffer.DC, Pos, New Size(SrcRect.Width, SrcRect.Height), Settings.GSkin.Buffer.DC, New Point(SrcRect.X, SrcRect.Y), 0, Settings.GSkin.Buffer.pBlend, WinAPI.ULW_ALPHA)    'Updates the position, size, shape, content, and translucency of a layered window.
    End Sub

    Public ReadOnly Property Pos() As WinAPI.Rect
        Get
            Dim NewRect As New WinAPI.Rect
            WinAPI.GetWindowRect(Me.Handle, NewRect)
            Return NewRect
        End Get
    End Property

End Class
