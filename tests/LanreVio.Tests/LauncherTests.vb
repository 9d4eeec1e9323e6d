Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports DevComponents.DotNetBar.Metro
Imports Xunit

' The launcher as Program builds it, run in a working folder of its own. Under Mono the code's Windows paths
' and web addresses are looked up as files in the working folder: stand-in apps, browser and dashboard are put
' there and note in started.txt how they were started. The test host's command line has no "Admin".
Public Class LauncherTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "LanreVio.Tests." & Guid.NewGuid().ToString("N"))
    Private ReadOnly _started As String = Path.Combine(_folder, "started.txt")
    Private ReadOnly _previousFolder As String = Environment.CurrentDirectory
    Private ReadOnly _form As Global.LanreVio.Form3

    Public Sub New()
        Directory.CreateDirectory(_folder)
        Environment.CurrentDirectory = _folder
        _form = New Global.LanreVio.Form3()
        _form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _form.Dispose()
        Environment.CurrentDirectory = _previousFolder
        Directory.Delete(_folder, True)
    End Sub

    Private Function Tiles() As IEnumerable(Of MetroTileItem)
        Return _form.Controls.OfType(Of MetroTilePanel)().Single().Items(0).SubItems.OfType(Of MetroTileItem)()
    End Function

    Private Function Tile(title As String) As MetroTileItem
        Return Tiles().Single(Function(t) t.TitleText = title)
    End Function

    ' Puts an executable stand-in at the path, relative to the working folder and kept as written (backslashes too).
    Private Sub StandIn(file As String)
        System.IO.File.WriteAllText(Path.Combine(_folder, "standin.sh"), "#!/bin/sh" & vbLf & "echo ""$0 $*"" > '" & _started & "'" & vbLf)
        Process.Start(New ProcessStartInfo("install", "-D -m 755 standin.sh '" & file & "'") With {.UseShellExecute = False}).WaitForExit()
    End Sub

    ' Lets the form run until the condition holds or 10 seconds have passed.
    Private Shared Function RunUntil(done As Func(Of Boolean)) As Boolean
        Dim deadline = DateTime.Now.AddSeconds(10)
        While Not done() AndAlso DateTime.Now < deadline
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return done()
    End Function

    Private Function Started() As String
        Assert.True(RunUntil(Function() File.Exists(_started) AndAlso File.ReadAllText(_started) <> ""), "nothing was started")
        Return File.ReadAllText(_started)
    End Function

    <Fact>
    Public Sub OpensWithItsFiveTiles()
        Assert.Equal("Family Browser Apps", _form.Text)
        Assert.Equal({"Multi Tagger", "File Pather", "User Manager Pro", "Version Info", "Home"}, Tiles().Select(Function(t) t.TitleText))
    End Sub

    <Fact>
    Public Sub AnInstalledAppAsksForAnAdminWithoutTheAdminArgument()
        StandIn("C:\Program Files\PriraVia\Family Browser r2\Apps\MultipleTags.exe")
        Dim caption As String = Nothing
        Using closer As New System.Windows.Forms.Timer() With {.Interval = 100}
            AddHandler closer.Tick, Sub()
                                        For Each shown In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot _form).ToList()
                                            caption = shown.Text
                                            shown.Close()
                                        Next
                                    End Sub
            closer.Start()
            Tile("Multi Tagger").PerformClick()
        End Using
        Assert.Equal("Admin permission required", caption)
        Assert.False(File.Exists(_started))
    End Sub

    <Fact>
    Public Sub AnAppThatIsNotInstalledOpensItsGuidePage()
        StandIn("http:/www.priravia-support.com/Family_Browser:User_Guide#File_Pather")
        Tile("File Pather").PerformClick()
        Assert.EndsWith("User_Guide#File_Pather", Started().Trim())
    End Sub

    <Fact>
    Public Sub TheVersionTileShowsBothVersionsRotatesAndOpensTheGuide()
        Dim versionTile = Tile("Version Info")
        Assert.True(RunUntil(Function() versionTile.AutoRotateFramesInterval = 6000))
        Dim installed = GetType(Global.LanreVio.Form3).Assembly.GetName().Version.ToString()
        Assert.Equal("Installed Version: " & installed & vbCrLf & vbCrLf & "Latest Version:     ", versionTile.Text)
        StandIn("http:/www.priravia-support.com/Family_Browser:User_Guide#Current_version.")
        versionTile.PerformClick()
        Assert.EndsWith("User_Guide#Current_version.", Started().Trim())
    End Sub

    <Fact>
    Public Sub HomeStartsTheDashboardWithItsDatabase()
        ' Mono finds the program by its name as written, then runs it with the drive and backslashes turned to a path.
        StandIn("C:\Program Files\PriraVia\Family Browser Dashboard\Dashboard.exe")
        StandIn("C:/Program Files/PriraVia/Family Browser Dashboard/Dashboard.exe")
        Tile("Home").PerformClick()
        Assert.EndsWith("fbdb2018.db", Started().Trim())
    End Sub
End Class
