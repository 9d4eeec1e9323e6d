Imports System.Data.SQLite
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.DotNetBar.SuperGrid
Imports Xunit

' The user manager's jobs on frm_Main, each on its own database made from db/FBDB.sql: the signed-in
' user (an admin), alice (a user in Engineers, with settings) and bob (a user with a favourite and a
' tag), and two user groups. The database is made afresh at one path in a folder kept between runs, which
' also holds the user's settings (and stays, as Mono's file dialog remembers it as its last folder); each test has
' a working folder of its own. The form is opened on the database as a user does, by File > Connect to
' Database the first time, then by the remembered database.
Public Class UserManagerTests
    Implements IDisposable

    Private Shared ReadOnly SettingsFolder As String = Path.Combine(Path.GetTempPath(), "SYVOTROUserPro.Tests")
    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "SYVOTROUserPro.Tests." & Guid.NewGuid().ToString("N"))
    Private ReadOnly db As String = Path.Combine(SettingsFolder, "family.db")
    Private ReadOnly oldDir As String = Environment.CurrentDirectory
    Private form As SYVOTRO_UserPro.frm_Main

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", SettingsFolder)
        ' Mono's file dialog starts in the desktop folder when it has no last folder: one that exists.
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", SettingsFolder)
        Directory.CreateDirectory(tmp)
        Directory.CreateDirectory(SettingsFolder)
        Environment.CurrentDirectory = tmp
        MakeDatabase()
    End Sub

    Private Sub MakeDatabase()
        File.Delete(db)
        Using c As New SQLiteConnection("Data Source=" & db)
            c.Open()
            Using cmd As New SQLiteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FBDB.sql")) &
                "INSERT INTO Users (UserID, UserName, UserType) VALUES ('u1', @me, 'Admin'), ('u2', 'alice', 'User'), ('u3', 'bob', 'User');
                 INSERT INTO UserGroups (UserGroupID, UserGroupName, UserGroupOrder) VALUES ('g1', 'Architects', '0'), ('g2', 'Engineers', '1');
                 INSERT INTO UserGroupItems (UserGroupItemsID, UserID, UserGroupID, UserGroupOrder) VALUES ('i1', 'u1', 'g1', '0'), ('i2', 'u2', 'g2', '0');
                 INSERT INTO userSettings (userID, tabOrentation, iconSize, ShowFavTab) VALUES ('u2', 'Right', '16', 'False');
                 INSERT INTO Favourites (FamilyID, UserName) VALUES ('f1', 'bob');
                 INSERT INTO Tags (FamilyID, Tag, TagID, UserName) VALUES ('f1', 'oak', 't1', 'bob');", c)
                cmd.Parameters.AddWithValue("@me", Environment.UserName)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing AndAlso Not form.IsDisposed Then form.Close()
        Environment.CurrentDirectory = oldDir
        Try
            Directory.Delete(tmp, True)
        Catch
        End Try
    End Sub

    ' Lets the forms run until the condition holds or 10 seconds have passed.
    Private Shared Function RunUntil(done As Func(Of Boolean)) As Boolean
        Dim deadline = DateTime.Now.AddSeconds(10)
        While Not done() AndAlso DateTime.Now < deadline
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return done()
    End Function

    ''' <summary>Once another form of type T shows, runs the action on it (it may close it).</summary>
    Private Shared Function WhenShown(Of T As Form)(act As Action(Of T)) As System.Windows.Forms.Timer
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso Not TypeOf x Is SYVOTRO_UserPro.frm_Main)
                                   If f Is Nothing Then Return
                                   timer.Stop()
                                   act(f)
                               End Sub
        timer.Start()
        Return timer
    End Function

    Private Function Find(Of T As Control)(name As String) As T
        Return DirectCast(form.Controls.Find(name, True).Single(), T)
    End Function

    Private Function Status() As String
        Return Find(Of MetroStatusBar)("MetroStatusBar1").Items(0).Text
    End Function

    Private Function Grid() As SuperGridControl
        Return Find(Of SuperGridControl)("SuperGridControl1")
    End Function

    Private Function Shown() As Boolean
        form = New SYVOTRO_UserPro.frm_Main()
        form.Show()
        Return RunUntil(Function() Status() <> "FETCHING DATA")
    End Function

    ''' <summary>File > Connect to Database, picking the database in the file dialog (which may first
    ''' say that the folder it last showed is gone: that box is answered OK).</summary>
    Private Sub Connect()
        Using picker As New System.Windows.Forms.Timer With {.Interval = 300}
            AddHandler picker.Tick, Sub()
                                        For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso x IsNot form).ToList()
                                            Dim all = Descendants(dialog)
                                            Dim buttons = all.OfType(Of Button)().ToDictionary(Function(b) b.Text.Replace("&", ""))
                                            If buttons.ContainsKey("Open") Then
                                                all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = db
                                                buttons("Open").PerformClick()
                                            ElseIf buttons.ContainsKey("OK") Then
                                                buttons("OK").PerformClick()
                                            End If
                                        Next
                                    End Sub
            picker.Start()
            Find(Of MetroShell)("MetroShell1").Items.OfType(Of MetroAppButton)().Single().SubItems.Single(Function(i) i.Text = "Connect to Database").PerformClick()
        End Using
        Assert.True(RunUntil(Function() Status() = "READY"), Status())
    End Sub

    Private Shared Function Descendants(c As Control) As List(Of Control)
        Dim all As New List(Of Control)
        For Each child As Control In c.Controls
            all.Add(child)
            all.AddRange(Descendants(child))
        Next
        Return all
    End Function

    Private Sub Open()
        Shown()
        If Status() = "CONNECT TO DATABASE FILE" Then Connect()
        Assert.Equal("READY", Status())
    End Sub

    Private Function Rows(sql As String) As List(Of String)
        Dim result As New List(Of String)
        Using c As New SQLiteConnection("Data Source=" & db)
            c.Open()
            Using cmd As New SQLiteCommand(sql, c), r = cmd.ExecuteReader()
                While r.Read()
                    result.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) r.GetValue(i).ToString().Trim())))
                End While
            End Using
        End Using
        Return result
    End Function

    ''' <summary>The grid's view row whose first data cell shows the text.</summary>
    Private Function ViewRow(text As String, Optional after As Integer = -1) As DataGridViewRow
        Return Grid().Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Index > after AndAlso Convert.ToString(r.Cells(1).Value) = text)
    End Function

    ''' <summary>Picks the item in the open combo editor's list, as a click on it does.</summary>
    Private Sub Pick(item As String)
        Dim combo = DirectCast(Grid().EditingControl, ComboBox)
        combo.SelectedItem = item
        GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(combo, {EventArgs.Empty})
        combo.DroppedDown = False
    End Sub

    Private Function UserRow(name As String) As GridRow
        Return Grid().PrimaryGrid.Rows.OfType(Of GridRow)().Single(Function(r) CStr(r.Cells(0).Value) = name)
    End Function

    <Fact>
    Public Sub ConnectingRemembersTheDatabaseAndTheNextStartLoadsIt()
        File.Delete(db)
        Assert.True(Shown())
        Assert.Equal("CONNECT TO DATABASE FILE", Status())
        Assert.Equal("User Manager : No DB Found", form.Text)
        MakeDatabase()
        Connect()
        Assert.Contains(Directory.GetFiles(SettingsFolder, "user.config", SearchOption.AllDirectories), Function(f) File.ReadAllText(f).Contains(db))
        form.Close()
        Assert.True(Shown())
        Assert.True(RunUntil(Function() Status() = "READY"))
        Assert.Equal("User Manager : " & db, form.Text)
        Assert.Equal({Environment.UserName & "|Admin", "alice|User", "bob|User"}, Grid().PrimaryGrid.Rows.OfType(Of GridRow)().Select(Function(r) r.Cells(0).Value & "|" & r.Cells(1).Value))
    End Sub

    <Fact>
    Public Sub UserTypesAreWrittenButYouCannotDemoteYourself()
        Open()
        ' A click selects alice's type and writes nothing; a second click opens its list on her own
        ' type, and Escape closes it writing nothing.
        Click(ViewRow("alice"), 2)
        Click(ViewRow("alice"), 2)
        Assert.Equal("User", Grid().EditingControl.Text)
        GetType(DataGridView).GetMethod("ProcessDialogKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Grid(), {Keys.Escape})
        Assert.Equal({"alice|User"}, Rows("SELECT UserName, UserType FROM Users WHERE UserID = 'u2'"))
        Click(ViewRow("alice"), 2)
        Pick("Admin")
        Assert.Equal({"alice|Admin"}, Rows("SELECT UserName, UserType FROM Users WHERE UserID = 'u2'"))
        ' bob's list opens on his own type, not on the last pick, and leaving it writes nothing.
        Click(ViewRow("bob"), 2)
        Click(ViewRow("bob"), 2)
        Assert.Equal("User", Grid().EditingControl.Text)
        Click(ViewRow(Environment.UserName), 2)
        Assert.Equal({"bob|User"}, Rows("SELECT UserName, UserType FROM Users WHERE UserID = 'u3'"))
        Dim caption As String = Nothing
        Using WhenShown(Of Form)(Sub(box)
                                     caption = box.Text
                                     box.Close()
                                 End Sub)
            Click(ViewRow(Environment.UserName), 2)
            Pick("User")
        End Using
        Assert.Equal("Error.", caption)
        Assert.True(RunUntil(Function() CStr(ViewRow(Environment.UserName).Cells(2).Value) = "Admin"))
        Assert.Equal({"Admin"}, Rows("SELECT UserType FROM Users WHERE UserID = 'u1'"))
    End Sub

    <Fact>
    Public Sub ExpandingAUserShowsItsSettingsAndGroupsAndEditsWriteThem()
        Open()
        Grid().ToggleRow(UserRow("alice"))
        Assert.Equal({"User Settings", "Group Collections"}, UserRow("alice").Rows.OfType(Of GridPanel)().Select(Function(p) p.Caption.Text))
        Dim settings = ViewRow("Tab Orentation")
        Assert.Equal({"Right", "16", "False"}, Enumerable.Range(1, 3).Select(Function(i) CStr(Grid().Rows(settings.Index + 1).Cells(i).Value)))
        Dim groups = ViewRow("Architects")
        Assert.Equal("Engineers", groups.Cells(2).Value)
        Dim memberships = Grid().Rows(groups.Index + 1)
        Assert.Equal({"False", "True"}, {memberships.Cells(1).Value, memberships.Cells(2).Value})

        ' The icon size is typed in; the memberships are picked from their lists.
        Click(Grid().Rows(settings.Index + 1), 2)
        Click(Grid().Rows(settings.Index + 1), 2)
        Grid().EditingControl.Text = "48"
        For Each item In {"True", "False"}
            Dim col = If(item = "True", 1, 2)
            Click(memberships, col)
            Click(memberships, col)
            Pick(item)
        Next
        Assert.Equal({"Right|48|False"}, Rows("SELECT tabOrentation, iconSize, ShowFavTab FROM userSettings WHERE userID = 'u2'"))
        Assert.Equal({"g1|0"}, Rows("SELECT UserGroupID, UserGroupOrder FROM UserGroupItems WHERE UserID = 'u2'"))
    End Sub

    <Fact>
    Public Sub DeleteSelectedUsersRemovesTheirRowsWithProgress()
        Open()
        ViewRow("alice").Selected = True
        ViewRow("bob").Selected = True
        Find(Of ButtonX)("ButtonX3").PerformClick()
        Dim bar = Find(Of Controls.ProgressBarX)("ProgressBarItem1")
        Assert.True(RunUntil(Function() Status() = "READY" AndAlso Not bar.Visible))
        Assert.Equal(100, bar.Value)
        Assert.Equal({Environment.UserName}, Rows("SELECT UserName FROM Users"))
        Assert.Equal({"u1"}, Rows("SELECT UserID FROM UserGroupItems"))
        Assert.Empty(Rows("SELECT * FROM userSettings"))
        Assert.Empty(Rows("SELECT FamilyID FROM Favourites UNION ALL SELECT FamilyID FROM Tags"))
        Assert.Equal({Environment.UserName}, Grid().PrimaryGrid.Rows.Where(Function(r) r.Visible).Select(Function(r) CStr(DirectCast(r, GridRow).Cells(0).Value)))
    End Sub

    <Fact>
    Public Sub AddSelectedUsersAddsThePickedAccountsToEveryGroupAgainInTheSameSession()
        Open()
        Connect()
        Dim listed As New List(Of Integer)
        For Each name In {"carol", "dave"}
            Using WhenShown(Of AlraLix.frm_EnvironUsers)(
                Sub(picker)
                    Dim pickerGrid = DirectCast(picker.Controls.Find("SuperGridControl1", True).Single(), SuperGridControl)
                    ' WMI gives no accounts under Mono: an account is listed here as the picker lists them.
                    listed.Add(pickerGrid.PrimaryGrid.Rows.Count)
                    pickerGrid.PrimaryGrid.Rows.Add(New GridRow(New Object() {name}) With {.Tag = name, .ShowCheckBox = True})
                    Click(pickerGrid.Rows(0), 2)
                    DirectCast(picker.Controls.Find("ButtonX2", True).Single(), ButtonX).PerformClick()
                    picker.Close()
                End Sub)
                Find(Of ButtonX)("ButtonX4").PerformClick()
            End Using
        Next
        Assert.Equal({0, 0}, listed)
        Assert.Equal({"carol|Admin", "dave|Admin"}, Rows("SELECT UserName, UserType FROM Users WHERE UserName IN ('carol', 'dave') ORDER BY 1"))
        Assert.Equal({"carol|g1", "carol|g2", "dave|g1", "dave|g2"}, Rows("SELECT u.UserName, i.UserGroupID FROM UserGroupItems i JOIN Users u ON u.UserID = i.UserID WHERE u.UserName IN ('carol', 'dave') ORDER BY 1, 2"))
        Assert.Contains(Grid().PrimaryGrid.Rows.OfType(Of GridRow)(), Function(r) CStr(r.Cells(0).Value) = "dave")
    End Sub

    <Fact>
    Public Sub HelpOpensTheGuideAndCloseReleasesTheDatabase()
        Open()
        ' Mono runs a web address as a file of that name from the working folder: a stand-in browser there.
        Dim started = Path.Combine(tmp, "started.txt")
        File.WriteAllText(Path.Combine(tmp, "browser.sh"), "#!/bin/sh" & vbLf & "echo ""$0"" > '" & started & "'" & vbLf)
        Process.Start(New ProcessStartInfo("install", "-D -m 755 browser.sh 'http:/www.familybrowser-help.example/Family_Browser:User_Guide#User_Manager_Pro'") With {.UseShellExecute = False}).WaitForExit()
        Find(Of MetroShell)("MetroShell1").PerformHelpButtonClick()
        Assert.True(RunUntil(Function() File.Exists(started) AndAlso File.ReadAllText(started) <> ""))
        Assert.EndsWith("User_Guide#User_Manager_Pro", File.ReadAllText(started).Trim())

        Find(Of ButtonX)("ButtonX2").PerformClick()
        Assert.True(form.IsDisposed)
        Assert.DoesNotContain(db, New DirectoryInfo("/proc/self/fd").GetFiles().Select(Function(f) ReadLink(f.FullName)))
    End Sub

    Private Shared Function ReadLink(path As String) As String
        Dim p = Process.Start(New ProcessStartInfo("readlink", path) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Return p.StandardOutput.ReadToEnd().Trim()
    End Function
End Class
