Imports System.Data.SQLite
Imports System.IO
Imports System.Windows.Forms
Imports Xunit

' The settings command, run as Revit runs it, on its own template database made from db/FBDB.sql in a
' temporary folder (the user's application-data folder and the working folder point there).
Public Class SettingsCommandTests
    Implements IDisposable

    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "fbr2-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly oldDir As String = Environment.CurrentDirectory
    Private ReadOnly dbFile As String = Path.Combine(tmp, "config", "TORBEFEN R2", "2017", "FBDB2017.db")

    Public Sub New()
        Directory.CreateDirectory(Path.GetDirectoryName(dbFile))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(tmp, "config"))
        Environment.CurrentDirectory = tmp
        ClearPointer()
        Using c As New SQLiteConnection("Data Source=" & dbFile)
            c.Open()
            Using cmd As New SQLiteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FBDB.sql")), c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = oldDir
        ClearPointer()
        Try
            Directory.Delete(tmp, True)
        Catch
        End Try
    End Sub

    ''' <summary>Deletes the manager's database pointer for 2017 (in its folder under the common application
    ''' data, /usr/share under Mono), so the command writes it anew, pointing at this test's folder.</summary>
    Private Shared Sub ClearPointer()
        Dim pointer = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PriraVia", "Family Browser R2", "dbloc2017.txt")
        If File.Exists(pointer) Then File.Delete(pointer)
    End Sub

    <Fact>
    Public Sub TheSettingsCommandOpensTheManagerOnTheDatabase()
        Dim shown As String = Nothing
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   ' The first window shown is the manager, or the message of a failure: either is closed.
                                   Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible)
                                   If f Is Nothing Then Return
                                   timer.Stop()
                                   If f.GetType().FullName = "AlraLix.FBManUC" Then shown = f.Controls.Find("TextBoxDBLoc", True).Single().Text
                                   f.Close()
                               End Sub
        timer.Start()
        Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, RevitHost.Host.RunCommand(New FBR2.ExtCmd_Settings()))
        timer.Dispose()
        Assert.EndsWith("TORBEFEN R2/2017", If(shown, "").Replace("\", "/"))
        Using c As New SQLiteConnection("Data Source=" & dbFile)
            c.Open()
            Using cmd As New SQLiteCommand("SELECT COUNT(*) FROM Users WHERE UserName = @n", c)
                cmd.Parameters.AddWithValue("@n", Environment.UserName)
                Assert.Equal(1L, CLng(cmd.ExecuteScalar()))
            End Using
        End Using
    End Sub
End Class
