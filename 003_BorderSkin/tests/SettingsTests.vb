Imports System.IO
Imports Xunit

''' <summary>
''' Settings written by Save are what the next start reads: a second application domain stands for
''' the restart, since the module reads its file once.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub SavedSettingsAreReadBackOnTheNextStart()
        ' The settings file lies beside the entry assembly, which the second domain lacks, so the
        ' saved file is laid where that domain looks for it.
        Dim iniFile As String = New IniFile("BorderSkin.ini").FileName
        ' The outer Finally deletes the saved BorderSkin.ini whether or not the assertions pass.
        Try
            Settings.Reflection = True
            Settings.BlurEnabled = True
            Settings.FullBlur = True
            Settings.ShowSplash = True
            Settings.ShowTrayIcon = False
            Settings.UseWindowsRendering = False
            Settings.BlurValue = 8
            Settings.ThemeName = "Another Theme"
            ' The entry is stored under the name "Calculator", which Read looks up to give its
            ' process "calc", classes "CalcFrame,SciCalc" and Skinned False.
            Settings.ExcludeList.Add(New ExecludedWindow("Calculator", "calc", "CalcFrame,SciCalc", "", False))
            Settings.Save()

            ' The new domain takes this domain's setup information, so it loads the same
            ' assemblies and its Settings module reads the file afresh instead of keeping the
            ' values set above.
            Dim restart As AppDomain = AppDomain.CreateDomain("restart", Nothing, AppDomain.CurrentDomain.SetupInformation)
            Try
                ' Because SettingsReader inherits MarshalByRefObject, the unwrapped object is a
                ' proxy and its calls run inside the restart domain.
                Dim reader As SettingsReader = CType(restart.CreateInstanceAndUnwrap(GetType(SettingsReader).Assembly.FullName, GetType(SettingsReader).FullName), SettingsReader)
                Dim restartIni As String = reader.IniFileName()
                ' The saved file is copied over only when the two domains resolve BorderSkin.ini
                ' to different paths, overwriting any file already there.
                If restartIni <> iniFile Then File.Copy(iniFile, restartIni, True)
                ' Eight settings joined by spaces, then the excluded entry, then True because
                ' looking up "Notepad", never added, returns ExecludedWindow.Empty rather than
                ' Nothing.
                Assert.Equal("True True True True False False 8 Another Theme|calc CalcFrame,SciCalc False|True", reader.Read())
            Finally
                AppDomain.Unload(restart)
            End Try
        Finally
            File.Delete(iniFile)
        End Try
    End Sub

    <Fact>
    Public Sub RunAtStartupWritesAndRemovesTheRunValue()
        ' The value is named after the program (BorderSkin) and holds the running executable.
        Dim runKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"
        Settings.RunStartUp = True
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(runKey)
            Assert.Equal(Application.ExecutablePath, key.GetValue("BorderSkin"))
        End Using
        Settings.RunStartUp = False
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(runKey)
            Assert.Null(key.GetValue("BorderSkin"))
        End Using
        Assert.False(Settings.RunStartUp)
    End Sub

    <Fact>
    Public Sub AnExcludedWindowMatchesEachOfItsCommaSeparatedClasses()
        Dim explorer As New ExecludedWindow("Windows Explorer", "explorer", "CabinetWClass,ExploreWClass", "", False)
        Assert.True(explorer.ClassContains("CabinetWClass"))
        Assert.True(explorer.ClassContains("explorewclass"))
        Assert.False(explorer.ClassContains("Notepad"))
        Assert.False(explorer.ClassContains("CabinetWClass,ExploreWClass,"))
        ' An entry with an empty class list matches any class name.
        Assert.True(New ExecludedWindow("Any", "app", "", "", False).ClassContains("Whatever"))
        ' Entries are equal by their values, however their strings were made.
        Dim classes As String = String.Join(",", "CabinetWClass", "ExploreWClass")
        ' String.Join builds a new string at run time, so equality must compare the fields'
        ' values, not the string instances.
        Assert.True(explorer = New ExecludedWindow("Windows Explorer", "explorer", classes, "", False))
        Assert.True(explorer <> New ExecludedWindow("Windows Explorer", "explorer", "CabinetWClass", "", False))
    End Sub

    Public Class SettingsReader
        Inherits MarshalByRefObject

        Public Function IniFileName() As String
            ' Reports where BorderSkin.ini resolves inside the domain that runs this method.
            Return New IniFile("BorderSkin.ini").FileName
        End Function

        Public Function Read() As String
            Dim win As ExecludedWindow = Settings.ExcludeList.Item("Calculator")
            ' String.Join turns the Boolean values into "True" and "False" and the Integer into
            ' its digits.
            Return String.Join(" ", Settings.Reflection, Settings.BlurEnabled, Settings.FullBlur, Settings.ShowSplash,
                               Settings.ShowTrayIcon, Settings.UseWindowsRendering, Settings.BlurValue, Settings.ThemeName) &
                   "|" & String.Join(" ", win.ProcessName, win.ClassNames, win.Skinned) &
                   "|" & (Settings.ExcludeList.Item("Notepad") Is ExecludedWindow.Empty)
        End Function
    End Class

End Class
