' Loads a border skin from a folder and draws window frames with it. The constructor checks that
' every required PNG exists and ends the program if one is missing. It then reads Skin.ini for
' margins, font, icon and button placement, and builds the image and button objects. It also
' allocates a SkinBuffer and a screen-sized scratch bitmap for the reflection. All drawing methods
' render into the shared Buffer. Where DrawTitle is called, it runs DrawButtons and then
' DrawHover. HitTest, DrawButtons, DrawHover and GetTextMargin apply one shared rule: CloseBtn is
' used when a min, max or help box is shown, and Close2Btn is used otherwise.
Option Compare Text
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
<ComVisible(False)> _
Public Class BSSkin
    Inherits Object
#Region " API Vars "

    ''' <summary>
    ''' Frame pieces, one per border edge or corner; the top, left and bottom groups are drawn
    ''' stretched by DrawBorder.
    ''' </summary>
    Public TopImg As SkinImg
    Public MaximizedTopImg As SkinImg
    Public TopLeftImg As SkinImg
    Public TopRightImg As SkinImg
    Public LeftImg As SkinImg
    Public RightImg As SkinImg
    Public BottomImg As SkinImg
    Public BottomLeftImg As SkinImg
    Public BottomRightImg As SkinImg
    Public ReflectionImg As SkinImg
    Public MinBtn As SkinBtn
    Public MaxBtn As SkinBtn
    Public ResBtn As SkinBtn
    Public HelpBtn As SkinBtn
    Public CloseBtn As SkinBtn
    Public Close2Btn As SkinBtn
    Public NavigateBack As SkinBtn
    Public NavigateForward As SkinBtn
    Public ThemeFile As IniFile
    Public Icon As SkinIcon
    Public Font As SkinFont
    ''' <summary>
    ''' Frame margins read from the WindowRect section; MaxContent comes from MaxWindowRect and is
    ''' used when the window is maximized.
    ''' </summary>
    Public Content As WinAPI.Rect
    Public MaxContent As WinAPI.Rect
    ''' <summary>
    ''' Set from whether the optional images exist, and never changed after construction; they guard
    ''' every use of ReflectionImg, HelpBtn and Close2Btn.
    ''' </summary>
    Private Reflection As Boolean
    Private Close2 As Boolean
    Private Help As Boolean
    Public Buffer As SkinBuffer
    Public Name As String

#End Region
#Region " Required Skin Items "

    ''' <summary>
    ''' Every file here must exist in the skin folder, otherwise CheckReqTheme terminates the
    ''' application.
    ''' </summary>
    Public Shared RequiredThemeItems() As String = New String() _
                        {"Top.png", _
                         "MaximizedTop.png", _
                         "Top-Left.png", _
                         "Top-Right.png", _
                         "Left.png", _
                         "Right.png", _
                         "Bottom.png", _
                         "Bottom-Left.png", _
                         "Bottom-Right.png", _
                         "Min-Button.png", _
                         "Max-Button.png", _
                         "Res-Button.png", _
                         "Close-Button.png"}
    ''' <summary>
    ''' Missing optional files only disable the matching feature; they never stop loading.
    ''' </summary>
    Public Shared OptionalThemeItems() As String = New String() _
                    {"Help-Button.png", _
                     "Reflection.png", _
                     "Close2-Button.png"}
#End Region


#Region " New   "

    Public Sub New(ByVal SkinPath As String)
        ' Name is the last path segment, taken before validation; later comparisons against it are
        ' case-insensitive because of Option Compare Text.
        Name = IO.Path.GetFileName(SkinPath)
        ' Because CheckReqTheme ends the process on a missing file, every required SkinImg and
        ' SkinBtn below can be created without an existence check.
        SkinPath = CheckReqTheme(SkinPath)
        Dim SkinIni As String = IO.Path.Combine(SkinPath, "Skin.ini")
        ThemeFile = New IniFile(SkinIni)

        Reflection = IO.File.Exists(IO.Path.Combine(SkinPath, "Reflection.png"))
        Close2 = IO.File.Exists(IO.Path.Combine(SkinPath, "Close2-Button.png"))
        Help = IO.File.Exists(IO.Path.Combine(SkinPath, "Help-Button.png"))
        TopImg = New SkinImg(System.IO.Path.Combine(SkinPath, "Top.png"), 2)
        MaximizedTopImg = New SkinImg(System.IO.Path.Combine(SkinPath, "MaximizedTop.png"), 2)
        TopLeftImg = New SkinImg(System.IO.Path.Combine(SkinPath, "Top-Left.png"), 2)
        TopRightImg = New SkinImg(System.IO.Path.Combine(SkinPath, "Top-Right.png"), 2)
        LeftImg = New SkinImg(System.IO.Path.Combine(SkinPath, "Left.png"), 2)
        RightImg = New SkinImg(System.IO.Path.Combine(SkinPath, "Right.png"), 2)
        BottomImg = New SkinImg(System.IO.Path.Combine(SkinPath, "Bottom.png"), 2)
        BottomLeftImg = New SkinImg(System.IO.Path.Combine(SkinPath, "Bottom-Left.png"), 2)
        BottomRightImg = New SkinImg(System.IO.Path.Combine(SkinPath, "Bottom-Right.png"), 2)
        If Reflection = True Then ReflectionImg = New SkinImg(System.IO.Path.Combine(SkinPath, "Reflection.png"), 2)
        MinBtn = New SkinBtn(System.IO.Path.Combine(SkinPath, "Min-Button.png"), ThemeFile)
        MaxBtn = New SkinBtn(System.IO.Path.Combine(SkinPath, "Max-Button.png"), ThemeFile)
        ResBtn = New SkinBtn(System.IO.Path.Combine(SkinPath, "Res-Button.png"), ThemeFile)
        CloseBtn = New SkinBtn(System.IO.Path.Combine(SkinPath, "Close-Button.png"), ThemeFile)
        ' Navigation buttons exist only for this one skin name; HitTest and DrawButtons repeat the
        ' same name test before touching them, since otherwise they stay Nothing.
        If Name = "Aero Explorer" Then
            NavigateBack = New SkinBtn(System.IO.Path.Combine(SkinPath, "NavigateBack-Button.png"), ThemeFile)
            NavigateForward = New SkinBtn(System.IO.Path.Combine(SkinPath, "NavigateFore-Button.png"), ThemeFile)
        End If
        If Help = True Then HelpBtn = New SkinBtn(System.IO.Path.Combine(SkinPath, "Help-Button.png"), ThemeFile)
        If Close2 = True Then Close2Btn = New SkinBtn(System.IO.Path.Combine(SkinPath, "Close2-Button.png"), ThemeFile)
        ' Without a Close2 image, Close2Btn points to the same object as CloseBtn, so code that
        ' picks Close2Btn always gets a button.
        If Close2 = False Then Close2Btn = CloseBtn
        Content = GetMargins(ThemeFile, "WindowRect")
        MaxContent = GetMargins(ThemeFile, "MaxWindowRect")
        Font = New SkinFont(ThemeFile)
        Icon = New SkinIcon(ThemeFile)
        ' The buffer size is taken from the top image height and the left image width, so those
        ' two images must be loaded first.
        Buffer = New SkinBuffer(TopImg.Height, LeftImg.Width)
        Dim hDC As IntPtr = WinAPI.GetDC(IntPtr.Zero)
        ' The scratch bitmap is 100 pixels larger than the primary screen in each direction and
        ' compatible with the screen DC; it is selected into its own DC and then the screen DC is
        ' released. It is created even when the skin has no reflection.
        ReflectionBitmap = WinAPI.CreateCompatibleBitmap(hDC, Screen.PrimaryScreen.Bounds.Width + 100, Screen.PrimaryScreen.Bounds.Height + 100)
        ReflectionDC = WinAPI.CreateCompatibleDC(hDC)
        WinAPI.SelectObject(ReflectionDC, ReflectionBitmap)
        WinAPI.ReleaseDC(IntPtr.Zero, hDC)
    End Sub

    ''' <summary>
    ''' Checks items in the array order, so the first missing name is the one reported; the path is
    ''' returned unchanged when all are present.
    ''' </summary>
    Public Function CheckReqTheme(ByVal SkinPath As String) As String
        Dim Item As String
        For Each Item In RequiredThemeItems
            If System.IO.File.Exists(System.IO.Path.Combine(SkinPath, Item)) = False Then
                MessageBox.Show("Error Loading Theme File : " & Item & " not found." & vbNewLine & _
                                "Exiting " & Application.ProductName)
                End
            End If
        Next
        Return SkinPath
    End Function
    ''' <summary>
    ''' Returns the name of the first missing optional item, or String.Empty when all three exist.
    ''' </summary>
    Public Function CheckOptTheme(ByVal SkinPath As String) As String
        Dim Item As String
        For Each Item In OptionalThemeItems
            If System.IO.File.Exists(System.IO.Path.Combine(SkinPath, Item)) = False Then
                Return Item
            End If
        Next
        Return String.Empty
    End Function


#End Region
#Region " DrawReflection   "

    ''' <summary>
    ''' Created once in the constructor and reused by every DrawReflection call.
    ''' </summary>
    Private ReflectionBitmap As IntPtr
    Private ReflectionDC As IntPtr
    Public Sub DrawReflection(ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer, _
                                                                                                    ByVal Maximized As Boolean)
        ' Skins without Reflection.png draw nothing here, and ReflectionImg is Nothing for them.
        If Reflection = False Then Exit Sub
        Dim Content As WinAPI.Rect
        If Maximized Then Content = Me.MaxContent Else Content = Me.Content
        ' The source offset moves slower than the window, which gives a parallax effect: X = 260
        ' gives NewX = 200. Assigning the Double to an Integer rounds.
        Dim NewX As Integer = X / 1.3
        Dim NewY As Integer = Y / 1.3
        ' The right content margin is removed from the width, so the reflection does not extend
        ' under the right border.
        Width -= Content.Right
        ' Clears the scratch area to black, then copies the reflection image into it at the
        ' content offset.
        WinAPI.BitBlt(ReflectionDC, 0, 0, Width, Height, ReflectionDC, _
                                0, 0, CopyPixelOperation.Blackness)
        WinAPI.BitBlt(ReflectionDC, Content.Left, Content.Top, Width, Height, _
                      Me.ReflectionImg.DC, NewX + Content.Left, NewY + Content.Top, CopyPixelOperation.SourceCopy)
        ' The scratch area is blended onto the skin buffer using the buffer's own blend settings.
        WinAPI.AlphaBlend(Buffer.DC, 0, 0, Width, Height, ReflectionDC, 0, 0, Width, Height, _
                          Buffer.pBlend)
    End Sub

#End Region
#Region " HitTest   "

    ''' <summary>
    ''' Checks run in priority order and the first match wins. In VB, And does not short-circuit, so
    ''' IsHover is evaluated even when the flag is False; only the combined result decides the
    ''' match.
    ''' </summary>
    Public Function HitTest(ByVal MousePos As Point, ByVal Block As Size, ByVal Buttons As BorderBtns, Optional ByVal Maximized As Boolean = False) As Globals.BtnTest
        If Buttons.MinBox And MinBtn.IsHover(MousePos, Block, Maximized) Then Return Globals.BtnTest.Min
        If Buttons.MaxBox And MaxBtn.IsHover(MousePos, Block, Maximized) Then Return Globals.BtnTest.Max
        ' The nested If keeps HelpBtn.IsHover from being called when the skin has no help image
        ' and HelpBtn is Nothing.
        If Help And Buttons.HelpBox Then If HelpBtn.IsHover(MousePos, Block, Maximized) Then Return Globals.BtnTest.Help
        If Buttons.ResBox And ResBtn.IsHover(MousePos, Block, Maximized) Then Return Globals.BtnTest.Res
        ' The close button follows the shared rule: CloseBtn when any min, max or help box is
        ' shown, Close2Btn when none is.
        If (Buttons.MinBox Or Buttons.MaxBox Or Buttons.HelpBox) And CloseBtn.IsHover(MousePos, Block, Maximized) Then Return Globals.BtnTest.Close
        If Not (Buttons.MinBox Or Buttons.MaxBox Or Buttons.HelpBox) And Close2Btn.IsHover(MousePos, Block, Maximized) Then Return Globals.BtnTest.Close
        If Not (Buttons.MinBox Or Buttons.MaxBox Or Buttons.HelpBox) And Close2Btn.IsHover(MousePos, Block, Maximized) Then Return Globals.BtnTest.Close

        ' The icon area uses inclusive bounds on all four sides.
        If MousePos.X >= Icon(Block.Width, Maximized) And MousePos.X <= Icon.X(Block.Width, Maximized) + Icon.Width And _
           MousePos.Y >= Icon.Y(Maximized) And MousePos.Y <= Icon.Y(Maximized) + Icon.Height Then Return Globals.BtnTest.Icon
        If Name = "Aero Explorer" Then
            If NavigateBack.IsHover(MousePos, Block, Maximized) Then Return Globals.BtnTest.NavBack
            If NavigateForward.IsHover(MousePos, Block, Maximized) Then Return Globals.BtnTest.NavFore
        End If
        ' A position matching no button, icon or navigation area counts as the top border.
        Return Globals.BtnTest.TopBorder
    End Function

#End Region


#Region " Draw Buttons   "

    ''' <summary>
    ''' Each visible button is drawn in the Normal state at full opacity. The hovered button is then
    ''' redrawn on top by DrawHover, so that call must come last.
    ''' </summary>
    Public Sub DrawButtons(ByVal Buttons As BorderBtns, ByVal State As ImgState, _
                          ByVal Block As Rectangle, Optional ByVal Maximized As Boolean = False)
        If Buttons.MinBox = True Then _
            Me.Buffer.DrawButton(MinBtn, State, BtnState.Normal, Block.Width, Maximized, 255)

        If (Buttons.HelpBox And Help) = True Then _
            Me.Buffer.DrawButton(HelpBtn, State, BtnState.Normal, Block.Width, Maximized, 255)

        If Buttons.ResBox = True Then _
            Me.Buffer.DrawButton(ResBtn, State, BtnState.Normal, Block.Width, Maximized, 255)

        ' The maximize button is also drawn when only a minimize box is shown without a restore
        ' box.
        If ((Buttons.MaxBox) Or (Buttons.MinBox And Not Buttons.ResBox)) = True Then
            Me.Buffer.DrawButton(MaxBtn, State, BtnState.Normal, Block.Width, Maximized, 255)
        End If

        If (Buttons.MinBox Or Buttons.MaxBox Or Buttons.HelpBox) = True Then
            Me.Buffer.DrawButton(CloseBtn, State, BtnState.Normal, Block.Width, Maximized, 255)
        End If

        If (Not (Buttons.MinBox Or Buttons.MaxBox Or Buttons.HelpBox)) = True Then
            Me.Buffer.DrawButton(Close2Btn, State, BtnState.Normal, Block.Width, Maximized, 255)
        End If

        If Name = "Aero Explorer" Then
            Me.Buffer.DrawButton(NavigateBack, State, BtnState.Normal, Block.Width, Maximized, 255)
            Me.Buffer.DrawButton(NavigateForward, State, BtnState.Normal, Block.Width, Maximized, 255)
        End If
        DrawHover(State, Block.Size, Buttons, Maximized)
    End Sub
    ''' <summary>
    ''' The MouseOver value selects a button using the same Help and Close rules as HitTest.
    ''' TopBorder, Icon and unmatched values leave Btn as Nothing, and nothing is drawn.
    ''' </summary>
    Public Sub DrawHover(ByVal State As ImgState, ByVal block As Size, ByVal Buttons As BorderBtns, _
                        ByVal Maximized As Boolean, Optional ByVal Opacity As Byte = 255)

        Dim Btn As SkinBtn = Nothing

        Select Case Buttons.MouseOver
            Case BtnTest.Min : Btn = MinBtn
            Case BtnTest.Max : Btn = MaxBtn
            Case BtnTest.Res : Btn = ResBtn
            Case BtnTest.Help : If Help = True Then Btn = HelpBtn
            Case BtnTest.Close
                If (Buttons.MinBox Or Buttons.MaxBox Or Buttons.HelpBox) = True Then Btn = CloseBtn
                If (Not (Buttons.MinBox Or Buttons.MaxBox Or Buttons.HelpBox)) = True Then Btn = Close2Btn
            Case BtnTest.NavBack : Btn = NavigateBack
            Case BtnTest.NavFore : Btn = NavigateForward
            Case BtnTest.TopBorder : Btn = Nothing
        End Select

        ' The hovered button is drawn in Buttons.OverState at the requested opacity.
        If IsNothing(Btn) = False Then Buffer.DrawButton(Btn, State, Buttons.OverState, block.Width, Maximized, Opacity)
    End Sub

#End Region
#Region " DRAW TITLE   "

    ''' <summary>
    ''' Clears the title image to transparent, draws the icon and the text, and copies the result to
    ''' the DC graphics. Then it draws the buttons, so they appear above the text.
    ''' </summary>
    Public Sub DrawTitle(ByVal Text As String, ByVal Block As Rectangle, ByVal WndIcon As Icon, ByVal Buttons As BorderBtns, ByVal State As ImgState, ByVal Maximized As Boolean)
        Buffer.VBuffer.MainGraphics.Clear(Color.Transparent)
        If WndIcon IsNot Nothing Then Buffer.VBuffer.MainGraphics.DrawIcon(WndIcon, New Rectangle(Icon(Block.Width, Maximized), _
                                                                              Icon.Y(Maximized), Icon.Width, Icon.Height))

        If Settings.UseWindowsRendering = True Then
            Buffer.VBuffer.MainGraphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
        Else
            Buffer.VBuffer.MainGraphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        End If

        ' The text rectangle spans from the left margin to Block.Width minus both margins. For
        ' example, width 800 with a left margin of 30 and a right margin of 100 gives a
        ' 670-pixel-wide text area; its height is reduced by Font.Y.
        Buffer.VBuffer.MainGraphics.DrawString(Text, Font.Font, Font.ForeColor(Maximized), _
                                                New Rectangle(GetTextMargin(Buttons, WndIcon, Alignment.Left, Maximized), 0, _
                                                              Block.Width - (GetTextMargin(Buttons, WndIcon, Alignment.Right, Maximized) + _
                                                              GetTextMargin(Buttons, WndIcon, Alignment.Left, Maximized)), _
                                                              Block.Height - Font.Y(Maximized)), Font.Format)
        Buffer.VBuffer.DCGraphics.DrawImage(Buffer.VBuffer.MainImg, 0, 0)
        DrawButtons(Buttons, State, Block, Maximized)
    End Sub


    ''' <summary>
    ''' Returns the furthest right edge (Pos.X + Width) of the visible elements aligned to
    ''' AlignType, starting from the font margin. An element is considered only if its Pos.X exceeds
    ''' the current result. Example: font margin 5, then a right-aligned Min button at X 60 with
    ''' width 25, gives 85; a Close button at X 30 is then ignored.
    ''' </summary>
    Public Function GetTextMargin(ByVal Buttons As BorderBtns, ByVal WndIcon As Icon, ByVal AlignType As Globals.Alignment, ByVal Maximized As Boolean) As Integer
        Dim Ret As Integer
        If Font(Maximized) > Ret Then Ret = Font(Maximized)
        If (Buttons.MinBox And MinBtn.Info.Align = AlignType And MinBtn.Info.Pos.X > Ret) = True Then Ret = MinBtn.Info.Pos.X + MinBtn.Width
        If (Buttons.MaxBox And MaxBtn.Info.Align = AlignType And MaxBtn.Info.Pos.X > Ret) = True Then Ret = MaxBtn.Info.Pos.X + MaxBtn.Width
        ' HelpBtn is only read when the skin has a help image, since it is Nothing otherwise.
        If Help = True Then
            If (Buttons.HelpBox And HelpBtn.Info.Align = AlignType And HelpBtn.Info.Pos.X > Ret) = True Then Ret = HelpBtn.Info.Pos.X + HelpBtn.Width
        End If
        If (Buttons.ResBox And ResBtn.Info.Align = AlignType And ResBtn.Info.Pos.X > Ret) = True Then Ret = ResBtn.Info.Pos.X + ResBtn.Width
        If ((Buttons.MinBox Or Buttons.MaxBox Or Buttons.HelpBox) And CloseBtn.Info.Align = AlignType And CloseBtn.Info.Pos.X > Ret) = True Then Ret = CloseBtn.Info.Pos.X + CloseBtn.Width
        If (Not (Buttons.MinBox Or Buttons.MaxBox Or Buttons.HelpBox) And Close2Btn.Info.Align = AlignType And Close2Btn.Info.Pos.X > Ret) = True Then Ret = Close2Btn.Info.Pos.X + Close2Btn.Width
        If (Not IsNothing(WndIcon) And Icon.Align = AlignType And Icon(Maximized) > Ret) = True Then Ret = Icon(Maximized) + Icon.Width
        ' For the right side, the font's right margin wins if it is larger than every element
        ' edge.
        If (AlignType = Alignment.Right And Font.RightMargin(Maximized) > Ret) = True Then Ret = Font.RightMargin(Maximized)
        Return Ret
    End Function


#End Region


#Region " DrawBorder   "
    ''' <summary>
    ''' Each case composes one border from its pieces using the same State.
    ''' </summary>
    Public Sub DrawBorder(ByVal [Type] As Globals.BorderID, ByVal State As Globals.ImgState, ByVal BorderRegion As Rectangle)
        Select Case [Type]
            Case Globals.BorderID.MaximizedTop : Me.Buffer.DrawPart(MaximizedTopImg, State, New Size(BorderRegion.Width, Me.MaximizedTopImg.Height))
            Case Globals.BorderID.Top
                Me.Buffer.DrawPart(Me.TopLeftImg, State, New Size(Me.TopLeftImg.Width, TopLeftImg.Height))
                ' The middle piece fills the space between the two corners. For width 500 with
                ' corners of 20 and 30, it starts at x 20 with width 450, and the right corner
                ' starts at 470. All three pieces use the top-left height.
                Me.Buffer.DrawPart(Me.TopImg, State, New Rectangle(Me.TopLeftImg.Width, 0, BorderRegion.Width - (Me.TopLeftImg.Width + Me.TopRightImg.Width), Me.TopLeftImg.Height))
                Me.Buffer.DrawPart(Me.TopRightImg, State, New Rectangle(BorderRegion.Width - Me.TopRightImg.Width, 0, Me.TopRightImg.Width, Me.TopRightImg.Height))

            Case Globals.BorderID.Left
                Me.Buffer.DrawPart(Me.LeftImg, State, New Rectangle(BorderRegion.X, BorderRegion.Y, Me.LeftImg.Width, BorderRegion.Height))

            Case Globals.BorderID.Right
                Me.Buffer.DrawPart(Me.RightImg, State, New Rectangle(BorderRegion.X, BorderRegion.Y, Me.RightImg.Width, BorderRegion.Height))

            Case Globals.BorderID.Bottom
                ' The bottom is composed like the top but offset by the region's X and Y.
                Me.Buffer.DrawPart(Me.BottomLeftImg, State, New Rectangle(BorderRegion.X, BorderRegion.Y, Me.BottomLeftImg.Width, Me.BottomLeftImg.Height))
                Me.Buffer.DrawPart(Me.BottomImg, State, New Rectangle(BorderRegion.X + Me.BottomLeftImg.Width, BorderRegion.Y, BorderRegion.Width - (Me.BottomLeftImg.Width + Me.BottomRightImg.Width), Me.BottomLeftImg.Height))
                Me.Buffer.DrawPart(Me.BottomRightImg, State, New Rectangle(BorderRegion.X + BorderRegion.Width - Me.BottomRightImg.Width, BorderRegion.Y, Me.BottomRightImg.Width, Me.BottomRightImg.Height))
        End Select
    End Sub

#End Region
#Region " DrawBlur "

    ''' <summary>
    ''' Turns the border rectangle and destination into a blur rectangle inset by the content
    ''' margins; the direction depends on the edge. For Top with Left = Right = 8 and a 500-wide
    ''' border, the block starts 8 pixels in and is 484 wide. An unlisted BorderType passes an empty
    ''' block.
    ''' </summary>
    Public Sub DrawBlur(ByVal BorderType As Globals.BorderID, ByVal BorderSize As Rectangle, ByVal DestPoint As Point)
        Dim Align As Globals.BlurAlign
        Dim Block As Rectangle = Nothing
        Dim pDestPoint As Point = Nothing
        Select Case BorderType
            Case Globals.BorderID.MaximizedTop
                pDestPoint = New Point(Me.MaxContent.Left + DestPoint.X, Me.MaxContent.Top + DestPoint.Y)
                Block = New Rectangle(BorderSize.X + pDestPoint.X, BorderSize.Y + Me.MaxContent.Top, BorderSize.Width - (Me.MaxContent.Right + Me.MaxContent.Left), BorderSize.Height)
                Align = Globals.BlurAlign.Vertical
            Case Globals.BorderID.Top
                pDestPoint = New Point(Content.Left + DestPoint.X, Content.Top + DestPoint.Y)
                Block = New Rectangle(BorderSize.X + pDestPoint.X, BorderSize.Y + Content.Top, BorderSize.Width - (Content.Right + Content.Left), BorderSize.Height + Content.Height)
                Align = Globals.BlurAlign.Vertical
            Case Globals.BorderID.Left
                pDestPoint = New Point(Me.Content.Left + DestPoint.X, DestPoint.Y)
                Block = New Rectangle(BorderSize.X + pDestPoint.X, BorderSize.Y, Me.LeftImg.Width, BorderSize.Height)
                Align = Globals.BlurAlign.Horizontal
            Case Globals.BorderID.Right
                pDestPoint = DestPoint
                Block = New Rectangle(BorderSize.X, BorderSize.Y, Me.RightImg.Width - Me.Content.Right, BorderSize.Height)
                Align = Globals.BlurAlign.Horizontal
            Case Globals.BorderID.Bottom
                Align = Globals.BlurAlign.Vertical
                pDestPoint = New Point(Content.Left + DestPoint.X, DestPoint.Y)
                Block = New Rectangle(BorderSize.X + pDestPoint.X, BorderSize.Y, BorderSize.Width - (Content.Right + Content.Left), Me.BottomImg.Height - Content.Bottom)
        End Select
        Buffer.DrawBlur(Align, Block, pDestPoint)
    End Sub

#End Region

End Class
