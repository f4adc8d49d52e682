' Turns mouse activity on a skinned top border into commands for the parent window, and tracks
' which caption element is hovered or pressed. The constructor reads the parent's style bits once
' to decide which buttons exist. MouseDown marks an element Pressed and MouseMove keeps the
' pressed element current. MouseUp resets the state and then acts on the element under the release
' point. Every state change raises BtnStateChanged so a listener can redraw, and the back and
' forward elements are reported through HotKey instead of being handled here.
Option Compare Text
Imports System.Runtime.InteropServices
<ComVisible(False)>
Public Class TopBorder

    Inherits SkinBorder

    ''' <summary>
    ''' Shared button state: which buttons exist, the element under the mouse (MouseOver), and its
    ''' visual state (OverState). Every mouse handler reads or writes it.
    ''' </summary>
    Public ParentBtns As Globals.BorderBtns
    ''' <summary>
    ''' While this stays Nothing, icon clicks do nothing and an icon double-click is treated like a
    ''' caption double-click.
    ''' </summary>
    Public ParentIcon As Icon = Nothing
    Public ParentTitle As String = ""

    Event BtnStateChanged()
    ''' <summary>
    ''' Raised with BrowserBack or BrowserForward when the navigation elements are clicked.
    ''' </summary>
    Event HotKey(ByVal key As Keys)

    Public Skin As BSSkin

    Sub New(ByVal hWndParent As IntPtr, ByVal Theme As BSSkin)
        ' Arrow is passed as the border cursor, and the base constructor applies it only when the
        ' parent is sizable.
        MyBase.New(Globals.BorderID.Top, Cursors.Arrow, hWndParent)

        Skin = Theme

        With ParentBtns
            .HelpBox = CBool((WinAPI.GetWindowLong(hWndParent, WinAPI.GWL_EXSTYLE) And WinAPI.ExtendedWindowStyles.WS_EX_CONTEXTHELP))
            .MinBox = CBool((WinAPI.GetWindowLong(hWndParent, WinAPI.GWL_STYLE) And WinAPI.WindowStyles.WS_MINIMIZEBOX))
            .MaxBox = CBool((WinAPI.GetWindowLong(hWndParent, WinAPI.GWL_STYLE) And WinAPI.WindowStyles.WS_MAXIMIZEBOX))
            ' ResBox is a snapshot of the maximized state at construction, while each hit test
            ' below reads the parent's current maximized bit again.
            .ResBox = CBool((WinAPI.GetWindowLong(hWndParent, WinAPI.GWL_STYLE) And WinAPI.WindowStyles.WS_MAXIMIZE))
        End With
    End Sub

    Public Sub TopMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        ' The hit test needs this window's size and the live maximized state, because button
        ' positions can shift when the parent is maximized.
        Dim Test As Globals.BtnTest = Skin.HitTest(e.Location, Me.Pos.Size, Me.ParentBtns, CBool((WinAPI.GetWindowLong(hWndParent, WinAPI.GWL_STYLE) And WinAPI.WindowStyles.WS_MAXIMIZE)))    'Get border HitTest

        If e.Button = Windows.Forms.MouseButtons.Left Then                                                                                                                              'Check if left mouse button
            If e.Clicks = 2 Then                                                                                                                                                        'Check for doubleclick
                ' A double-click on the icon closes the parent. Any other double-click becomes a
                ' caption double-click, which the parent's default handling turns into maximize or
                ' restore.
                If (Test = Globals.BtnTest.Icon And Me.ParentIcon IsNot Nothing) Then                                                                                                   'Check icon was doubleclicked
                    WinAPI.ReleaseCapture()                                                                                                                                             'Release mouse capture
                    WinAPI.SendMessageTimeout(hWndParent, WinAPI.WM_SYSCOMMAND, New IntPtr(WinAPI.SC_CLOSE), IntPtr.Zero, WinAPI.SendMessageTimeOutFlags.SMTO_NORMAL, 0, IntPtr.Zero) 'Send close command to ParentForm
                Else                                                                                                                                                                    'Icon Not found
                    WinAPI.ReleaseCapture()                                                                                                                                             'Release mouse capture
                    MouseDblClick()                                                                                                                                                     'Fire mouseDblClick
                End If
            Else                                                                                                                                                                        'No doubleclick
                ' A press on bare caption area has no button to track, so it starts a window move
                ' through the parent instead.
                If (ParentBtns.MouseOver = Globals.BtnTest.TopBorder) Then                                                                                                              'mouse click go to move window
                    EnterState(WinAPI.HitTestValues.Caption)                                                                                                                            'Send system message
                Else                                                                                                                                                                    'mouse click is inside contol
                    ' Pressed is kept until TopMouseUp resets it; TopMouseMove only changes which
                    ' element the press applies to.
                    ParentBtns.MouseOver = Test                                                                                                                                         'Save rectangle HitTest
                    ParentBtns.OverState = Globals.BtnState.Pressed                                                                                                                     'State  = Pressed
                    RaiseEvent BtnStateChanged()                                                                                                                                        'Fire BtnStateChanged
                End If
            End If
        End If
        ' Checked separately from the left-button branch, so a right press always sends this
        ' message whatever the hit test says. The cursor's screen position is packed into one
        ' value with MakeDWord.
        If e.Button = Windows.Forms.MouseButtons.Right Then                                                                                                                             'Mouse right button click
            WinAPI.SendMessageTimeout(hWndParent, &H313, IntPtr.Zero, WinAPI.MakeDWord(Cursor.Position.X, Cursor.Position.Y), WinAPI.SendMessageTimeOutFlags.SMTO_NORMAL, 0, IntPtr.Zero)    'Send message for show main form SysMenu
        End If

    End Sub

    Public Sub TopMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        ' The state is reset before acting, so the press ends even when the release falls on no
        ' button.
        Me.ParentBtns.MouseOver = Globals.BtnTest.TopBorder                                                                                         'TopBorder
        Me.ParentBtns.OverState = Globals.BtnState.Normal                                                                                           'State Normal
        RaiseEvent BtnStateChanged()                                                                                                                'Fire ViewBtnState
        ' Tested at the release point, so a press on Close dragged off and released elsewhere does
        ' nothing.
        Dim Test As Globals.BtnTest = Skin.HitTest(e.Location, Me.Pos.Size, ParentBtns, CBool((WinAPI.GetWindowLong(hWndParent, WinAPI.GWL_STYLE) And WinAPI.WindowStyles.WS_MAXIMIZE))) ' Save for future use

        If e.Button = Windows.Forms.MouseButtons.Left Then                                                                                          'Check if left mouse button
            WinAPI.ReleaseCapture()                                                                                                                 'Release mouse capture
            Select Case Test                                                                                                                        'Selecet HitTest case
                Case Globals.BtnTest.Close          'Close btn
                    WinAPI.SendMessageTimeout(hWndParent, WinAPI.WM_SYSCOMMAND, New IntPtr(WinAPI.SC_CLOSE), IntPtr.Zero, WinAPI.SendMessageTimeOutFlags.SMTO_NORMAL, 0, IntPtr.Zero)           'Send MessageClose
                ' Both buttons reuse the caption double-click, so the parent decides whether to
                ' maximize or restore.
                Case Globals.BtnTest.Max, Globals.BtnTest.Res     'Max/Restore Btn
                    MouseDblClick()                                                         'Launch MouseDblClick
                Case Globals.BtnTest.Help           'Help Btn
                    WinAPI.SendMessageTimeout(hWndParent, WinAPI.WM_SYSCOMMAND, New IntPtr(&HF180), IntPtr.Zero, WinAPI.SendMessageTimeOutFlags.SMTO_NORMAL, 0, IntPtr.Zero)                   'Send MessageContextHelp
                Case Globals.BtnTest.Min            'Min Btn
                    WinAPI.SendMessageTimeout(hWndParent, WinAPI.WM_SYSCOMMAND, New IntPtr(WinAPI.SC_MINIMIZE), IntPtr.Zero, WinAPI.SendMessageTimeOutFlags.SMTO_NORMAL, 0, IntPtr.Zero)       'Send MessageMin with LType.MouseLeft
                Case Globals.BtnTest.Icon           'Icon
                    If ParentIcon Is Nothing Then
                        Exit Sub
                    End If
                    ' The menu point is offset from the parent's outer corner by its frame and
                    ' caption sizes. For example, with the parent at (100,50), frame 8 by 8,
                    ' border 1 by 1 and caption 23, the point becomes (107,80).
                    Dim Pos As WinAPI.Rect = GlobalFunc.WinGetRect(hWndParent)
                    Pos.Left += SystemInformation.FrameBorderSize.Width - SystemInformation.BorderSize.Width
                    Pos.Top += SystemInformation.CaptionHeight + SystemInformation.FrameBorderSize.Height - SystemInformation.BorderSize.Height
                    ' Coordinates are clamped to zero so that a parent partly off the left or top
                    ' screen edge still gets a menu point on screen.
                    If (Pos.Left < 0) Then Pos.Left = 0
                    If (Pos.Top < 0) Then Pos.Top = 0
                    WinAPI.SendMessageTimeout(hWndParent, &H313, IntPtr.Zero, WinAPI.MakeDWord(Pos.Left, Pos.Top), WinAPI.SendMessageTimeOutFlags.SMTO_NORMAL, 0, IntPtr.Zero)
                Case Globals.BtnTest.NavBack           'Back
                    RaiseEvent HotKey(Keys.BrowserBack)
                Case Globals.BtnTest.NavFore        'Forward
                    RaiseEvent HotKey(Keys.BrowserForward)
                ' Other elements, including the bare caption, are ignored on release.
                Case Else
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Sends the parent the same message a real double-click on its caption would produce, with the
    ''' Caption hit-test code.
    ''' </summary>
    Public Sub MouseDblClick()
        WinAPI.SendMessageTimeout(hWndParent, WinAPI.WM_NCLBUTTONDBLCLK, New IntPtr(WinAPI.HitTestValues.Caption), IntPtr.Zero, WinAPI.SendMessageTimeOutFlags.SMTO_NORMAL, 0, IntPtr.Zero) 'Send mouse double click to parentWindow
    End Sub

    Public Sub TopMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        Dim Test As Globals.BtnTest = Skin.HitTest(Me.PointToClient(Cursor.Position), Me.Pos.Size, Me.ParentBtns, CBool((WinAPI.GetWindowLong(hWndParent, WinAPI.GWL_STYLE) And WinAPI.WindowStyles.WS_MAXIMIZE))) 'Get new HitTest

        ' During a press every move is reported, so the listener can show the element as pressed
        ' only while the mouse stays over it.
        If ParentBtns.OverState = Globals.BtnState.Pressed Then                                                                                                                                                                                     'Pressed State
            ParentBtns.MouseOver = Test                                                                                                                                                                                                             'Save new HitTest
            RaiseEvent BtnStateChanged()                                                                                                                                                                                                            'Call View State change
            Exit Sub                                                                                                                                                                                                                                'Exit sub
        End If

        ' Outside a press, the event is raised only when the element under the mouse changes, not
        ' on every move.
        If (ParentBtns.MouseOver <> Test) Then                                                                                                                                                                                                      'Mouse is changing the control where it is moving
            ParentBtns.MouseOver = Test                                                                                                                                                                                                             'Save new HitTest
            ParentBtns.OverState = Globals.BtnState.Hover                                                                                                                                                                                           'Change state, btn mouse over
            RaiseEvent BtnStateChanged()                                                                                                                                                                                                            'Call View State change
        End If

    End Sub

    ''' <summary>
    ''' Only MouseOver is cleared here and OverState is left unchanged. A press that leaves the
    ''' window stays Pressed until a mouse-up arrives.
    ''' </summary>
    Public Sub TopMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        ParentBtns.MouseOver = Globals.BtnTest.TopBorder        'Set TopBorder
        RaiseEvent BtnStateChanged()                            'Update
    End Sub

End Class
