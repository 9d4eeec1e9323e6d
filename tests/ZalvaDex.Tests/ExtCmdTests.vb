Imports Autodesk.Revit.UI
Imports Xunit

''' <summary>
''' Runs the ZalvaDex command through the test Revit host, expecting Succeeded.
''' </summary>
Public Class ExtCmdTests
    <Fact>
    Public Sub RunsAsARevitCommandAndSucceeds()
        Assert.Equal(Result.Succeeded, RevitHost.Host.RunCommand(New ZalvaDex.extCmd()))
    End Sub
End Class
