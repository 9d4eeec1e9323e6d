Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes


Public Class Class1

End Class

''' <summary>
''' With manual transaction mode, Revit opens no transaction for this command, so any model change
''' made from the dialog must start and commit its own Transaction.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class extCmd
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim uiapp As UIApplication = commandData.Application
        Dim assemblypathname As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        Dim assemblydirectoryname As String = System.IO.Path.GetDirectoryName(assemblypathname)
        ' run sets the add-in folder and the version, opens the database and shows the manager; it
        ' blocks until the dialog closes, so Succeeded is returned only afterwards, whatever happened
        ' inside it.
        Call New runFromRevit().run(uiapp, FBLicInfo, False, uiapp.Application.VersionNumber)
        Return Result.Succeeded
    End Function
End Class
