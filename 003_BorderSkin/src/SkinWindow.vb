' Draws a skinned frame around another top-level window, hWndParent, out of four separate layered
' border windows: Top, Left, Right and Bottom. The constructor asks the parent to drop its own
' border, and ParentMoved then works out the frame rectangle from the parent's window rect and the
' skin image sizes. That rectangle goes through Move into Update, which draws every edge into the
' one shared Skin.Buffer DC and pushes each slice to its border window. Refresh redraws at the
' current Pos with active or inactive images, and Maximize and Restore switch between the full
' frame and a top strip only. The parent's icon and title are cached here so DrawTitle can paint
' them.
Imports System.Text

Public Class SkinWindow
    ' Variables
    Public WithEvents Top As TopBorder
    Public WithEvents Left As SkinBorder
    Public WithEvents Right As SkinBorder
    Public WithEvents Bottom As SkinBorder

    ''' <summary>
    ''' Chooses MaximizedTopImg and rcTopMaximized in Update, and swaps the inset layout used by
    ''' Maximize for the outset one used by ParentMoved.
    ''' </summary>
    Public Maximized As Boolean
    Public Skin As BSSkin

    Private ParentBtns As BorderBtns
    Private MaximizedBefore As Boolean = False
    Private ParentIcon As Icon = Nothing
    ''' <summary>
    ''' Caption text handed to Skin.DrawTitle on every Update; it is set through the Text property.
    ''' </summary>
    Public ParentTitle As String = ""

    Public hWndParent As IntPtr
    ''' <summary>
    ''' When True, the hWndSkin setter ignores new skins, so this frame keeps the theme given to the
    ''' constructor.
    ''' </summary>
    Private IsExecluded As Boolean = False

    ' Constructors
    Public Sub New(ByVal hWnd As IntPtr, ByVal Theme As BSSkin, ByVal IsExecluded As Boolean)
        Skin = Theme
        hWndParent = hWnd
        Me.IsExecluded = IsExecluded

        ' The borders must exist before ParentMoved, because Update ends by calling
        ' UpdateLayeredWindow on each border's Handle.
        Top = New TopBorder(hWnd, Skin)
        Left = New SkinBorder(BorderID.Left, Cursors.SizeWE, hWnd)
        Right = New SkinBorder(BorderID.Right, Cursors.SizeWE, hWnd)
        Bottom = New SkinBorder(BorderID.Bottom, Cursors.SizeNS, hWnd)
        ParentBorder(ParentBorderFlags.Remove)
        ' Positions the borders before IconChanged and TextChanged run, since both end in Refresh,
        ' which reads Pos back from the borders' own positions.
        ParentMoved()
        IconChanged()
        TextChanged()
    End Sub

    ' Operators
    Public Shared Operator =(ByVal Value1 As SkinWindow, ByVal Value2 As IntPtr) As Boolean
        ' True when the handle belongs to any of the four border windows; Refresh uses this to
        ' count focus on a border as focus on the parent.
        If Value1.Top.Handle = Value2 Then
            Return True
        ElseIf Value1.Left.Handle = Value2 Then
            Return True
        Else
            If Value1.Right.Handle = Value2 Then
                Return True
            Else
                Return Value1.Bottom.Handle = Value2
            End If
        End If
    End Operator
    Public Shared Operator <>(ByVal Value1 As SkinWindow, ByVal Value2 As IntPtr) As Boolean
        Return Not (Value1 = Value2)
    End Operator

    ' Methods
    Public Sub LeftMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Left.MouseDown
        ' Passes the hit-test code for this edge to EnterState, so a drag that starts here sizes
        ' from that side.
        Left.EnterState(WinAPI.HitTestValues.Left)
    End Sub
    Public Sub RightMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Right.MouseDown
        Right.EnterState(WinAPI.HitTestValues.Right)
    End Sub
    Public Sub BottomMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Bottom.MouseDown
        Bottom.EnterState(WinAPI.HitTestValues.Bottom)
    End Sub
    ''' <summary>
    ''' Redraws when the top border reports a caption-button state change, so DrawTitle gets the new
    ''' button state.
    ''' </summary>
    Public Sub HoverChanged() Handles Top.BtnStateChanged
        Refresh()
    End Sub

    Public Sub Maximize()
        Left.Visible = False
        Right.Visible = False
        Bottom.Visible = False
        Maximized = True
        ' Shows the restore button in place of the maximize button in the drawn title.
        Top.ParentBtns.MaxBox = False
        Top.ParentBtns.ResBox = True
        ' Worked example: rcWnd.Left -8 and FrameBorderSize.Width 8 give X = 0 and Width =
        ' rcWnd.Width - 16; with Top -8, CaptionHeight 22, CXDLGFRAME 3 and MaximizedTopImg 30
        ' high, Y = -8 + 22 + 3 - 30 = -13.
        Dim rcWnd As WinAPI.Rect = GlobalFunc.WinGetRect(hWndParent)
        ParentBorder(ParentBorderFlags.Remove)

        ' Set Top
        Move(rcWnd.Left + SystemInformation.FrameBorderSize.Width, _
             rcWnd.Top + ((SystemInformation.CaptionHeight) + (WinAPI.GetSystemMetrics(WinAPI.SystemMetric.CXDLGFRAME) - Skin.MaximizedTopImg.Height)), _
             rcWnd.Width - (SystemInformation.FrameBorderSize.Width * 2), _
             rcWnd.Height - (SystemInformation.FrameBorderSize.Height))
    End Sub
    Public Sub Restore()
        Visible = True
        Maximized = False
        Top.ParentBtns.MaxBox = True
        Top.ParentBtns.ResBox = False
        ParentMoved()
    End Sub
    Public Sub ParentMoved()
        ' Worked example: parent Left 100, LeftImg 10 wide and CXDLGFRAME 3 give X = 93, so each
        ' side image overlaps the parent by 3 px; Width adds (LeftImg.Width - 3) + (RightImg.Width
        ' - 3), and the bottom edge lands at parent bottom + BottomImg.Height - 3.
        Dim rcWnd As New WinAPI.Rect
        WinAPI.GetWindowRect(hWndParent, rcWnd)
        ParentBorder(ParentBorderFlags.Remove)

        ' Set Top
        Move(rcWnd.Left - Skin.LeftImg.Width + WinAPI.GetSystemMetrics(WinAPI.SystemMetric.CXDLGFRAME), _
        rcWnd.Top + ((SystemInformation.CaptionHeight) + _
        (WinAPI.GetSystemMetrics(WinAPI.SystemMetric.CXDLGFRAME) - Skin.TopImg.Height)), _
        rcWnd.Width + Skin.LeftImg.Width - WinAPI.GetSystemMetrics(WinAPI.SystemMetric.CXDLGFRAME) + _
        (Skin.RightImg.Width - WinAPI.GetSystemMetrics(WinAPI.SystemMetric.CXDLGFRAME)), _
        rcWnd.Height - ((SystemInformation.CaptionHeight) + (WinAPI.GetSystemMetrics(WinAPI.SystemMetric.CXDLGFRAME) - Skin.TopImg.Height)) + (Skin.BottomImg.Height - WinAPI.GetSystemMetrics(WinAPI.SystemMetric.CXDLGFRAME)))
    End Sub
    Public Sub Move(ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer)
        ' Always draws the active images; a later Refresh picks the real state from focus.
        Update(ImgState.Activate, X, Y, Width, Height)
    End Sub
    Public Sub Refresh()
        Dim TmpImgState As ImgState = ImgState.Activate
        ' Inactive only when the parent is not active and the foreground window is none of the
        ' four borders.
        If Not (GlobalFunc.WinActive(hWndParent)) And (Not (Me = WinAPI.GetForegroundWindow)) Then
            TmpImgState = ImgState.DeActivate
        End If
        Update(TmpImgState, Pos.X, Pos.Y, Pos.Width, Pos.Height)
    End Sub
    Public Sub Refresh(ByVal State As ImgState)
        Update(State, Pos.X, Pos.Y, Pos.Width, Pos.Height)
    End Sub
    ''' <summary>
    ''' X and Y are screen coordinates, while every source rectangle is in buffer coordinates with
    ''' the frame's top-left at 0,0. Example: Width 800, Height 600, TopImg 30, BottomImg 8 and
    ''' RightImg 8 high or wide give rcRight = (792, 30, 8, 562), blitted to screen (X+792, Y+30).
    ''' </summary>
    Public Sub Update(ByVal State As ImgState, ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer)
        ' X,Y : Represents The Windows x,y
        ' Destination Points
        ' ------------------
        Dim pntBottom As Point = New Point(X, Y + (Height - Skin.BottomImg.Height))
        Dim pntLeft As Point = New Point(X, Y + Skin.TopImg.Height)
        Dim pntRight As Point = New Point(X + (Width - Skin.RightImg.Width), Y + Skin.TopImg.Height)
        Dim pntTop As Point = New Point(X, Y)

        ' Source Rectangles
        ' -----------------
        Dim rcTop As New Rectangle(0, 0, Width, Skin.TopImg.Height)
        Dim rcTopMaximized As New Rectangle(0, 0, Width, Skin.MaximizedTopImg.Height)

        Dim rcLeft As New Rectangle(0, Skin.TopImg.Height, Skin.LeftImg.Width, Height - (Skin.TopImg.Height + Skin.BottomImg.Height))
        Dim rcRight As _
        New Rectangle(Width - Skin.RightImg.Width, Skin.TopImg.Height, Skin.RightImg.Width, Height - (Skin.TopImg.Height + Skin.BottomImg.Height))
        Dim rcBottom As New Rectangle(0, (Height - Skin.BottomImg.Height), Width, Skin.BottomImg.Height)
        ' Moving unwanted backgroundimages discount because preventing ugly artifacts when alphablending (TOP-> Because the maximized gltitool bar is out of the image)
        WinAPI.BitBlt(Skin.Buffer.DC, 0, 0, Width, Height, Skin.Buffer.DC, 0, 0, CopyPixelOperation.Blackness)

        ' Top
        If Maximized Then
            ' Blur comes before the border image in call order, with reflection and title after
            ' it; reflection is drawn only in the active state.
            If Settings.BlurEnabled And Maximized Then Skin.DrawBlur(BorderID.MaximizedTop, New Rectangle(pntTop.X, pntTop.Y, rcTopMaximized.Width, rcTopMaximized.Height), New Point(rcTopMaximized.X, rcTopMaximized.Y))
            Skin.DrawBorder(BorderID.MaximizedTop, State, rcTopMaximized)
            If Settings.Reflection And State = ImgState.Activate Then Skin.DrawReflection(X, Y, Width, Skin.MaximizedTopImg.Height, Maximized)
            Skin.DrawTitle(ParentTitle, rcTopMaximized, ParentIcon, Top.ParentBtns, State, Maximized)
        End If
        If Not (Maximized) Then
            If Settings.BlurEnabled And Not (Maximized) Then Skin.DrawBlur(BorderID.Top, New Rectangle(pntTop.X, pntTop.Y, rcTop.Width, rcTop.Height), New Point(rcTop.X, rcTop.Y))
            Skin.DrawBorder(BorderID.Top, State, rcTop)
            If Settings.Reflection And State = ImgState.Activate Then Skin.DrawReflection(X, Y, Width, Skin.TopImg.Height, Maximized)
            Skin.DrawTitle(ParentTitle, rcTop, ParentIcon, Top.ParentBtns, State, Maximized)
        End If

        ' Left
        If Settings.BlurEnabled And Settings.FullBlur Then Skin.DrawBlur(BorderID.Left, New Rectangle(pntLeft.X, pntLeft.Y, rcLeft.Width, rcLeft.Height), New Point(rcLeft.X, rcLeft.Y))
        Skin.DrawBorder(BorderID.Left, State, rcLeft)
        ' Right
        If Settings.BlurEnabled And Settings.FullBlur Then Skin.DrawBlur(BorderID.Right, New Rectangle(pntRight.X, pntRight.Y, rcRight.Width, rcRight.Height), New Point(rcRight.X, rcRight.Y))
        Skin.DrawBorder(BorderID.Right, State, rcRight)
        ' Bottom
        If Settings.BlurEnabled And Settings.FullBlur Then Skin.DrawBlur(BorderID.Bottom, New Rectangle(pntBottom.X, pntBottom.Y, rcBottom.Width, rcBottom.Height), New Point(rcBottom.X, rcBottom.Y))
        Skin.DrawBorder(BorderID.Bottom, State, rcBottom)

        ' Blit The Every Single Border
        LayeredUpdate(Top.Handle, pntTop, If(Maximized, rcTopMaximized, rcTop))
        LayeredUpdate(Left.Handle, pntLeft, rcLeft)
        LayeredUpdate(Right.Handle, pntRight, rcRight)
        LayeredUpdate(Bottom.Handle, pntBottom, rcBottom)
    End Sub
    Public Sub UpdateHover()
    End Sub

    Public Sub HotKeyToWindow(ByVal Key As Keys) Handles Top.HotKey
        ' Points index -8 of every border at the desktop window, focuses the parent, sends Key
        ' through two keybd_event calls 25 ms apart with flags 0 and then &H2, and finally sets
        ' index -8 back to hWndParent, the same value the Parent property writes.
        WinAPI.SetWindowLong(Top.Handle, -8, WinAPI.GetDesktopWindow)
        WinAPI.SetWindowLong(Left.Handle, -8, WinAPI.GetDesktopWindow)
        WinAPI.SetWindowLong(Right.Handle, -8, WinAPI.GetDesktopWindow)
        WinAPI.SetWindowLong(Bottom.Handle, -8, WinAPI.GetDesktopWindow)
        Threading.Thread.Sleep(30)
        WinAPI.SetForegroundWindow(hWndParent)
        ' SWP_NOOWNERZORDER Or SWP_NOMOVE Or SWP_NOSIZE
        WinAPI.SetWindowPos(hWndParent, 0, 0, 0, 0, 0, &H203)
        WinAPI.keybd_event(CType(Key, Byte), &H0, 0, 0)
        Threading.Thread.Sleep(25)
        WinAPI.keybd_event(CType(Key, Byte), &H0, &H2, 0)
        WinAPI.SetWindowLong(Top.Handle, -8, hWndParent)
        WinAPI.SetWindowLong(Left.Handle, -8, hWndParent)
        WinAPI.SetWindowLong(Right.Handle, -8, hWndParent)
        WinAPI.SetWindowLong(Bottom.Handle, -8, hWndParent)
    End Sub

    ''' <summary>
    ''' Copies SrcRect out of the buffer to the window at screen point Pos, which also sizes the
    ''' window to SrcRect.
    ''' </summary>
    Private Sub LayeredUpdate(ByVal hWnd As IntPtr, ByVal Pos As Point, ByVal SrcRect As Rectangle)
        ' Source and destination are the same buffer DC. With ULW_ALPHA, pBlend's alpha applies and
        ' the zero colour key is ignored.
        WinAPI.UpdateLayeredWindow(hWnd, Skin.Buffer.DC, Pos, New Size(SrcRect.Width, SrcRect.Height), Skin.Buffer.DC, New Point(SrcRect.X, SrcRect.Y), 0, Skin.Buffer.pBlend, WinAPI.ULW_ALPHA)
    End Sub

    ' Properties
    Public WriteOnly Property Icon() As Icon
        ' Use Me.IconChanged() To Refresh The Icon
        Set(ByVal Value As Icon)
            ParentIcon = Value
            ' Top gets the icon as well, and Refresh redraws the title with it.
            Top.ParentIcon = Value
            Refresh()
        End Set
    End Property
    Public WriteOnly Property Text() As String
        ' Use Me.TextChanged() To Refresh The Title
        Set(ByVal Value As String)
            ParentTitle = Value
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Clearing first means that when every lookup below returns zero, the icon stays Nothing
    ''' rather than keeping the previous one. The first non-zero handle in the chain wins.
    ''' </summary>
    Public Sub IconChanged()
        ' Reset
        Icon = Nothing
        ' Wm_GetIcon
        Dim hIcon As IntPtr = WinAPI.SendMessage(hWndParent, WinAPI.WM_GETICON, IntPtr.Zero, IntPtr.Zero)
        ' ICON_BIG
        If hIcon = IntPtr.Zero Then hIcon = WinAPI.SendMessage(hWndParent, WinAPI.WM_GETICON, New IntPtr(WinAPI.ICON_BIG), IntPtr.Zero)
        ' GetClassLong GCL_HICONSM
        If hIcon = IntPtr.Zero Then hIcon = WinAPI.GetClassLong(hWndParent, -34)
        ' WM_QUERYDRAGICON
        If hIcon = IntPtr.Zero Then hIcon = WinAPI.SendMessage(hWndParent, WinAPI.WM_QUERYDRAGICON, New IntPtr(WinAPI.ICON_BIG), IntPtr.Zero)
        If hIcon <> IntPtr.Zero Then Icon = Drawing.Icon.FromHandle(hIcon)
    End Sub
    Public Sub TextChanged()
        ' GetWindowText is bounded by the builder's capacity, so longer titles come back cut
        ' short.
        Dim TempTitle As New StringBuilder(4096)
        WinAPI.GetWindowText(hWndParent, TempTitle, TempTitle.Capacity)
        Me.Text = TempTitle.ToString
    End Sub
    Public ReadOnly Property Pos() As Rectangle
        Get
            ' Derived from the borders and not stored: X and Y come from Top, the width runs from
            ' Left's left edge to Right's right edge, and the height from Top's top edge to
            ' Bottom's bottom edge.
            Pos.X = Top.Pos.Left
            Pos.Y = Top.Pos.Top
            Pos.Width = Right.Pos.Right - Left.Pos.Left
            Pos.Height = Bottom.Pos.Bottom - Top.Pos.Top
        End Get
    End Property
    Public WriteOnly Property Visible() As Boolean
        Set(ByVal Value As Boolean)
            Top.Visible = Value
            Left.Visible = Value
            Right.Visible = Value
            Bottom.Visible = Value
            ' The parent is activated after every show or hide.
            GlobalFunc.WinActivate(hWndParent)
        End Set
    End Property
    Public WriteOnly Property Enabled() As Boolean
        Set(ByVal Value As Boolean)
            Top.Enabled = Value
            Left.Enabled = Value
            Right.Enabled = Value
            Bottom.Enabled = Value
        End Set
    End Property
    Public WriteOnly Property TopMost() As Boolean
        Set(ByVal Value As Boolean)
            Top.TopMost = Value
            Left.TopMost = Value
            Right.TopMost = Value
            Bottom.TopMost = Value
        End Set
    End Property
    Public WriteOnly Property Parent() As IntPtr
        Set(ByVal Value As IntPtr)
            ' Writes the same index -8 that HotKeyToWindow sets and resets.
            WinAPI.SetWindowLong(Top.Handle, -8, Value)
            WinAPI.SetWindowLong(Right.Handle, -8, Value)
            WinAPI.SetWindowLong(Left.Handle, -8, Value)
            WinAPI.SetWindowLong(Bottom.Handle, -8, Value)
        End Set
    End Property
    Public WriteOnly Property hWndSkin() As BSSkin
        Set(ByVal Value As BSSkin)
            If IsExecluded Then
                ' Do nothing..
                Return
            End If
            ' Top also keeps its own reference to the skin, so both are replaced together.
            Top.Skin = Value
            Skin = Value
        End Set
    End Property
    Public Enum ParentBorderFlags As Integer
        Remove = 0
        Restore = 1
    End Enum
    Public Sub ParentBorder(ByVal Value As ParentBorderFlags)
        Select Case Value
            Case ParentBorderFlags.Remove
                ' Passes the parent its own handle as wParam in the message set in
                ' Settings.BorderRemoveMsg.
                WinAPI.SendMessage(hWndParent, Settings.BorderRemoveMsg, hWndParent, IntPtr.Zero)
            Case ParentBorderFlags.Restore
                ' Clears the window region, sends WM_THEMECHANGED, then forces a frame
                ' recalculation without moving, sizing or changing Z order.
                WinAPI.SetWindowRgn(hWndParent, IntPtr.Zero, True)
                ' WM_THEMECHANGED
                WinAPI.SendMessage(hWndParent, &H31A, IntPtr.Zero, IntPtr.Zero)
                ' SWP_FRAMECHANGED Or SWP_NOZORDER Or SWP_NOMOVE Or SWP_NOSIZE
                WinAPI.SetWindowPos(hWndParent, 0, 0, 0, 0, 0, &H27)
        End Select
    End Sub

    Public Sub Dispose()
        ' Closes all four border windows.
        Top.Close()
        Right.Close()
        Left.Close()
        Bottom.Close()
    End Sub
End Class
