Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Xunit

Public Class ReloadEventTests
    ''' <summary>
    ''' Each call makes its own directory under the temp folder, named by a fresh GUID, so asking
    ''' twice for the same family name gives two different full paths.
    ''' </summary>
    Private Shared Function FamilyFile(name As String) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "FBR2Tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim file = Path.Combine(dir, name & ".rfa")
        IO.File.WriteAllText(file, "family")
        Return file
    End Function

    Private Shared Function FamiliesNamed(name As String) As Integer
        ' Counts families in the host's active document whose name matches exactly; zero means the
        ' load did not happen.
        Return RevitHost.Host.UiApp.ActiveUIDocument.Document.Elements.OfType(Of Family)().Count(Function(f) f.Name = name)
    End Function

    <Fact>
    Public Sub RaisingTheReloadEventLoadsTheFamilyIntoTheOpenDocument()
        Dim handler As New FBR2.ExtEvent_reloadFam With {.famPath = FamilyFile("Reload Door A")}
        UIApplication.Running = RevitHost.Host.UiApp
        ' The count is checked straight after Raise returns, so the test expects the family to be
        ' loaded by then.
        Assert.Equal(ExternalEventRequest.Accepted, ExternalEvent.Create(handler).Raise())
        Assert.Equal(1, FamiliesNamed("Reload Door A"))
    End Sub

    <Fact>
    Public Sub ReloadingAFamilyAlreadyInTheDocumentKeepsOneCopyFromTheNewFile()
        Dim handler As New FBR2.ExtEvent_reloadFam With {.famPath = FamilyFile("Reload Door B")}
        handler.Execute(RevitHost.Host.UiApp)
        ' The same name lands in a new directory, so only the path changes between the two loads.
        handler.famPath = FamilyFile("Reload Door B")
        handler.Execute(RevitHost.Host.UiApp)
        ' Single throws if the reload left zero or two families with this name.
        Dim fam = RevitHost.Host.UiApp.ActiveUIDocument.Document.Elements.OfType(Of Family)().Single(Function(f) f.Name = "Reload Door B")
        Assert.Equal(handler.famPath, fam.FamilyPath)
    End Sub
End Class
