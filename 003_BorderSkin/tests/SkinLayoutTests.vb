Imports System.IO
Imports Xunit

''' <summary>
''' Positions and hit testing of the caption's parts, and the Globals readers, from a Skin.ini
''' written by the test.
''' </summary>
Public Class SkinLayoutTests

    ''' <summary>
    ''' The lines are written as they are into Skin.ini in a fresh GUID-named folder.
    ''' </summary>
    Private Shared Function SkinIni(ByVal ParamArray lines As String()) As IniFile
        Dim dir As String = Path.Combine(Path.GetTempPath(), "skin-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllLines(Path.Combine(dir, "Skin.ini"), lines)
        Return New IniFile(Path.Combine(dir, "Skin.ini"))
    End Function

    <Fact>
    Public Sub ItemsAlignLeftCenterAndRightAndTakeTheirMaximizedPositions()
        Dim ini As IniFile = SkinIni("[CAPTION]", "PosX=30", "PosY=2", "MaximizedPosX=12", "MaximizedPosY=1",
                                     "[CLOSE-BUTTON]", "Position=Right", "PosX=5", "PosY=4", "MaximizedPosX=9",
                                     "[ICON]", "Position=center", "Size=16", "PosY=7")
        Dim caption As New SkinItem(ini, "CAPTION")
        ' CAPTION has no Position key, so it sits at PosX 30 in the 300-wide block, or at
        ' MaximizedPosX 12 when maximized.
        Assert.Equal(30, caption(300, 20))
        Assert.Equal(12, caption(300, 20, True))
        Assert.Equal(2, caption.Y())
        Assert.Equal(1, caption.Y(True))

        Dim close As New SkinItem(ini, "CLOSE-BUTTON")
        ' Right-aligned, X is block width minus PosX minus item width: 300 - 5 - 20 = 275, and
        ' maximized 300 - 9 - 20 = 271; the Boolean-only call returns the raw PosX, 5.
        Assert.Equal(275, close(300, 20))
        Assert.Equal(271, close(300, 20, True))
        Assert.Equal(5, close(False))

        Dim icon As New SkinIcon(ini)
        Assert.Equal(16, icon.Height)
        ' Centred, X is (300 - 16) / 2 = 142 with the icon's Size; the Boolean-only call gives 0,
        ' since ICON has no PosX.
        Assert.Equal(142, icon(300, False))
        Assert.Equal(0, icon(False))
    End Sub

    <Fact>
    Public Sub AButtonIsHoveredInsideItsHitRectBothEdgesIncluded()
        Dim ini As IniFile = SkinIni("[MIN-BUTTON]", "Position=Right", "PosX=10", "PosY=4", "MaximizedPosX=20", "MaximizedPosY=0", "Rect=2,1,20,18")
        Dim png As String = Path.Combine(Path.GetDirectoryName(ini.FileName), "Min-Button.png")
        ' SkinBtn loads this 24-pixel-wide image from beside Skin.ini, and its width enters the
        ' button's position.
        Using bmp As New Bitmap(24, 80)
            bmp.Save(png, Imaging.ImageFormat.Png)
        End Using
        Dim btn As New SkinBtn(png, ini)
        Dim block As New Size(300, 30)

        ' Right-aligned: 300 - PosX 10 - width 24 = 266.
        Assert.Equal(266, btn.X(300))
        ' Rect reads as left, top, width and height offsets: x runs from 266 + 2 = 268 to 268 + 20
        ' = 288, and y from PosY 4 + 1 = 5 to 5 + 18 = 23, with both ends inside.
        Assert.True(btn.IsHover(New Point(268, 5), block))
        Assert.True(btn.IsHover(New Point(288, 23), block))
        Assert.False(btn.IsHover(New Point(267, 5), block))
        Assert.False(btn.IsHover(New Point(289, 5), block))
        Assert.False(btn.IsHover(New Point(270, 24), block))
        ' Maximized, X is 300 - 20 - 24 = 256, so the hit area starts at (258, 1) and ends at x
        ' 278, leaving 279 outside.
        Assert.True(btn.IsHover(New Point(258, 1), block, True))
        Assert.False(btn.IsHover(New Point(279, 5), block, True))
    End Sub

    <Fact>
    Public Sub TheShippedAeroExplorerSkinLoadsWithItsBuffersAndNavigationButtons()
        ' As Skin_Click makes it, from the Themes folder beside the assembly.
        Dim skin As New BSSkin(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Themes\Aero Explorer"))
        ' The Aero Explorer theme must be copied into Themes beside the test assembly for this
        ' test to run.
        Assert.Equal("Aero Explorer", skin.Name)
        ' The top buffer is as wide as the primary screen and as tall as TopImg; the side buffer
        ' is as tall as the screen and as wide as LeftImg.
        Assert.Equal(New Size(Screen.PrimaryScreen.Bounds.Width, skin.TopImg.Height), skin.Buffer.VBuffer.MainImg.Size)
        Assert.Equal(New Size(skin.LeftImg.Width, Screen.PrimaryScreen.Bounds.Height), skin.Buffer.HBuffer.MainImg.Size)
        Assert.NotNull(skin.Buffer.VBuffer.DCGraphics)
        Assert.NotNull(skin.NavigateBack)
        Assert.NotNull(skin.NavigateForward)
        ' With no Close2-Button in the theme, Close2Btn is the very CloseBtn object.
        Assert.Same(skin.CloseBtn, skin.Close2Btn)
    End Sub

    <Fact>
    Public Sub WithNoOtherCaptionButtonTheCloseButtonIsHitWhereClose2IsDrawn()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "skin-" & Guid.NewGuid().ToString("N"), "Plain")
        ' The theme is copied to a temp folder and given a Close2 image and section, leaving the
        ' shipped copy untouched.
        My.Computer.FileSystem.CopyDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Themes", "Aero Explorer"), dir)
        File.Copy(Path.Combine(dir, "Close-Button.png"), Path.Combine(dir, "Close2-Button.png"))
        Dim ini As New IniFile(Path.Combine(dir, "Skin.ini"))
        For Each entry As String In New String() {"PosX=100", "PosY=5", "Position=Right", "Rect=0,0,24,20"}
            ' Each "key=value" entry is split at '=' into key and value.
            ini.WriteValue("CLOSE2-BUTTON", entry.Split("="c)(0), entry.Split("="c)(1))
        Next
        ini.Flush()
        Dim skin As New BSSkin(dir)
        Dim block As New Size(300, 30)

        ' With no other caption button set in BorderBtns, a point 2 pixels into Close2's spot is a
        ' Close hit and CloseBtn's spot is only TopBorder; once MinBox is set, CloseBtn's spot
        ' becomes the Close hit.
        Assert.Equal(BtnTest.Close, skin.HitTest(New Point(skin.Close2Btn.X(300) + 2, 7), block, New BorderBtns))
        Assert.Equal(BtnTest.TopBorder, skin.HitTest(New Point(skin.CloseBtn.X(300) + 2, 7), block, New BorderBtns))
        Assert.Equal(BtnTest.Close, skin.HitTest(New Point(skin.CloseBtn.X(300) + 2, 7), block, New BorderBtns With {.MinBox = True}))
    End Sub

    <Fact>
    Public Sub GlobalsReadersFallBackToTheirDefaults()
        Dim ini As IniFile = SkinIni("[MAX-BUTTON]", "Position=CENTER", "3State=yes",
                                     "[CAPTION]", "HorizontalAlignment=Right", "VerticalAlignment=Top",
                                     "[WindowRect]", "Left=3", "Top=4", "Right=5", "Bottom=6",
                                     "[ODD]", "Position=Middle", "3State=True", "HorizontalAlignment=Middle")
        ' "CENTER" matches Center without regard to case, a missing section gives Left, and the
        ' unknown "Middle" gives the value 0.
        Assert.Equal(Alignment.Center, GetPosition(ini, "MAX-BUTTON"))
        Assert.Equal(Alignment.Left, GetPosition(ini, "MISSING"))
        Assert.Equal(0, CInt(GetPosition(ini, "ODD")))

        ' "Right" maps to Far and "Top" to Near; a missing section or an unknown word also gives
        ' Near.
        Assert.Equal(StringAlignment.Far, GetFontAlign(ini, "CAPTION", "HorizontalAlignment"))
        Assert.Equal(StringAlignment.Near, GetFontAlign(ini, "CAPTION", "VerticalAlignment"))
        Assert.Equal(StringAlignment.Near, GetFontAlign(ini, "MISSING", "HorizontalAlignment"))
        Assert.Equal(StringAlignment.Near, GetFontAlign(ini, "ODD", "HorizontalAlignment"))

        ' "yes" counts as pressed while "True" does not, and a missing section is not pressed.
        Assert.True(GetPressedState(ini, "MAX-BUTTON"))
        Assert.False(GetPressedState(ini, "ODD"))
        Assert.False(GetPressedState(ini, "MISSING"))

        Dim margins As WinAPI.Rect = GetMargins(ini, "WindowRect")
        Assert.Equal(New Integer() {3, 4, 5, 6}, New Integer() {margins.Left, margins.Top, margins.Right, margins.Bottom})
        ' A missing section gives all four margins as 0.
        Dim none As WinAPI.Rect = GetMargins(ini, "MaxWindowRect")
        Assert.Equal(New Integer() {0, 0, 0, 0}, New Integer() {none.Left, none.Top, none.Right, none.Bottom})
    End Sub

End Class
