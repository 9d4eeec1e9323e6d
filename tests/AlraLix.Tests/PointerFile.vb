Imports System.IO
Imports System.Windows.Forms

''' <summary>The manager's database pointer for 2017, dbloc2017.txt in its folder under the common application
''' data (/usr/share under Mono), shared by every start on this machine.</summary>
Friend Module PointerFile

    Private ReadOnly Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PriraVia", "Family Browser R2")

    ''' <summary>Deletes the pointer, so the manager's next start writes it anew, pointing at the test's own
    ''' folder. Where the manager never ran, its first start makes the folder and overwrites the per-user
    ''' databases with the template: that start is made first, through About, in a folder of its own.</summary>
    Friend Sub Clear()
        If Not Directory.Exists(Folder) Then
            Dim config = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath(), "alralix-first-" & Guid.NewGuid().ToString("N")))
            Using timer As New Timer With {.Interval = 300}
                AddHandler timer.Tick, Sub() Application.OpenForms.OfType(Of AlraLix.Frm_About)().FirstOrDefault(Function(f) f.Visible)?.Close()
                timer.Start()
                Call New AlraLix.runFromRevit().run(RevitHost.Host.UiApp, New List(Of String) From {"Trial", "12", "False", "2.0.1", "2.0.3", "", "", "Admin", "False", "CPU0-user", "False"}, True, "2017")
            End Using
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", config)
        End If
        File.Delete(Path.Combine(Folder, "dbloc2017.txt"))
    End Sub
End Module
