Option Compare Text
''' <summary>
''' BorderSkin's settings. They are read from BorderSkin.ini beside the executable when the module
''' is first used, and Save writes them back.
''' </summary>
Public Module Settings
    Private ReadOnly Ini As New IniFile("BorderSkin.ini")
    Private Const Section As String = "Settings"
    Private Const ExcludePrefix As String = "Exclude:"
    Private _GSkin As BSSkin
    Private _RunStartUp As Boolean = Ini.GetBoolean(Section, "RunStartUp", False)

    ''' <summary>
    ''' The message that asks a skinned window to drop its own frame. &amp;H409 is the one value that
    ''' the BorderSkinMsg sequence leaves out.
    ''' </summary>
    Public Const BorderRemoveMsg As Integer = &H409

    Public ThemeName As String = Ini.GetString(Section, "ThemeName", "Aero Explorer")
    Public ShowTrayIcon As Boolean = Ini.GetBoolean(Section, "ShowTrayIcon", True)
    Public BlurEnabled As Boolean = Ini.GetBoolean(Section, "BlurEnabled", False)
    Public BlurValue As Integer = Ini.GetInteger(Section, "BlurValue", 5)
    Public Reflection As Boolean = Ini.GetBoolean(Section, "Reflection", False)
    Public FullBlur As Boolean = Ini.GetBoolean(Section, "FullBlur", False)
    Public ShowSplash As Boolean = Ini.GetBoolean(Section, "ShowSplash", False)
    Public UseWindowsRendering As Boolean = Ini.GetBoolean(Section, "UseWindowsRendering", True)
    Public ExcludeList As ExecludedWindowList = LoadExcludeList()

    ''' <summary>
    ''' The skin of Themes\ThemeName beside the executable, loaded when it is first used.
    ''' </summary>
    Public Property GSkin() As BSSkin
        Get
            If _GSkin Is Nothing Then _GSkin = New BSSkin(IO.Path.Combine(My.Application.Info.DirectoryPath, "Themes\" & ThemeName))
            Return _GSkin
        End Get
        Set(ByVal value As BSSkin)
            _GSkin = value
        End Set
    End Property

    ''' <summary>
    ''' Setting it also writes or removes the program's value under the current user's Run key.
    ''' </summary>
    Public Property RunStartUp() As Boolean
        Get
            Return _RunStartUp
        End Get
        Set(ByVal value As Boolean)
            _RunStartUp = value
            Using RunKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
                If value Then
                    RunKey.SetValue(Application.ProductName, Application.ExecutablePath)
                Else
                    RunKey.DeleteValue(Application.ProductName, False)
                End If
            End Using
        End Set
    End Property

    Public Sub Save()
        Ini.WriteValue(Section, "ThemeName", ThemeName)
        Ini.WriteValue(Section, "ShowTrayIcon", ShowTrayIcon)
        Ini.WriteValue(Section, "BlurEnabled", BlurEnabled)
        Ini.WriteValue(Section, "BlurValue", BlurValue)
        Ini.WriteValue(Section, "Reflection", Reflection)
        Ini.WriteValue(Section, "FullBlur", FullBlur)
        Ini.WriteValue(Section, "ShowSplash", ShowSplash)
        Ini.WriteValue(Section, "RunStartUp", RunStartUp)
        Ini.WriteValue(Section, "UseWindowsRendering", UseWindowsRendering)
        For Each Name As String In Ini.SectionsNames
            If Name.StartsWith(ExcludePrefix) Then Ini.DeleteSection(Name)
        Next
        For Each Win As ExecludedWindow In ExcludeList
            Dim WinSection As String = ExcludePrefix & Win.ProgramName
            Ini.WriteValue(WinSection, "ProcessName", Win.ProcessName)
            Ini.WriteValue(WinSection, "ClassNames", Win.ClassNames)
            Ini.WriteValue(WinSection, "SkinName", Win.SkinName)
            Ini.WriteValue(WinSection, "Skinned", Win.Skinned)
        Next
        Ini.Flush()
    End Sub

    Private Function LoadExcludeList() As ExecludedWindowList
        Dim List As New ExecludedWindowList
        For Each Name As String In Ini.SectionsNames
            If Name.StartsWith(ExcludePrefix) Then
                List.Add(New ExecludedWindow(Name.Substring(ExcludePrefix.Length), Ini.GetString(Name, "ProcessName", ""), _
                    Ini.GetString(Name, "ClassNames", ""), Ini.GetString(Name, "SkinName", ""), Ini.GetBoolean(Name, "Skinned", False)))
            End If
        Next
        Return List
    End Function
End Module
