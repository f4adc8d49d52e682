Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' menu_form and its buttons as the program joins them: the default instances, the .conf files
''' beside the program, and shortcuts and registry keys made here.
''' </summary>
Public Class MenuFormTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own temp folder and its
    ''' own run of the constructor.
    ''' </summary>
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), "vse7-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The .conf files are read from beside the menu assembly, so every test shares them; the
    ''' constructor deletes them before each test.
    ''' </summary>
    Private ReadOnly programDir As String = Path.GetDirectoryName(GetType(menu_form).Assembly.Location)

    Public Sub New()
        Directory.CreateDirectory(work)
        ' The Internet and E-mail buttons read the default browser and mailer from the registry.
        For Each scheme As String In New String() {"http", "mailto"}
            Dim exe As String = Path.Combine(work, scheme & "client.exe")
            File.WriteAllText(exe, "")
            ' The open command takes the form "exe" -- "%1" and points at an empty file in work,
            ' so the buttons can read a browser and a mailer from the registry.
            Using key As RegistryKey = Registry.ClassesRoot.CreateSubKey(scheme & "\shell\open\command")
                key.SetValue("", """" & exe & """ -- ""%1""")
            End Using
        Next
        ' The skin lies beside the program, as installed; the test host's shadow copy has none.
        If Not Directory.Exists(Path.Combine(programDir, "skin")) Then
            ' The skin is copied only when the program folder has none, so a skin that is already
            ' there is never overwritten.
            My.Computer.FileSystem.CopyDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "skin"), Path.Combine(programDir, "skin"))
        End If
        ' File.Delete does not throw when the file is missing, so each test starts with no rated
        ' and no pinned programs.
        File.Delete(Path.Combine(programDir, "appcount.conf"))
        File.Delete(Path.Combine(programDir, "pinnedprog.conf"))
    End Sub

    ''' <summary>
    ''' The .exe is an empty file; only its existence matters, because a shortcut whose target file
    ''' is missing reads back as Nothing.
    ''' </summary>
    Private Function NewProgram(ByVal name As String) As String
        Dim exe As String = Path.Combine(work, name & ".exe")
        File.WriteAllText(exe, "")
        Return exe
    End Function

    ''' <summary>
    ''' The folder defaults to work; CreateDirectory also makes nested folders such as All
    ''' Programs\Accessories.
    ''' </summary>
    Private Function NewShortcut(ByVal name As String, ByVal target As String, Optional ByVal folder As String = Nothing) As String
        Dim lnk As String = Path.Combine(If(folder, work), name & ".lnk")
        Directory.CreateDirectory(Path.GetDirectoryName(lnk))
        WriteLnk(lnk, target)
        Return lnk
    End Function

    ''' <summary>
    ''' Joins the path of each pinnedbutton1 in panel order with "|", so one string compares both
    ''' the order and the count; other buttons such as progbutton are skipped.
    ''' </summary>
    Private Shared Function Paths(ByVal panel As Control) As String
        Return String.Join("|", panel.Controls.OfType(Of pinnedbutton1)().Select(Function(b) b.path))
    End Function

    <Fact>
    Public Sub RatedAppsAreCountedSavedAndReadBack()
        Dim editor As String = NewProgram("editor")
        Dim lnk As String = NewShortcut("Editor", editor)
        Dim menu As New menu_form

        ' Nothing has been rated yet, because the constructor deleted appcount.conf.
        Assert.Equal(0, menu.CountRatedApps())
        menu.RateApp(lnk)
        ' Two ratings of the same shortcut give one line with a count of 2, not two lines.
        menu.RateApp(lnk)

        Assert.Equal(lnk & ";2" & vbNewLine, File.ReadAllText(Path.Combine(programDir, "appcount.conf")))
        ' The button holds the shortcut's target, not the .lnk path.
        Assert.Equal(editor, Paths(menu.FlowLayoutPanel1))
        ' Internet stays the first control, ahead of the rated program's button.
        Assert.Equal("Internet", CType(menu.FlowLayoutPanel1.Controls(0), progbutton).txt)

        Dim viewer As String = NewShortcut("Viewer", NewProgram("viewer"))
        menu.RateApp(viewer)
        Dim restarted As New menu_form
        ' The file now holds two lines, lnk;2 and viewer;1, yet the count read back below is 1.
        restarted.GetRatedApps()
        Assert.Equal(1, restarted.CountRatedApps())
        ' A program read back from the second line on is counted up, not added again.
        restarted.RateApp(viewer)
        ' Rating the viewer again raises its 1 to 2 in place, so the file still has two lines in
        ' the same order.
        Assert.Equal(lnk & ";2" & vbNewLine & viewer & ";2" & vbNewLine, File.ReadAllText(Path.Combine(programDir, "appcount.conf")))
    End Sub

    <Fact>
    Public Sub TheListHoldsSevenProgramsPinnedFirstAndLeavesOutShortcutsWhoseTargetIsGone()
        Dim player As String = NewProgram("player")
        File.WriteAllText(Path.Combine(programDir, "pinnedprog.conf"), player & vbNewLine)
        Dim gone As String = NewProgram("gone")
        Dim rated As New List(Of String)
        ' Gone gets the highest count, 9, and app1 to app7 get 8 down to 2 (9 - i), so the file
        ' runs from the highest count to the lowest.
        Dim lines As String = NewShortcut("Gone", gone) & ";9" & vbNewLine
        For i As Integer = 1 To 7
            rated.Add(NewProgram("app" & i))
            lines &= NewShortcut("App" & i, rated(i - 1)) & ";" & (9 - i) & vbNewLine
        Next
        File.WriteAllText(Path.Combine(programDir, "appcount.conf"), lines)
        ' The target is deleted after the line is written, so the shortcut with the highest count
        ' now points nowhere.
        File.Delete(gone)
        Dim menu As New menu_form
        menu.GetRatedApps()

        menu.AddRatedApps()
        ' A second call must not add the buttons again, as the path string below shows.
        menu.AddRatedApps()

        ' Seven buttons in all: the pinned player first, then app1 to app6. Gone is left out, and
        ' app7, with the lowest count, falls past seven.
        Assert.Equal(player & "|" & String.Join("|", rated.Take(6)), Paths(menu.FlowLayoutPanel1))
        ' Building the list twice leaves the pinned list at one entry.
        Assert.Equal(1, menu.PinnedProgs.Count)
    End Sub

    <Fact>
    Public Sub PinnedProgramsAreReadSkippingMissingFilesAndMatchRatedShortcuts()
        Dim player As String = NewProgram("player")
        ' The second path is never created, so only the player can be read back.
        File.WriteAllText(Path.Combine(programDir, "pinnedprog.conf"), player & vbNewLine & Path.Combine(work, "gone.exe") & vbNewLine)
        Dim menu As New menu_form

        menu.GetPinnedProgs()

        Assert.Equal(player, Paths(menu.FlowLayoutPanel1))
        Assert.Equal(1, menu.PinnedProgs.Count)
        ' The match goes by the shortcut's target, so a shortcut with a new name that points at
        ' the pinned player still matches.
        Assert.True(menu.CompareRatedAppToPinnedApp(NewShortcut("Player2", player)))
        Assert.False(menu.CompareRatedAppToPinnedApp(NewShortcut("Other", NewProgram("other"))))
    End Sub

    <Fact>
    Public Sub PinningAndUnpinningRewritesPinnedProgConf()
        ' The default instance lives on across tests, so its pinned list and panel are cleared
        ' before the buttons are added.
        Dim menu As menu_form = Global.VSE7.My.MyProject.Forms.menu_form
        menu.PinnedProgs.Clear()
        menu.FlowLayoutPanel1.Controls.Clear()
        Dim first As New pinnedbutton1 With {.path = NewProgram("first")}
        Dim second As New pinnedbutton1 With {.path = NewProgram("second")}
        menu.FlowLayoutPanel1.Controls.AddRange(New Control() {first, second})
        Dim conf As String = Path.Combine(programDir, "pinnedprog.conf")
        ' OnMouseClick is protected, so reflection calls it to raise MouseClick on the button as a
        ' real click would.
        Dim onPin As MethodInfo = GetType(Control).GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic)
        ' A left click 5 pixels inside the button's top-right corner, the spot that toggles the
        ' pin in this test.
        Dim pinClick As New MouseEventArgs(MouseButtons.Left, 1, first.Width - 5, 5, 0)

        onPin.Invoke(first, New Object() {pinClick})
        onPin.Invoke(second, New Object() {New MouseEventArgs(MouseButtons.Left, 1, second.Width - 5, 5, 0)})
        Assert.True(first.pinned)
        ' First was pinned before second, yet second is written first: the file runs from the
        ' latest pin to the earliest.
        Assert.Equal(second.path & vbNewLine & first.path & vbNewLine, File.ReadAllText(conf))

        onPin.Invoke(first, New Object() {pinClick})
        Assert.False(first.pinned)
        ' Unpinning removes only first's line, and the list in memory shrinks to match.
        Assert.Equal(second.path & vbNewLine, File.ReadAllText(conf))
        Assert.Equal(1, menu.PinnedProgs.Count)
    End Sub

    <Fact>
    Public Sub ShortcutTargetsAreReadOnlyForExistingFiles()
        Dim menu As New menu_form
        ' GetLNKTargetPath is private, so reflection reaches it.
        Dim target As MethodInfo = GetType(menu_form).GetMethod("GetLNKTargetPath", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim program As String = NewProgram("calc")
        Dim notALink As String = Path.Combine(work, "notes.lnk")
        File.WriteAllText(notALink, "plain text")

        Assert.Equal(program, target.Invoke(menu, New Object() {NewShortcut("Calc", program)}))
        ' A link whose target file is missing gives Nothing, not the path.
        Assert.Null(target.Invoke(menu, New Object() {NewShortcut("Gone", Path.Combine(work, "gone.exe"))}))
        ' A .lnk file that is plain text gives Nothing rather than an exception.
        Assert.Null(target.Invoke(menu, New Object() {notALink}))
    End Sub

    <Fact>
    Public Sub ProgramSearchListsTheMatchingShortcutsOfAllPrograms()
        Dim menu As New menu_form
        ' The search is pointed at a folder under work, so it sees only the shortcuts made here.
        menu.AllProgPath = Path.Combine(work, "All Programs")
        Dim paint As String = NewProgram("paint")
        Dim shop As String = NewProgram("shop")
        NewShortcut("Paint", paint, Path.Combine(menu.AllProgPath, "Accessories"))
        NewShortcut("Paint Shop", shop, menu.AllProgPath)
        NewShortcut("Notepad", NewProgram("notepad"), menu.AllProgPath)
        ' Creating a control installs the Windows Forms synchronization context, so
        ' RunWorkerCompleted comes back to this thread and runs inside the DoEvents loop.
        menu.CreateControl()
        Dim done As Boolean = False
        AddHandler menu.search_bgworker.RunWorkerCompleted, Sub() done = True

        menu.TextBox1.Text = "Paint"
        menu.search_bgworker.RunWorkerAsync()
        ' The wait is capped at 20 seconds, so a worker that never ends fails the test instead of
        ' hanging it.
        Dim until As Date = Date.Now.AddSeconds(20)
        Do Until done OrElse Date.Now > until
            Application.DoEvents()
        Loop

        ' A hit starts the shortcut's target.
        Dim found As List(Of String) = menu.searchpanel.Controls.OfType(Of resultpanel)().Select(Function(r) r.txt & "=" & CStr(r.Tag)).ToList()
        found.Sort()
        ' Notepad does not match "Paint", while the shortcut in the Accessories subfolder does;
        ' the sort makes the order of the hits irrelevant.
        Assert.Equal(New String() {"Paint Shop=" & shop, "Paint=" & paint}, found.ToArray())
        ' One "Programs" title heads the program hits.
        Assert.Equal("Programs", menu.searchpanel.Controls.OfType(Of titlepanel)().Single().txt)
    End Sub

    <Fact>
    Public Sub AHitThatCanNoLongerBeReadIsLeftOut()
        Dim menu As New menu_form
        Dim kept As String = Path.Combine(work, "Report.txt")
        File.WriteAllText(kept, "")
        Dim program As String = NewProgram("tool")
        ' A program hit whose target is gone, and a document deleted since the search found it.
        Dim hits As New Dictionary(Of String, String()) From {
            {"coll", New String() {NewShortcut("Old Tool", Path.Combine(work, "gone.exe")), NewShortcut("Tool", program)}},
            {"dcoll", New String() {Path.Combine(work, "Deleted report.txt"), kept}}}
        For Each hit As KeyValuePair(Of String, String()) In hits
            ' coll and dcoll are private Collections of program and document hits; they are filled
            ' directly, so no search has to run.
            Dim found As Collection = CType(GetType(menu_form).GetField(hit.Key, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(menu), Collection)
            Array.ForEach(hit.Value, Sub(f) found.Add(f))
        Next

        For Each show As String In New String() {"AccessControl", "AccessControl2"}
            ' Each method runs on its own background thread and has ten seconds to finish;
            ' IsBackground keeps a stuck thread from holding the test host open.
            Dim shown As New Threading.Thread(Sub() GetType(menu_form).GetMethod(show, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(menu, Nothing))
            shown.IsBackground = True
            shown.Start()
            Assert.True(shown.Join(10000))
        Next
        ' Only the hits that can still be read are shown, program first and then the document; the
        ' results hold the target, not the .lnk.
        Assert.Equal(New String() {program, kept}, menu.searchpanel.Controls.OfType(Of resultpanel)().Select(Function(r) CStr(r.Tag)).ToArray())
    End Sub

    <Fact>
    Public Sub ASearchOrRecentItemsAskedForAgainWhileTheLastRunIsBusyWaitsForIt()
        Dim menu As New menu_form
        menu.AllProgPath = work
        menu.CreateControl()
        ' The timer and click handlers are private, so reflection invokes them with the arguments
        ' their events would pass.
        Dim tick As MethodInfo = GetType(menu_form).GetMethod("Timer1_Tick", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim click As MethodInfo = GetType(menu_form).GetMethod("menu_form_MouseClick", BindingFlags.Instance Or BindingFlags.NonPublic)
        ' A left click at 300,240 on the form, the spot this test uses to ask for recent items.
        Dim recentItems As New MouseEventArgs(MouseButtons.Left, 1, 300, 240, 0)

        ' The workers end on this thread's messages, so the second start finds the first still busy.
        tick.Invoke(menu, New Object() {menu.Timer1, EventArgs.Empty})
        menu.Timer1.Start()
        tick.Invoke(menu, New Object() {menu.Timer1, EventArgs.Empty})
        ' The second tick finds search_bgworker still busy and leaves Timer1 running, so it
        ' retries later instead of starting the worker again, which BackgroundWorker would refuse
        ' with InvalidOperationException.
        Assert.True(menu.Timer1.Enabled)
        menu.Timer1.Stop()
        click.Invoke(menu, New Object() {menu, recentItems})
        ' A second click while recentitems_bg is still busy must not throw either.
        click.Invoke(menu, New Object() {menu, recentItems})

        Dim until As Date = Date.Now.AddSeconds(20)
        ' Messages are pumped until both workers have finished, up to 20 seconds.
        Do While (menu.search_bgworker.IsBusy Or menu.recentitems_bg.IsBusy) AndAlso Date.Now < until
            Application.DoEvents()
        Loop
        ' ContextMenuStrip1 is closed, so no menu is left open for later tests.
        menu.ContextMenuStrip1.Close()
    End Sub

    <Fact>
    Public Sub AClickWhereNoWindowIsShowsTheListTheTileAndAllProgramsByNameAndASecondHidesIt()
        Dim menu As menu_form = Global.VSE7.My.MyProject.Forms.menu_form
        menu.AllProgPath = Path.Combine(work, "All Programs")
        ' A shortcut clicked in the tree starts its target, which must be a program this host runs.
        Dim calc As String = NewShortcut("Calculator", "/bin/true", Path.Combine(menu.AllProgPath, "Accessories"))
        ' Shortcuts whose target is gone are left out, and the others stay.
        NewShortcut("Old Game", Path.Combine(work, "gone.exe"), Path.Combine(menu.AllProgPath, "Accessories"))
        ' A dead shortcut at the top level as well, to show that the tree drops it there too.
        NewShortcut("Old Tool", Path.Combine(work, "gone.exe"), menu.AllProgPath)
        ' An empty folder still gets a node in the tree.
        Directory.CreateDirectory(Path.Combine(menu.AllProgPath, "Accessories", "System Tools"))
        NewShortcut("Notepad", NewProgram("notepad"), menu.AllProgPath)
        ' splash's handler of the mouse hook; no window is there (0), as FindWindow finds no button.
        Dim click As MethodInfo = GetType(splash).GetMethod("mousehook_MouseUp", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim hook As splash = Global.VSE7.My.MyProject.Forms.splash

        ' The hook is given handle 0, a spot with no window under it, so the click opens the menu.
        click.Invoke(hook, New Object() {IntPtr.Zero, New WindowsHookLib.LLMouseEventArgs})
        Assert.True(menu.Visible)
        Assert.True(menu.FlowLayoutPanel1.Visible)
        Assert.False(menu.TreeView1.Visible)
        ' iconform sits at x 300 and 24 pixels above the menu's top edge.
        Assert.Equal(New Point(300, menu.Top - 24), menu.iconform.Location)

        ' Files come before folders: Notepad, then Accessories; Old Tool, whose target is gone, is
        ' left out.
        Assert.Equal(New String() {"Notepad", "Accessories"}, menu.TreeView1.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
        Dim node As TreeNode = menu.TreeView1.Nodes(1)
        node.Expand()
        ' Inside Accessories the folder System Tools comes first, then Calculator; Old Game is
        ' left out.
        Assert.Equal(New String() {"System Tools", "Calculator"}, node.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
        ' A folder node is tagged "d" and, even for the empty System Tools, holds one child with
        ' empty text.
        Assert.Equal("d", node.Nodes(0).Tag)
        Assert.Equal("", node.Nodes(0).Nodes(0).Text)
        ' A shortcut node's tag is the .lnk path itself.
        Assert.Equal(calc, node.Nodes(1).Tag)
        ' The tree is shown before the node's Bounds are read, and the click below lands 2 pixels
        ' inside the node.
        menu.TreeView1.Visible = True
        Dim shortcut As Rectangle = node.Nodes(1).Bounds
        GetType(menu_form).GetMethod("TreeView1_NodeMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(menu, New Object() {
            menu.TreeView1, New TreeNodeMouseClickEventArgs(node.Nodes(1), MouseButtons.Left, 1, shortcut.X + 2, shortcut.Y + 2)})
        ' Clicking the shortcut rates its .lnk path once, so the line is written with a count of
        ' 1.
        Assert.Equal(calc & ";1" & vbNewLine, File.ReadAllText(Path.Combine(programDir, "appcount.conf")))

        click.Invoke(hook, New Object() {IntPtr.Zero, New WindowsHookLib.LLMouseEventArgs})
        ' The same empty-spot click a second time hides the menu.
        Assert.False(menu.Visible)
    End Sub

    <Fact>
    Public Sub TheTilesPictureFallsBackToTheSkinsWhenNoAccountPictureIsFound()
        ' This host has no system folder, so no account picture, and no copy in the temp folder.
        Dim skinPicture As Image = Image.FromFile(Path.Combine(programDir, "skin", "usertitle.bmp"))
        ' Only the sizes are compared, because the images come from different loads.
        Assert.Equal(skinPicture.Size, New icon_form().GetUserImage().Size)
    End Sub

End Class
