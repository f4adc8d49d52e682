Imports System.IO
Imports Xunit

''' <summary>
''' Convert is fed a source skin with Normal and Maximized subfolders, each with its own Skin.ini
''' and images, and merges them into one skin under a sibling Themes folder.
''' </summary>
Public Class TTSkinConvertorTests

    ''' <summary>
    ''' Only the image sizes matter to Convert here, so each PNG is blank.
    ''' </summary>
    Private Shared Sub Png(ByVal file As String, ByVal width As Integer, ByVal height As Integer)
        Using bmp As New Bitmap(width, height)
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
    End Sub

    <Fact>
    Public Sub ConvertMergesNormalAndMaximizedIntoOneSkin()
        Dim src As String = Path.Combine(Path.GetTempPath(), "ttskin-" & Guid.NewGuid().ToString("N"), "Glass")
        Dim normal As String = Path.Combine(src, "Normal")
        Dim maximized As String = Path.Combine(src, "Maximized")
        Directory.CreateDirectory(normal)
        Directory.CreateDirectory(maximized)
        File.WriteAllLines(Path.Combine(normal, "Skin.ini"), New String() {
            "[GENERAL]", "Author=test", "[TOP]", "Tile=1",
            "[CAPTION]", "PosY=3", "GlowColor=1,1,1,1", "Color=9,9,9,255",
            "[MIN-BUTTON]", "PosX=60", "PosY=4", "3State=Yes", "Rect=1,2,3,4",
            "[CLOSE-BUTTON]", "PosX=5", "PosY=4",
            "[MaxWindowRect]", "Bottom=7"})
        File.WriteAllLines(Path.Combine(maximized, "Skin.ini"), New String() {
            "[MIN-BUTTON]", "PosX=50", "PosY=1",
            "[MAX-BUTTON]", "PosX=30", "PosY=2", "Position=Left", "3State=Yes",
            "[CLOSE-BUTTON]", "PosX=6", "PosY=0",
            "[CAPTION]", "PosX=11", "PosY=12", "[ICON]", "PosX=13", "PosY=14"})
        ' Min-Button grows from 26x120 to 30x126 when maximized; Close-Button stays 40 wide and
        ' shrinks from 120 to 114 high.
        Png(Path.Combine(normal, "Min-Button.png"), 26, 120)
        Png(Path.Combine(normal, "Close-Button.png"), 40, 120)
        Png(Path.Combine(maximized, "Min-Button.png"), 30, 126)
        Png(Path.Combine(maximized, "Close-Button.png"), 40, 114)
        Png(Path.Combine(maximized, "Top.png"), 8, 40)
        Png(Path.Combine(maximized, "Max-Button.png"), 20, 60)
        Dim dest As String = Path.Combine(Path.GetDirectoryName(src), "Themes", "Glass")

        ' Convert ends with a message box: a timer on this thread closes it.
        Dim closer As New Timer With {.Interval = 200}
        ' A Windows Forms timer ticks only while a message loop runs on this thread, which the
        ' message box supplies; each tick closes every open form.
        AddHandler closer.Tick, Sub()
                                    For Each openForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        openForm.Close()
                                    Next
                                End Sub
        closer.Start()
        TTSkinConvertor.Convert(src, dest)
        closer.Dispose()

        Assert.True(File.Exists(Path.Combine(dest, "MaximizedTop.png")))
        ' Res-Button.png is the maximized Max-Button.png, 60 pixels high.
        Assert.Equal(60, Image.FromFile(Path.Combine(dest, "Res-Button.png")).Height)
        Dim ini As New IniFile(Path.Combine(dest, "Skin.ini"))
        ' Maximized points move by the image differences: width +4 and a sixth of height +1.
        Assert.Equal(54, ini.GetInteger("MIN-BUTTON", "MaximizedPosX", 0))
        Assert.Equal(2, ini.GetInteger("MIN-BUTTON", "MaximizedPosY", 0))
        Assert.Equal(6, ini.GetInteger("CLOSE-BUTTON", "MaximizedPosX", 0))
        Assert.Equal(-1, ini.GetInteger("CLOSE-BUTTON", "MaximizedPosY", 0))
        Assert.Equal(11, ini.GetInteger("CAPTION", "MaximizedPosX", 0))
        Assert.Equal(14, ini.GetInteger("ICON", "MaximizedPosY", 0))
        Assert.Equal(8, ini.GetInteger("CAPTION", "PosY", 0))
        ' RES-BUTTON is the maximized MAX-BUTTON.
        Assert.Equal("Left", ini.GetString("RES-BUTTON", "Position", ""))
        Assert.Equal("Yes", ini.GetString("RES-BUTTON", "3State", ""))
        Assert.Equal(30, ini.GetInteger("RES-BUTTON", "MaximizedPosX", 0))
        ' A Rect from the normal skin is kept, and a button that has none is given "0,0,0,0".
        Assert.Equal("1,2,3,4", ini.GetString("MIN-BUTTON", "Rect", ""))
        Assert.Equal("0,0,0,0", ini.GetString("CLOSE-BUTTON", "Rect", ""))
        ' Sections and keys that the single skin does not use are removed.
        Assert.DoesNotContain("GENERAL", ini.SectionsNames)
        Assert.DoesNotContain("TOP", ini.SectionsNames)
        Assert.Equal("gone", ini.GetString("CAPTION", "GlowColor", "gone"))
        Assert.Equal("9,9,9,255", ini.GetString("CAPTION", "Color", ""))
        Assert.Equal("gone", ini.GetString("MaxWindowRect", "Bottom", "gone"))
        ' Reading 0 rather than the default -1 shows that a Left key is written to MaxWindowRect
        ' after Bottom is removed.
        Assert.Equal(0, ini.GetInteger("MaxWindowRect", "Left", -1))
        Directory.Delete(Path.GetDirectoryName(src), True)
    End Sub

End Class
