' Drives a skinned start-menu window with two columns. The left column switches between a list of
' program buttons, a tree of the All Programs folder that fills in as folders are opened, and a
' search panel; the right column has painted shortcut rows and power buttons, and clicks on them
' are matched by fixed pixel ranges. Mouse moves set one hover flag per row and invalidate its
' rectangle, and Paint redraws skin images from disk according to those flags and the
' allprogfunction state ("allprog", "back" or "search"). Typing restarts Timer1, whose tick starts
' a chain of three background workers that fill coll, dcoll and favcoll and add result panels on
' the UI thread. Launching from the tree raises a count kept in appcount.conf, and AddRatedApps
' rebuilds the button list from pinnedprog.conf and those counts, while keepopen and issearching
' decide whether Deactivate hides and resets the menu.
Imports System.IO
Imports WindowsHookLib
Imports ApplicationRater


Public Class menu_form
    ''' <summary>
    ''' The default icon_form instance; hover changes here invalidate it, and the menu shows, hides
    ''' and owns it.
    ''' </summary>
    Public iconform As icon_form = My.Forms.icon_form
    ''' <summary>
    ''' Folder of skin images; Paint and Load open files from it by fixed names on every use, so a
    ''' missing image makes Image.FromFile throw.
    ''' </summary>
    Public skinpath As String = My.Application.Info.DirectoryPath & "\skin"
#Region "Declarations"
    ''' <summary>
    ''' Drawn by Paint as the label of the top row.
    ''' </summary>
    Dim username As String = Environment.UserName
    Dim f As CSharpFilters.BitmapFilter
    ''' <summary>
    ''' Hit and redraw areas of the right column, each 135 by 34 pixels at x 265; they must line up
    ''' with the positions hard-coded in Paint and with the coordinate tests in MouseClick and
    ''' MouseMove.
    ''' </summary>
    Private userrect As New Rectangle(265, 52, 135, 34), docrect As New Rectangle(265, 85, 135, 34), picturesrect As New Rectangle(265, 119, 135, 34), musicrect As New Rectangle(265, 151, 135, 34), gamesrect As New Rectangle(265, 184, 135, 34), recitems As New Rectangle(265, 225, 135, 34), comprect As New Rectangle(265, 258, 135, 34), netrect As New Rectangle(265, 291, 135, 34), connectrect As New Rectangle(265, 324, 135, 34), ctrlrect As New Rectangle(265, 372, 135, 34), printersrect As New Rectangle(265, 405, 135, 34), helprect As New Rectangle(265, 440, 135, 34), runrect As New Rectangle(265, 472, 135, 34)
    ''' <summary>
    ''' One flag per right-column row, True while the pointer is over that row; Paint draws
    ''' proghover.png behind each row whose flag is set.
    ''' </summary>
    Public user_hovered, doc_hovered, pictures_hovered, music_hovered, games_hovered, rec_hovered, comp_hovered, net_hovered, connect_hovered, ctrl_hovered, printers_hovered, help_hovered, run_hovered As Boolean
    ''' <summary>
    ''' Root of the program tree: top-level entries come from here, and deeper nodes map to paths by
    ''' appending the node's FullPath.
    ''' </summary>
    Public AllProgPath As String = My.Application.Info.DirectoryPath & "\All Programs"
    Private sh_hovered, lock_hovered, arrow_hovered As Boolean
    ''' <summary>
    ''' Shutdown, lock and arrow buttons side by side on the bottom row, 54, 54 and 24 pixels wide.
    ''' </summary>
    Dim shrect As New Rectangle(265, 513, 54, 26), lockrect As New Rectangle(319, 513, 54, 26), arrowrect As New Rectangle(372, 513, 24, 26)
    ''' <summary>
    ''' The toggle row at the bottom of the left column; while searching, hover and redraw use a
    ''' wider 377-pixel strip instead.
    ''' </summary>
    Dim allprogrect As New Rectangle(12, 478, 244, 26)
    Dim allproghovered As Boolean
    ''' <summary>
    ''' State of that row: "allprog" shows All programs and opens the tree on click, "back" shows
    ''' Back and returns to the button list, "search" shows the web search entry.
    ''' </summary>
    Dim allprogfunction As String
    ''' <summary>
    ''' True from the first typed character until the search is ended; it widens the bottom row,
    ''' keeps the menu open and turns the Run row into a web search.
    ''' </summary>
    Dim issearching As Boolean
    ''' <summary>
    ''' True while the button list, not the tree, is the view to bring back when a search ends.
    ''' </summary>
    Dim isallprog As Boolean = True
    Dim demoThread As Threading.Thread
    Dim cancel_search_hovered As Boolean
    Public img As Image
    ''' <summary>
    ''' While True, Deactivate leaves the menu shown; TextChanged sets it, and MouseMove or
    ''' TextBox1_MouseLeave clear it outside a search.
    ''' </summary>
    Public keepopen As Boolean
    ''' <summary>
    ''' Usage counts keyed by shortcut path, loaded from appcount.conf by GetRatedApps and written
    ''' back by RateApp.
    ''' </summary>
    Dim apprater As New HighScores()
    Dim ratedapp As HighScores.HighScore
    ''' <summary>
    ''' Paths of pinned programs, filled by GetPinnedProgs; a 1-based Collection, so loops over it
    ''' run 1 To Count.
    ''' </summary>
    Public PinnedProgs As New Collection
    Private sourcebm As Image
    ''' <summary>
    ''' Layout choice read by the Select Case in Load, which sets it to "default" just before.
    ''' </summary>
    Public alloc As String
    ''' <summary>
    ''' Whether the icon form should be shown; the end of a search and VisibleChanged restore it
    ''' only when this is True.
    ''' </summary>
    Public iform_vis As Boolean
    Dim addtitle As Boolean
    ''' <summary>
    ''' Each name gets its own New Collection: coll holds program hits, dcoll document hits and
    ''' favcoll favourite hits of the current search.
    ''' </summary>
    Dim coll, dcoll, favcoll As New Collection
#End Region
#Region "Taskbar menu"
    ''' <summary>
    ''' Adds the subfolders of the folder a node stands for. The path is AllProgPath plus the node's
    ''' FullPath, which joins ancestor texts with backslashes: a node "System Tools" under
    ''' "Accessories" reads AllProgPath\Accessories\System Tools\. Each subfolder gets Tag "d",
    ''' folder image 0 and an empty child so the tree shows an expand glyph. Any error, such as the
    ''' path not being a folder, ends the loop quietly.
    ''' </summary>
    Private Sub EnumerateDirs(ByVal oParent As TreeNode)
        Dim oDirInfo As DirectoryInfo
        Dim oCurrDir As DirectoryInfo = New System.IO.DirectoryInfo(AllProgPath & "\" & oParent.FullPath & "\")
        Try
            For Each oDirInfo In oCurrDir.GetDirectories
                Dim oNode As New TreeNode
                oNode.Text = oDirInfo.Name
                oNode.Tag = "d"
                oNode.ImageIndex = 0
                oNode.SelectedImageIndex = 0
                oParent.Nodes.Add(oNode)
                ' The empty placeholder child is what BeforeExpand tests for, so each folder is
                ' read only on its first expansion.
                oNode.Nodes.Add("")
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds the files of a node's folder, called after EnumerateDirs so subfolders come first. Each
    ''' file's icon is appended to ImageList1 and the node takes the new last index, so the list
    ''' only grows while the form lives. Tag keeps the full file path, which NodeMouseClick passes
    ''' on. desktop.ini is skipped by exact name.
    ''' </summary>
    Private Sub EnumerateFs(ByVal oParent As TreeNode)
        Dim oFileInfo As FileInfo
        Dim oCurrDir As DirectoryInfo = New System.IO.DirectoryInfo(AllProgPath & "\" & oParent.FullPath & "\")
        Try
            For Each oFileInfo In oCurrDir.GetFiles
                If Not oFileInfo.Name = "desktop.ini" Then
                    Try
                        Dim oNode As New TreeNode
                        ' Replace removes every occurrence of the extension text, not only the
                        ' ending: "My.lnk.lnk" reads "My".
                        oNode.Text = Replace(oFileInfo.Name, oFileInfo.Extension, "")
                        ImageList1.Images.Add(GetIconForLNK(oFileInfo.FullName))
                        oNode.ImageIndex = ImageList1.Images.Count - 1
                        oNode.SelectedImageIndex = ImageList1.Images.Count - 1
                        oNode.Tag = oFileInfo.FullName
                        oParent.Nodes.Add(oNode)
                        ' File nodes also get a placeholder; expanding one builds a path to a
                        ' file, both enumerations fail quietly, and the node is left with no
                        ' children.
                        oNode.Nodes.Add("")
                    Catch ex As Exception
                        ' A file with no icon, such as a shortcut whose target is gone, is left out.
                    End Try
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the open command for the http protocol from HKEY_CLASSES_ROOT and keeps only the
    ''' executable path. The pattern starts at the first character that is not a quote and runs
    ''' greedily to the last ".exe", ignoring case, so a value like "C:\App\app.exe" -- "%1" gives
    ''' C:\App\app.exe. A missing key leaves defaultVal as Nothing and GetValue throws; a value
    ''' without ".exe" gives no capture and Item(0) throws.
    ''' </summary>
    Function GetDefaultBrowserPath() As String
        Dim regpath As String = "http\shell\open\command"
        Dim defaultVal As Microsoft.Win32.RegistryKey
        defaultVal = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(regpath)
        Dim s As String = CType(defaultVal.GetValue(Nothing), String)
        defaultVal.Close()
        Dim oReg As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("[^""].*\.exe", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim oMatch As System.Text.RegularExpressions.Match = oReg.Match(s)
        Return oMatch.Captures.Item(0).Value
    End Function
    ''' <summary>
    ''' Same lookup and pattern as GetDefaultBrowserPath, for the mailto protocol, with the same
    ''' failures.
    ''' </summary>
    Function GetDefaultMailerPath() As String
        Dim regpath As String = "mailto\shell\open\command"
        Dim defaultVal As Microsoft.Win32.RegistryKey
        defaultVal = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(regpath)
        Dim s As String = CType(defaultVal.GetValue(Nothing), String)
        defaultVal.Close()
        Dim oReg As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("[^""].*\.exe", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim oMatch As System.Text.RegularExpressions.Match = oReg.Match(s)
        Return oMatch.Captures.Item(0).Value
    End Function
    ''' <summary>
    ''' Gives the icon to show for a shortcut file, read through the Windows Script Host shortcut
    ''' object. An existing target file gives that file's associated icon; a shortcut with an empty
    ''' target gives the folder resource; desktop.ini, a target that is not an existing file and
    ''' other cases fall through and return Nothing. Callers adding the result to ImageList1 rely on
    ''' a Try to skip that case.
    ''' </summary>
    Private Function GetIconForLNK(ByVal path As String) As Icon
        Dim shell As New IWshRuntimeLibrary.WshShell
        Dim f As New FileInfo(path)
        If Not f.Name.ToLower = "desktop.ini" Then
            Dim linkb As IWshRuntimeLibrary.WshShortcut = shell.CreateShortcut(path)
            If Not linkb.TargetPath = Nothing Then
                Dim fi As New FileInfo(linkb.TargetPath)
                ' Attributes are compared for equality, so only a value of exactly Directory, or
                ' exactly System, Hidden and Directory together, takes the second branch; any
                ' other mix takes the first.
                If Not fi.Attributes = FileAttributes.Directory And Not fi.Attributes = FileAttributes.System + FileAttributes.Hidden + FileAttributes.Directory Then
                    If My.Computer.FileSystem.FileExists(fi.FullName) Then
                        Return System.Drawing.Icon.ExtractAssociatedIcon(linkb.TargetPath)
                    End If
                Else
                    If My.Computer.FileSystem.FileExists(fi.FullName) Then
                        Return My.Resources.folder_icon
                    End If
                End If
            Else
                Return My.Resources.folder_icon
            End If
        End If
    End Function
    ''' <summary>
    ''' True only when the shortcut's target is an existing file; a folder or an empty target gives
    ''' False, since FileExists is False for folders.
    ''' </summary>
    Private Function IsLNKExist(ByVal path As String) As Boolean
        Dim shell As New IWshRuntimeLibrary.WshShell
        Dim linkb As IWshRuntimeLibrary.WshShortcut = shell.CreateShortcut(path)
        If My.Computer.FileSystem.FileExists(linkb.TargetPath) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The target path when it is an existing file, otherwise Nothing; callers that compare or
    ''' launch the result must see IsLNKExist succeed first.
    ''' </summary>
    Private Function GetLNKTargetPath(ByVal path As String) As String
        Dim shell As New IWshRuntimeLibrary.WshShell
        Dim linkb As IWshRuntimeLibrary.WshShortcut = shell.CreateShortcut(path)
        If My.Computer.FileSystem.FileExists(linkb.TargetPath) Then
            Return linkb.TargetPath
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Clears every hover flag and invalidates each area so highlights vanish when the pointer
    ''' moves onto a child control, where the form gets no MouseMove. It also closes the recent
    ''' items menu. List buttons attach it to MouseHover, and the form's MouseLeave calls it
    ''' directly.
    ''' </summary>
    Private Sub HideAllSelectionOnMouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)
        user_hovered = False
        Me.Invalidate(userrect)
        doc_hovered = False
        Me.Invalidate(docrect)
        pictures_hovered = False
        Me.Invalidate(picturesrect)
        music_hovered = False
        Me.Invalidate(musicrect)
        games_hovered = False
        Me.Invalidate(gamesrect)
        rec_hovered = False
        Me.Invalidate(recitems)
        comp_hovered = False
        Me.Invalidate(comprect)
        net_hovered = False
        Me.Invalidate(netrect)
        connect_hovered = False
        Me.Invalidate(connectrect)
        ctrl_hovered = False
        Me.Invalidate(ctrlrect)
        printers_hovered = False
        Me.Invalidate(printersrect)
        help_hovered = False
        Me.Invalidate(helprect)
        run_hovered = False
        Me.Invalidate(runrect)
        sh_hovered = False
        Me.Invalidate(shrect)
        lock_hovered = False
        Me.Invalidate(lockrect)
        arrow_hovered = False
        Me.Invalidate(arrowrect)
        iconform.Invalidate()
        allproghovered = False
        Me.Invalidate(allprogrect)
        ContextMenuStrip1.Close()


    End Sub
    ''' <summary>
    ''' Returns every view to its default so the next opening starts from the pinned list and an
    ''' empty search. Nothing is reset while keepopen is True.
    ''' </summary>
    Private Sub menu_form_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        If Not keepopen Then
            splash.visibility = False
            allprogfunction = "allprog"
            TreeView1.Visible = False
            FlowLayoutPanel1.Visible = True
            issearching = False
            Me.Invalidate()
            Panel1.Visible = True
            issearching = False
            searchpanel.Visible = False
            TextBox1.Select()
            TextBox1.Select(0, 0)
            TextBox1.ForeColor = Color.Gray
            TextBox1.Font = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Italic, Me.Font.Unit)
            ' Assigning the placeholder raises TextChanged when the text differs, and its reset
            ' sets keepopen to True and activates the form; the form is hidden right after.
            TextBox1.Text = "Start search"
            TextBox1.Select()
            TextBox1.Select(0, 0)

            iconform.Visible = False
            Me.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Fallback list used when no usage counts exist: each of five fixed program paths becomes a
    ''' button only if the file is there. These buttons are not marked pinned and are not added to
    ''' PinnedProgs.
    ''' </summary>
    Private Sub AddProgsToStartMenu()
        ' Despite its name this variable holds the Program Files folder; the first three paths
        ' below are built from it.
        Dim getWindowsDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        Dim getSystem32Directory As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
        If My.Computer.FileSystem.FileExists(getWindowsDirectory & "\Windows Media Player\wmplayer.exe") Then
            Dim pp1 As New pinnedbutton1
            pp1.path = getWindowsDirectory & "\Windows Media Player\wmplayer.exe"
            pp1.ico = System.Drawing.Icon.ExtractAssociatedIcon(getWindowsDirectory & "\Windows Media Player\wmplayer.exe")
            AddHandler pp1.MouseHover, AddressOf HideAllSelectionOnMouseHover
            FlowLayoutPanel1.Controls.Add(pp1)
        End If
        If My.Computer.FileSystem.FileExists(getWindowsDirectory & "\Movie Maker\moviemk.exe") Then
            Dim pp1 As New pinnedbutton1
            pp1.path = getWindowsDirectory & "\Movie Maker\moviemk.exe"
            pp1.ico = System.Drawing.Icon.ExtractAssociatedIcon(getWindowsDirectory & "\Movie Maker\moviemk.exe")
            AddHandler pp1.MouseHover, AddressOf HideAllSelectionOnMouseHover
            FlowLayoutPanel1.Controls.Add(pp1)
        End If
        If My.Computer.FileSystem.FileExists(getWindowsDirectory & "\Messenger\msmsgs.exe") Then
            Dim pp1 As New pinnedbutton1
            pp1.path = getWindowsDirectory & "\Messenger\msmsgs.exe"
            pp1.ico = System.Drawing.Icon.ExtractAssociatedIcon(getWindowsDirectory & "\Messenger\msmsgs.exe")
            AddHandler pp1.MouseHover, AddressOf HideAllSelectionOnMouseHover
            FlowLayoutPanel1.Controls.Add(pp1)
        End If
        If My.Computer.FileSystem.FileExists(getSystem32Directory & "\mspaint.exe") Then
            Dim pp1 As New pinnedbutton1
            pp1.path = getSystem32Directory & "\mspaint.exe"
            pp1.ico = System.Drawing.Icon.ExtractAssociatedIcon(getSystem32Directory & "\mspaint.exe")
            AddHandler pp1.MouseHover, AddressOf HideAllSelectionOnMouseHover
            FlowLayoutPanel1.Controls.Add(pp1)
        End If
        If My.Computer.FileSystem.FileExists(getSystem32Directory & "\tourstart.exe") Then
            Dim pp1 As New pinnedbutton1
            pp1.path = getSystem32Directory & "\tourstart.exe"
            pp1.ico = System.Drawing.Icon.ExtractAssociatedIcon(getSystem32Directory & "\tourstart.exe")
            AddHandler pp1.MouseHover, AddressOf HideAllSelectionOnMouseHover
            FlowLayoutPanel1.Controls.Add(pp1)
        End If
    End Sub
    ''' <summary>
    ''' Builds the menu once: blurred background, top level of the tree, the Internet and E-mail
    ''' buttons, the program list and the window position.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form is fully transparent for the capture and made opaque again right after; the
        ' captured image becomes the background once blurred.
        Me.Opacity = 0
        Dim i As Image = ICapture.Window(Me.Handle)
        sourcebm = i
        Me.Opacity = 1
        ' GaussianBlur returns only a Boolean, so it works on i itself; i goes through nine passes
        ' with the same argument, and the background holds the result after the last one.
        If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
        Me.BackgroundImage = i
        If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
        Me.BackgroundImage = i
        If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
        If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
        Me.BackgroundImage = i
        If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
        Me.BackgroundImage = i
        If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
        Me.BackgroundImage = i
        If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
        Me.BackgroundImage = i
        If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
        Me.BackgroundImage = i
        If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
        Me.BackgroundImage = i

        ' img holds a fresh capture taken after the blur; it is public and not read elsewhere in
        ' this class.
        img = ICapture.Window(Me.Handle)

        TextBox1.Select(0, 0)

        ' Top-level shortcuts are added before top-level folders. Their text is the file name
        ' minus the extension.
        For Each d As String In My.Computer.FileSystem.GetFiles(AllProgPath)
            ' Contains matches anywhere in the path, so any file whose path holds "desktop.ini" is
            ' skipped.
            If d.Contains("desktop.ini") Then

            Else
                Try
                    Dim tn As New TreeNode
                    ImageList1.Images.Add(GetIconForLNK(d))
                    tn.ImageIndex = ImageList1.Images.Count - 1
                    tn.SelectedImageIndex = ImageList1.Images.Count - 1
                    tn.Text = Replace(My.Computer.FileSystem.GetName(d), My.Computer.FileSystem.GetFileInfo(d).Extension, "")
                    tn.Tag = d
                    TreeView1.Nodes.Add(tn)
                Catch ex As Exception
                    ' A file with no icon, such as a shortcut whose target is gone, is left out.
                End Try
            End If
        Next
        ' Top-level folders get Tag "d" and an empty child, the same contract EnumerateDirs keeps
        ' for deeper levels.
        For Each dir As String In My.Computer.FileSystem.GetDirectories(AllProgPath)
            Dim tn As New TreeNode
            tn.ImageIndex = 0
            tn.Text = My.Computer.FileSystem.GetName(dir)
            tn.Tag = "d"
            TreeView1.Nodes.Add(tn)
            tn.Nodes.Add("")

        Next
        ' Texts here come from GetName and hold only a name; a text changes only if it includes
        ' the whole AllProgPath.
        For Each Node As TreeNode In TreeView1.Nodes
            If Node.Text.Contains(AllProgPath) Then
                Node.Text = Replace(Node.Text, AllProgPath & "\", "")
            End If
        Next
        allprogfunction = "allprog"
        TreeView1.Visible = False

        Panel1.BackgroundImage = Image.FromFile(skinpath & "\white_div.png")
        Panel1.BackgroundImageLayout = ImageLayout.Center

        FlowLayoutPanel1.SuspendLayout()
        Dim p1 As New progbutton
        ' Internet and E-mail buttons come first; both registry lookups throw if a protocol has no
        ' .exe handler, which ends Load at this point.
        p1.path = GetDefaultBrowserPath()
        p1.ico = System.Drawing.Icon.ExtractAssociatedIcon(p1.path)
        p1.txt = "Internet"
        AddHandler p1.MouseHover, AddressOf HideAllSelectionOnMouseHover

        FlowLayoutPanel1.Controls.Add(p1)
        Dim p2 As New progbutton
        p2.path = GetDefaultMailerPath()
        p2.ico = System.Drawing.Icon.ExtractAssociatedIcon(p2.path)
        p2.txt = "E-mail"
        AddHandler p2.MouseHover, AddressOf HideAllSelectionOnMouseHover

        FlowLayoutPanel1.Controls.Add(p2)

        GetRatedApps()

        ' If any usage count was loaded, AddRatedApps clears the panel and rebuilds Internet,
        ' E-mail, pinned and rated entries; otherwise pinned entries and the fallback programs
        ' follow the two buttons above.
        If Not CountRatedApps() = 0 Then
            AddRatedApps()
        Else
            GetPinnedProgs()
            AddProgsToStartMenu()
        End If
        FlowLayoutPanel1.ResumeLayout()

        alloc = "default"
        ' "default" puts the menu at the left edge with its bottom on the working area's bottom,
        ' and the icon form at x 300, 24 pixels above the menu's top: with a bottom of 1040 and a
        ' height of 560 the menu sits at y 480 and the icon form at y 456. "left" puts the menu at
        ' the top-left and hides the icon form.
        Select Case alloc
            Case "default"
                Me.Location = New Point(0, My.Computer.Screen.WorkingArea.Bottom - Me.Height)

                iconform.Location = New Point(300, Me.Location.Y - 24)
                iconform.Visible = False
                ' Setting Owner and passing Me to Show keep the icon form above the menu.
                iconform.Owner = Me
                iconform.Show(Me)
                iconform.TopMost = True
                iconform.BringToFront()
                iconform.Visible = True
                iform_vis = True
            Case "left"
                iconform.Visible = False
                Me.Location = New Point(My.Computer.Screen.WorkingArea.Left, 0)
        End Select
    End Sub
    ''' <summary>
    ''' Acts on left clicks by pixel ranges with strict bounds: (300, 100) falls in the Documents
    ''' row, while a click exactly at y 85 belongs to neither that row nor the one above. The checks
    ''' are independent Ifs, and the bottom-row ones both update hover flags and run the button's
    ''' action.
    ''' </summary>
    Private Sub menu_form_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        TextBox1.Select(0, 0)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If e.X > 265 And e.X < 400 And e.Y > 85 And e.Y < 119 Then
                Process.Start(Environment.GetFolderPath(Environment.SpecialFolder.Personal))
            End If
            ' The top row opens the parent of the Desktop folder: a Desktop path ending in
            ' \name\Desktop is cut at its last backslash to end in \name.
            If e.X > 265 And e.X < 400 And e.Y > 51 And e.Y < 85 Then
                Dim path As String
                path = My.Computer.FileSystem.SpecialDirectories.Desktop
                Dim count As Integer = path.LastIndexOf("\")
                path = path.Substring(0, count)
                Process.Start(path)
            End If
            If e.X > 265 And e.X < 400 And e.Y > 119 And e.Y < 151 Then
                Process.Start(Environment.GetFolderPath(Environment.SpecialFolder.MyPictures))
            End If
            If e.X > 265 And e.X < 400 And e.Y > 151 And e.Y < 184 Then
                Process.Start(Environment.GetFolderPath(Environment.SpecialFolder.MyMusic))
            End If
            If e.X > 265 And e.X < 400 And e.Y > 184 And e.Y < 220 Then
                ' The Games row only shows a message box.
                MsgBox("Games")
            End If
            If e.X > 265 And e.X < 400 And e.Y > 225 And e.Y < 258 Then
                ' Items are cleared first because AddItems only appends. CancelAsync only requests
                ' a stop, so while the previous run is still busy it goes on and shows the menu.
                recentitems_bg.CancelAsync()
                If Not recentitems_bg.IsBusy Then
                    ContextMenuStrip1.Items.Clear()
                    recentitems_bg.RunWorkerAsync()
                End If

            End If
            If e.X > 265 And e.X < 400 And e.Y > 258 And e.Y < 291 Then
                ' The rows painted as Computer and Network open shell namespace paths through
                ' Process.Start.
                Process.Start("::{20D04FE0-3AEA-1069-A2D8-08002B30309D}")
            End If
            If e.X > 265 And e.X < 400 And e.Y > 291 And e.Y < 324 Then
                Process.Start("::{208D2C60-3AEA-1069-A2D7-08002B30309D}")
            End If
            If e.X > 265 And e.X < 400 And e.Y > 324 And e.Y < 357 Then
                Process.Start("netsetup.cpl")
            End If


            '######### CONTROL PANEL
            If e.X > 265 And e.X < 400 And e.Y > 377 And e.Y < 405 Then
                ' Control_RunDLL with no applet name opens Control Panel itself.
                Shell("rundll32.exe shell32.dll,Control_RunDLL")
            End If

            '######### PRINTERS
            If e.X > 265 And e.X < 400 And e.Y > 405 And e.Y < 440 Then
                Shell("control printers")
            End If

            '######### HELP AND SUPPORT
            If e.X > 265 And e.X < 400 And e.Y > 440 And e.Y < 472 Then

                ' The Help path is built from the System folder with its "\system32" part removed,
                ' so C:\Windows\system32 becomes C:\Windows.
                Shell(Replace(Environment.GetFolderPath(Environment.SpecialFolder.System), "\system32", "") & "\pchealth\helpctr\binaries\helpctr.exe")

            End If

            '######### RUN...
            If e.X > 265 And e.X < 400 And e.Y > 472 And e.Y < 505 Then
                ' Outside a search the row opens the shell Run dialog through Shell.Application;
                ' during one it runs a web search for the box's text, escaped so "red car" becomes
                ' red%20car.
                If Not issearching Then
                    Dim wsh As Object = CreateObject("Shell.Application")
                    wsh.FileRun()
                Else
                    Dim target As String
                    target = "http://www.google.com/search?hl=en&q=TEST"
                    Process.Start(target.Replace("TEST", Uri.EscapeDataString(TextBox1.Text)))
                End If
            End If

            If e.X > 265 And e.X < 319 And e.Y > 513 And e.Y < 539 Then
                sh_hovered = True
                Me.Invalidate(shrect)
            Else
                sh_hovered = False
                Me.Invalidate(shrect)
            End If

            If e.X > 319 And e.X < 372 And e.Y > 513 And e.Y < 539 Then
                lock_hovered = True
                Me.Invalidate(lockrect)
            Else
                lock_hovered = False
                Me.Invalidate(lockrect)
            End If

            If e.X > 372 And e.X < 396 And e.Y > 513 And e.Y < 539 Then
                arrow_hovered = True
                Me.Invalidate(arrowrect)
            Else
                arrow_hovered = False
                Me.Invalidate(arrowrect)
            End If
            If e.X > 12 And e.X < 256 And e.Y > 478 And e.Y < 504 Then

                ' Flips between the button list and the tree; isallprog remembers which one to
                ' restore when a search ends. In search mode a click opens the web search for the
                ' typed text.
                Select Case allprogfunction
                    Case "back"
                        TreeView1.Visible = False
                        searchpanel.Visible = False
                        FlowLayoutPanel1.Visible = True
                        Me.Invalidate(allprogrect)
                        allprogfunction = "allprog"
                        isallprog = True
                        iconform.Visible = True

                    Case "allprog"
                        TreeView1.Visible = True
                        Me.Invalidate(allprogrect)
                        allprogfunction = "back"
                        isallprog = False
                        FlowLayoutPanel1.Visible = False
                        iconform.Visible = True

                    Case "search"
                        TreeView1.Visible = False
                        searchpanel.Visible = True
                        allprogfunction = "search"
                        Me.Invalidate(allprogrect)
                        FlowLayoutPanel1.Visible = False
                        Dim searchurl As String
                        searchurl = "http://www.google.com/search?hl=en&q=TEST"
                        Process.Start(searchurl.Replace("TEST", Uri.EscapeDataString(TextBox1.Text)))

                End Select

            End If
            ' The cancel control at the left of the bottom row; it responds only while searching.
            If e.X > 235 And e.X < 260 And e.Y > 516 And e.Y < 530 Then
                If issearching Then
                    Try
                        If isallprog Then
                            allprogfunction = "allprog"
                            TreeView1.Visible = False
                            FlowLayoutPanel1.Visible = True
                            iconform.Visible = True
                        End If
                        Me.Invalidate()
                        Panel1.Visible = True
                        issearching = False
                        searchpanel.Visible = False
                        TextBox1.Select()
                        TextBox1.Select(0, 0)
                        TextBox1.ForeColor = Color.Gray
                        TextBox1.Font = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Italic, Me.Font.Unit)
                        ' This placeholder assignment also raises TextChanged, whose reset brings
                        ' back the tree or the button list according to isallprog.
                        TextBox1.Text = "Start search"
                        TextBox1.Select()
                        iconform.Visible = True
                        Me.Activate()


                    Catch ex As Exception

                    End Try


                End If
            End If

            '##### SHUTDOWN
            If e.X > 265 And e.X < 319 And e.Y > 513 And e.Y < 539 Then
                ' Immediate shutdown with no delay; the console window is hidden.
                Shell("shutdown -s -t 00", AppWinStyle.Hide)

            End If
            '##### LOCK
            If e.X > 319 And e.X < 372 And e.Y > 513 And e.Y < 539 Then
                Shell("rundll32.exe user32.dll, LockWorkStation", AppWinStyle.MinimizedFocus)

            End If
            '##### ARROW
            If e.X > 372 And e.X < 396 And e.Y > 513 And e.Y < 539 Then
                ' Opens the power menu, whose items are handled in the context menu region below,
                ' at a fixed point in form coordinates.
                ContextMenuStrip2.Show(Me, 396, 439)
            End If
        End If
    End Sub
    Private Sub menu_form_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        HideAllSelectionOnMouseHover(Me, e)
    End Sub
    ''' <summary>
    ''' Recomputes every hover flag on each move, using the same pixel ranges as MouseClick, and
    ''' invalidates each area whether or not its flag changed; the icon form is repainted once for
    ''' each right-column row.
    ''' </summary>
    Private Sub menu_form_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If Not issearching Then
            ' Clearing keepopen lets the next Deactivate hide the menu once the user is back on the
            ' form outside a search.
            keepopen = False
        End If
        ' The icon form's firstrun flag is cleared on the first movement over the menu.
        If iconform.firstrun Then
            iconform.firstrun = False
        End If
        If e.X > 265 And e.X < 400 And e.Y > 85 And e.Y < 119 Then
            doc_hovered = True
            Me.Invalidate(docrect)
            iconform.Invalidate()
        Else
            doc_hovered = False
            Me.Invalidate(docrect)
            iconform.Invalidate()
        End If
        If e.X > 265 And e.X < 400 And e.Y > 51 And e.Y < 85 Then
            user_hovered = True
            Me.Invalidate(userrect)
            iconform.Invalidate()
        Else
            user_hovered = False
            Me.Invalidate(userrect)
            iconform.Invalidate()
        End If
        If e.X > 265 And e.X < 400 And e.Y > 119 And e.Y < 151 Then
            pictures_hovered = True
            Me.Invalidate(picturesrect)
            iconform.Invalidate()
        Else
            pictures_hovered = False
            Me.Invalidate(picturesrect)
            iconform.Invalidate()
        End If
        If e.X > 265 And e.X < 400 And e.Y > 151 And e.Y < 184 Then
            music_hovered = True
            Me.Invalidate(musicrect)
            iconform.Invalidate()
        Else
            music_hovered = False
            Me.Invalidate(musicrect)
            iconform.Invalidate()
        End If
        If e.X > 265 And e.X < 400 And e.Y > 184 And e.Y < 220 Then
            games_hovered = True
            Me.Invalidate(gamesrect)
            iconform.Invalidate()
        Else
            games_hovered = False
            Me.Invalidate(gamesrect)
            iconform.Invalidate()
        End If
        If e.X > 265 And e.X < 400 And e.Y > 225 And e.Y < 258 Then
            rec_hovered = True
            Me.Invalidate(recitems)
            iconform.Invalidate()
        Else
            rec_hovered = False
            Me.Invalidate(recitems)
            iconform.Invalidate()
        End If
        If e.X > 265 And e.X < 400 And e.Y > 258 And e.Y < 291 Then
            comp_hovered = True
            Me.Invalidate(comprect)
            iconform.Invalidate()
        Else
            comp_hovered = False
            Me.Invalidate(comprect)
            iconform.Invalidate()
        End If
        If e.X > 265 And e.X < 400 And e.Y > 291 And e.Y < 324 Then
            net_hovered = True
            Me.Invalidate(netrect)
            iconform.Invalidate()
        Else
            net_hovered = False
            Me.Invalidate(netrect)
            iconform.Invalidate()
        End If
        If e.X > 265 And e.X < 400 And e.Y > 324 And e.Y < 357 Then
            connect_hovered = True
            Me.Invalidate(connectrect)
            iconform.Invalidate()
        Else
            connect_hovered = False
            Me.Invalidate(connectrect)
            iconform.Invalidate()
        End If
        If e.X > 265 And e.X < 400 And e.Y > 377 And e.Y < 405 Then
            ctrl_hovered = True
            Me.Invalidate(ctrlrect)
            iconform.Invalidate()
        Else
            ctrl_hovered = False
            Me.Invalidate(ctrlrect)
            iconform.Invalidate()
        End If
        If e.X > 265 And e.X < 400 And e.Y > 405 And e.Y < 440 Then
            printers_hovered = True
            Me.Invalidate(printersrect)
            iconform.Invalidate()
        Else
            printers_hovered = False
            Me.Invalidate(printersrect)
            iconform.Invalidate()
        End If
        If e.X > 265 And e.X < 400 And e.Y > 440 And e.Y < 472 Then
            help_hovered = True
            Me.Invalidate(helprect)
            iconform.Invalidate()
        Else
            help_hovered = False
            Me.Invalidate(helprect)
            iconform.Invalidate()
        End If
        If e.X > 265 And e.X < 400 And e.Y > 472 And e.Y < 505 Then
            run_hovered = True
            Me.Invalidate(runrect)
            iconform.Invalidate()
        Else
            run_hovered = False
            Me.Invalidate(runrect)
            iconform.Invalidate()
        End If

        If e.X > 265 And e.X < 319 And e.Y > 513 And e.Y < 539 Then
            sh_hovered = True
            Me.Invalidate(shrect)
        Else
            sh_hovered = False
            Me.Invalidate(shrect)
        End If
        If e.X > 319 And e.X < 372 And e.Y > 513 And e.Y < 539 Then
            lock_hovered = True
            Me.Invalidate(lockrect)
        Else
            lock_hovered = False
            Me.Invalidate(lockrect)
        End If
        If e.X > 372 And e.X < 396 And e.Y > 513 And e.Y < 539 Then
            arrow_hovered = True
            Me.Invalidate(arrowrect)
        Else
            arrow_hovered = False
            Me.Invalidate(arrowrect)
        End If

        ' During a search the bottom row counts as hovered from x 12 to 389, matching the wider
        ' highlight Paint draws then; otherwise from 12 to 256.
        If Not issearching Then
            If e.X > 12 And e.X < 256 And e.Y > 478 And e.Y < 504 Then
                allproghovered = True
                Me.Invalidate(allprogrect)
            Else
                allproghovered = False
                Me.Invalidate(allprogrect)

            End If
        Else
            If e.X > 12 And e.X < 389 And e.Y > 478 And e.Y < 504 Then
                allproghovered = True
                Me.Invalidate(New Rectangle(12, 478, 377, 26))
            Else
                allproghovered = False
                Me.Invalidate(New Rectangle(12, 478, 377, 26))

            End If
        End If
        ' The cancel control highlights only while searching.
        If e.X > 235 And e.X < 260 And e.Y > 516 And e.Y < 530 And issearching Then
            cancel_search_hovered = True
            Me.Invalidate(New Rectangle(235, 516, 24, 20))
        Else
            cancel_search_hovered = False
            Me.Invalidate(New Rectangle(235, 516, 24, 20))
        End If
        ' Shows the pointer position in Label1.
        Label1.Text = e.X & " " & e.Y
    End Sub
    ''' <summary>
    ''' Redraws everything from the skin folder on every paint; each image is opened and disposed
    ''' inside its own Using, so nothing is cached and the files are not held between paints. Layers
    ''' go background, hover highlights, labels and dividers, the bottom-left row by
    ''' allprogfunction, then the power buttons and the search control.
    ''' </summary>
    Private Sub menu_form_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        SuspendLayout()

        Dim toret As New Rectangle(404, 0, 4, 4)
        Dim bmpsize As New Size(4, 4)
        Dim smallBmp As New Bitmap(bmpsize.Width, bmpsize.Height)
        Dim blurGraphics As Graphics = Graphics.FromImage(smallBmp)
        blurGraphics.DrawImage(sourcebm, 0, 0, toret, GraphicsUnit.Pixel)
        blurGraphics.Dispose()
        smallBmp.Dispose()
        Using skinimg As Image = Image.FromFile(skinpath & "\background.png", True)
            e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
        End Using
        If user_hovered Then
            Using skinimg As Image = Image.FromFile(skinpath & "\proghover.png")
                e.Graphics.DrawImage(skinimg, 265, 52, 135, 34)
            End Using
        End If
        If doc_hovered Then
            Using skinimg As Image = Image.FromFile(skinpath & "\proghover.png")
                e.Graphics.DrawImage(skinimg, 265, 85, 135, 34)
            End Using
        End If
        If pictures_hovered Then
            Using skinimg As Image = Image.FromFile(skinpath & "\proghover.png")
                e.Graphics.DrawImage(skinimg, 265, 119, 135, 34)
            End Using
        End If
        If music_hovered Then
            Using skinimg As Image = Image.FromFile(skinpath & "\proghover.png")
                e.Graphics.DrawImage(skinimg, 265, 151, 135, 34)
            End Using
        End If
        If games_hovered Then
            Using skinimg As Image = Image.FromFile(skinpath & "\proghover.png")
                e.Graphics.DrawImage(skinimg, 265, 184, 135, 34)
            End Using
        End If
        If rec_hovered Then
            Using skinimg As Image = Image.FromFile(skinpath & "\proghover.png")
                e.Graphics.DrawImage(skinimg, 265, 225, 135, 34)
            End Using
        End If
        If comp_hovered Then
            Using skinimg As Image = Image.FromFile(skinpath & "\proghover.png")
                e.Graphics.DrawImage(skinimg, 265, 258, 135, 34)
            End Using
        End If
        If net_hovered Then
            Using skinimg As Image = Image.FromFile(skinpath & "\proghover.png")
                e.Graphics.DrawImage(skinimg, 265, 291, 135, 34)
            End Using
        End If
        If connect_hovered Then
            Using skinimg As Image = Image.FromFile(skinpath & "\proghover.png")
                e.Graphics.DrawImage(skinimg, 265, 324, 135, 34)
            End Using
        End If
        If ctrl_hovered Then
            Using skinimg As Image = Image.FromFile(skinpath & "\proghover.png")
                e.Graphics.DrawImage(skinimg, 265, 372, 135, 34)
            End Using
        End If
        If printers_hovered Then
            Using skinimg As Image = Image.FromFile(skinpath & "\proghover.png")
                e.Graphics.DrawImage(skinimg, 265, 405, 135, 34)
            End Using
        End If
        ' The Help highlight is left out in search mode and the Run highlight while searching.
        If help_hovered And Not allprogfunction = "search" Then
            Using skinimg As Image = Image.FromFile(skinpath & "\proghover.png")
                e.Graphics.DrawImage(skinimg, 265, 440, 135, 34)
            End Using
        End If
        If run_hovered And Not issearching Then
            Using skinimg As Image = Image.FromFile(skinpath & "\proghover.png")
                e.Graphics.DrawImage(skinimg, 265, 472, 135, 34)
            End Using
        End If


        ' Labels sit at x 270, a few pixels below each row's top; moving a row means changing its
        ' rectangle, its hit ranges and these coordinates together.
        e.Graphics.DrawString(username, Me.Font, Brushes.White, 270, 60)
        e.Graphics.DrawString("Documents", Me.Font, Brushes.White, 270, 93)
        e.Graphics.DrawString("Pictures", Me.Font, Brushes.White, 270, 126)
        e.Graphics.DrawString("Music", Me.Font, Brushes.White, 270, 159)
        e.Graphics.DrawString("Games", Me.Font, Brushes.White, 270, 191)
        Using skinimg As Image = Image.FromFile(skinpath & "\div.png")
            e.Graphics.DrawImage(skinimg, 270, 217, 127, 3)
        End Using
        e.Graphics.DrawString("Recent items", Me.Font, Brushes.White, 270, 233)
        Using skinimg As Image = Image.FromFile(skinpath & "\white_arrow.png")
            e.Graphics.DrawImage(skinimg, 380, 237)
        End Using
        e.Graphics.DrawString("Computer", Me.Font, Brushes.White, 270, 265)
        e.Graphics.DrawString("Network", Me.Font, Brushes.White, 270, 298)
        e.Graphics.DrawString("Connect to", Me.Font, Brushes.White, 270, 331)
        Using skinimg As Image = Image.FromFile(skinpath & "\div.png")
            e.Graphics.DrawImage(skinimg, 270, 364, 127, 3)
        End Using
        e.Graphics.DrawString("Control Panel", Me.Font, Brushes.White, 270, 381)
        e.Graphics.DrawString("Printers", Me.Font, Brushes.White, 270, 414)
        e.Graphics.DrawString("Help and Support", Me.Font, Brushes.White, 270, 447)
        e.Graphics.DrawString("Run...", Me.Font, Brushes.White, 270, 480)


        Dim boldfont As Font
        boldfont = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Bold, Me.Font.Unit)
        Select Case allprogfunction
            Case "back"
                If allproghovered Then
                    Using skinimg As Image = Image.FromFile(skinpath & "\progbackground.png")
                        e.Graphics.DrawImage(skinimg, 12, 478, 244, 26)
                    End Using
                End If
                Using skinimg As Image = Image.FromFile(skinpath & "\back_arrow.png")
                    e.Graphics.DrawImage(skinimg, 15, 482, 18, 18)
                End Using
                e.Graphics.DrawString("Back", boldfont, Brushes.Black, 50, 482)
            Case "allprog"
                If allproghovered Then
                    Using skinimg As Image = Image.FromFile(skinpath & "\progbackground.png")
                        e.Graphics.DrawImage(skinimg, 12, 478, 244, 26)
                    End Using
                End If
                Using skinimg As Image = Image.FromFile(skinpath & "\allprog_arrow.png")
                    e.Graphics.DrawImage(skinimg, 15, 482, 18, 18)
                End Using
                e.Graphics.DrawString("All programs", boldfont, Brushes.Black, 50, 482)
            ' In search mode searchbg.png covers the whole form on top of everything drawn so far,
            ' and the 378-pixel highlight matches the wider search-mode hit area.
            Case "search"
                Dim searchcolor As Color = Color.FromArgb(255, 2, 21, 113)
                Dim sbr As New SolidBrush(searchcolor)

                Using skinimg As Image = Image.FromFile(skinpath & "\searchbg.png")
                    e.Graphics.DrawImage(skinimg, 0, 0, Me.Width, Me.Height)
                End Using
                If allproghovered Then
                    Using skinimg As Image = Image.FromFile(skinpath & "\progbackground.png")
                        e.Graphics.DrawImage(skinimg, 12, 478, 378, 26)
                    End Using
                End If
                Using skinimg As Image = Image.FromFile(skinpath & "\searchicon.png")
                    e.Graphics.DrawImage(skinimg, 15, 483, 16, 16)
                End Using
                e.Graphics.DrawString("Search the internet", Me.Font, sbr, 35, 483)
                sbr.Dispose()

        End Select
        boldfont.Dispose()

        If Not sh_hovered Then
            Using skinimg As Image = Image.FromFile(skinpath & "\shutdown_def.png")
                e.Graphics.DrawImage(skinimg, 265, 513, 54, 26)
            End Using
        Else
            Using skinimg As Image = Image.FromFile(skinpath & "\shutdown_hover.png")
                e.Graphics.DrawImage(skinimg, 265, 513, 54, 26)
            End Using
        End If
        If Not lock_hovered Then
            Using skinimg As Image = Image.FromFile(skinpath & "\lockdef.png")
                e.Graphics.DrawImage(skinimg, 319, 513, 54, 26)
            End Using
        Else
            Using skinimg As Image = Image.FromFile(skinpath & "\lockhov.png")
                e.Graphics.DrawImage(skinimg, 319, 513, 54, 26)
            End Using
        End If
        If Not arrow_hovered Then
            Using skinimg As Image = Image.FromFile(skinpath & "\arrow_def.png")
                e.Graphics.DrawImage(skinimg, 372, 513, 24, 26)
            End Using
        Else
            Using skinimg As Image = Image.FromFile(skinpath & "\arrow_hov.png")
                e.Graphics.DrawImage(skinimg, 372, 513, 24, 26)
            End Using
        End If
        ' The small control left of the power buttons shows start_search.png normally and a cancel
        ' image while searching.
        If Not issearching Then
            Using skinimg As Image = Image.FromFile(skinpath & "\start_search.png")
                e.Graphics.DrawImage(skinimg, 235, 516, 24, 20)
            End Using
        Else
            If Not cancel_search_hovered Then
                Using skinimg As Image = Image.FromFile(skinpath & "\cancel_search.png")
                    e.Graphics.DrawImage(skinimg, 235, 516, 24, 20)
                End Using
            Else
                Using skinimg As Image = Image.FromFile(skinpath & "\cancel_search_hov.png")
                    e.Graphics.DrawImage(skinimg, 235, 516, 24, 20)
                End Using
            End If
        End If

        ResumeLayout()
        e.Dispose()
    End Sub
    ''' <summary>
    ''' Clicking clears the gray placeholder and switches to the regular font; the Nothing
    ''' assignment raises TextChanged, which changes nothing unless a search is active.
    ''' </summary>
    Private Sub TextBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        If TextBox1.Text = "Start search" Then
            TextBox1.ForeColor = Color.Black
            TextBox1.Font = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Regular, Me.Font.Unit)
            TextBox1.Text = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Escape brings the placeholder back, which ends a search through TextChanged. Any other key
    ''' while the placeholder shows empties the box first, so the typed character starts a fresh
    ''' search, and hides Panel1 and the icon form.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Not TextBox1.Text = "Start search" Then
                TextBox1.ForeColor = Color.Gray
                TextBox1.Font = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Italic, Me.Font.Unit)
                TextBox1.Text = "Start search"
                TextBox1.Select()
            End If
        Else
            If TextBox1.Text = "Start search" Then
                TextBox1.ForeColor = Color.Black
                TextBox1.Font = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Regular, Me.Font.Unit)
                TextBox1.Text = Nothing
                Panel1.Visible = False
                iconform.Visible = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Leaving an empty box restores the placeholder; leaving it with text outside a search clears
    ''' keepopen.
    ''' </summary>
    Private Sub TextBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.MouseLeave
        If TextBox1.Text = Nothing Then
            TextBox1.ForeColor = Color.Gray
            TextBox1.Font = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Italic, Me.Font.Unit)
            TextBox1.Text = "Start search"
        Else
            If Not issearching Then
                keepopen = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Collapsing puts back the closed-folder image 0; only nodes tagged "d" are touched.
    ''' </summary>
    Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        If e.Node.Tag = "d" Then
            e.Node.ImageIndex = 0
            e.Node.SelectedImageIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Nodes with image index 1 are never filled. Otherwise a node whose only child is the empty
    ''' placeholder gets its real contents, subfolders before files; a filled node keeps its
    ''' children, so a folder is read once per run.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        If e.Node.ImageIndex = 1 Then
        Else
            Try
                If e.Node.GetNodeCount(False) = 1 And e.Node.Nodes(0).Text = "" Then
                    e.Node.Nodes(0).Remove()
                    EnumerateDirs(e.Node)
                    EnumerateFs(e.Node)
                End If
            Catch ex As Exception
                MsgBox("Unable to expand node for " & e.Node.FullPath & ":" & ex.ToString)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same reset as HideAllSelectionOnMouseHover, without closing the recent items menu.
    ''' </summary>
    Private Sub TreeView1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.MouseHover
        user_hovered = False
        Me.Invalidate(userrect)
        doc_hovered = False
        Me.Invalidate(docrect)
        pictures_hovered = False
        Me.Invalidate(picturesrect)
        music_hovered = False
        Me.Invalidate(musicrect)
        games_hovered = False
        Me.Invalidate(gamesrect)
        rec_hovered = False
        Me.Invalidate(recitems)
        comp_hovered = False
        Me.Invalidate(comprect)
        net_hovered = False
        Me.Invalidate(netrect)
        connect_hovered = False
        Me.Invalidate(connectrect)
        ctrl_hovered = False
        Me.Invalidate(ctrlrect)
        printers_hovered = False
        Me.Invalidate(printersrect)
        help_hovered = False
        Me.Invalidate(helprect)
        run_hovered = False
        Me.Invalidate(runrect)
        sh_hovered = False
        Me.Invalidate(shrect)
        lock_hovered = False
        Me.Invalidate(lockrect)
        arrow_hovered = False
        Me.Invalidate(arrowrect)
        iconform.Invalidate()
        allproghovered = False
        Me.Invalidate(allprogrect)
    End Sub
#End Region
#Region "IApplicationRater"
    ''' <summary>
    ''' Reads pinnedprog.conf, one program path per line, split and trimmed as in GetRatedApps.
    ''' Blank lines and paths to missing files are skipped. Each kept path becomes a pinned button
    ''' and is appended to PinnedProgs, so calling this twice without clearing PinnedProgs lists
    ''' each path twice.
    ''' </summary>
    Public Sub GetPinnedProgs()
        If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\pinnedprog.conf") Then
            Dim pinnedprogstext As String = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\pinnedprog.conf")
            Dim lines As String() = pinnedprogstext.Split(vbNewLine)

            For Each line As String In lines
                ' Comparing a string to Nothing with = is True for an empty string, so this skips
                ' blank lines.
                If Not line.Trim = Nothing Then
                    If My.Computer.FileSystem.FileExists(line.Trim) Then
                        Dim pp1 As New pinnedbutton1
                        pp1.path = line.Trim
                        pp1.ico = System.Drawing.Icon.ExtractAssociatedIcon(line.Trim)
                        AddHandler pp1.MouseHover, AddressOf HideAllSelectionOnMouseHover
                        pp1.pinned = True
                        FlowLayoutPanel1.Controls.Add(pp1)
                        PinnedProgs.Add(line.Trim)
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns 1 when GetScores yields at least one score and 0 when it yields none; Load uses it
    ''' only as a zero test.
    ''' </summary>
    Public Function CountRatedApps() As Integer
        Dim c As Integer = 0
        For Each score As HighScores.HighScore In apprater.GetScores()
            c = 1
        Next
        Return c
    End Function
    ''' <summary>
    ''' Rebuilds the left list from scratch: Internet, E-mail, pinned programs, a divider, then
    ''' shortcuts from the usage scores in the order GetScores returns them. With pinned programs
    ''' the rated part is capped so both together make seven: with three pinned, c runs from 1 to 4
    ''' and four rated entries are added. Without pinned programs there is no cap. Rated shortcuts
    ''' whose target is missing or equals a pinned path are skipped.
    ''' </summary>
    Public Sub AddRatedApps()
        FlowLayoutPanel1.Controls.Clear()
        ' PinnedProgs is cleared because GetPinnedProgs below appends to it.
        PinnedProgs.Clear()
        Dim p1 As New progbutton
        p1.path = GetDefaultBrowserPath()
        p1.ico = System.Drawing.Icon.ExtractAssociatedIcon(p1.path)
        p1.txt = "Internet"
        AddHandler p1.MouseHover, AddressOf HideAllSelectionOnMouseHover

        FlowLayoutPanel1.Controls.Add(p1)
        Dim p2 As New progbutton
        p2.path = GetDefaultMailerPath()
        p2.ico = System.Drawing.Icon.ExtractAssociatedIcon(p2.path)
        p2.txt = "E-mail"
        AddHandler p2.MouseHover, AddressOf HideAllSelectionOnMouseHover

        FlowLayoutPanel1.Controls.Add(p2)

        GetPinnedProgs()

        ' The divider is left out only when exactly seven programs are pinned; the cap below then
        ' leaves no room for rated entries, since c starts at 1 and 7 - 7 is 0.
        If Not PinnedProgs.Count = 7 Then
            Dim div As New diver
            div.Name = "div"
            FlowLayoutPanel1.Controls.Add(div)
        End If
        Dim c As Integer = 1
        For Each score As HighScores.HighScore In apprater.GetScores()
            If PinnedProgs.Count > 0 Then
                ' c grows only when an entry is added, so skipped shortcuts do not use up places.
                If c <= 7 - PinnedProgs.Count Then
                    If IsLNKExist(score.Player.Trim) Then
                        If Not CompareRatedAppToPinnedApp(score.Player.Trim) Then
                            Dim pinnedprog As New pinnedbutton1
                            ' The button launches the target file, while its icon is read through
                            ' the shortcut.
                            pinnedprog.path = GetLNKTargetPath(score.Player.Trim)
                            pinnedprog.ico = GetIconForLNK(score.Player.Trim)
                            AddHandler pinnedprog.MouseHover, AddressOf HideAllSelectionOnMouseHover
                            FlowLayoutPanel1.Controls.Add(pinnedprog)
                            c += 1
                        End If
                    End If
                Else
                    Exit For
                End If
            Else
                If IsLNKExist(score.Player.Trim) Then
                    If Not CompareRatedAppToPinnedApp(score.Player.Trim) Then
                        Dim pinnedprog As New pinnedbutton1
                        pinnedprog.path = GetLNKTargetPath(score.Player.Trim)
                        pinnedprog.ico = GetIconForLNK(score.Player.Trim)
                        AddHandler pinnedprog.MouseHover, AddressOf HideAllSelectionOnMouseHover
                        FlowLayoutPanel1.Controls.Add(pinnedprog)
                    End If
                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Loads appcount.conf into apprater. Lines look like X.lnk;3, with the shortcut path before
    ''' the semicolon and the count after; both parts go to AddScore as read.
    ''' </summary>
    Public Sub GetRatedApps()
        Dim c As Integer = 0
        Dim countfile As String
        countfile = My.Application.Info.DirectoryPath & "\appcount.conf"
        If My.Computer.FileSystem.FileExists(countfile) Then
            Dim countstoragetxt As String = My.Computer.FileSystem.ReadAllText(countfile)
            ' The file is split on the carriage return only, as in GetPinnedProgs, so each line is
            ' trimmed of the line feed before it. Each non-empty line must read path;score, or
            ' GetValue(1) throws.
            Dim lines As String() = countstoragetxt.Split(vbNewLine)

            For Each line As String In lines
                If Not line.Trim = Nothing Then
                    Dim data As String() = line.Trim.Split(";")
                    apprater.AddScore(data.GetValue(0), data.GetValue(1))
                    c = 1
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' True when the shortcut's target matches any pinned path, ignoring case. The target is looked
    ''' up again for each pinned entry, and a missing target gives Nothing, on which ToLower throws,
    ''' so callers check IsLNKExist first, as AddRatedApps does.
    ''' </summary>
    Public Function CompareRatedAppToPinnedApp(ByVal path As String) As Boolean
        Dim b As Boolean

        For m As Integer = 1 To PinnedProgs.Count


            ' PinnedProgs items are Object, so tolower is resolved at run time.
            If PinnedProgs(m).tolower = GetLNKTargetPath(path).ToLower Then
                b = True
            End If
        Next
        Return b
    End Function
    ''' <summary>
    ''' Counts one launch of a shortcut and rewrites appcount.conf. Shortcuts pointing at the
    ''' default browser or mailer are not counted, as those have fixed buttons. If IncreaseScore
    ''' returns 0 the path is added with a count of 1. Then AddRatedApps rebuilds the list so the
    ''' new counts show at once.
    ''' </summary>
    Public Sub RateApp(ByVal path As String)
        If Not GetLNKTargetPath(path) = GetDefaultBrowserPath() And Not GetLNKTargetPath(path) = GetDefaultMailerPath() Then
            If Not apprater.IncreaseScore(path) <> 0 Then
                apprater.AddScore(path, 1)
            End If
        End If
        If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\appcount.conf") Then
            ' The old file is deleted first because the writes below append; each score becomes
            ' one path;score line ending in a line break.
            My.Computer.FileSystem.DeleteFile(My.Application.Info.DirectoryPath & "\appcount.conf")
        End If
        For Each score As HighScores.HighScore In apprater.GetScores()
            My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\appcount.conf", score.Player & ";" & score.Score & vbNewLine, True)
        Next
        AddRatedApps()
    End Sub

#End Region
#Region "TreeView"

    ''' <summary>
    ''' A left click on a shortcut node launches its target and counts the launch through RateApp
    ''' with the shortcut path from Tag; a folder node expands instead. The target must exist as a
    ''' file, or Process.Start receives Nothing.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        Dim node As TreeNode = TreeView1.GetNodeAt(e.Location)
        TreeView1.SelectedNode = node
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Not node.Tag = "d" Then
                Process.Start(GetLNKTargetPath(node.Tag))
                RateApp(node.Tag)
            Else
                TreeView1.SelectedNode.Expand()
            End If
        End If
    End Sub
#End Region
#Region "Panel1"
    Private Sub Panel1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.MouseHover
        user_hovered = False
        Me.Invalidate(userrect)
        doc_hovered = False
        Me.Invalidate(docrect)
        pictures_hovered = False
        Me.Invalidate(picturesrect)
        music_hovered = False
        Me.Invalidate(musicrect)
        games_hovered = False
        Me.Invalidate(gamesrect)
        rec_hovered = False
        Me.Invalidate(recitems)
        comp_hovered = False
        Me.Invalidate(comprect)
        net_hovered = False
        Me.Invalidate(netrect)
        connect_hovered = False
        Me.Invalidate(connectrect)
        ctrl_hovered = False
        Me.Invalidate(ctrlrect)
        printers_hovered = False
        Me.Invalidate(printersrect)
        help_hovered = False
        Me.Invalidate(helprect)
        run_hovered = False
        Me.Invalidate(runrect)
        sh_hovered = False
        Me.Invalidate(shrect)
        lock_hovered = False
        Me.Invalidate(lockrect)
        arrow_hovered = False
        Me.Invalidate(arrowrect)
        iconform.Invalidate()
        allproghovered = False
        Me.Invalidate(allprogrect)
    End Sub
#End Region
#Region "TextBox1"
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If Not TextBox1.Text = "Start search" And Not TextBox1.Text = Nothing And Not issearching Then
            ' Each change stops and restarts Timer1, so the search runs only after the text stays
            ' unchanged for one timer interval, and earlier results are dropped. On the first
            ' character both blocks run, since the first sets issearching before the second tests
            ' it.
            Timer1.Stop()
            coll.Clear()
            searchpanel.Controls.Clear()
            allprogfunction = "search"
            Panel1.Visible = False
            Me.Invalidate()
            issearching = True
            searchpanel.Visible = True
            FlowLayoutPanel1.Visible = False
            ' CancelAsync only requests a stop; Timer1_Tick waits until every worker is idle.
            search_bgworker.CancelAsync()
            iconform.Visible = False
            Timer1.Start()
            ' keepopen stops Deactivate from hiding the menu while results arrive.
            keepopen = True
            Me.Activate()
        End If
        If Not TextBox1.Text = "Start search" And Not TextBox1.Text = Nothing And issearching Then
            Timer1.Stop()
            coll.Clear()
            searchpanel.Controls.Clear()
            allprogfunction = "search"
            Panel1.Visible = False
            FlowLayoutPanel1.Visible = False
            Me.Invalidate()
            issearching = True
            searchpanel.Visible = True
            search_bgworker.CancelAsync()
            iconform.Visible = False
            Timer1.Start()
            keepopen = True
            Me.Activate()
        End If
        ' And binds tighter than Or, so this reads: Text is the placeholder, Or (Text is empty And
        ' issearching). Writing "Start search" always runs this reset, even with no search active,
        ' and the reset ends with keepopen = True and Activate.
        If TextBox1.Text = "Start search" Or TextBox1.Text = Nothing And issearching Then
            Try
                If isallprog Then
                    allprogfunction = "allprog"
                    TreeView1.Visible = False
                    FlowLayoutPanel1.Visible = True
                Else
                    allprogfunction = "back"
                    TreeView1.Visible = True
                    FlowLayoutPanel1.Visible = False
                End If
                Me.Invalidate()
                Panel1.Visible = True
                issearching = False
                searchpanel.Visible = False
                TextBox1.Select()
                TextBox1.Select(0, 0)
                ' The icon form comes back only if iform_vis allows it.
                If iform_vis Then iconform.Visible = True
                Me.Focus()
                Me.Activate()
                keepopen = True
            Catch ex As Exception

            End Try
        End If
    End Sub
#End Region
#Region "Searchcode"

    ''' <summary>
    ''' Over a result the bottom row loses its highlight; the strip invalidated is the wider
    ''' search-mode one.
    ''' </summary>
    Private Sub searchresult_MouseHover(ByVal sender As Object, ByVal e As EventArgs)
        allproghovered = False
        Me.Invalidate(New Rectangle(12, 478, 377, 26))
    End Sub
    ''' <summary>
    ''' coll is filled on a worker thread, but controls must be added on the UI thread, so the call
    ''' re-enters itself through Invoke. At most five program hits are shown, in the order GetFiles
    ''' returned them; a hit whose icon or target can't be read is left out. The Programs title
    ''' appears only when there is at least one hit. Collection indexes start at 1.
    ''' </summary>
    Private Sub AccessControl()
        If Me.InvokeRequired Then
            ' Invoke waits for the UI thread, so the worker finishes, and the next search in the
            ' chain starts, only after these panels are added.
            Me.Invoke(New MethodInvoker(AddressOf AccessControl))
        Else

            If coll.Count > 0 Then
                AddProgTitle()
            End If
            If coll.Count >= 5 Then
                For i As Integer = 1 To 5
                    Dim pic As New resultpanel

                    Dim filename As New FileInfo(coll.Item(i))
                    Try
                        pic.ico = GetIconForLNK(filename.FullName)
                        If pic.ico Is Nothing Then Continue For
                        pic.txt = Replace(filename.Name, filename.Extension, "")
                        pic.Tag = GetLNKTargetPath(filename.FullName)
                        pic.Visible = True

                        AddHandler pic.MouseHover, AddressOf searchresult_MouseHover
                        searchpanel.Controls.Add(pic)


                    Catch ex As Exception
                    End Try

                Next

            ElseIf coll.Count > 0 And coll.Count < 5 Then
                For i As Integer = 1 To coll.Count
                    Dim pic As New resultpanel

                    Dim filename As New FileInfo(coll.Item(i))
                    Try
                        pic.ico = GetIconForLNK(filename.FullName)
                        If pic.ico Is Nothing Then Continue For
                        pic.txt = Replace(filename.Name, filename.Extension, "")
                        pic.Tag = GetLNKTargetPath(filename.FullName)
                        pic.Visible = True

                        AddHandler pic.MouseHover, AddressOf searchresult_MouseHover
                        searchpanel.Controls.Add(pic)


                    Catch ex As Exception
                    End Try
                Next


            End If
        End If

    End Sub
    ''' <summary>
    ''' Documents counterpart of AccessControl: up to five hits from dcoll, with icons read straight
    ''' from each file and Tag holding the file path, so the document itself is the target. No
    ''' Nothing check is made; a failing icon read throws into the Try and that hit is left out.
    ''' </summary>
    Private Sub AccessControl2()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf AccessControl2))
        Else

            If dcoll.Count > 0 Then
                AddDocTitle()
            End If
            If dcoll.Count >= 5 Then
                For i As Integer = 1 To 5
                    Dim pic As New resultpanel

                    Dim filename As New FileInfo(dcoll.Item(i))
                    Try
                        pic.ico = System.Drawing.Icon.ExtractAssociatedIcon(filename.FullName)
                        pic.txt = Replace(filename.Name, filename.Extension, "")
                        pic.Tag = filename.FullName
                        pic.Visible = True

                        AddHandler pic.MouseHover, AddressOf searchresult_MouseHover
                        searchpanel.Controls.Add(pic)


                    Catch ex As Exception
                    End Try

                Next

            ElseIf dcoll.Count > 0 And dcoll.Count < 5 Then
                For i As Integer = 1 To dcoll.Count
                    Dim pic As New resultpanel

                    Dim filename As New FileInfo(dcoll.Item(i))
                    Try
                        pic.ico = System.Drawing.Icon.ExtractAssociatedIcon(filename.FullName)
                        pic.txt = Replace(filename.Name, filename.Extension, "")
                        pic.Tag = filename.FullName
                        pic.Visible = True

                        AddHandler pic.MouseHover, AddressOf searchresult_MouseHover
                        searchpanel.Controls.Add(pic)


                    Catch ex As Exception
                    End Try
                Next


            End If
        End If

    End Sub
    ''' <summary>
    ''' Favorites counterpart, limited to three hits from favcoll.
    ''' </summary>
    Private Sub AccessControl3()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf AccessControl3))
        Else

            If favcoll.Count > 0 Then
                AddFavTitle()
            End If
            If favcoll.Count >= 3 Then
                For i As Integer = 1 To 3
                    Dim pic As New resultpanel

                    Dim filename As New FileInfo(favcoll.Item(i))
                    Try
                        pic.ico = System.Drawing.Icon.ExtractAssociatedIcon(filename.FullName)
                        pic.txt = Replace(filename.Name, filename.Extension, "")
                        pic.Tag = filename.FullName
                        pic.Visible = True

                        AddHandler pic.MouseHover, AddressOf searchresult_MouseHover
                        searchpanel.Controls.Add(pic)


                    Catch ex As Exception
                    End Try

                Next

            ElseIf favcoll.Count > 0 And favcoll.Count < 3 Then
                For i As Integer = 1 To favcoll.Count
                    Dim pic As New resultpanel

                    Dim filename As New FileInfo(favcoll.Item(i))
                    Try
                        pic.ico = System.Drawing.Icon.ExtractAssociatedIcon(filename.FullName)
                        pic.txt = Replace(filename.Name, filename.Extension, "")
                        pic.Tag = filename.FullName
                        pic.Visible = True

                        AddHandler pic.MouseHover, AddressOf searchresult_MouseHover
                        searchpanel.Controls.Add(pic)


                    Catch ex As Exception
                    End Try
                Next


            End If
        End If

    End Sub
    ''' <summary>
    ''' Adds the Programs heading to searchpanel on the UI thread; AccessControl calls it before
    ''' adding hits, so the heading comes first among them.
    ''' </summary>
    Private Sub AddProgTitle()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf AddProgTitle))
        Else
            Dim tp As New titlepanel
            tp.txt = "Programs"
            tp.xloc = 60
            tp.lwidth = 360
            searchpanel.Controls.Add(tp)
        End If
    End Sub
    Private Sub AddDocTitle()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf AddProgTitle))
        Else
            Dim tp As New titlepanel
            tp.txt = "Documents"
            tp.xloc = 70
            tp.lwidth = 360
            searchpanel.Controls.Add(tp)
        End If
    End Sub
    Private Sub AddFavTitle()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf AddFavTitle))
        Else
            Dim tp As New titlepanel
            tp.txt = "Favorites"
            tp.xloc = 60
            tp.lwidth = 360
            searchpanel.Controls.Add(tp)
        End If
    End Sub
    ''' <summary>
    ''' Walks AllProgPath and all subfolders for names matching "*text*.*", so typing note finds
    ''' Notepad.lnk. TextBox1.Text is read from the worker thread. Cancellation is checked only
    ''' after the whole walk, so a cancelled run still walks the tree but adds no panels, and
    ''' e.Cancel ends the chain in RunWorkerCompleted. coll is cleared by Timer1_Tick before the
    ''' run, not here.
    ''' </summary>
    Private Sub search_bgworker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles search_bgworker.DoWork
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(AllProgPath, FileIO.SearchOption.SearchAllSubDirectories, "*" & TextBox1.Text & "*.*")
            coll.Add(foundFile)
        Next
        If search_bgworker.CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If

        AccessControl()
    End Sub
    ''' <summary>
    ''' Starts the documents search only if the program search finished without being cancelled.
    ''' </summary>
    Private Sub search_bgworker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles search_bgworker.RunWorkerCompleted
        If Not e.Cancelled Then dock_bg.RunWorkerAsync()
    End Sub
    ''' <summary>
    ''' Starts a chain of workers. search_bgworker covers programs; its RunWorkerCompleted starts
    ''' dock_bg for documents, whose RunWorkerCompleted starts BackgroundWorker1 for favourites.
    ''' Result groups therefore appear as Programs, Documents, Favorites. CancelAsync only requests
    ''' cancellation: a cancelled worker shows nothing and ends the chain.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        coll.Clear()
        searchpanel.Controls.Clear()
        search_bgworker.CancelAsync()
        dock_bg.CancelAsync()
        BackgroundWorker1.CancelAsync()
        ' A cancelled run ends at its next check; the timer ticks again until all three are free.
        If search_bgworker.IsBusy Or dock_bg.IsBusy Or BackgroundWorker1.IsBusy Then Exit Sub
        search_bgworker.RunWorkerAsync()
        Timer1.Stop()
    End Sub
    Private Sub FlowLayoutPanel1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlowLayoutPanel1.MouseHover
        user_hovered = False
        Me.Invalidate(userrect)
        doc_hovered = False
        Me.Invalidate(docrect)
        pictures_hovered = False
        Me.Invalidate(picturesrect)
        music_hovered = False
        Me.Invalidate(musicrect)
        games_hovered = False
        Me.Invalidate(gamesrect)
        rec_hovered = False
        Me.Invalidate(recitems)
        comp_hovered = False
        Me.Invalidate(comprect)
        net_hovered = False
        Me.Invalidate(netrect)
        connect_hovered = False
        Me.Invalidate(connectrect)
        ctrl_hovered = False
        Me.Invalidate(ctrlrect)
        printers_hovered = False
        Me.Invalidate(printersrect)
        help_hovered = False
        Me.Invalidate(helprect)
        run_hovered = False
        Me.Invalidate(runrect)
        sh_hovered = False
        Me.Invalidate(shrect)
        lock_hovered = False
        Me.Invalidate(lockrect)
        arrow_hovered = False
        Me.Invalidate(arrowrect)
        iconform.Invalidate()
        allproghovered = False
        Me.Invalidate(allprogrect)
    End Sub
    ''' <summary>
    ''' Each time the menu is shown, the background is captured again and given the same nine blur
    ''' passes as in Load. The icon form comes back if iform_vis allows it, and the menu takes
    ''' focus.
    ''' </summary>
    Private Sub menu_form_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Me.SuspendLayout()

            Dim i As Image = ICapture.Window(Me.Handle)

            If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
            Me.BackgroundImage = i
            If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
            Me.BackgroundImage = i
            If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
            If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
            Me.BackgroundImage = i
            If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
            Me.BackgroundImage = i
            If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
            Me.BackgroundImage = i
            If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
            Me.BackgroundImage = i
            If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
            Me.BackgroundImage = i
            If CSharpFilters.BitmapFilter.GaussianBlur(i, 4) Then Me.Invalidate()
            Me.BackgroundImage = i
            If Not iconform.Visible And iform_vis Then
                iconform.Visible = True
            End If
            Me.ResumeLayout()
            Me.Invalidate()
            Me.Select()
            Me.Activate()

        End If


    End Sub

#End Region
#Region "Documentscode"

    ''' <summary>
    ''' Same walk as the program search over the Documents folder; dcoll is cleared here, at the
    ''' start of the run.
    ''' </summary>
    Private Sub dock_bg_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles dock_bg.DoWork
        dcoll.Clear()


        For Each foundFile As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.MyDocuments, FileIO.SearchOption.SearchAllSubDirectories, "*" & TextBox1.Text & "*.*")
            dcoll.Add(foundFile)
        Next
        If dock_bg.CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If
        AccessControl2()
    End Sub
    ''' <summary>
    ''' Same as searchresult_MouseHover, for the panel's own surface.
    ''' </summary>
    Private Sub searchpanel_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles searchpanel.MouseHover
        allproghovered = False
        Me.Invalidate(New Rectangle(12, 478, 377, 26))
    End Sub
#End Region
#Region "Contextmenucodes"

    Private Sub LogOffToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogOffToolStripMenuItem.Click
        ' Logs off at once; reboot below uses the same form with -r.
        Shell("shutdown -l -t 00", AppWinStyle.Hide)
    End Sub

    Private Sub LockToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LockToolStripMenuItem.Click
        Shell("rundll32.exe user32.dll, LockWorkStation", AppWinStyle.MinimizedFocus)
    End Sub

    Private Sub ShutdownToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShutdownToolStripMenuItem.Click
        Shell("shutdown -s -t 00", AppWinStyle.Hide)
    End Sub

    Private Sub RebootToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RebootToolStripMenuItem.Click
        Shell("shutdown -r -t 00", AppWinStyle.Hide)
    End Sub

#End Region
#Region "Recentitemscode"

    Private Sub ContextMenuStrip2_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuStrip2.MouseLeave
        ContextMenuStrip2.Close()
    End Sub
    ''' <summary>
    ''' Fills the recent items menu from the Recent folder. Run on recentitems_bg, it re-enters
    ''' through Invoke at once, so all the work happens on the UI thread and the worker only waits.
    ''' Only shortcuts whose target is an existing file are listed; for any file not named
    ''' desktop.ini that check makes GetIconForLNK return the associated icon, so ToBitmap has an
    ''' icon to convert. Items keep the shortcut path in Tag.
    ''' </summary>
    Private Sub AddItems()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf AddItems))
        Else
            Dim shortcutfolder As String
            shortcutfolder = Environment.GetFolderPath(Environment.SpecialFolder.Recent)
            For Each shortcut As String In My.Computer.FileSystem.GetFiles(shortcutfolder)
                If IsLNKExist(shortcut) Then
                    Dim linkf As New FileInfo(shortcut)
                    Dim item As New ToolStripMenuItem
                    item.Text = Replace(linkf.Name, linkf.Extension, "")
                    item.Image = GetIconForLNK(linkf.FullName).ToBitmap
                    item.Tag = linkf.FullName
                    ContextMenuStrip1.Items.Add(item)
                End If
            Next
        End If
    End Sub
    Private Sub recentitems_bg_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles recentitems_bg.DoWork
        AddItems()
    End Sub

    ''' <summary>
    ''' The menu opens beside the Recent items row once the list is built, whether or not the run
    ''' was cancelled.
    ''' </summary>
    Private Sub recentitems_bg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles recentitems_bg.RunWorkerCompleted
        ContextMenuStrip1.Show(Me, 400, 227)
    End Sub


    Private Sub ContextMenuStrip1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuStrip1.MouseLeave
        ContextMenuStrip1.Close()
    End Sub


#End Region
#Region "Docks"
    ''' <summary>
    ''' DoEvents lets pending messages, including paints, run while the panel's visibility changes.
    ''' </summary>
    Private Sub searchpanel_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles searchpanel.VisibleChanged
        SuspendLayout()
        My.Application.DoEvents()
        ResumeLayout()
    End Sub

#End Region
#Region "Favoritecode"

    ''' <summary>
    ''' Favorites walk, the last step of the search chain; favcoll is cleared at the start of the
    ''' run.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        favcoll.Clear()

        For Each foundFile As String In My.Computer.FileSystem.GetFiles(Environment.GetFolderPath(Environment.SpecialFolder.Favorites), FileIO.SearchOption.SearchAllSubDirectories, "*" & TextBox1.Text & "*.*")
            favcoll.Add(foundFile)
        Next
        If BackgroundWorker1.CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If
        AccessControl3()
    End Sub

    ''' <summary>
    ''' Starts the favorites search only if the documents search finished without being cancelled.
    ''' </summary>
    Private Sub dock_bg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles dock_bg.RunWorkerCompleted
        If Not e.Cancelled Then BackgroundWorker1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Removes the mouse hook held by splash, disposes the menu, and End then stops the whole
    ''' process at once.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        splash.mousehook.RemoveHook(True)
        Me.Dispose()
        End
    End Sub

    ''' <summary>
    ''' Shows the settings form and brings it to the front.
    ''' </summary>
    Private Sub PropertiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesToolStripMenuItem.Click
        settings.Show()
        settings.Activate()
        settings.BringToFront()
    End Sub

#End Region

End Class
