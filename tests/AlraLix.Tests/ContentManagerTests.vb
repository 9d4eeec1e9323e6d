Imports System.Data.SQLite
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' The Content Manager's jobs, each run on the manager as runFromRevit opens it, on its own database
' made from db/FBDB.sql in a temporary folder, with a folder of small files to link.
<Collection("Manager")>
Public Class ContentManagerTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance of this class for each test, so every test gets its own folder,
    ''' named by a fresh GUID under the temp path, holding the config folder, the database and the
    ''' files to link; Dispose deletes it.
    ''' </summary>
    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "alralix-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Read before the constructor changes the working directory, so that Dispose can put it back.
    ''' </summary>
    Private ReadOnly oldDir As String = Environment.CurrentDirectory
    ''' <summary>
    ''' The database under test, in the 2017 folder under tmp/config, the year matching the "2017"
    ''' passed to run; Rows and Exec open a new connection to it on each call.
    ''' </summary>
    Private ReadOnly db As String
    ''' <summary>
    ''' Holds Chair.rfa and Desk.rfa (category Furniture), Guide.pdf and House.rvt; Tick walks the
    ''' folder view down to these, and some tests add Notes.rfa, Bare.rfa or Stool.rfa here.
    ''' </summary>
    Private ReadOnly famDir As String

    Public Sub New()
        Dim config = Path.Combine(tmp, "config")
        Dim dbDir = Path.Combine(config, "TORBEFEN R2", "2017")
        Directory.CreateDirectory(dbDir)
        ' Points the per-user configuration folder at tmp/config (Mono takes the application data
        ' folder from XDG_CONFIG_HOME), so the error log read in the indexing test and the import
        ' setup are found under tmp.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", config)
        ' Relative paths resolve inside tmp while the test runs; Dispose restores the old
        ' directory.
        Environment.CurrentDirectory = tmp
        ' Cleared here and again in Dispose so that nothing it holds carries from one test into
        ' the next; within one test it is not cleared, which the icon-size test needs when it
        ' starts the manager a second time.
        PointerFile.Clear()
        db = Path.Combine(dbDir, "FBDB2017.db")
        ' Opening a connection to a file that does not exist yet creates it, so this makes an
        ' empty database and then runs the whole FBDB.sql script, copied beside the test assembly,
        ' as one batch.
        Using c As New SQLiteConnection("Data Source=" & db)
            c.Open()
            Using cmd As New SQLiteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FBDB.sql")), c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        famDir = Path.Combine(tmp, "lib")
        Directory.CreateDirectory(famDir)
        MakeFamily(Path.Combine(famDir, "Chair.rfa"), "Furniture")
        MakeFamily(Path.Combine(famDir, "Desk.rfa"), "Furniture")
        File.WriteAllText(Path.Combine(famDir, "Guide.pdf"), "%PDF-1.4")
        ' A project file as a compound file with one "Elements" stream: one entry per line, fields
        ' split by '|', the kind of element first. The linking test reaches them as System
        ' Families/Walls/Generic 200, Schedules/Door Schedule, Groups/Model/Kitchen and Drafting
        ' Views/Eaves Detail; the Legend entry is never ticked.
        Using root = OpenMcdf.RootStorage.Create(Path.Combine(famDir, "House.rvt"))
            Dim list = System.Text.Encoding.UTF8.GetBytes("WallType|Generic 200|Walls|Basic Wall" & vbLf & "Schedule|Door Schedule" & vbLf &
                                                         "Legend|Symbols" & vbLf & "DraftingView|Eaves Detail" & vbLf & "ModelGroup|Kitchen")
            Using st = root.CreateStream("Elements")
                st.Write(list, 0, list.Length)
            End Using
        End Using
    End Sub

    ''' <summary>A family file as Revit keeps one: a compound file with its preview picture, the version it was saved in
    ''' and its part atom (none without a category).</summary>
    Private Shared Sub MakeFamily(file As String, category As String)
        ' A blank 32 by 32 PNG is enough for the preview stream; the tests check only that a
        ' stored picture is not empty (length(Image) > 0).
        Dim png As Byte()
        Using bmp As New System.Drawing.Bitmap(32, 32), ms As New MemoryStream()
            bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            png = ms.ToArray()
        End Using
        Dim name = Path.GetFileNameWithoutExtension(file)
        ' The part atom names one type, "<name> 600", with a Width of 600 mm; for Chair.rfa the
        ' indexing test expects the row Chair 600|Width|Length|600 mm from it, and the family's
        ' category from its term.
        Dim atom = "<entry xmlns=""http://www.w3.org/2005/Atom"" xmlns:A=""urn:schemas-autodesk-com:partatom""><title>" & name &
            "</title><category><term>" & category & "</term></category><A:family type=""user""><A:part type=""user""><title>" & name &
            " 600</title><Width typeOfParameter=""Length"">600 mm</Width></A:part></A:family></entry>"
        Using root = OpenMcdf.RootStorage.Create(file)
            Using st = root.CreateStream("RevitPreview4.0")
                st.Write(png, 0, png.Length)
            End Using
            ' Written as UTF-16 through Encoding.Unicode; the tests expect Version 2017 for every
            ' family made here.
            Dim saved = System.Text.Encoding.Unicode.GetBytes("Autodesk Revit 2017 (Build: 20160220_1500(x64))")
            Using st = root.CreateStream("BasicFileInfo")
                st.Write(saved, 0, saved.Length)
            End Using
            ' Returning inside the Using still disposes root, so a family made with no category is
            ' written with its preview and file info but no PartAtom stream; Bare.rfa is made this
            ' way.
            If category Is Nothing Then Return
            Dim xml = System.Text.Encoding.UTF8.GetBytes(atom)
            Using st = root.CreateStream("PartAtom")
                st.Write(xml, 0, xml.Length)
            End Using
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Put back first so that tmp is no longer the working directory when it is deleted.
        Environment.CurrentDirectory = oldDir
        PointerFile.Clear()
        ' A failed delete, for example of a file still held open, is ignored, leaving the folder
        ' behind rather than failing a test that has passed.
        Try
            Directory.Delete(tmp, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Passed unchanged as the second argument of run at every start of the manager; these tests
    ''' read none of its entries.
    ''' </summary>
    Private Shared ReadOnly LicenceList As New List(Of String) From {"Trial", "12", "False", "2.0.1", "2.0.3", "", "", "Admin", "False", "CPU0-user", "False"}

    ''' <summary>Opens the manager as the palette does, runs the job on it once shown, then closes it.
    ''' Any other window that opens meanwhile (a message) is recorded and closed.</summary>
    Private Function RunManager(job As Action(Of AlraLix.FBManUC), Optional dialog As Func(Of Form, Boolean) = Nothing) As List(Of String)
        ' Descriptions of windows that were neither the manager nor handled by dialog; most tests
        ' assert it is empty, so any unexpected message fails them.
        Dim others As New List(Of String)
        ' The job runs inside a timer tick, so its exception is caught there and kept, then thrown
        ' once run returns, wrapped together with the list of other windows.
        Dim failure As Exception = Nothing
        ' The job can open modal dialogs whose message loop lets this timer tick again; the flag
        ' keeps the job from starting a second time.
        Dim started = False
        ' Dialogs the job opens are answered (or closed and recorded) by a timer of their own, as the
        ' job's timer does not tick again while the job runs.
        Dim dialogs As New Timer With {.Interval = 200}
        AddHandler dialogs.Tick, Sub()
                                     ' Each visible form other than the manager is offered to
                                     ' dialog first, and when that returns True the form is left
                                     ' to it. Otherwise its type, title and the texts of its
                                     ' top-level controls are recorded as "type: title text text"
                                     ' and the form is closed. ToList takes a copy because closing
                                     ' a form changes OpenForms.
                                     For Each o In Application.OpenForms.Cast(Of Form)().Where(Function(x) Not TypeOf x Is AlraLix.FBManUC AndAlso x.Visible).ToList()
                                         If dialog IsNot Nothing AndAlso dialog(o) Then Continue For
                                         others.Add(o.GetType().Name & ": " & o.Text & " " & String.Join(" ", o.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                                         o.Close()
                                     Next
                                 End Sub
        dialogs.Start()
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   ' Polls every 300 ms until the manager exists and is shown;
                                   ' ticks before that return doing nothing.
                                   Dim f = Application.OpenForms.OfType(Of AlraLix.FBManUC)().FirstOrDefault()
                                   If started OrElse f Is Nothing OrElse Not f.Visible Then Return
                                   started = True
                                   Try
                                       job(f)
                                   Catch ex As Exception
                                       failure = ex
                                   Finally
                                       ' Closed whether the job passed or threw, so a failing test
                                       ' does not leave the manager open; the IsDisposed check
                                       ' covers jobs that closed it themselves, like the one
                                       ' pressing its close button.
                                       If Not f.IsDisposed Then f.Close()
                                   End Try
                               End Sub
        timer.Start()
        Try
            ' Starts the manager as the palette does, with the host's application, the licence
            ' list and the version "2017" that names the database folder; the two timers drive the
            ' job and the dialogs while this call runs.
            Call New AlraLix.runFromRevit().run(RevitHost.Host.UiApp, LicenceList, False, "2017")
        Finally
            ' Disposed even when run throws, so neither timer can tick into the next test's
            ' manager.
            timer.Dispose()
            dialogs.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New Exception("job failed; other windows: " & String.Join(" | ", others), failure)
        Return others
    End Function

    ''' <summary>
    ''' Searches the whole control tree by Name; Single throws when there are none or several, so a
    ''' renamed or duplicated control fails the test here.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(f As Form, name As String) As T
        Return DirectCast(f.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Function Member(Of T)(f As Object, name As String) As T
        ' Fields declared WithEvents are stored under the name with a leading underscore, so that
        ' name is tried first and the plain name second; a member found under neither makes
        ' GetValue throw a NullReferenceException.
        Dim fi = f.GetType().GetField("_" & name, BindingFlags.NonPublic Or BindingFlags.Instance)
        If fi Is Nothing Then fi = f.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        Return DirectCast(fi.GetValue(f), T)
    End Function

    ''' <summary>
    ''' Each row becomes its columns joined by '|', with NULL read as an empty string: a family with
    ''' no category reads "Bare.rfa||2017|Indexed". Rows keep the order the query returns.
    ''' </summary>
    Private Function Rows(sql As String) As List(Of String)
        Dim found As New List(Of String)
        Using c As New SQLiteConnection("Data Source=" & db)
            c.Open()
            Using cmd As New SQLiteCommand(sql, c), r = cmd.ExecuteReader()
                While r.Read()
                    found.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) Convert.ToString(r.GetValue(i)))))
                End While
            End Using
        End Using
        Return found
    End Function

    <Fact>
    Public Sub CollectionsAreAddedCopiedGivenUnitsAndRemoved()
        ' Node texts are taken inside the job, while the manager is still open.
        Dim nodes As New List(Of String)
        Dim others = RunManager(Sub(f)
                                    AddCollectionAndGroup(f)
                                    Tick(f, Path.Combine(famDir, "Chair.rfa"))
                                    Dim tree = Find(Of DevComponents.AdvTree.AdvTree)(f, "AdvTree2")
                                    ' A second collection is clicked twice, which starts renaming it in place; a right
                                    ' click on the first ends that and opens the first's menu. The second is then removed.
                                    Find(Of Button)(f, "Btn_AddUserGroup").PerformClick()
                                    ' Clicks 6 px in from the node's left edge and half way down
                                    ' it: a node at (20, 40) that is 18 high is clicked at (26,
                                    ' 49).
                                    Dim at = Function(n As DevComponents.AdvTree.Node) New System.Drawing.Point(n.Bounds.X + 6, n.Bounds.Y + n.Bounds.Height \ 2)
                                    Mouse.Click(tree, MouseButtons.Left, at(tree.Nodes(1)))
                                    Mouse.Click(tree, MouseButtons.Left, at(tree.Nodes(1)))
                                    Dim first = tree.Nodes(0)
                                    Mouse.Click(tree, MouseButtons.Right, at(first))
                                    Dim menu = DirectCast(first.ContextMenu, ContextMenuStrip)
                                    Assert.True(menu.Visible)
                                    ' This item sets the collection's units; the test expects
                                    ' UserGroups to hold Metric for it afterwards.
                                    menu.Items.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text = "Metric Collection").PerformClick()
                                    menu.Close()
                                    ' The renamed second collection is removed, leaving only the
                                    ' first before it is copied.
                                    tree.SelectedNode = tree.Nodes(1)
                                    Find(Of Button)(f, "Btn_removeuserGroup").PerformClick()
                                    tree.SelectedNode = tree.Nodes(0)
                                    ' Copying the selected collection adds "New User Group (Copy)"
                                    ' and, per the assertion that follows, a second Default Tab
                                    ' with its own link to Chair.rfa.
                                    Find(Of Button)(f, "BTN_CopyUserGroup").PerformClick()
                                    nodes.AddRange(tree.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text))
                                    Assert.Equal({"Default Tab", "Default Tab"}, Rows("SELECT t.TabName FROM Tabs t JOIN TabItems i ON i.TabID = t.TabID"))
                                    tree.SelectedNode = tree.Nodes(1)
                                    ' Removing the copy takes its tab and tab item with it, so the
                                    ' final checks find one group, one tab and one linked family.
                                    Find(Of Button)(f, "Btn_removeuserGroup").PerformClick()
                                End Sub)
        Assert.Empty(others)
        ' Both names were captured before the copy was removed.
        Assert.Equal({"New User Group", "New User Group (Copy)"}, nodes)
        Assert.Equal({"New User Group|Metric"}, Rows("SELECT UserGroupName, ColMetricImp FROM UserGroups"))
        ' Every user in Users, in the same order, must be a member of the one collection left.
        Assert.Equal(Rows("SELECT UserID FROM Users"), Rows("SELECT i.UserID FROM UserGroupItems i JOIN UserGroups g ON g.UserGroupID = i.UserGroupID"))
        Assert.Equal({"New Group|Default Tab|Chair.rfa"}, Rows("SELECT g.GroupName, t.TabName, f.FamilyName FROM Groups g JOIN Tabs t ON t.TabGroupID = g.GroupID JOIN TabItems i ON i.TabID = t.TabID JOIN Family f ON f.FamilyID = i.FamilyID"))
    End Sub

    ''' <summary>Right-clicks the node as the mouse does (button down and up on it); True when the menu opens.</summary>
    Private Shared Function RightClickShowsMenu(tree As DevComponents.AdvTree.AdvTree, n As DevComponents.AdvTree.Node, menu As ContextMenuStrip) As Boolean
        ' Clicks 5 px in and half way down the node; the menu is closed again so the next check
        ' starts with it hidden.
        Mouse.Click(tree, MouseButtons.Right, New Drawing.Point(n.Bounds.X + 5, n.Bounds.Y + n.Bounds.Height \ 2))
        Dim shown = menu.Visible
        menu.Close()
        Return shown
    End Function

    <Fact>
    Public Sub CollectionsKeepTheirUnitsMenuAfterARefusedDropACopyAndARemove()
        Dim shown As New List(Of Boolean)
        Dim told As New List(Of String)
        RunManager(Sub(f)
                       AddCollectionAndGroup(f)
                       Dim tree = Find(Of DevComponents.AdvTree.AdvTree)(f, "AdvTree2")
                       ' The collections' context menu is read from the manager's private field so
                       ' its Visible state can be checked after each step.
                       Dim menu = Member(Of ContextMenuStrip)(f, "CMS_CollectionRMC")
                       ' Each check right-clicks the first collection; the test expects its menu
                       ' to open after each of the four changes that follow.
                       Dim check = Sub() shown.Add(RightClickShowsMenu(tree, DirectCast(tree.Nodes(0), DevComponents.AdvTree.Node), menu))
                       tree.SelectedNode = tree.Nodes(0)
                       Find(Of Button)(f, "BTN_CopyUserGroup").PerformClick()
                       check()
                       ' Dropping a collection onto another is refused with a message, which the
                       ' dialog callback records and returns False for, so RunManager also closes
                       ' it.
                       tree.DropNode(tree.Nodes(1), tree.Nodes(0))
                       check()
                       tree.Nodes(0).Expand()
                       ' Removes the one group of the first collection.
                       tree.SelectedNode = tree.Nodes(0).Nodes(0)
                       Find(Of Button)(f, "BTN_RemoveGroup").PerformClick()
                       check()
                       tree.SelectedNode = tree.Nodes(1)
                       ' Removes the copy, leaving the first collection alone.
                       Find(Of Button)(f, "Btn_removeuserGroup").PerformClick()
                       check()
                   End Sub,
                   Function(d)
                       told.Add(MessageText(d))
                       Return False
                   End Function)
        Assert.Equal({"You can not place a User Group Here."}, told)
        Assert.Equal({True, True, True, True}, shown)
    End Sub

    ''' <summary>A collection with one group, so the tab strip holds its 'Default Tab'.</summary>
    Private Shared Sub AddCollectionAndGroup(f As AlraLix.FBManUC)
        Find(Of Button)(f, "Btn_AddUserGroup").PerformClick()
        Dim tree = Find(Of DevComponents.AdvTree.AdvTree)(f, "AdvTree2")
        ' The new collection is selected so that the group is added under it.
        tree.SelectedNode = tree.Nodes(0)
        Find(Of Button)(f, "BTN_AddGroup").PerformClick()
    End Sub

    ''' <summary>Adds a collection with the given number of groups, opens it and returns its groups.</summary>
    Private Shared Function AddCollectionOfGroups(f As AlraLix.FBManUC, count As Integer) As DevComponents.AdvTree.Node()
        AddCollectionAndGroup(f)
        ' The first group comes from AddCollectionAndGroup, so a count of 3 adds two more, and a
        ' count of 1 or less leaves that one group.
        For i = 2 To count
            Find(Of Button)(f, "BTN_AddGroup").PerformClick()
        Next
        Dim collection = DirectCast(Find(Of DevComponents.AdvTree.AdvTree)(f, "AdvTree2").Nodes(0), DevComponents.AdvTree.Node)
        ' Expanded before its child nodes are read.
        collection.Expand()
        Return collection.Nodes.Cast(Of DevComponents.AdvTree.Node)().ToArray()
    End Function

    Private Shared Function TabTexts(f As AlraLix.FBManUC) As String()
        ' Tab captions in the order the strip shows them; "TC_FamilyBrwoser" is the control's name
        ' as it stands.
        Return Find(Of DevComponents.DotNetBar.SuperTabControl)(f, "TC_FamilyBrwoser").Tabs.Cast(Of DevComponents.DotNetBar.BaseItem)().Select(Function(t) t.Text).ToArray()
    End Function

    Private Shared Sub ClickPlus(f As AlraLix.FBManUC)
        ' The last button of the strip's control box; the plus test expects it to add a tab named
        ' New Tab.
        Find(Of DevComponents.DotNetBar.SuperTabControl)(f, "TC_FamilyBrwoser").ControlBox.SubItems.OfType(Of DevComponents.DotNetBar.ButtonItem)().Last().PerformClick()
    End Sub

    ''' <summary>Opens the folder browser down to the file and ticks (or unticks) it.</summary>
    Private Shared Sub Tick(f As AlraLix.FBManUC, file As String, Optional checked As Boolean = True, Optional inside As String() = Nothing)
        Dim fv = Find(Of LogicNP.FolderViewControl.FolderView)(f, "FolderView1")
        ' Starts at the root node "/", so file must be a full Unix-style path.
        Dim node = fv.Nodes.First(Function(n) n.Path = "/")
        ' Splitting on '/' and dropping empty parts walks one node per folder, then on into the
        ' file's own entries from inside: famDir/House.rvt with {"Schedules", "Door Schedule"}
        ' expands each folder, House.rvt and Schedules, then ticks Door Schedule. First throws
        ' when a name is not shown.
        For Each part In file.Split("/"c).Where(Function(p) p <> "").Concat(If(inside, {}))
            node.Expand()
            node = node.GetChildNodes(True).First(Function(n) n.DisplayName = part)
        Next
        node.Checked = checked
    End Sub

    <Fact>
    Public Sub ThePickersListAUsersCollectionsAndOpenAGroupsTabsInOrder()
        ' A second user, inserted before the manager starts.
        Exec("INSERT INTO Users (UserID, UserName, UserType) VALUES ('o', 'other', 'User')")
        Dim seen As New List(Of String)
        Dim others = RunManager(Sub(f)
                                    AddCollectionAndGroup(f)
                                    ' A second group in the same collection.
                                    Find(Of Button)(f, "BTN_AddGroup").PerformClick()
                                    Dim picker = Find(Of DevComponents.DotNetBar.Controls.ComboTree)(f, "CT_GroupSelector")
                                    ' The picker's first top-level node is the collection, and its
                                    ' children are the two groups.
                                    Dim groups = DirectCast(picker.AdvTree.Nodes(0), DevComponents.AdvTree.Node).Nodes.Cast(Of DevComponents.AdvTree.Node)().ToList()
                                    picker.SelectedNode = groups(1)
                                    ' Adds New Tab to the second group, and the strip's private
                                    ' MoveTab then puts it at position 0.
                                    ClickPlus(f)
                                    CallStrip(f, "MoveTab", Find(Of DevComponents.DotNetBar.SuperTabControl)(f, "TC_FamilyBrwoser").SelectedTab, 0)
                                    ' Switching to the other group and back reopens the second
                                    ' group's tabs: the test expects New Tab first and open.
                                    picker.SelectedNode = groups(0)
                                    picker.SelectedNode = groups(1)
                                    Dim strip = Find(Of DevComponents.DotNetBar.SuperTabControl)(f, "TC_FamilyBrwoser")
                                    seen.Add(String.Join(",", TabTexts(f)) & " open:" & strip.SelectedTab.Text)
                                    ' A collection of the other user's alone (a user new to the database gets every collection).
                                    Exec("INSERT INTO UserGroups (UserGroupID, UserGroupName, UserGroupOrder, ColMetricImp) VALUES ('t', 'Theirs', 0, 'Both')")
                                    Exec("INSERT INTO UserGroupItems (UserGroupItemsID, UserID, UserGroupID, UserGroupOrder) VALUES ('i', 'o', 't', '0')")
                                    Dim users = Find(Of DevComponents.DotNetBar.Controls.ComboTree)(f, "CT_User")
                                    ' For the current user the picker lists only their own
                                    ' collection; for "other" it lists Theirs, whose order is 0,
                                    ' before New User Group.
                                    users.SelectedNode = users.AdvTree.Nodes.Cast(Of DevComponents.AdvTree.Node)().Single(Function(n) n.Text = Environment.UserName)
                                    seen.Add(String.Join(",", picker.AdvTree.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text)))
                                    users.SelectedNode = users.AdvTree.Nodes.Cast(Of DevComponents.AdvTree.Node)().Single(Function(n) n.Text = "other")
                                    seen.Add(String.Join(",", picker.AdvTree.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text)))
                                End Sub)
        Assert.Empty(others)
        Assert.Equal({"New Tab,Default Tab open:New Tab", "New User Group", "Theirs,New User Group"}, seen)
    End Sub

    <Fact>
    Public Sub PlusAddsATabAndLeavesTheSearchManagersTab()
        Dim tabs As String() = Nothing
        Dim searchManagerTab As String = Nothing
        RunManager(Sub(f)
                       AddCollectionAndGroup(f)
                       ClickPlus(f)
                       tabs = TabTexts(f)
                       ' The private "tab" field is the search manager's tab; the test checks that
                       ' adding a tab leaves its caption as it was.
                       searchManagerTab = Member(Of DevComponents.DotNetBar.SuperTabItem)(f, "tab").Text
                   End Sub)
        Assert.Equal({"Default Tab", "New Tab"}, tabs)
        ' The new tab is stored after the first, with TabOrder 1.
        Assert.Equal({"Default Tab|0", "New Tab|1"}, Rows("SELECT TabName, TabOrder FROM Tabs ORDER BY TabOrder"))
        Assert.Equal("Un Synchronized Families", searchManagerTab)
    End Sub

    <Fact>
    Public Sub TickingFilesLinksThemToTheOpenTabWithTheirPictures()
        Dim others = RunManager(Sub(f)
                                    AddCollectionAndGroup(f)
                                    Tick(f, Path.Combine(famDir, "Chair.rfa"))
                                    Tick(f, Path.Combine(famDir, "Guide.pdf"))
                                    ' inside names the path below House.rvt in the folder view,
                                    ' one entry per level.
                                    Tick(f, Path.Combine(famDir, "House.rvt"), inside:={"System Families", "Walls", "Generic 200"})
                                    Tick(f, Path.Combine(famDir, "House.rvt"), inside:={"Schedules", "Door Schedule"})
                                    Tick(f, Path.Combine(famDir, "House.rvt"), inside:={"Groups", "Model", "Kitchen"})
                                    Tick(f, Path.Combine(famDir, "House.rvt"), inside:={"Drafting Views", "Eaves Detail"})
                                End Sub)
        Assert.Empty(others)
        ' Every ticked item, whether a family, a PDF or an element of the project, gets a Family
        ' row linked to the open tab with a non-empty picture; ORDER BY 1 sorts by name.
        Assert.Equal({"Chair.rfa|1", "Door Schedule|1", "Eaves Detail|1", "Generic 200|1", "Guide.pdf|1", "Kitchen|1"}, Rows("SELECT f.FamilyName, length(f.Image) > 0 FROM Family f JOIN TabItems i ON i.FamilyID = f.FamilyID JOIN Tabs t ON t.TabID = i.TabID ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub AFamilyWhosePreviewCantBeReadIsLinkedWithTheNoPreviewPictureAndTheTabListsItAndTheNext()
        ' Plain text, not a compound file, so it has no preview to read.
        File.WriteAllText(Path.Combine(famDir, "Notes.rfa"), "not a family")
        Dim listed As String() = Nothing
        Dim others = RunManager(Sub(f)
                                    AddCollectionAndGroup(f)
                                    Tick(f, Path.Combine(famDir, "Notes.rfa"))
                                    Tick(f, Path.Combine(famDir, "Chair.rfa"))
                                    ' Clicking the open tab lists its families again.
                                    Find(Of DevComponents.DotNetBar.SuperTabControl)(f, "TC_FamilyBrwoser").SelectedTab.PerformClick()
                                    listed = TabTree(f).Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text).OrderBy(Function(t) t).ToArray()
                                End Sub)
        ' Exactly one window besides the manager is expected while these are linked; RunManager
        ' records and closes it.
        Assert.Single(others)
        Assert.Equal({"Chair.rfa|1", "Notes.rfa|1"}, Rows("SELECT f.FamilyName, length(f.Image) > 0 FROM Family f JOIN TabItems i ON i.FamilyID = f.FamilyID ORDER BY 1"))
        Assert.Equal({"Chair.rfa", "Notes.rfa"}, listed)
    End Sub

    <Fact>
    Public Sub UntickingUnlinksAndDeletesOnlyRowsNoTabReferences()
        RunManager(Sub(f)
                       AddCollectionAndGroup(f)
                       Tick(f, Path.Combine(famDir, "Chair.rfa"))
                       Tick(f, Path.Combine(famDir, "Desk.rfa"))
                       ' New Tab is opened, where Desk is not linked yet.
                       ClickPlus(f)
                       ' Unticking first makes the tick that follows a change from unticked to
                       ' ticked, so Desk is linked to New Tab too.
                       Tick(f, Path.Combine(famDir, "Desk.rfa"), False)
                       Tick(f, Path.Combine(famDir, "Desk.rfa"))
                       Dim strip = Find(Of DevComponents.DotNetBar.SuperTabControl)(f, "TC_FamilyBrwoser")
                       ' Back to Default Tab, whose list is reloaded by clicking it.
                       strip.SelectedTab = strip.Tabs.Cast(Of DevComponents.DotNetBar.SuperTabItem)().First()
                       strip.SelectedTab.PerformClick()
                       ' Ticked then unticked, so each family is unlinked from Default Tab; Chair,
                       ' referenced by no tab then, loses its Family row, while Desk keeps its row
                       ' because New Tab still links it.
                       For Each fam In {"Chair.rfa", "Desk.rfa"}
                           Tick(f, Path.Combine(famDir, fam))
                           Tick(f, Path.Combine(famDir, fam), False)
                       Next
                   End Sub)
        Assert.Equal({"Desk.rfa|New Tab"}, Rows("SELECT f.FamilyName, t.TabName FROM Family f JOIN TabItems i ON i.FamilyID = f.FamilyID JOIN Tabs t ON t.TabID = i.TabID ORDER BY 1"))
        Assert.Equal({"Desk.rfa"}, Rows("SELECT FamilyName FROM Family"))
    End Sub

    ''' <summary>Lets the manager's timers and workers run until the condition holds (at most 20 s).</summary>
    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        ' DoEvents lets the manager's timers and the completion events of its background workers
        ' fire on this UI thread; after 20 s the loop returns without failing, leaving the
        ' assertion that follows to fail.
        Dim until = DateTime.Now.AddSeconds(20)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
    End Sub

    Private Function Exec(sql As String, Optional image As Byte() = Nothing) As Integer
        Using c As New SQLiteConnection("Data Source=" & db)
            c.Open()
            Using cmd As New SQLiteCommand(sql, c)
                cmd.Parameters.AddWithValue("@image", image)
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    <Fact>
    Public Sub ALinkedFamilyIsIndexedWhenAutoIndexIsOnAndErrorsShowTheLogButton()
        Dim errorShown As Boolean
        Dim logged As String = Nothing
        ' A family file without a part atom of its own: its types can't be read.
        MakeFamily(Path.Combine(famDir, "Bare.rfa"), Nothing)
        Dim others = RunManager(Sub(f)
                                    AddCollectionAndGroup(f)
                                    ' Auto-indexing is turned on before Chair.rfa is linked.
                                    Find(Of CheckBox)(f, "CheckBox1").Checked = True
                                    Tick(f, Path.Combine(famDir, "Chair.rfa"))
                                    ' Waits until a family is marked Indexed and its parameters
                                    ' are written.
                                    WaitFor(Function() Rows("SELECT Status FROM Family").Contains("Indexed") AndAlso Rows("SELECT 1 FROM Parameters").Any())
                                    Tick(f, Path.Combine(famDir, "Bare.rfa"))
                                    ' Bare.rfa has no part atom, so its types can't be read; the
                                    ' test waits for the error-log button to appear.
                                    WaitFor(Function() Find(Of Control)(f, "Btn_ErroLog").Visible)
                                    errorShown = Find(Of Control)(f, "Btn_ErroLog").Visible
                                    ' The error log is expected in an xml folder beside the
                                    ' database, under tmp.
                                    logged = File.ReadAllText(Path.Combine(tmp, "config", "TORBEFEN R2", "2017", "xml", "error.txt"))
                                    Find(Of CheckBox)(f, "CheckBox1").Checked = False
                                End Sub)
        Assert.Empty(others)
        Assert.True(errorShown)
        Assert.Contains("Bare.xml", logged)
        ' Bare.rfa is still marked Indexed, with an empty category, and both carry the version
        ' 2017 read from BasicFileInfo.
        Assert.Equal({"Bare.rfa||2017|Indexed", "Chair.rfa|Furniture|2017|Indexed"}, Rows("SELECT FamilyName, FamilyCat, Version, Status FROM Family ORDER BY 1"))
        ' Only Chair's one type and its Width parameter are stored.
        Assert.Equal({"Chair 600|Width|Length|600 mm"}, Rows("SELECT t.TypeName, p.parmName, p.parmType, p.parmValue FROM FamilyTypes t JOIN Parameters p ON p.typeID = t.TypeID"))
    End Sub

    ''' <summary>Types the tokens into the search box as a user does; returns the Search tab's family nodes.</summary>
    Private Shared Function Search(f As AlraLix.FBManUC, ParamArray tokens As String()) As String()
        Dim editor = Find(Of DevComponents.DotNetBar.Controls.TokenEditor)(f, "TokenEditor1")
        ' The text box inside the token editor; setting its text and committing turns what was
        ' typed into tokens.
        Dim box = editor.Controls.OfType(Of TextBox)().Single()
        For Each t In tokens
            ' Retypes the tokens already chosen followed by the new one, joined by "; ": searching
            ' "furniture" then "oak" types "furniture; oak" the second time.
            box.Text = String.Join("; ", editor.SelectedTokens.Select(Function(s) s.Text).Concat({t}))
            editor.CommitTyped()
        Next
        Dim strip = Find(Of DevComponents.DotNetBar.SuperTabControl)(f, "TC_FamilyBrwoser")
        ' The results are the tree on the open tab, which after a search is the Search tab.
        Dim tree = strip.SelectedTab.AttachedControl.Controls.OfType(Of DevComponents.AdvTree.AdvTree)().Single()
        Dim all As New List(Of String)
        ' Collects every node's text depth first, so families under folders count too; the list is
        ' sorted and put after the tab's caption, e.g. "Search (2)", "Chair.rfa", "Desk.rfa".
        Dim walk As Action(Of IEnumerable) = Sub(ns)
                                                                          For Each n As DevComponents.AdvTree.Node In ns
                                                                              all.Add(n.Text)
                                                                              walk(n.Nodes)
                                                                          Next
                                                                      End Sub
        walk(tree.Nodes)
        Return {strip.SelectedTab.Text}.Concat(all.OrderBy(Function(n) n)).ToArray()
    End Function

    <Fact>
    Public Sub EachSearchTokenNarrowsTheResult()
        ' Families inserted directly as already indexed, both in Furniture, so the search has data
        ' without any indexing.
        Exec("INSERT INTO Family (FamilyID, FamilyName, FamilyPath, FamilyCat, Version, Status) VALUES " &
             "('c', 'Chair.rfa', '" & Path.Combine(famDir, "Chair.rfa") & "', 'Furniture', '2017', 'Indexed'), " &
             "('d', 'Desk.rfa', '" & Path.Combine(famDir, "Desk.rfa") & "', 'Furniture', '2017', 'Indexed')")
        Using bmp As New System.Drawing.Bitmap(64, 64), ms As New MemoryStream()
            bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            ' One 64 by 64 PNG is set on every family row.
            Exec("UPDATE Family SET Image = @image", ms.ToArray())
        End Using
        Exec("INSERT INTO FamilyTypes (TypeID, FamilyID, TypeName) VALUES ('t', 'd', 'Desk 1200')")
        ' Only Chair is tagged oak, so adding that token should narrow the two results to Chair.
        Exec("INSERT INTO Tags (FamilyID, Tag, TagID, UserName) VALUES ('c', 'oak', 'g', 'me')")
        Dim found As New List(Of String())
        RunManager(Sub(f)
                       found.Add(Search(f, "furniture"))
                       found.Add(Search(f, "oak"))
                   End Sub)
        Assert.Equal({"Search (2)", "Chair.rfa", "Desk.rfa"}, found(0))
        ' Skip(1) drops the tab caption.
        Assert.Equal({"Chair.rfa"}, found(1).Skip(1))
        ' Each token searched is expected to be saved for the current user.
        Assert.Equal({"furniture", "oak"}, Rows("SELECT SearchString FROM SearchData WHERE UserName = '" & Environment.UserName & "'"))
    End Sub

    <Fact>
    Public Sub GroupsAreRenamedInPlaceReorderedByDropAndRemovedWithTheirTabsAndChildren()
        Dim others = RunManager(Sub(f)
                                    Dim tree = Find(Of DevComponents.AdvTree.AdvTree)(f, "AdvTree2")
                                    Dim groups = AddCollectionOfGroups(f, 2)
                                    ' The collection node is found as the first group's parent.
                                    Dim first = groups(0), second = groups(1), collection = first.Parent
                                    tree.SelectedNode = first
                                    ' With first selected, the new group goes under it, so
                                    ' removing first later must remove this child too.
                                    Find(Of Button)(f, "BTN_AddGroup").PerformClick()
                                    first.Expand()
                                    tree.SelectedNode = second
                                    ' The edit box the tree opens for the in-place rename gets the
                                    ' new text, and EndEdit(False) keeps it rather than
                                    ' cancelling.
                                    second.BeginEdit()
                                    tree.Controls.OfType(Of TextBox)().Single().Text = "Doors"
                                    second.EndEdit(False)
                                    ' Dropping first onto its own collection moves it after
                                    ' second, so Doors becomes order 0 and New Group order 1; rows
                                    ' whose GroupPar equals GroupUser are the groups directly
                                    ' under a collection.
                                    tree.DropNode(first, collection)
                                    Assert.Equal({"Doors|0", "New Group|1"}, Rows("SELECT GroupName, GroupOrder FROM Groups WHERE GroupPar = GroupUser ORDER BY GroupOrder"))
                                    tree.SelectedNode = first
                                    Find(Of Button)(f, "BTN_RemoveGroup").PerformClick()
                                End Sub)
        Assert.Empty(others)
        ' LEFT JOIN would still show a group without a tab; only Doors with its Default Tab must
        ' remain, and one tab row in all.
        Assert.Equal({"Doors|Default Tab"}, Rows("SELECT g.GroupName, t.TabName FROM Groups g LEFT JOIN Tabs t ON t.TabGroupID = g.GroupID"))
        Assert.Equal(1, Rows("SELECT TabID FROM Tabs").Count)
    End Sub

    <Fact>
    Public Sub AGroupDroppedUnderAnotherIsSavedUnderItsNewParentAndItsCollection()
        Dim moved As String = Nothing, parent As String = Nothing
        Dim others = RunManager(Sub(f)
                                    Dim tree = Find(Of DevComponents.AdvTree.AdvTree)(f, "AdvTree2")
                                    Dim groups = AddCollectionOfGroups(f, 3)
                                    Dim first = groups(0), second = groups(1)
                                    ' second goes under first; the ids kept in each node's Tag(0)
                                    ' are read to check GroupPar afterwards.
                                    tree.DropNode(second, first)
                                    moved = second.Tag(0)
                                    parent = first.Tag(0)
                                    ' Then the group, with the one under it, goes to a second collection.
                                    Find(Of Button)(f, "Btn_AddUserGroup").PerformClick()
                                    ' tree.Nodes(1) is the collection just added; first moves to
                                    ' it with second still under it.
                                    tree.DropNode(first, tree.Nodes(1))
                                End Sub)
        Assert.Empty(others)
        Assert.Equal({parent}, Rows("SELECT GroupPar FROM Groups WHERE GroupID = '" & moved & "'"))
        Dim listed As New List(Of String), picked As String() = Nothing, dropped As String = Nothing
        ' The manager is started again so the moves are read back from the database.
        others = RunManager(Sub(f)
                                Dim tree = Find(Of DevComponents.AdvTree.AdvTree)(f, "AdvTree2")
                                ' The second collection, holding first with second under it.
                                Dim target = DirectCast(tree.Nodes(1), DevComponents.AdvTree.Node)
                                ' The collection shows its expand button; the first collection's last group is
                                ' dropped onto it while it is still collapsed.
                                listed.Add(target.Nodes.Count.ToString)
                                tree.Nodes(0).Expand()
                                ' The only group left in the first collection, the third.
                                Dim third = DirectCast(tree.Nodes(0).Nodes(0), DevComponents.AdvTree.Node)
                                dropped = third.Tag(0)
                                tree.DropNode(third, target)
                                ' The group picker must show the dropped group under the target
                                ' collection, matched by id.
                                Dim pickerCollection = Find(Of DevComponents.DotNetBar.Controls.ComboTree)(f, "CT_GroupSelector").AdvTree.Nodes.Cast(Of DevComponents.AdvTree.Node)().Single(Function(n) n.Tag(0) = target.Tag(0))
                                picked = pickerCollection.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) CStr(n.Tag(0))).ToArray()
                                target.Expand()
                                listed.AddRange(target.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) CStr(n.Tag(0))).OrderBy(Function(id) id))
                            End Sub)
        Assert.Empty(others)
        Assert.Contains(dropped, picked)
        ' Expanded, the target lists first and the dropped third; second stays under first.
        Assert.Equal({"1"}.Concat({parent, dropped}.OrderBy(Function(id) id)), listed)
        ' All three groups belong to the collection with UserGroupOrder 1, the second one.
        Assert.Equal({"3"}, Rows("SELECT COUNT(*) FROM Groups g JOIN UserGroups u ON u.UserGroupID = g.GroupUser WHERE u.UserGroupOrder = 1"))
    End Sub

    <Fact>
    Public Sub ImportingAnExistingSetupAddsItsCollectionGroupTabAndLiveFolderWithTheUnitsMenu()
        Dim setup = Path.Combine(tmp, "config", "ZenmeRix2017")
        Directory.CreateDirectory(setup)
        ' The master file lists groups.txt; groups.txt gives tabs.txt and the group name
        ' Furniture, split by "####"; tabs.txt gives the tab Seating and the folder famDir.
        File.WriteAllText(Path.Combine(setup, "FamilyBrowserMaster.txt"), Path.Combine(setup, "groups.txt") & vbLf)
        File.WriteAllText(Path.Combine(setup, "groups.txt"), Path.Combine(setup, "tabs.txt") & "####Furniture" & vbLf)
        File.WriteAllText(Path.Combine(setup, "tabs.txt"), "Seating####" & famDir & vbLf)
        Dim shown As Boolean
        Dim others = RunManager(Sub(f)
                                    Find(Of Button)(f, "BTN_ImportFB").PerformClick()
                                    ' The import runs on a background worker; the test waits until
                                    ' it is no longer busy.
                                    WaitFor(Function() Not Member(Of System.ComponentModel.BackgroundWorker)(f, "BKWker_ImportExistingFB").IsBusy)
                                    Dim tree = Find(Of DevComponents.AdvTree.AdvTree)(f, "AdvTree2")
                                    shown = RightClickShowsMenu(tree, TreeNode(tree, "Imported Groups"), Member(Of ContextMenuStrip)(f, "CMS_CollectionRMC"))
                                End Sub,
                                Function(d)
                                    ' "&" is removed because a button's text may carry a mnemonic
                                    ' marker, as in "&Yes"; each dialog with a Yes button is
                                    ' answered Yes and counts as handled.
                                    Dim yes = d.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                                    yes?.PerformClick()
                                    Return yes IsNot Nothing
                                End Function)
        Assert.Empty(others)
        ' The imported tab is expected to hold the folder as one live item named FB_Folder.
        Assert.Equal({"Imported Groups|Furniture|Seating|FB_Folder|True"}, Rows("SELECT u.UserGroupName, g.GroupName, t.TabName, f.FamilyName, i.Live FROM UserGroups u JOIN Groups g ON g.GroupUser = u.UserGroupID " &
                                                                               "JOIN Tabs t ON t.TabGroupID = g.GroupID JOIN TabItems i ON i.TabID = t.TabID JOIN Family f ON f.FamilyID = i.FamilyID"))
        Assert.True(shown)
    End Sub

    Private Shared Sub CallStrip(f As AlraLix.FBManUC, method As String, ParamArray args As Object())
        Dim strip = Find(Of DevComponents.DotNetBar.SuperTabControl)(f, "TC_FamilyBrwoser")
        ' Calls a non-public instance method of the tab control by name, such as MoveTab,
        ' OnStripDoubleClick or CloseTab; for a name that does not exist GetMethod returns Nothing
        ' and the call throws.
        GetType(DevComponents.DotNetBar.SuperTabControl).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(strip, args)
    End Sub

    ''' <summary>Presses the mouse on one tab of the strip and lets it go on another, as a drag does.</summary>
    Private Shared Sub MouseOnTabs(tabs As DevComponents.DotNetBar.SuperTabControl, press As String, release As String)
        ' The control's inner bar is found by its type name.
        Dim bar = tabs.Controls.Cast(Of Control)().Single(Function(c) c.GetType().Name = "TabStrip")
        ' Its private TabPlaces gives each tab together with its rectangle.
        Dim places = DirectCast(bar.GetType().GetMethod("TabPlaces", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bar, Nothing), IEnumerable(Of KeyValuePair(Of DevComponents.DotNetBar.BaseItem, System.Drawing.Rectangle)))
        Dim mouse = Sub(handler As String, text As String)
                        Dim r = places.First(Function(kv) kv.Key.Text = text).Value
                        ' Calls the control's protected mouse handler directly at the centre of
                        ' the named tab: a tab at (10, 0) sized 80 by 20 gets (50, 10).
                        GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bar, {New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)})
                    End Sub
        mouse("OnMouseDown", press)
        mouse("OnMouseUp", release)
    End Sub

    <Fact>
    Public Sub TabsAreRenamedByDoubleClickReorderedByDragAndDeletedWithTheirItemsOnClose()
        Dim shown As String = Nothing
        Dim others = RunManager(Sub(f)
                                    AddCollectionAndGroup(f)
                                    ' New Tab is open, so Chair.rfa is linked to it.
                                    ClickPlus(f)
                                    Tick(f, Path.Combine(famDir, "Chair.rfa"))
                                    ' Double-clicking the strip opens the rename dialog, which the
                                    ' callback answers with "Chairs".
                                    CallStrip(f, "OnStripDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
                                    Dim strip = Find(Of DevComponents.DotNetBar.SuperTabControl)(f, "TC_FamilyBrwoser")
                                    Dim renamed = strip.SelectedTab
                                    ' Dragging Chairs onto Default Tab puts it first: orders 0 and
                                    ' 1.
                                    MouseOnTabs(strip, "Chairs", "Default Tab")
                                    Assert.Equal({"Chairs|0", "Default Tab|1"}, Rows("SELECT TabName, TabOrder FROM Tabs ORDER BY TabOrder"))
                                    ' The dragged tab stays open, with its families.
                                    shown = strip.SelectedTab.Text & ":" & String.Join(",", TabTree(f).Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text))
                                    ' Closing the renamed tab must delete it and its tab items,
                                    ' leaving Default Tab at order 1.
                                    CallStrip(f, "CloseTab", renamed)
                                End Sub,
                                Function(d)
                                    If Not TypeOf d Is AlraLix.frm_TabRename Then Return False
                                    Find(Of TextBox)(d, "TextBox1").Text = "Chairs"
                                    Find(Of Button)(d, "Button1").PerformClick()
                                    Return True
                                End Function)
        Assert.Empty(others)
        Assert.Equal("Chairs:Chair.rfa", shown)
        Assert.Equal({"Default Tab|1"}, Rows("SELECT TabName, TabOrder FROM Tabs"))
        Assert.Empty(Rows("SELECT FamilyID FROM TabItems"))
    End Sub

    ''' <summary>Presses the named button of a dialog (a task dialog's buttons are named by their result).</summary>
    Private Shared Function Press(d As Form, name As String) As Boolean
        ' Searches nested controls by name and returns False when the dialog has no such button,
        ' so a callback can try several names with OrElse.
        Dim b = d.Controls.Find(name, True).OfType(Of Button)().FirstOrDefault()
        If b Is Nothing Then Return False
        b.PerformClick()
        Return True
    End Function

    ''' <summary>The text of a message box (Mono's MessageBoxForm draws it rather than showing it in a control).</summary>
    Private Shared Function MessageText(d As Form) As String
        ' Any form without that private field, so any window but a message box, gives Nothing.
        Return TryCast(d.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(d), String)
    End Function

    Private Shared Function TabTree(f As AlraLix.FBManUC) As DevComponents.AdvTree.AdvTree
        ' The tree inside the open tab's panel.
        Return Find(Of DevComponents.DotNetBar.SuperTabControl)(f, "TC_FamilyBrwoser").SelectedPanel.Controls.OfType(Of DevComponents.AdvTree.AdvTree)().Single()
    End Function

    Private Shared Function TreeNode(tree As DevComponents.AdvTree.AdvTree, text As String) As DevComponents.AdvTree.Node
        ' Looks only at top-level nodes; Single fails when the text is missing or repeated.
        Return tree.Nodes.Cast(Of DevComponents.AdvTree.Node)().Single(Function(n) n.Text = text)
    End Function

    <Fact>
    Public Sub ALiveSubFolderListsItsFilesIsRenamedAddedEmptyAndRemoved()
        Dim listed As New List(Of String)
        Dim others = RunManager(Sub(f)
                                    AddCollectionAndGroup(f)
                                    ' Ticking the folder itself links it as a live sub folder
                                    ' named after it, "lib", keeping its path.
                                    Tick(f, famDir)
                                    Assert.Equal({"lib|True|" & famDir.Replace("'", "''")}, Rows("SELECT SubFolderName, Live, SubFolderPath FROM SubFolders"))
                                    Assert.Equal({"Chair.rfa", "Desk.rfa"}, Rows("SELECT FamilyName FROM Family ORDER BY 1"))
                                    ' Made after linking, so listing it shows the folder is read
                                    ' live.
                                    MakeFamily(Path.Combine(famDir, "Stool.rfa"), "Furniture")
                                    Dim folder = TreeNode(TabTree(f), "lib")
                                    folder.Expand()
                                    listed.AddRange(folder.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text))
                                    TabTree(f).SelectedNode = folder
                                    Member(Of ToolStripMenuItem)(f, "CMS_RenameSubFolder").PerformClick()
                                    TabTree(f).Controls.OfType(Of TextBox)().Single().Text = "Library"
                                    folder.EndEdit(False)
                                    ' Adds a sub folder; the callback accepts its default name,
                                    ' "Default Sub Folder", which is stored with the path NoPath.
                                    Member(Of ToolStripMenuItem)(f, "ToolStripMenuItem4").PerformClick()
                                    Assert.Equal({"Default Sub Folder|NoPath", "Library|" & famDir}, Rows("SELECT SubFolderName, SubFolderPath FROM SubFolders ORDER BY 1"))
                                    Dim stool = TreeNode(TabTree(f), "Library")
                                    stool.Expand()
                                    TabTree(f).SelectedNode = stool.Nodes.Cast(Of DevComponents.AdvTree.Node)().Single(Function(n) n.Text = "Stool.rfa")
                                    ' Removing a family from a live folder is expected to move its
                                    ' file into a tmp folder inside that folder.
                                    Member(Of ToolStripMenuItem)(f, "CMS_RemoveSelectedFamiliesToolStripMenuItem").PerformClick()
                                    TabTree(f).SelectedNode = TreeNode(TabTree(f), "Default Sub Folder")
                                    Member(Of ToolStripMenuItem)(f, "CMS_RemoveSubFolder").PerformClick()
                                End Sub,
                                Function(d) Press(d, "btnOK") OrElse Press(d, "Yes"))
        Assert.Empty(others)
        Assert.Equal({"Chair.rfa", "Desk.rfa", "Stool.rfa"}, listed)
        Assert.Equal({"Library"}, Rows("SELECT SubFolderName FROM SubFolders"))
        Assert.True(File.Exists(Path.Combine(famDir, "tmp", "Stool.rfa")))
        Assert.False(File.Exists(Path.Combine(famDir, "Stool.rfa")))
    End Sub

    <Fact>
    Public Sub FamilyDetailsRatesOncePerUserTagsShowsStarDetailsAndReIndexes()
        Dim stars As String = Nothing
        Dim stage = 0
        Dim others = RunManager(Sub(f)
                                    AddCollectionAndGroup(f)
                                    Tick(f, Path.Combine(famDir, "Chair.rfa"))
                                    TabTree(f).SelectedNode = TreeNode(TabTree(f), "Chair.rfa")
                                    ' Opens the family's details dialog.
                                    Member(Of ToolStripMenuItem)(f, "ToolStripMenuItem2").PerformClick()
                                End Sub,
                                Function(d)
                                    If TypeOf d Is AlraLix.frm_starDetails Then
                                        stars = Find(Of Control)(d, "LabelOverAllAverage").Text & " " & Find(Of Control)(d, "FourStarPerc").Text
                                        d.Close()
                                        Return True
                                    End If
                                    If Not TypeOf d Is AlraLix.frm_mmbClick Then Return False
                                    ' The callback runs on every tick for each visible form, so
                                    ' stage is 1 only the first time the details dialog is seen;
                                    ' later ticks leave it open until the star details have been
                                    ' read, then press Button1.
                                    stage += 1
                                    If stage = 1 Then
                                        Dim rating = Find(Of DevComponents.DotNetBar.Controls.RatingStar)(d, "RatingStar_Average")
                                        ' Rated twice by the same user: the test expects a single
                                        ' rating, the last one, 4.
                                        rating.Rating = 3
                                        rating.Rating = 4
                                        Find(Of DevComponents.DotNetBar.Controls.TokenEditor)(d, "TokenEditor1").SelectedTokens.Add(New DevComponents.DotNetBar.Controls.EditToken("oak"))
                                        ' Saves the rating and the tag; with auto-indexing off,
                                        ' the parameter check expects the family to be indexed
                                        ' through this dialog.
                                        Press(d, "Button2")
                                        ' The star details open from the link, while this dialog stays open.
                                        Dim link = Find(Of LinkLabel)(d, "LinkLabel1")
                                        ' OnLinkClicked is protected, so it is called by
                                        ' reflection; BeginInvoke runs it after this callback
                                        ' returns, so the timer's handler is not held while the
                                        ' star details open.
                                        d.BeginInvoke(Sub() GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))}))
                                    ElseIf stars IsNot Nothing Then
                                        Press(d, "Button1")
                                    End If
                                    Return True
                                End Function)
        Assert.Empty(others)
        ' One rating of 4 gives an average of 4 and 100% four-star ratings.
        Assert.Equal("4 out of 5 stars 100%", stars)
        Assert.Equal({"Chair.rfa|" & Environment.UserName & "|4"}, Rows("SELECT f.FamilyName, r.UserName, r.Rating FROM Rating r JOIN Family f ON f.FamilyID = r.FamilyID"))
        Assert.Equal({"oak"}, Rows("SELECT Tag FROM Tags"))
        Assert.Equal({"Chair 600|600 mm"}, Rows("SELECT t.TypeName, p.parmValue FROM FamilyTypes t JOIN Parameters p ON p.typeID = t.TypeID"))
    End Sub

    <Fact>
    Public Sub FamilyDetailsListsTheParametersOfTheOpenType()
        Dim listed As String = Nothing
        Dim others = RunManager(Sub(f)
                                    AddCollectionAndGroup(f)
                                    ' Auto-indexing stays on only until Chair.rfa's parameters are
                                    ' stored, and is off before the details open.
                                    Find(Of CheckBox)(f, "CheckBox1").Checked = True
                                    Tick(f, Path.Combine(famDir, "Chair.rfa"))
                                    WaitFor(Function() Rows("SELECT 1 FROM Parameters").Any())
                                    Find(Of CheckBox)(f, "CheckBox1").Checked = False
                                    TabTree(f).SelectedNode = TreeNode(TabTree(f), "Chair.rfa")
                                    Member(Of ToolStripMenuItem)(f, "ToolStripMenuItem2").PerformClick()
                                End Sub,
                                Function(d)
                                    If Not TypeOf d Is AlraLix.frm_mmbClick Then Return False
                                    Dim list = Find(Of DevComponents.AdvTree.AdvTree)(d, "TypesCol")
                                    ' Each row is the node's text followed by its cells after the
                                    ' first; the expected value is Width, 600 mm, Length, Null.
                                    listed = list.Visible & ":" & String.Join(",", list.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text & "|" & String.Join("|", n.Cells.Cast(Of DevComponents.AdvTree.Cell)().Skip(1).Select(Function(c) c.Text))))
                                    d.Close()
                                    Return True
                                End Function)
        Assert.Empty(others)
        Assert.Equal("True:Width|600 mm|Length|Null", listed)
    End Sub

    ''' <summary>Chooses the folder in the folder picker (Mono's FolderBrowserDialog) and presses OK.</summary>
    Private Shared Function PickFolder(d As Form, folder As String) As Boolean
        Dim all As New List(Of Control)
        Dim walk As Action(Of Control) = Sub(c)
                                             all.Add(c)
                                             For Each ch As Control In c.Controls
                                                 walk(ch)
                                             Next
                                         End Sub
        walk(d)
        ' Mono's folder picker is recognized by its tree control's type name; any other dialog
        ' returns False so the caller tries other answers.
        Dim tree = all.FirstOrDefault(Function(c) c.GetType().Name = "FolderBrowserTreeView")
        If tree Is Nothing Then Return False
        ' As a click on the folder's node does: the dialog's path becomes the folder's.
        Dim picker = tree.GetType().GetField("parentDialog", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(tree)
        picker.GetType().GetField("selectedPath", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(picker, folder)
        all.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
        Return True
    End Function

    <Fact>
    Public Sub IconSizeResizesThePicturesTheDatabaseMovesToAFolderWithOneKeptOnTheNextStartAndCloseCloses()
        Dim other = Path.Combine(tmp, "other")
        Directory.CreateDirectory(other)
        ' A copy of the database, with one extra collection, Existing, already sits in the folder
        ' the database will be moved to.
        File.Copy(db, Path.Combine(other, "FBDB2017.db"))
        Using c As New SQLiteConnection("Data Source=" & Path.Combine(other, "FBDB2017.db"))
            c.Open()
            Using cmd As New SQLiteCommand("INSERT INTO UserGroups (UserGroupID, UserGroupName, UserGroupOrder, ColMetricImp) VALUES ('x', 'Existing', 0, 'Both')", c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Dim widths As New List(Of Integer)
        Dim asked As New List(Of String)
        Dim collections As String() = Nothing
        Dim closed As Boolean
        Dim others = RunManager(Sub(f)
                                    AddCollectionAndGroup(f)
                                    Tick(f, Path.Combine(famDir, "Chair.rfa"))
                                    ' A new icon size; the test expects the linked family's
                                    ' picture to be drawn 128 pixels wide.
                                    Find(Of TextBox)(f, "txtBx_IconSize").Text = "128"
                                    widths.Add(TreeNode(TabTree(f), "Chair.rfa").Image.Width)
                                    ' Moves the database: the folder picker gets other, and as a
                                    ' database is already there the test expects "Existign DB
                                    ' Found" (text as it stands), answered with CommandLink2,
                                    ' after which only Existing is listed, so that answer keeps
                                    ' the existing database.
                                    Find(Of Button)(f, "Button1").PerformClick()
                                    collections = Find(Of DevComponents.AdvTree.AdvTree)(f, "AdvTree2").Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text).ToArray()
                                    ' Button8 closes the manager.
                                    Find(Of Button)(f, "Button8").PerformClick()
                                    closed = f.IsDisposed OrElse Not f.Visible
                                End Sub,
                                Function(d)
                                    If PickFolder(d, other) Then Return True
                                    If d.Text = "Existign DB Found" OrElse d.Text = "New or Copy" Then asked.Add(d.Text)
                                    ' Task dialog buttons are named by their result; a dialog
                                    ' without CommandLink2 is recorded and closed.
                                    Return Press(d, "CommandLink2")
                                End Function)
        Assert.Empty(others)
        Assert.Equal({128}, widths)
        Assert.Equal({"Existign DB Found"}, asked)
        Assert.Equal({"Existing"}, collections)
        Assert.True(closed)
        ' Started again, the manager opens the database it was moved to.
        Dim shown As String = Nothing
        ' PointerFile is not cleared between these two runs, so the second start finds the
        ' database in its new place.
        Assert.Empty(RunManager(Sub(f)
                                    shown = Find(Of TextBox)(f, "TextBoxDBLoc").Text
                                    collections = Find(Of DevComponents.AdvTree.AdvTree)(f, "AdvTree2").Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text).ToArray()
                                End Sub))
        Assert.Equal(other, shown)
        Assert.Equal({"Existing"}, collections)
    End Sub

    <Fact>
    Public Sub DropsMoveFamiliesAndSubFoldersInTheTabsTree()
        ' Names given, in turn, to the two sub folders the dialog asks for.
        Dim names As New Queue(Of String)({"A", "B"})
        Dim others = RunManager(Sub(f)
                                    AddCollectionAndGroup(f)
                                    Tick(f, Path.Combine(famDir, "Chair.rfa"))
                                    ' Each click opens the naming dialog, making A and then B.
                                    Member(Of ToolStripMenuItem)(f, "ToolStripMenuItem4").PerformClick()
                                    Member(Of ToolStripMenuItem)(f, "ToolStripMenuItem4").PerformClick()
                                    ' Selects the named top-level node and drops it onto another,
                                    ' or onto Nothing, the empty part of the tree.
                                    Dim drop = Sub(text As String, target As String)
                                                   Dim tree = TabTree(f)
                                                   tree.SelectedNode = TreeNode(tree, text)
                                                   tree.DropNode(tree.SelectedNode, If(target Is Nothing, Nothing, TreeNode(tree, target)))
                                               End Sub
                                    ' Chair moves from the tab into A: a SubFolderItems row
                                    ' replaces its TabItems row.
                                    drop("Chair.rfa", "A")
                                    ' B goes under A.
                                    drop("B", "A")
                                    Assert.Equal({"A|Chair.rfa"}, Rows("SELECT s.SubFolderName, f.FamilyName FROM SubFolderItems i JOIN SubFolders s ON s.SubFolderID = i.SubFolderID JOIN Family f ON f.FamilyID = i.FamilyID"))
                                    Assert.Empty(Rows("SELECT FamilyID FROM TabItems"))
                                    Dim a = TreeNode(TabTree(f), "A")
                                    a.Expand()
                                    TabTree(f).SelectedNode = a.Nodes.Cast(Of DevComponents.AdvTree.Node)().Single(Function(n) n.Text = "Chair.rfa")
                                    ' Dropped onto no node, Chair goes back to the tab itself.
                                    TabTree(f).DropNode(TabTree(f).SelectedNode, Nothing)
                                End Sub,
                                Function(d)
                                    If Not TypeOf d Is AlraLix.frm_LiveLink Then Return False
                                    Find(Of TextBox)(d, "txtName").Text = names.Dequeue()
                                    Return Press(d, "btnOK")
                                End Function)
        Assert.Empty(others)
        ' A top-level folder's ParantID matches no folder, so coalesce shows the raw value, root.
        Assert.Equal({"A|root", "B|A"}, Rows("SELECT s.SubFolderName, coalesce(p.SubFolderName, s.ParantID) FROM SubFolders s LEFT JOIN SubFolders p ON p.SubFolderID = s.ParantID ORDER BY 1"))
        Assert.Equal({"Chair.rfa"}, Rows("SELECT f.FamilyName FROM TabItems i JOIN Family f ON f.FamilyID = i.FamilyID"))
        Assert.Empty(Rows("SELECT FamilyID FROM SubFolderItems"))
    End Sub

    <Fact>
    Public Sub ScreenCaptureStoresThePictureFbCaptureLeaves()
        ' fb_Capture.exe beside the add-in, here a script that leaves a 50 px picture in the documents folder.
        Dim picture = Path.Combine(tmp, "shot.jpg")
        Using bmp As New System.Drawing.Bitmap(50, 50)
            bmp.Save(picture, System.Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        ' The script goes beside the add-in's assembly, under the name the manager starts.
        Dim capture = Path.Combine(Path.GetDirectoryName(GetType(AlraLix.FBManUC).Assembly.Location), "fb_Capture.exe")
        ' A shell script that copies the picture to fb_Capture.jpg in the documents folder.
        File.WriteAllText(capture, "#!/bin/sh" & vbLf & "cp '" & picture & "' """ & Microsoft.VisualBasic.FileIO.SpecialDirectories.MyDocuments & "/fb_Capture.jpg""" & vbLf)
        ' Made executable so it can be started as a program, which needs a Unix-like system.
        Process.Start("chmod", "+x """ & capture & """").WaitForExit()
        Try
            Dim others = RunManager(Sub(f)
                                        AddCollectionAndGroup(f)
                                        Tick(f, Path.Combine(famDir, "Chair.rfa"))
                                        TabTree(f).SelectedNode = TreeNode(TabTree(f), "Chair.rfa")
                                        Member(Of ToolStripMenuItem)(f, "ScreenCaptureFamilyIconToolStripMenuItem").PerformClick()
                                    End Sub)
            Assert.Empty(others)
        Finally
            ' Deleted even when the test fails, as it sits beside the assembly rather than in tmp.
            File.Delete(capture)
        End Try
        Using c As New SQLiteConnection("Data Source=" & db)
            c.Open()
            ' ExecuteScalar reads the Image of the first Family row, the only one, which must be
            ' the 50-pixel captured picture.
            Using cmd As New SQLiteCommand("SELECT Image FROM Family", c), ms As New MemoryStream(DirectCast(cmd.ExecuteScalar(), Byte())), img = System.Drawing.Image.FromStream(ms)
                Assert.Equal(50, img.Width)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub UntickingAFolderLinkedFileByFileUnlinksItsFamiliesFromTheTab()
        Dim linked As List(Of String) = Nothing
        Dim others = RunManager(Sub(f)
                                    AddCollectionAndGroup(f)
                                    ' Ticking the folder opens the link dialog; with every box and
                                    ' the name cleared, the families are linked one by one and not
                                    ' live, so Chair and Desk show Live False.
                                    Tick(f, famDir)
                                    linked = Rows("SELECT f.FamilyName || '|' || i.Live FROM TabItems i JOIN Family f ON f.FamilyID = i.FamilyID ORDER BY 1")
                                    ' Opened, the folder shows its linked files ticked, and itself with them.
                                    Find(Of LogicNP.FolderViewControl.FolderView)(f, "FolderView1").Nodes.First(Function(n) n.Path = famDir).Expand()
                                    ' Unticking the folder unlinks both families from the tab, yet
                                    ' the test expects their Family rows to stay.
                                    Tick(f, famDir, False)
                                End Sub,
                                Function(d)
                                    If Not TypeOf d Is AlraLix.frm_LiveLink Then Return False
                                    For Each box In d.Controls.OfType(Of CheckBox)()
                                        box.Checked = False
                                    Next
                                    Find(Of TextBox)(d, "txtName").Text = ""
                                    Return Press(d, "btnOK")
                                End Function)
        Assert.Empty(others)
        Assert.Equal({"Chair.rfa|False", "Desk.rfa|False"}, linked)
        Assert.Empty(Rows("SELECT FamilyID FROM TabItems"))
        Assert.Equal({"Chair.rfa", "Desk.rfa"}, Rows("SELECT FamilyName FROM Family ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub ALiveFolderOnATabRegistersNewFamiliesAndIsUnlinkedOnUntick()
        Dim listed As New List(Of String)
        Dim registered As List(Of String) = Nothing
        Dim others = RunManager(Sub(f)
                                    AddCollectionAndGroup(f)
                                    ' With only the sub folder box cleared, the folder is linked
                                    ' as one live item, FB_Folder.
                                    Tick(f, famDir)
                                    Assert.Equal({"FB_Folder|True"}, Rows("SELECT f.FamilyName, i.Live FROM TabItems i JOIN Family f ON f.FamilyID = i.FamilyID"))
                                    MakeFamily(Path.Combine(famDir, "Stool.rfa"), "Furniture")
                                    Dim strip = Find(Of DevComponents.DotNetBar.SuperTabControl)(f, "TC_FamilyBrwoser")
                                    ' Clicking the tab reloads it, so Stool.rfa, made after
                                    ' linking, is listed and registered.
                                    strip.SelectedTab.PerformClick()
                                    listed.AddRange(TabTree(f).Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text))
                                    registered = Rows("SELECT FamilyName FROM Family ORDER BY 1")
                                    ' The folder node is opened before it is unticked, as in the
                                    ' test above.
                                    Find(Of LogicNP.FolderViewControl.FolderView)(f, "FolderView1").Nodes.First(Function(n) n.Path = famDir).Expand()
                                    Tick(f, famDir, False)
                                End Sub,
                                Function(d)
                                    If Not TypeOf d Is AlraLix.frm_LiveLink Then Return False
                                    d.Controls.OfType(Of CheckBox)().Single(Function(b) b.Text.StartsWith("Link the folder as a sub folder")).Checked = False
                                    Find(Of TextBox)(d, "txtName").Text = ""
                                    Return Press(d, "btnOK")
                                End Function)
        Assert.Empty(others)
        Assert.Equal({"Chair.rfa", "Desk.rfa", "Stool.rfa"}, listed)
        Assert.Equal({"Chair.rfa", "Desk.rfa", "FB_Folder", "Stool.rfa"}, registered)
        ' Unlinked, the folder and its families, which no tab references, are gone.
        Assert.Empty(Rows("SELECT FamilyID FROM TabItems"))
        Assert.Empty(Rows("SELECT FamilyName FROM Family"))
    End Sub

    <Fact>
    Public Sub AFileInALiveFolderCantBeUntickedAndKeepsItsRow()
        Dim before As List(Of String) = Nothing
        Dim told As New List(Of String)
        RunManager(Sub(f)
                       AddCollectionAndGroup(f)
                       Tick(f, famDir)
                       before = Rows("SELECT FamilyID FROM Family WHERE FamilyName = 'Chair.rfa'")
                       ' Unticking one file of a live folder is refused with a message.
                       Tick(f, Path.Combine(famDir, "Chair.rfa"), False)
                   End Sub,
                   Function(d)
                       ' MessageText picks out message boxes; returning False for them has
                       ' RunManager close them.
                       If MessageText(d) IsNot Nothing Then told.Add(MessageText(d))
                       If Not TypeOf d Is AlraLix.frm_LiveLink Then Return False
                       d.Controls.OfType(Of CheckBox)().Single(Function(b) b.Text.StartsWith("Link the folder as a sub folder")).Checked = False
                       Find(Of TextBox)(d, "txtName").Text = ""
                       Return Press(d, "btnOK")
                   End Function)
        Assert.Equal({"This is a live File."}, told)
        Assert.Single(before)
        ' The same FamilyID as before, so the row was neither deleted nor remade.
        Assert.Equal(before, Rows("SELECT FamilyID FROM Family WHERE FamilyName = 'Chair.rfa'"))
    End Sub
End Class
