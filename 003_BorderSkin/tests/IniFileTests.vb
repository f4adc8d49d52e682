Imports System.IO
Imports Xunit

''' <summary>
''' IniFile as BorderSkin uses it, through the native stand-in for kernel32's profile functions.
''' </summary>
Public Class IniFileTests

    Private Shared Function NewIni() As IniFile
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ini-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return New IniFile(Path.Combine(dir, "Skin.ini"))
    End Function

    <Fact>
    Public Sub WrittenValuesReadBackAndMissingKeysGiveTheDefault()
        Dim ini As IniFile = NewIni()
        ini.WriteValue("CAPTION", "FontName", "Tahoma")
        ' WriteValue also takes Integer and Boolean values, and they read back through GetInteger
        ' and GetBoolean as the same values.
        ini.WriteValue("CAPTION", "FontSize", 9)
        ini.WriteValue("Settings", "BlurEnabled", True)
        ini.WriteValue("Settings", "Reflection", False)
        ini.WriteValue("caption", "fontname", "Verdana")

        Assert.Equal("Verdana", ini.GetString("Caption", "FONTNAME", ""))
        Assert.Equal(9, ini.GetInteger("CAPTION", "FontSize", 0))
        Assert.True(ini.GetBoolean("Settings", "BlurEnabled", False))
        Assert.False(ini.GetBoolean("Settings", "Reflection", True))
        ' A missing key in an existing section and a missing section both return the caller's
        ' default rather than failing.
        Assert.Equal("none", ini.GetString("CAPTION", "Color", "none"))
        Assert.Equal(7, ini.GetInteger("NOSECTION", "Size", 7))
        Assert.Equal(New String() {"CAPTION", "Settings"}, ini.SectionsNames)
    End Sub

    <Fact>
    Public Sub DeleteValueAndDeleteSectionRemoveOnlyTheirPart()
        Dim ini As IniFile = NewIni()
        ini.WriteValue("A", "One", "1")
        ini.WriteValue("A", "Two", "2")
        ini.WriteValue("B", "Three", "3")
        ini.WriteValue("C", "Four", "4")

        ' Deleting one of A's two keys leaves section A in place, while DeleteSection drops B with
        ' all its keys, so the remaining sections are A and C in their written order.
        ini.DeleteValue("A", "One")
        ini.DeleteSection("B")
        ini.Flush()

        Assert.Equal("gone", ini.GetString("A", "One", "gone"))
        Assert.Equal("2", ini.GetString("A", "Two", ""))
        Assert.Equal("gone", ini.GetString("B", "Three", "gone"))
        Assert.Equal(New String() {"A", "C"}, ini.SectionsNames)
        Assert.Empty(NewIni().SectionsNames)
    End Sub

    <Fact>
    Public Sub APathWrittenWithBackslashesIsTheSameFile()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ini-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "Themes"))
        ' The path is joined with literal backslashes; the test requires it to name the same file
        ' that Path.Combine builds, so a second IniFile on that path reads back 16.
        Dim ini As New IniFile(dir & "\Themes\Skin.ini")
        ini.WriteValue("ICON", "Size", 16)
        Assert.True(File.Exists(Path.Combine(dir, "Themes", "Skin.ini")))
        Assert.Equal(16, New IniFile(Path.Combine(dir, "Themes", "Skin.ini")).GetInteger("ICON", "Size", 0))
    End Sub

End Class
