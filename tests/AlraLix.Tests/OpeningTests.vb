Imports System.Data.SQLite
Imports System.IO
Imports System.Windows.Forms
Imports Xunit

' The manager's two openings, each on its own template database made from db/FBDB.sql in a
' temporary folder (the user's application-data folder and the working folder point there).
<Collection("Manager")>
Public Class OpeningTests
    Implements IDisposable

    ''' <summary>
    ''' Each xUnit test gets its own instance, so each test builds and later deletes a folder of its
    ''' own; the GUID in "N" form is 32 hex digits with no hyphens.
    ''' </summary>
    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "alralix-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Field initializers run before the constructor body, so this captures the working folder
    ''' before the constructor moves it into tmp; Dispose puts it back.
    ''' </summary>
    Private ReadOnly oldDir As String = Environment.CurrentDirectory

    Public Sub New()
        Dim config = Path.Combine(tmp, "config")
        Dim dbDir = Path.Combine(config, "TORBEFEN R2", "2017")
        Directory.CreateDirectory(dbDir)
        ' The variable and the working folder are process-wide, so the class sits in the "Manager"
        ' collection, whose tests xUnit runs one at a time.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", config)
        Environment.CurrentDirectory = tmp
        ' With no pointer, the manager keeps the database it finds for 2017.
        PointerFile.Clear()
        ' SQLite creates the file on first open, and the whole FBDB.sql script, copied beside the
        ' test assembly, runs as one multi-statement command before the manager starts.
        Using c As New SQLiteConnection("Data Source=" & Path.Combine(dbDir, "FBDB2017.db"))
            c.Open()
            Using cmd As New SQLiteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FBDB.sql")), c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The working folder is restored before tmp is removed so later tests don't run inside a
        ' deleted folder; a failed delete is swallowed so a leftover temporary folder never fails
        ' the test.
        Environment.CurrentDirectory = oldDir
        PointerFile.Clear()
        Try
            Directory.Delete(tmp, True)
        Catch
        End Try
    End Sub

    ''' <summary>Starts watching for the form of type T; once it shows, reads it and closes it.</summary>
    Private Shared Function WhenShown(Of T As Form)(read As Action(Of T)) As Timer
        ' A Windows Forms timer ticks on the UI thread only while a message loop runs, here the
        ' loop that runs while the manager's window is up during the call under test.
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   ' A form that exists but isn't shown yet is left for a later
                                   ' tick, 300 ms on.
                                   If f Is Nothing OrElse Not f.Visible Then Return
                                   ' Stopped before reading so a slow read or the close can't let
                                   ' another tick read the same form again.
                                   timer.Stop()
                                   Try
                                       read(f)
                                   Finally
                                       ' The form closes even when read throws, so the call that
                                       ' opened it can end instead of waiting on an open window.
                                       f.Close()
                                   End Try
                               End Sub
        timer.Start()
        Return timer
    End Function

    Private Shared Function Find(f As Form, name As String) As Control
        ' Searches nested controls too; Single throws when the name matches none or several, so a
        ' renamed or duplicated control fails the test at once.
        Return f.Controls.Find(name, True).Single()
    End Function

    Private Function UserRows() As Long
        ' Opens the database afresh after the manager has closed and counts rows for the OS
        ' account name; the tests expect exactly one, so an opening neither leaves the user out
        ' nor adds them twice.
        Using c As New SQLiteConnection("Data Source=" & Path.Combine(tmp, "config", "TORBEFEN R2", "2017", "FBDB2017.db"))
            c.Open()
            Using cmd As New SQLiteCommand("SELECT COUNT(*) FROM Users WHERE UserName = @n", c)
                cmd.Parameters.AddWithValue("@n", Environment.UserName)
                Return CLng(cmd.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>What the manager shows: its tabs, the user from the database, the disk in the folder browser.</summary>
    Private Shared Sub ReadManager(f As AlraLix.FBManUC, seen As List(Of String))
        Dim tabs = DirectCast(Find(f, "SuperTabControl1"), DevComponents.DotNetBar.SuperTabControl)
        seen.AddRange(tabs.Tabs.Where(Function(t) t.Visible).Select(Function(t) t.Text))
        ' With no node selected the null-conditional yields Nothing and the entry is just "user:",
        ' which fails the tests' check for the account name.
        seen.Add("user:" & DirectCast(Find(f, "CT_User"), DevComponents.DotNetBar.Controls.ComboTree).SelectedNode?.Text)
        Dim fv = DirectCast(Find(f, "FolderView1"), LogicNP.FolderViewControl.FolderView)
        seen.AddRange(fv.Nodes.Select(Function(n) "folder:" & n.Path))
        seen.Add("db:" & Find(f, "TextBoxDBLoc").Text)
    End Sub

    ''' <summary>
    ''' Eleven licence values; the About test shows entries 0, 1, 3 and 4 as type, days left and the
    ''' two versions. Being shared and read-only, the same list object can be checked for identity
    ''' after run.
    ''' </summary>
    Private Shared ReadOnly LicenceList As New List(Of String) From {"Trial", "12", "False", "2.0.1", "2.0.3", "", "", "Admin", "False", "CPU0-user", "False"}

    <Fact>
    Public Sub RunOpensTheManagerOnTheDatabase()
        Dim seen As New List(Of String)
        ' The watcher starts before run so it is already ticking when the manager's window comes
        ' up during the call; it fills seen and closes the window.
        Using WhenShown(Of AlraLix.FBManUC)(Sub(f) ReadManager(f, seen))
            Dim back = New AlraLix.runFromRevit().run(RevitHost.Host.UiApp, LicenceList, False, "2017")
            ' Same checks reference identity: run must hand back the very list it was given.
            Assert.Same(LicenceList, back)
        End Using
        Assert.Equal({"Content Manager", "User Manager", "Search Manager", "About/Settings"}, seen.Take(4))
        Assert.Contains("user:" & Environment.UserName, seen)
        Assert.Contains("folder:/", seen)
        ' Backslashes become slashes so the check holds whichever separator the location text
        ' uses; the ending is the 2017 folder the constructor made.
        Assert.Contains(seen, Function(s) s.StartsWith("db:") AndAlso s.Replace("\", "/").EndsWith("TORBEFEN R2/2017"))
        Assert.Equal(1L, UserRows())
    End Sub

    <Fact>
    Public Sub RunWithShowAboutShowsTheLicenceValues()
        Dim shown As New List(Of String)
        Using WhenShown(Of AlraLix.Frm_About)(Sub(f) shown.AddRange({"LicInfo_LType", "LicInfo_DaysLeft", "LicInfo_IVersion", "LicInfo_SVersion"}.Select(Function(n) Find(f, n).Text)))
            Call New AlraLix.runFromRevit().run(RevitHost.Host.UiApp, LicenceList, True, "2017")
        End Using
        ' Entries 0, 1, 3 and 4 of LicenceList, shown unchanged.
        Assert.Equal({"Trial", "12", "2.0.1", "2.0.3"}, shown)
    End Sub

    <Fact>
    Public Sub ExtCmdOpensTheSameManagerAsARevitCommand()
        Dim seen As New List(Of String)
        Using WhenShown(Of AlraLix.FBManUC)(Sub(f) ReadManager(f, seen))
            Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, RevitHost.Host.RunCommand(New AlraLix.extCmd()))
        End Using
        Assert.Contains("user:" & Environment.UserName, seen)
        Assert.Contains("folder:/", seen)
        Assert.Equal(1L, UserRows())
    End Sub

    <Fact>
    Public Sub TheFirstStartOnTheMachineKeepsTheDatabaseAlreadyThere()
        Using c As New SQLiteConnection("Data Source=" & Path.Combine(tmp, "config", "TORBEFEN R2", "2017", "FBDB2017.db"))
            c.Open()
            ' A marker row put into the template before the manager starts; a fresh copy replacing
            ' the file would lose it.
            Call New SQLiteCommand("INSERT INTO UserGroups (UserGroupID, UserGroupName, UserGroupOrder) VALUES ('kept', 'Kept', 0)", c).ExecuteNonQuery()
        End Using
        ' Removing the whole pointer folder, not only dbloc2017.txt, gives the state of a machine
        ' on which the manager never started.
        Directory.Delete(PointerFile.Folder, True)
        Dim seen As New List(Of String)
        Using WhenShown(Of AlraLix.FBManUC)(Sub(f) ReadManager(f, seen))
            Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, RevitHost.Host.RunCommand(New AlraLix.extCmd()))
        End Using
        Assert.Contains(seen, Function(s) s.StartsWith("db:") AndAlso s.Replace("\", "/").EndsWith("TORBEFEN R2/2017"))
        Using c As New SQLiteConnection("Data Source=" & Path.Combine(tmp, "config", "TORBEFEN R2", "2017", "FBDB2017.db"))
            c.Open()
            ' One marker row means the file under the 2017 folder is the one seeded here, kept
            ' rather than overwritten.
            Assert.Equal(1L, CLng(New SQLiteCommand("SELECT COUNT(*) FROM UserGroups WHERE UserGroupID = 'kept'", c).ExecuteScalar()))
        End Using
    End Sub
End Class
