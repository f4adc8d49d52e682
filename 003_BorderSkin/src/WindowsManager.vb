' An invisible form installs a native hook and follows the windows it reports. It gives each
' window a SkinWindow and keeps that SkinWindow in step with its parent, and its tray menu edits
' Settings. Custom messages arrive in WndProc with the target window's handle in LParam. That
' handle is the key for both SkinWindowsArray and Settings.ExcludeList. An Activated message for
' an unknown handle creates a SkinWindow through AddNew. Later messages update or dispose that
' SkinWindow, and menu changes reach every tracked window through RefreshAll.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms


Public Class WindowsManager
    ''' <summary>
    ''' Holds one SkinWindow per tracked parent handle. GetSkinWindow scans it linearly, and entries
    ''' leave it only on Closed or on VisibleChanged with a zero WParam.
    ''' </summary>
    Public SkinWindowsArray As New ArrayList
    ''' <summary>
    ''' Records the last value passed to SetCallWndHook, so closing removes the hook only when it
    ''' was requested.
    ''' </summary>
    Dim HookState As Boolean = False


    ''' <summary>
    ''' Native entry points bound by their exported names through Alias. Their Boolean results are
    ''' not read anywhere in this class.
    ''' </summary>
    Public Declare Auto Function SetHook Lib "Hook DLL.dll" Alias "SetHook" () As Boolean
    Public Declare Auto Function RemoveHook Lib "Hook DLL.dll" Alias "RemoveHook" () As Boolean
    ''' <summary>
    ''' Message numbers start at WM_USER (&amp;H400), so Activated is &amp;H401 and the unassigned
    ''' members count on up to DeActivated at &amp;H408. VisibleChanged restarts at &amp;H40A, and
    ''' NewActivated is the literal 12.
    ''' </summary>
    Enum BorderSkinMsg
        Activated = &H400 + 1
        TitledChanged
        IconChanged
        Closed
        MinMax
        Sized
        Moved
        DeActivated
        VisibleChanged = &H400 + 10
        EnabledChanged
        NewActivated = 12
    End Enum

    Private Sub WindowsManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetCallWndHook(True)
    End Sub

    Private Sub WindowsManager_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The hook is installed in Load and removed here only if HookState still says it is on.
        If HookState = True Then SetCallWndHook(False)
    End Sub

    Private Sub WindowsManager_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' Forces the form hidden whenever it is shown, so it stays a window that only receives
        ' messages. Setting False again when it is already hidden raises no further event.
        Visible = False
    End Sub

    ''' <summary>
    ''' Creates the SkinWindow, registers it, then copies the parent's current state onto it. The
    ''' copied state is visibility, maximized style and topmost extended style. Each style test
    ''' treats a nonzero bitwise And as True.
    ''' </summary>
    Public Function AddNew(ByVal hWndParent As IntPtr, ByVal Skin As BSSkin, Optional ByVal IsExecluded As Boolean = False) As SkinWindow
        Dim skinwin As New SkinWindow(hWndParent, Skin, IsExecluded)
        SkinWindowsArray.Add(skinwin)

        skinwin.Visible = WinAPI.IsWindowVisible(hWndParent)
        If WinAPI.GetWindowLong(hWndParent, WinAPI.GWL_STYLE) And WinAPI.WindowStyles.WS_MAXIMIZE Then skinwin.Maximize()
        If WinAPI.GetWindowLong(hWndParent, WinAPI.GWL_EXSTYLE) And WinAPI.ExtendedWindowStyles.WS_EX_TOPMOST Then skinwin.TopMost = True
        GlobalFunc.WinActivate(hWndParent)
        GlobalFunc.ClearMemory()
        Return skinwin
    End Function
    ''' <summary>
    ''' Returns the first entry whose hWndParent matches, or Nothing when the handle is not tracked.
    ''' </summary>
    Public Function GetSkinWindow(ByVal hWndParent As IntPtr) As SkinWindow
        Dim SkinWin As SkinWindow

        For Each SkinWin In SkinWindowsArray
            If SkinWin.hWndParent = hWndParent Then Return SkinWin
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Every tracked window is given Settings.GSkin; an excluded one keeps its own (see hWndSkin).
    ''' </summary>
    Public Sub RefreshAll()
        Dim SkinWindow As SkinWindow
        For Each SkinWindow In SkinWindowsArray
            ' Assigns the current global skin to every entry, then redraws and realigns it with
            ' its parent.
            SkinWindow.hWndSkin = Settings.GSkin
            SkinWindow.Refresh()
            SkinWindow.ParentMoved()
        Next
    End Sub
    Public Sub SetCallWndHook(ByVal Value As Boolean)
        ' Either SetHook or RemoveHook runs, never both, and HookState stores the requested value
        ' whatever the native call returned.
        If Value Then SetHook()
        If Not Value Then RemoveHook()
        HookState = Value
    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            ' Enum.IsDefined filters out all other messages. Because NewActivated is 12, message
            ' 12 also passes, but it matches no Case below and does nothing beyond the base call.
            If [Enum].IsDefined(GetType(BorderSkinMsg), m.Msg) Then
                Dim Skinwind As SkinWindow = GetSkinWindow(m.LParam)
                ' Only Activated can start tracking. An excluded window whose entry has Skinned =
                ' False is never added, so every activation looks it up again. The Exit Sub still
                ' runs the Finally block.
                If Skinwind Is Nothing Then
                    If m.Msg = BorderSkinMsg.Activated Then
                        Dim ExecludedWin As ExecludedWindow = Settings.ExcludeList.Item(m.LParam)
                        If ExecludedWin IsNot ExecludedWindow.Empty Then
                            If ExecludedWin.Skinned Then AddNew(m.LParam, ExecludedWin.Skin, True)
                        Else
                            AddNew(m.LParam, Settings.GSkin, False)
                        End If
                    End If
                    Exit Sub
                End If
                Select Case m.Msg
                    Case BorderSkinMsg.Activated
                        ' Refresh is skipped when Skinwind compares equal to WParam through
                        ' SkinWindow's own = operator.
                        If Not Skinwind = m.WParam Then
                            Skinwind.Refresh(Globals.ImgState.Activate)
                        End If
                    Case BorderSkinMsg.DeActivated
                        If Not Skinwind = m.WParam Then
                            Skinwind.Refresh(Globals.ImgState.DeActivate)
                        End If
                    Case BorderSkinMsg.Closed
                        ' The entry is removed before Dispose, so later messages for this handle
                        ' find nothing and a new Activated would recreate it.
                        SkinWindowsArray.Remove(Skinwind)
                        Skinwind.Dispose()
                    Case BorderSkinMsg.Sized, BorderSkinMsg.Moved
                        Skinwind.ParentMoved()
                    Case BorderSkinMsg.IconChanged
                        ' A zero WParam clears the icon; any other value is treated as an icon
                        ' handle.
                        If m.WParam = Nothing Then
                            Skinwind.Icon = Nothing
                        Else
                            Skinwind.Icon = Icon.FromHandle(m.WParam)
                        End If
                    Case BorderSkinMsg.MinMax
                        ' Any nonzero WParam maximizes, for example 1, and zero restores.
                        If CInt(m.WParam) Then Skinwind.Maximize()
                        If Not CBool(CInt(m.WParam)) Then
                            Skinwind.Restore()
                        End If
                    Case BorderSkinMsg.TitledChanged
                        Skinwind.TextChanged()

                    Case BorderSkinMsg.VisibleChanged
                        ' The Integer converts to Boolean, so nonzero means visible. Hiding also
                        ' stops tracking, and the window is re-added on its next activation.
                        Skinwind.Visible = CInt(m.WParam)
                        If Not CBool(CInt(m.WParam)) Then
                            SkinWindowsArray.Remove(Skinwind)
                            Skinwind.Dispose()
                        End If
                    Case BorderSkinMsg.EnabledChanged
                        Skinwind.Enabled = CInt(m.WParam)
                End Select

            End If

        Catch ex As Exception
            ' Errors are only written to debug output, so one failing message does not stop later
            ' ones.
            Debug.WriteLine("Error " & ex.Message & " At Methode " & ex.StackTrace)
        Finally
            ' Runs for every message, including those that leave early, so default form processing
            ' is never skipped.
            MyBase.WndProc(m)
        End Try
    End Sub


    Private Sub On_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Sets each menu item from Settings. The rendering item is shown inverted: checked means
        ' UseWindowsRendering is False.
        TrayIcon.Icon = Icon
        RefreshSkinItems()
        TrayIcon.Visible = Settings.ShowTrayIcon
        BlurStateItem.Checked = Settings.BlurEnabled
        BlurValueItem.Enabled = Settings.BlurEnabled
        BlurValueItem.Text = Settings.BlurValue.ToString
        FullBlurItem.Enabled = Settings.BlurEnabled
        ReflectItem.Checked = Settings.Reflection
        FullBlurItem.Checked = Settings.FullBlur
        SplashItem.Checked = Settings.ShowSplash
        StartupItem.Checked = Settings.RunStartUp
        ShowTrayItem.Checked = Settings.ShowTrayIcon
        UseBorderSkinRendeingItem.Checked = Not Settings.UseWindowsRendering
        ' The Explorer entry is looked up by name here, while WndProc looks entries up by window
        ' handle.
        If Settings.ExcludeList.Item("Windows Explorer") IsNot ExecludedWindow.Empty Then

            AeroExplorerItem.Checked = True

        End If
        AboutItem.Text = My.Application.Info.ProductName & " " & My.Application.Info.Version.ToString
    End Sub

    ''' <summary>
    ''' Rebuilds the theme submenu with one item per subfolder of Themes beside the executable.
    ''' Skin_Click later turns the item text back into that folder path, and a failed Add skips only
    ''' that folder.
    ''' </summary>
    Public Sub RefreshSkinItems()
        SkinItem.DropDownItems.Clear()
        Dim Themesdir As New IO.DirectoryInfo(IO.Path.Combine(My.Application.Info.DirectoryPath, "Themes"))
        For Each Theme As IO.DirectoryInfo In Themesdir.GetDirectories
            Try
                SkinItem.DropDownItems.Add(Theme.Name, Nothing, AddressOf Skin_Click)
            Catch ex As Exception
            End Try
        Next
    End Sub

    Private Sub On_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        TrayIcon.Visible = False
        ' Settings are persisted only here, so changes made through the menu are kept only when
        ' the form closes.
        Settings.Save()
    End Sub
    Private Sub ExitItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitItem.Click
        Close()
    End Sub

    Private Sub Skin_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim ThemeDir As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "Themes\" & DirectCast(sender, ToolStripMenuItem).Text)
        ' Loads the chosen folder as the global skin and pushes it to every tracked window before
        ' recording the theme name.
        Settings.GSkin = New BSSkin(ThemeDir)
        RefreshAll()
        Settings.ThemeName = DirectCast(sender, ToolStripMenuItem).Text
        GlobalFunc.ClearMemory()
    End Sub

    Private Sub ReflectItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReflectItem.Click
        Settings.Reflection = ReflectItem.Checked
        RefreshAll()
    End Sub

    Private Sub BlurStateItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlurStateItem.Click
        Settings.BlurEnabled = BlurStateItem.Checked
        BlurValueItem.Enabled = BlurStateItem.Checked
        FullBlurItem.Enabled = Settings.BlurEnabled
        RefreshAll()
    End Sub

    Private Sub ShowTrayItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowTrayItem.Click
        Settings.ShowTrayIcon = ShowTrayItem.Checked
    End Sub

    Private Sub AeroExplorerItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AeroExplorerItem.Click
        If AeroExplorerItem.Checked Then
            ' Adds an exclusion named "Windows Explorer" for the two Explorer window classes, with
            ' its own skin and Skinned set to True. Windows that are already tracked are not
            ' affected, because exclusions are read only when an untracked window activates.
            Dim Execlude As New ExecludedWindow("Windows Explorer", "explorer", "CabinetWClass,ExploreWClass", "Aero Explorer", True)
            Settings.ExcludeList.Add(Execlude)
        Else
            Dim Execlude As ExecludedWindow = Settings.ExcludeList.Item("Windows Explorer")
            Settings.ExcludeList.Remove(Execlude)
            Execlude.Dispose()
        End If
        MessageBox.Show("Changes Will Be Applied to New Explorer Windows", "Aero Explorer", MessageBoxButtons.OK)
    End Sub

    Private Sub UseWindowsRenderItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseBorderSkinRendeingItem.Click
        Settings.UseWindowsRendering = Not UseBorderSkinRendeingItem.Checked
        RefreshAll()
    End Sub

    Private Sub AddTTSkinItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddTTSkinItem.Click
        Dim fl As New FolderBrowserDialog
        If fl.ShowDialog() = DialogResult.Cancel Then Exit Sub

        ' A folder without a Normal subfolder is rejected. A valid folder, for example
        ' Skins\Glass, is converted into Themes\Glass, and the menu is rebuilt so the new theme
        ' appears.
        If Not IO.Directory.Exists(IO.Path.Combine(fl.SelectedPath, "Normal")) Then
            MessageBox.Show("This not a valid TrueTransparncey Skin")
            Exit Sub
        End If
        Call TTSkinConvertor.Convert(fl.SelectedPath, IO.Path.Combine(My.Application.Info.DirectoryPath, "Themes\" & IO.Path.GetFileName(fl.SelectedPath)))
        RefreshSkinItems()
    End Sub
    Private Sub BlurValueItem_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BlurValueItem.KeyDown

        If e.KeyCode = Keys.Enter Then
            Dim value As Integer
            ' And evaluates both sides, but TryParse leaves value at 0 on failure, so "abc" and
            ' "0" are rejected and "5" is accepted.
            If Int32.TryParse(BlurValueItem.Text, value) And value > 0 Then
                Settings.BlurValue = value
                RefreshAll()
            End If
        End If
    End Sub

    Private Sub FullBlurItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FullBlurItem.Click
        Settings.FullBlur = FullBlurItem.Checked
        RefreshAll()
    End Sub

    Private Sub SplashItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplashItem.Click
        Settings.ShowSplash = SplashItem.Checked
    End Sub

    Private Sub StartupKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartupItem.Click
        Settings.RunStartUp = StartupItem.Checked
    End Sub

    Public Sub SetExplorerToolBar(ByVal Result As DialogResult)
        Select Case Result
            Case DialogResult.Yes
            Case DialogResult.No
        End Select
    End Sub
End Class
