Imports System.Data.SQLite
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' The manager's User Manager, Search Manager and About/Settings jobs, each on its own template
' database made from db/FBDB.sql in a temporary folder, driven through the forms as the manager
' opens them.
<Collection("Manager")>
Public Class SettingsJobsTests
    Implements IDisposable

    ''' <summary>
    ''' One folder per test instance, as each xUnit test gets its own instance; dbDir is the 2017
    ''' folder under the redirected configuration folder.
    ''' </summary>
    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "alralix-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly oldDir As String = Environment.CurrentDirectory
    Private ReadOnly dbDir As String = Path.Combine(tmp, "config", "TORBEFEN R2", "2017")
    ''' <summary>
    ''' Every timer WhenShown and Answer start is kept here so Dispose can stop those that never
    ''' fired; otherwise a watcher left from one test could act on the next test's windows.
    ''' </summary>
    Private ReadOnly timers As New List(Of Timer)

    Public Sub New()
        ' The cache folder holds settings.xml and, in one test, a cached copy of the database; xml
        ' is created empty.
        Directory.CreateDirectory(Path.Combine(dbDir, "cache"))
        Directory.CreateDirectory(Path.Combine(dbDir, "xml"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(tmp, "config"))
        Environment.CurrentDirectory = tmp
        PointerFile.Clear()
        ' SQLite creates FBDB2017.db on first open, and the whole template script runs as one
        ' command through Sql.
        Sql(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FBDB.sql")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Timers go first so none ticks while the folder is being removed.
        timers.ForEach(Sub(t) t.Dispose())
        Environment.CurrentDirectory = oldDir
        PointerFile.Clear()
        Try
            Directory.Delete(tmp, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The OS account name, which the tests expect to find as the current user's row in Users.
    ''' </summary>
    Private Shared ReadOnly Me_ As String = Environment.UserName

    Private Function Sql(text As String, ParamArray values As Object()) As Object
        Using c As New SQLiteConnection("Data Source=" & Path.Combine(dbDir, "FBDB2017.db"))
            c.Open()
            Using cmd As New SQLiteCommand(text, c)
                For i = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@" & i, values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>Once a form of type T shows, runs act on it (once).</summary>
    Private Sub WhenShown(Of T As Form)(act As Action(Of T))
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   ' Only a visible instance counts, so a hidden one doesn't stop
                                   ' the watch; the poll runs every 200 ms while a message loop
                                   ' pumps.
                                   Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                   If f Is Nothing Then Return
                                   ' Stopped before act, so act runs once; unlike the opening
                                   ' tests' watcher this one doesn't close the form, which act
                                   ' must do itself or cause.
                                   timer.Stop()
                                   act(f)
                               End Sub
        timers.Add(timer)
        timer.Start()
    End Sub

    ''' <summary>Answers the next message box with this caption with the button named.</summary>
    Private Sub Answer(caption As String, button As String, Optional seen As List(Of String) = Nothing)
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   ' The open forms are copied to a list first, as clicking a
                                   ' button can close a form and change the collection.
                                   For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                       ' A caption of Nothing matches any message box by its
                                       ' form's type name, whatever its caption; other windows
                                       ' must match the caption exactly.
                                       If Not f.Visible OrElse Not (f.Text = caption OrElse (caption Is Nothing AndAlso f.GetType().Name = "MessageBoxForm")) Then Continue For
                                       ' Mnemonic ampersands are dropped, so "&OK" on a button
                                       ' still matches "OK".
                                       Dim b = All(f).OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = button)
                                       ' A window with the caption but without the named button is
                                       ' passed over and the timer keeps polling.
                                       If b Is Nothing Then Continue For
                                       timer.Stop()
                                       ' In a folder picker, the folder it opens on is chosen.
                                       For Each t In All(f).OfType(Of TreeView)()
                                           ' Choosing the first root node gives a folder picker a
                                           ' selection for its OK; windows without a tree skip
                                           ' this loop.
                                           t.SelectedNode = t.Nodes(0)
                                       Next
                                       ' The caption, or "message" for a box matched by type, is
                                       ' recorded before the click, in the order boxes are
                                       ' answered.
                                       seen?.Add(If(caption, "message"))
                                       ' One box is answered per call; the timer is already
                                       ' stopped, so a second box needs a second Answer.
                                       b.PerformClick()
                                       Return
                                   Next
                               End Sub
        timers.Add(timer)
        timer.Start()
    End Sub

    Private Shared Function All(c As Control) As IEnumerable(Of Control)
        ' Pre-order: the control itself, then each child's whole subtree, recursively.
        Return {c}.Concat(c.Controls.Cast(Of Control)().SelectMany(Function(x) All(x)))
    End Function

    Private Shared Function Find(Of T As Control)(f As Control, name As String) As T
        ' Single throws unless exactly one nested control has the name, and the cast throws if it
        ' has another type.
        Return DirectCast(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Lets the window run until cond holds.</summary>
    Private Shared Sub WaitFor(cond As Func(Of Boolean), Optional seconds As Integer = 20)
        Dim until = DateTime.Now.AddSeconds(seconds)
        ' DoEvents lets the window's queued work and timers run between checks, 20 ms apart, until
        ' the condition holds or the time runs out (20 s by default).
        While Not cond() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        ' The condition is tested once more, so one that came true just at the deadline still
        ' passes.
        Assert.True(cond(), "timed out")
    End Sub

    Private Shared Function Licence(Optional role As String = "Admin", Optional floating As String = "False") As List(Of String)
        ' The same eleven values as the opening tests' licence list, with the role at index 7 and
        ' the floating flag at index 8.
        Return New List(Of String) From {"Trial", "12", "False", "2.0.1", "2.0.3", "", "", role, floating, "CPU0-user", "False"}
    End Function

    ''' <summary>Opens the manager as Revit does (FBR2's palette, or the command) and runs job on it; job's errors fail the test.</summary>
    Private Sub OnManager(job As Action(Of AlraLix.FBManUC), Optional lic As List(Of String) = Nothing, Optional command As Boolean = False)
        ' The tick handler runs on the message loop inside the opening call, so an exception there
        ' wouldn't reach the test; it is kept and rethrown, with the original as inner exception,
        ' once the call returns.
        Dim failure As Exception = Nothing
        WhenShown(Of AlraLix.FBManUC)(Sub(f)
                                          Try
                                              job(f)
                                          Catch ex As Exception
                                              failure = ex
                                          Finally
                                              ' Closing in Finally lets the opening call finish
                                              ' even when job fails.
                                              f.Close()
                                          End Try
                                      End Sub)
        ' With command the manager opens through extCmd as a host command, whose result isn't
        ' checked here; otherwise through run with showAbout False for 2017, with the default
        ' licence unless one is given.
        If command Then RevitHost.Host.RunCommand(New AlraLix.extCmd()) Else Call New AlraLix.runFromRevit().run(RevitHost.Host.UiApp, If(lic, Licence()), False, "2017")
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Private Shared Sub SelectTab(f As Form, text As String)
        Dim tabs = Find(Of DevComponents.DotNetBar.SuperTabControl)(f, "SuperTabControl1")
        ' First throws when no tab has this text; setting SelectedTab switches tabs as a click
        ' would.
        tabs.SelectedTab = tabs.Tabs.OfType(Of DevComponents.DotNetBar.SuperTabItem)().First(Function(t) t.Text = text)
    End Sub

    ''' <summary>Edits a cell of the grid as a user does: into edit mode, a new value, out again.</summary>
    Private Shared Sub EditCell(grid As DataGridView, row As Integer, col As Integer, value As Object)
        ' BeginEdit acts on the current cell, so the cell is made current first.
        grid.CurrentCell = grid.Rows(row).Cells(col)
        grid.BeginEdit(False)
        ' A combo editor takes an item (value must be one of its items), a text editor takes the
        ' value as text, and a cell with no editing control, such as a check box, takes the
        ' formatted value directly and is marked dirty so EndEdit commits it.
        If TypeOf grid.EditingControl Is ComboBox Then
            DirectCast(grid.EditingControl, ComboBox).SelectedItem = value
        ElseIf grid.EditingControl IsNot Nothing Then
            grid.EditingControl.Text = value
        Else
            DirectCast(grid.CurrentCell, IDataGridViewEditingCell).EditingCellFormattedValue = value
            grid.NotifyCurrentCellDirty(True)
        End If
        ' EndEdit commits the value, which is when the grid's own change handling runs.
        grid.EndEdit()
    End Sub

    ''' <summary>Picks the item showing text from the combo's list, as a user does. The forms' combos are
    ''' owner-drawn: a list that draws its items blank or alike shows nothing to pick.</summary>
    Private Shared Sub Pick(combo As ComboBox, text As String)
        ' Nothing is chosen unless the wanted item draws something and no other item draws the
        ' same pixels; two items drawn as the same blank row give equal empty strings, so the
        ' selection stays and the test sees the old value.
        combo.DroppedDown = True
        Dim drawn = Enumerable.Range(0, combo.Items.Count).Select(Function(i) DrawnItem(combo, i)).ToList()
        ' First throws when no item's text matches.
        Dim item = Enumerable.Range(0, combo.Items.Count).First(Function(i) combo.GetItemText(combo.Items(i)) = text)
        If drawn(item) <> "" AndAlso drawn.Where(Function(d) d = drawn(item)).Count() = 1 Then combo.SelectedIndex = item
        combo.DroppedDown = False
    End Sub

    ''' <summary>Where the list draws item i dark on a white row.</summary>
    Private Shared Function DrawnItem(combo As ComboBox, i As Integer) As String
        ' A bitmap the combo's width and one item high, cleared to white, is drawn by raising the
        ' protected OnDrawItem through reflection, so the form's own owner-draw handlers paint it.
        Using bmp As New Drawing.Bitmap(combo.Width, combo.ItemHeight), g = Drawing.Graphics.FromImage(bmp)
            g.Clear(Drawing.Color.White)
            Dim raise = GetType(ComboBox).GetMethod("OnDrawItem", BindingFlags.NonPublic Or BindingFlags.Instance)
            raise.Invoke(combo, {New DrawItemEventArgs(g, combo.Font, New Drawing.Rectangle(0, 0, bmp.Width, bmp.Height), i, DrawItemState.None, combo.ForeColor, Drawing.Color.White)})
            ' Each pixel darker than half brightness becomes "x:y", columns first; a dark pixel at
            ' column 3, row 7 gives "3:7", and an item that draws nothing dark gives an empty
            ' string.
            Return String.Join(",", From x In Enumerable.Range(0, bmp.Width) From y In Enumerable.Range(0, bmp.Height) Where bmp.GetPixel(x, y).GetBrightness() < 0.5 Select x & ":" & y)
        End Using
    End Function

    Private Shared Sub HeaderClick(grid As DataGridView, col As Integer)
        Dim raise = GetType(DataGridView).GetMethod("OnColumnHeaderMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Row index -1 is the header row; the event carries a single left click at (5, 5) inside
        ' column col's header.
        raise.Invoke(grid, {New DataGridViewCellMouseEventArgs(col, -1, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))})
    End Sub

    Private Function Count(table As String, where As String, ParamArray values As Object()) As Long
        ' Table and condition are pasted into the SQL from the test's own literals; only values
        ' are bound.
        Return CLng(Sql("SELECT COUNT(*) FROM " & table & " WHERE " & where, values))
    End Function

    <Fact>
    Public Sub UserManagerEditsTypesMembershipsAndUsers()
        ' Two groups in display order and two users in the first group; the second user also gets
        ' a favourite and a settings row so the removal can be checked across four tables.
        Sql("INSERT INTO UserGroups (UserGroupID, UserGroupName, UserGroupOrder) VALUES ('g1', 'Metric', '0'), ('g2', 'Imperial', '1')")
        Sql("INSERT INTO Users (UserID, UserName, UserType) VALUES ('u1', 'alice', 'User'), ('u2', 'bob', 'User')")
        Sql("INSERT INTO UserGroupItems (UserGroupItemsID, UserID, UserGroupID) VALUES ('i1', 'u1', 'g1'), ('i2', 'u2', 'g1')")
        Sql("INSERT INTO Favourites (FamilyID, UserName) VALUES ('f', 'bob')")
        Sql("INSERT INTO userSettings (userID, tabOrentation) VALUES ('u2', 'Left')")
        Dim shown As New List(Of String)
        OnManager(Sub(f)
                      SelectTab(f, "User Manager")
                      Dim grid = Find(Of DataGridView)(f, "DataGridView1")
                      shown.AddRange(grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) CStr(c.HeaderCell.Value)))
                      ' A row reads as name, then its cell values joined by commas; an empty cell
                      ' leaves nothing after the comma, so "User,True," is a user type, a ticked
                      ' first group and an empty second.
                      shown.AddRange(grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.HeaderCell.Value) & ":" & String.Join(",", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))))
                      Dim alice = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.HeaderCell.Value = "alice").Index
                      ' The first user becomes Admin and leaves the first group; the asserts after
                      ' the job find both changes in the database.
                      EditCell(grid, alice, 0, "Admin")
                      EditCell(grid, alice, 1, False)
                      ' A click on the second group's header; as row 0 was unticked it ticks that
                      ' group for every row.
                      HeaderClick(grid, 2)
                      SelectTab(f, "Content Manager")
                      SelectTab(f, "User Manager")
                      ' The second user's row is selected and removed; the asserts expect that
                      ' user gone from Users, UserGroupItems, Favourites and userSettings.
                      grid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.HeaderCell.Value = "bob").Selected = True
                      Find(Of Button)(f, "Btn_RemoveSel").PerformClick()
                      ' The watcher is set before Btn_AddSel is pressed, since the dialog comes up
                      ' during that click.
                      WhenShown(Of AlraLix.frm_EnvironUsers)(Sub(d)
                                                                 Dim g = Find(Of DevComponents.DotNetBar.SuperGrid.SuperGridControl)(d, "SuperGridControl1")
                                                                 ' The account count is read before rows are added by
                                                                 ' hand; the test expects 0.
                                                                 shown.Add("accounts:" & g.PrimaryGrid.Rows.Count)
                                                                 ' The environment lists two accounts (WMI lists none under Mono):
                                                                 ' dave is ticked, carol is selected; the selected one is added.
                                                                 g.PrimaryGrid.Rows.Add(New DevComponents.DotNetBar.SuperGrid.GridRow("carol") With {.Tag = "carol"})
                                                                 g.PrimaryGrid.Rows.Add(New DevComponents.DotNetBar.SuperGrid.GridRow("dave") With {.Tag = "dave"})
                                                                 ' Row 1's column 1 ticks the second account, then
                                                                 ' row 0's column 2 selects the first; the test
                                                                 ' expects only the selected one added and the ticked
                                                                 ' one never in Users.
                                                                 Click(g.Rows(1), 1)
                                                                 Click(g.Rows(0), 2)
                                                                 shown.Add("dave ticked:" & DirectCast(g.PrimaryGrid.Rows(1), DevComponents.DotNetBar.SuperGrid.GridRow).Checked)
                                                                 ' While another program holds the database, the add fails: it says so and carol stays listed.
                                                                 Dim seen As New List(Of String)
                                                                 ' BEGIN IMMEDIATE takes SQLite's write lock on a
                                                                 ' second connection, so the add can't write until
                                                                 ' ROLLBACK; the Answer is set first as the message
                                                                 ' box comes up during the click.
                                                                 Using locker As New SQLiteConnection("Data Source=" & Path.Combine(dbDir, "FBDB2017.db")), lock As New SQLiteCommand("BEGIN IMMEDIATE", locker)
                                                                     locker.Open()
                                                                     lock.ExecuteNonQuery()
                                                                     Answer(Nothing, "OK", seen)
                                                                     Find(Of Button)(d, "ButtonX2").PerformClick()
                                                                     lock.CommandText = "ROLLBACK"
                                                                     ' Rolling back releases the lock before the add is
                                                                     ' tried again.
                                                                     lock.ExecuteNonQuery()
                                                                 End Using
                                                                 ' Records whether a message box was answered and
                                                                 ' whether the first account's row is still shown
                                                                 ' after the failed add.
                                                                 shown.Add("locked:" & String.Join(",", seen) & " carol listed:" & g.PrimaryGrid.Rows(0).Visible)
                                                                 ' With the lock gone, the same add now goes through.
                                                                 Find(Of Button)(d, "ButtonX2").PerformClick()
                                                                 d.Close()
                                                             End Sub)
                      Find(Of Button)(f, "Btn_AddSel").PerformClick()
                      shown.AddRange(grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) "after:" & CStr(r.HeaderCell.Value)))
                  End Sub)
        ' The first six entries: three headers, then each row; the last row is the current
        ' account, which this test never inserted, shown as Admin in both groups.
        Assert.Equal({"User Type", "Metric", "Imperial", "alice:User,True,", "bob:User,True,", Me_ & ":Admin,True,True"}, shown.Take(6))
        Assert.Equal("Admin", Sql("SELECT UserType FROM Users WHERE UserID = 'u1'"))
        ' The untick removed the membership row rather than leaving it in place.
        Assert.Equal(0L, Count("UserGroupItems", "UserID = 'u1' AND UserGroupID = 'g1'"))
        ' The header click ticked Imperial for everyone (row 0 was unticked).
        Assert.Equal(2L, Count("UserGroupItems", "UserGroupID = 'g2' AND UserID IN ('u1', (SELECT UserID FROM Users WHERE UserName = @0))", Me_))
        ' All four counts summed, so any leftover of the removed user in any table fails the
        ' check.
        Assert.Equal(0L, Count("Users", "UserID = 'u2'") + Count("UserGroupItems", "UserID = 'u2'") + Count("Favourites", "UserName = 'bob'") + Count("userSettings", "userID = 'u2'"))
        Assert.Contains("accounts:0", shown)
        ' The account added through the dialog is stored as Admin and, by the next assert, in both
        ' groups.
        Assert.Equal("Admin", Sql("SELECT UserType FROM Users WHERE UserName = 'carol'"))
        Assert.Equal(2L, Count("UserGroupItems", "UserID = (SELECT UserID FROM Users WHERE UserName = 'carol')"))
        Assert.Contains("after:carol", shown)
        Assert.Contains("dave ticked:True", shown)
        Assert.Contains("locked:message carol listed:True", shown)
        Assert.Equal(0L, Count("Users", "UserName = 'dave'"))
    End Sub
    ''' <summary>A family file on disk and its Family row (with a thumbnail) in the given state.</summary>
    Private Function Family(name As String, status As Object, famDate As Object) As String
        Dim file = Path.Combine(tmp, "lib", name & ".rfa")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' The file's contents are just its name; its existence and write time are what the rows
        ' are compared with.
        IO.File.WriteAllText(file, name)
        Dim jpeg As New MemoryStream()
        ' A blank 40 by 40 bitmap saved as JPEG gives the row a thumbnail.
        Using bmp As New Drawing.Bitmap(40, 40)
            bmp.Save(jpeg, Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        ' With famDate Nothing the row takes the file's write time as text, so it matches the
        ' file; any other value, even an empty string, is stored as given.
        Dim d = If(famDate, New FileInfo(file).LastWriteTime.ToString())
        ' @0 fills both FamilyID and FamilyName, so the family's name is its key.
        Sql("INSERT INTO Family (FamilyID, FamilyName, FamilyPath, Status, FamilyDate, Image) VALUES (@0, @0, @1, @2, @3, @4)", name, file, status, d, jpeg.ToArray())
        Return file
    End Function

    <Fact>
    Public Sub SearchManagerListsFamiliesByStateAndReindexesTheTicked()
        ' Door is indexed and dated as its file, Window and Table indexed with an old date, Chair
        ' has no status and an empty date.
        Family("Door", "Indexed", Nothing)
        Family("Window", "Indexed", "01/01/2001 00:00:00")
        Family("Table", "Indexed", "01/01/2001 00:00:00")
        Family("Chair", Nothing, "")
        ' Not indexed, and changed since: the status check leaves it so.
        Family("Sofa", "Invalid", "01/01/2001 00:00:00")
        Dim shown As New List(Of String)
        OnManager(Sub(f)
                      ' The three lists sit in SuperTabControl2: synchronized, un-synchronized and
                      ' not indexed, in that order.
                      Dim lists = Find(Of DevComponents.DotNetBar.SuperTabControl)(f, "SuperTabControl2")
                      Dim caption = Function() lists.SelectedTab.Text
                      SelectTab(f, "Search Manager")
                      For Each i In {0, 1, 2}
                          ' Tab 0 is already selected when the Search Manager opens, so only tabs
                          ' 1 and 2 are selected here.
                          If i > 0 Then lists.SelectedTabIndex = i
                          ' A caption ends in ")" once its list is filled and counted, so each
                          ' list is waited for before its tree is read.
                          WaitFor(Function() caption().EndsWith(")"))
                          Dim tree = lists.SelectedPanel.Controls.OfType(Of DevComponents.AdvTree.AdvTree)().Single()
                          shown.Add(caption() & ": " & String.Join(",", tree.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) Path.GetFileName(n.Text))))
                          ' Check all on the Un Synchronized and Not Indexed lists; Table is then unticked
                          ' by a click on its check box.
                          If i > 0 Then Find(Of Button)(f, If(i = 1, "Button4", "Button7")).PerformClick()
                          If i = 1 Then
                              Dim table = tree.Nodes(1)
                              ' The click lands 6 pixels inside the left edge of Table's node, at
                              ' half its height, where its check box is drawn; Mouse.Click posts
                              ' press and release and pumps them.
                              Mouse.Click(tree, MouseButtons.Left, New Drawing.Point(table.Bounds.X + 6, table.Bounds.Y + table.Bounds.Height \ 2))
                              ' Button3's caption counts the ticked families: after Table is
                              ' unticked only Window remains, "(1)".
                              shown.Add(Find(Of Button)(f, "Button3").Text)
                          End If
                      Next
                      ' Window plus the two not-indexed families ticked on list 2: "(3)".
                      shown.Add(Find(Of Button)(f, "Button3").Text)
                      Find(Of Button)(f, "Button3").PerformClick()
                      ' Door was already indexed, so four Indexed rows means Window, Chair and
                      ' Sofa were reindexed and Table, unticked, was not.
                      WaitFor(Function() Count("Family", "Status = 'Indexed'") = 4)
                  End Sub)
        Assert.Equal({"Synchronized Families (1): Door.rfa", "Un Synchronized Families (2): Window.rfa,Table.rfa", "Index Selected Families (1)",
                      "Families Not Indexed (2): Chair.rfa,Sofa.rfa", "Index Selected Families (3)"}, shown)
        ' TRIM allows for padding in the stored value; the unticked family keeps its out-of-sync
        ' status.
        Assert.Equal("OutSync", Sql("SELECT TRIM(Status) FROM Family WHERE FamilyID = 'Table'"))
        ' The reindexed family's date now matches its file's write time, as text in the same form
        ' Family writes.
        Assert.Equal(New FileInfo(Path.Combine(tmp, "lib", "Window.rfa")).LastWriteTime.ToString(), Sql("SELECT TRIM(FamilyDate) FROM Family WHERE FamilyID = 'Window'"))
    End Sub
    Private Sub WriteLocalSettings(byPassDBCopy As String)
        ' Writes the per-machine settings file in cache with three entries; only byPassDBCopy
        ' varies between tests.
        IO.File.WriteAllText(Path.Combine(dbDir, "cache", "settings.xml"), "<settings><byPassDBCopy>" & byPassDBCopy & "</byPassDBCopy><byPassFileCheck>False</byPassFileCheck><showAnalyticsButton>False</showAnalyticsButton></settings>")
    End Sub

    Private Function LocalSetting(name As String) As String
        ' Element returns Nothing for a missing element, so asking for one the file lacks throws.
        Return XElement.Load(Path.Combine(dbDir, "cache", "settings.xml")).Element(name).Value
    End Function

    <Fact>
    Public Sub AboutSettingsTabChangesGlobalLocalAndPersonalSettings()
        ' The current account as Admin, with personal settings of left tabs, icon size 40 and no
        ' favourites tab.
        Sql("INSERT INTO Users (UserID, UserName, UserType) VALUES ('me', @0, 'Admin')", Me_)
        Sql("INSERT INTO userSettings (userID, tabOrentation, iconSize, ShowFavTab) VALUES ('me', 'Left', '40', 'False')")
        WriteLocalSettings("False")
        ' Set before opening, as the question comes up when the manager closes; this test answers
        ' No.
        Answer("Database Modified?", "No")
        Dim shown As New List(Of String)
        OnManager(Sub(f)
                      ' The About form is watched before its tab is selected, since selecting
                      ' About/Settings is what opens it.
                      WhenShown(Of AlraLix.Frm_About)(Sub(a)
                                                          ' The values before any change: licence type and
                                                          ' days left, the personal icon size, and TextBoxX1,
                                                          ' which the test expects as "100".
                                                          shown.AddRange({"LicInfo_LType", "LicInfo_DaysLeft", "TextBox_IconSize", "TextBoxX1"}.Select(Function(n) Find(Of Control)(a, n).Text))
                                                          For Each sw In {"FamiliesCount", "ShowRevitVerIcon", "ShowLiveIcon", "ShowRefreshIcon", "ShowStartTab", "ReadLocalImage", "BypassDBCopy", "ShowAnalyticsButton", "FavouritesTab", "TabHanded"}
                                                              Dim b = Find(Of DevComponents.DotNetBar.Controls.SwitchButton)(a, "SwitchButton_" & sw)
                                                              ' Each of the ten switches is flipped from whatever
                                                              ' the databases and settings file hold.
                                                              b.Value = Not b.Value
                                                          Next
                                                          ' Pick sets the new-user type only if the combo
                                                          ' draws "User" distinctly; the Settings assert
                                                          ' checks it took.
                                                          Pick(Find(Of ComboBox)(a, "ComboBoxEx1"), "User")
                                                          Find(Of TextBox)(a, "TextBoxX1").Text = "250"
                                                          Find(Of TextBox)(a, "TextBox_IconSize").Text = "64"
                                                          Find(Of Button)(a, "ButtonX2").PerformClick()
                                                      End Sub)
                      SelectTab(f, "About/Settings")
                      ' After the About form closes, the test expects the manager back on Content
                      ' Manager.
                      shown.Add(Find(Of DevComponents.DotNetBar.SuperTabControl)(f, "SuperTabControl1").SelectedTab.Text)
                  End Sub)
        Assert.Equal({"Trial", "12", "40", "100", "Content Manager"}, shown)
        ' Global values from the single Settings row, joined with "|" so one comparison checks all
        ' eight.
        Assert.Equal("False|False|False|False|True|True|User|250", Sql("SELECT ShowFamCount || '|' || ShowRevitVerIcon || '|' || ShowLiveIcon || '|' || ShowRefreshIcon || '|' || Col4 || '|' || Col9 || '|' || DefaultNewUserType || '|' || LimitSearchResults FROM Settings"))
        ' byPassDBCopy went from False to True with its switch; byPassFileCheck keeps the False
        ' written here.
        Assert.Equal({"True", "False", "True"}, {LocalSetting("byPassDBCopy"), LocalSetting("byPassFileCheck"), LocalSetting("showAnalyticsButton")})
        ' Personal values: favourites tab shown, tabs flipped from Left to Right, icon size 64
        ' from the text box.
        Assert.Equal("True|Right|64", Sql("SELECT ShowFavTab || '|' || tabOrentation || '|' || iconSize FROM userSettings WHERE userID = 'me'"))
    End Sub

    <Fact>
    Public Sub ClosingTheManagerDatestampsTheDatabaseWhenAnsweredYes()
        ' byPassDBCopy True here; the question still comes and is answered Yes.
        WriteLocalSettings("True")
        Dim asked As New List(Of String)
        Answer("Database Modified?", "Yes", asked)
        ' An empty job means the manager closes as soon as it shows.
        OnManager(Sub(f)
                  End Sub)
        Assert.Equal({"Database Modified?"}, asked)
        ' Left takes the short date plus one character, which must be a space; with a 10-character
        ' date the first 11 characters of Col7 are compared.
        Assert.Equal(DateTime.Now.ToShortDateString & " ", Left(Sql("SELECT Col7 FROM Settings"), DateTime.Now.ToShortDateString.Length + 1))
    End Sub
    ''' <summary>Opens Frm_About as run(..., showAbout True, ...) does and runs job on it.</summary>
    Private Sub OnAbout(job As Action(Of AlraLix.Frm_About), Optional lic As List(Of String) = Nothing)
        ' Same capture-and-rethrow pattern as OnManager, opening through run with showAbout True.
        Dim failure As Exception = Nothing
        WhenShown(Of AlraLix.Frm_About)(Sub(f)
                                            Try
                                                job(f)
                                            Catch ex As Exception
                                                failure = ex
                                            Finally
                                                f.Close()
                                            End Try
                                        End Sub)
        Call New AlraLix.runFromRevit().run(RevitHost.Host.UiApp, If(lic, Licence()), True, "2017")
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    <Fact>
    Public Sub AboutButtonsOpenTheLicenceAndLibraryDialogs()
        Dim net = Path.Combine(tmp, "net")
        Directory.CreateDirectory(net)
        ' One seat entry in the floating licence file, which the viewer later shows three levels
        ' down its tree.
        IO.File.WriteAllText(Path.Combine(net, "qlmFloating.xml"), "<licenses><seat user=""ann""/></licenses>")
        ' The folder picker opens on the desktop folder, which is the licence share here.
        IO.File.WriteAllText(Path.Combine(tmp, "config", "user-dirs.dirs"), "XDG_DESKTOP_DIR=""" & net & """" & vbLf)
        ' One search by the current account and one by another; the searches dialog is expected to
        ' list only the first.
        Sql("INSERT INTO SearchData (UserName, SearchString, Date) VALUES (@0, 'door', '2026-12-01'), ('ann', 'chair', '2026-12-02')", Me_)
        ' A family under tmp/lib, whose folder the alternate-paths grid shows as its first row.
        Family("Door", "Indexed", Nothing)
        ' One stored alternate path, shown after the library folder.
        Sql("INSERT INTO AltPaths (AltPathID, AltPathStr) VALUES ('a1', '/mnt/old')")
        Dim shown As New List(Of String)
        OnAbout(Sub(a)
                    WhenShown(Of AlraLix.frm_LicenseForm)(Sub(l)
                                                             For Each b In {"btn_SingleLic", "Btn_NetworkLic"}
                                                                 Try
                                                                     ' Each licence button is pressed and the form
                                                                     ' checked still open; an exception is recorded by
                                                                     ' type name instead of failing the test.
                                                                     Find(Of Button)(l, b).PerformClick()
                                                                     shown.Add(b & If(l.Visible, ":open", ":closed"))
                                                                 Catch ex As Exception
                                                                     shown.Add(b & ":" & ex.GetType().Name)
                                                                 End Try
                                                             Next
                                                             ' Both answers are set before Button1 is pressed:
                                                             ' the folder picker is confirmed on its first
                                                             ' folder, then the message box that follows.
                                                             Answer("Browse For Folder", "OK", shown)
                                                             Answer(Nothing, "OK", shown)
                                                             Find(Of Button)(l, "Button1").PerformClick()
                                                             l.Close()
                                                         End Sub)
                    ' Each watcher is set before the button that opens its form, as the form comes
                    ' up during the click.
                    Find(Of Button)(a, "Btn_Activate").PerformClick()
                    WhenShown(Of AlraLix.frm_userSearches)(Sub(u)
                                                              shown.AddRange(Find(Of DataGridView)(u, "grid").Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
                                                              u.Close()
                                                          End Sub)
                    Find(Of Button)(a, "ButtonX1").PerformClick()
                    WhenShown(Of AlraLix.frm_LicViewerLte)(Sub(v)
                                                              shown.Add(Find(Of TreeView)(v, "tree").Nodes(0).Nodes(0).Nodes(0).Text)
                                                              v.Close()
                                                          End Sub)
                    Find(Of Button)(a, "ButtonX3").PerformClick()
                    WhenShown(Of AlraLix.frm_altPaths2)(Sub(p)
                                                           Dim g = Find(Of DevComponents.DotNetBar.SuperGrid.SuperGridControl)(p, "SuperGridControl1")
                                                           shown.AddRange(g.PrimaryGrid.Rows.Cast(Of DevComponents.DotNetBar.SuperGrid.GridRow).Select(Function(r) CStr(r.Cells(0).Value)))
                                                           ' Row 1 is the stored path, changed; row 2 is the
                                                           ' grid's new row, which the edit adds.
                                                           EditCell(g, 1, 1, "/mnt/new")
                                                           EditCell(g, 2, 1, "/mnt/added")
                                                           ' The Delete key on a selected row removes it; on the common path it is refused.
                                                           Dim deleteKey = Sub() GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {New KeyEventArgs(Keys.Delete)})
                                                           ' The second click leaves row 2 selected, so Delete
                                                           ' removes the row just added.
                                                           Click(g.Rows(0), 1)
                                                           Click(g.Rows(2), 1)
                                                           deleteKey()
                                                           ' Row 0 is the library folder; Delete on it is
                                                           ' refused with an "Error" box, answered here.
                                                           Click(g.Rows(0), 1)
                                                           Answer("Error", "OK", shown)
                                                           deleteKey()
                                                           ' Expected two rows left, the library folder first.
                                                           shown.Add(g.PrimaryGrid.Rows.Count & " rows, " & CStr(DirectCast(g.PrimaryGrid.Rows(0), DevComponents.DotNetBar.SuperGrid.GridRow).Cells(0).Value))
                                                           p.Close()
                                                       End Sub)
                    Find(Of Button)(a, "ButtonX4").PerformClick()
                    WhenShown(Of AlraLix.frm_FLReleaseOptions)(Sub(o)
                                                                  Dim inactive = Find(Of NumericUpDown)(o, "IntegerInput1")
                                                                  Dim threshold = Find(Of NumericUpDown)(o, "IntegerInput2")
                                                                  ' The values as loaded, expected "30/80"; 45 and 85
                                                                  ' are then saved into Col5 and Col6.
                                                                  shown.Add(inactive.Value & "/" & threshold.Value)
                                                                  inactive.Value = 45
                                                                  threshold.Value = 85
                                                                  Find(Of Button)(o, "ButtonX1").PerformClick()
                                                              End Sub)
                    Find(Of Button)(a, "ButtonX5").PerformClick()
                    ' ButtonX5 leaves the About form open; ButtonX2 closes it, so the entries read
                    ' True then False.
                    shown.Add(a.Visible.ToString())
                    Find(Of Button)(a, "ButtonX2").PerformClick()
                    shown.Add(a.Visible.ToString())
                End Sub, Licence(floating:="True"))
        Assert.Equal({"btn_SingleLic:open", "Btn_NetworkLic:open", "Browse For Folder", "message", "door", "user = ann", Path.Combine(tmp, "lib"), "/mnt/old", "Error", "2 rows, " & Path.Combine(tmp, "lib"), "30/80", "True", "False"}, shown)
        ' Separators become backslashes on both sides, so the stored path compares equal whichever
        ' kind it uses; the activation key stays empty.
        Assert.Equal("|" & Path.Combine(net, "qlmFloating.xml").Replace("/", "\"), Sql("SELECT TRIM(ActivationKey) || '|' || REPLACE(TRIM(FloatingXMLLocation), '/', '\') FROM Settings"))
        ' Only the edited path is left; the added row was deleted.
        Assert.Equal({"/mnt/new"}, {CStr(Sql("SELECT group_concat(TRIM(AltPathStr)) FROM AltPaths"))})
        Assert.Equal("45|85", Sql("SELECT Col5 || '|' || Col6 FROM Settings"))
    End Sub
    Private Shared Function Gates(a As Form) As String
        ' GroupPanel1 and ButtonX1 are judged by Enabled, Btn_Activate and ButtonX3 by Visible; a
        ' User's form gives "GroupPanel1-,ButtonX1+,Btn_Activate-,ButtonX3-".
        Return String.Join(",", {"GroupPanel1", "ButtonX1"}.Select(Function(n) n & If(Find(Of Control)(a, n).Enabled, "+", "-")).Concat(
                                {"Btn_Activate", "ButtonX3"}.Select(Function(n) n & If(Find(Of Control)(a, n).Visible, "+", "-"))))
    End Function

    ''' <summary>
    ''' Three cases: an Admin, a User and no row; only where the switch is enabled does the flip
    ''' change ShowFamCount from "True" to "False".
    ''' </summary>
    <Theory>
    <InlineData("Admin", "False")>
    <InlineData("User", "True")>
    <InlineData(Nothing, "False")>
    Public Sub ExtCmdAboutShowsTheRefusedLicenceAndOnlyAnAdminChangesGlobalSettings(role As String, famCount As String)
        ' With no row, the user is the one the manager adds as Admin.
        If role IsNot Nothing Then Sql("INSERT INTO Users (UserID, UserName, UserType) VALUES ('me', @0, @1)", Me_, role)
        Dim shown As New List(Of String)
        ' An error the window shows is answered, and seen.
        Answer(Nothing, "OK", shown)
        OnManager(Sub(f)
                      WhenShown(Of AlraLix.Frm_About)(Sub(a)
                                                          shown.AddRange({"Label1", "LicInfo_LType", "LicInfo_DaysLeft", "LicInfo_IVersion", "LicInfo_SVersion"}.Select(Function(n) Find(Of Control)(a, n).Text))
                                                          shown.Add(Gates(a))
                                                          ' A click reaches the switch only where it is enabled.
                                                          Dim sw = Find(Of DevComponents.DotNetBar.Controls.SwitchButton)(a, "SwitchButton_FamiliesCount")
                                                          ' A disabled switch is left alone, so for a User the
                                                          ' stored value stays "True".
                                                          If sw.Enabled Then sw.Value = Not sw.Value
                                                          a.Close()
                                                      End Sub)
                      SelectTab(f, "About/Settings")
                  End Sub, command:=True)
        Dim ver = GetType(AlraLix.extCmd).Assembly.GetName().Version.ToString()
        ' VB compares Nothing as an empty string, so the no-row case takes the Admin gates.
        Dim gate = If(role <> "User", "GroupPanel1+,ButtonX1+,Btn_Activate+,ButtonX3+", "GroupPanel1-,ButtonX1+,Btn_Activate-,ButtonX3-")
        ' Through extCmd the form shows unregistered, 0 days and the extCmd assembly's version as
        ' both versions.
        Assert.Equal({"Family Browser Pro", "Unregistered Version", "0", ver, ver, gate}, shown)
        Assert.Equal(famCount, Sql("SELECT ShowFamCount FROM Settings"))
    End Sub

    <Fact>
    Public Sub NonAdminGetsGlobalSettingsAndLicenceButtonsLocked()
        Dim gate = ""
        ' A User role in the licence locks the same gates as a User row in the database.
        OnAbout(Sub(a) gate = Gates(a), Licence("User"))
        Assert.Equal("GroupPanel1-,ButtonX1+,Btn_Activate-,ButtonX3-", gate)
    End Sub

    <Fact>
    Public Sub OfflineDatabaseLocksGlobalSettingsAndKeepsPersonalOnesInTheCache()
        ' The cache holds this user's copy of the shared database.
        Using c As New SQLiteConnection("Data Source=" & Path.Combine(dbDir, "cache", "FBDB2017.db"))
            c.Open()
            ' The cache copy is built from the same template plus the current account as Admin
            ' with the favourites tab off; @0 binds in the appended INSERT.
            Using cmd As New SQLiteCommand(IO.File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FBDB.sql")) &
                                           "INSERT INTO Users (UserID, UserName, UserType) VALUES ('me', @0, 'Admin'); INSERT INTO userSettings (userID, ShowFavTab) VALUES ('me', 'False');", c)
                cmd.Parameters.AddWithValue("@0", Me_)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Dim gate = ""
        OnManager(Sub(f)
                      ' The shared database goes offline while the manager is open.
                      IO.File.Move(Path.Combine(dbDir, "FBDB2017.db"), Path.Combine(dbDir, "away.db"))
                      WhenShown(Of AlraLix.Frm_About)(Sub(a)
                                                          gate = Gates(a)
                                                          ' The personal switch is still set; the test expects
                                                          ' it saved to the cache copy.
                                                          Find(Of DevComponents.DotNetBar.Controls.SwitchButton)(a, "SwitchButton_FavouritesTab").Value = True
                                                          a.Close()
                                                      End Sub)
                      SelectTab(f, "About/Settings")
                  End Sub)
        ' With the shared database gone every gate is locked, ButtonX1 too.
        Assert.Equal("GroupPanel1-,ButtonX1-,Btn_Activate-,ButtonX3-", gate)
        Using c As New SQLiteConnection("Data Source=" & Path.Combine(dbDir, "cache", "FBDB2017.db"))
            c.Open()
            Assert.Equal("True", New SQLiteCommand("SELECT ShowFavTab FROM userSettings WHERE userID = 'me'", c).ExecuteScalar())
        End Using
    End Sub

    <Fact>
    Public Sub DemotingYourselfAsksFirstAndNoKeepsYouAdmin()
        ' Two Admins, so demoting the other leaves the current account Admin and asks nothing.
        Sql("INSERT INTO Users (UserID, UserName, UserType) VALUES ('me', @0, 'Admin'), ('u1', 'alice', 'Admin')", Me_)
        Dim asked As New List(Of String)
        OnManager(Sub(f)
                      SelectTab(f, "User Manager")
                      Dim grid = Find(Of DataGridView)(f, "DataGridView1")
                      EditCell(grid, grid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.HeaderCell.Value = "alice").Index, 0, "User")
                      ' Set only after the first edit, so the one recorded warning belongs to the
                      ' self-demotion.
                      Answer("Warning", "No", asked)
                      EditCell(grid, grid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.HeaderCell.Value = Me_).Index, 0, "User")
                  End Sub)
        Assert.Equal({"Warning"}, asked)
        ' UserID descending puts 'u1' before 'me', so "User|Admin" reads as the other user demoted
        ' and the current account still Admin.
        Assert.Equal("User|Admin", Sql("SELECT group_concat(UserType, '|') FROM (SELECT UserType FROM Users ORDER BY UserID DESC)"))
    End Sub
End Class
