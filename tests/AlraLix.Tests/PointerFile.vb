Imports System.IO

''' <summary>The manager's database pointer for 2017, dbloc2017.txt in its folder under the common application
''' data (/usr/share under Mono), shared by every start on this machine.</summary>
Friend Module PointerFile

    Friend ReadOnly Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PriraVia", "Family Browser R2")

    ''' <summary>Deletes the pointer, so the manager's next start writes it anew, pointing at the test's own
    ''' folder.</summary>
    Friend Sub Clear()
        If Directory.Exists(Folder) Then File.Delete(Path.Combine(Folder, "dbloc2017.txt"))
    End Sub
End Module
