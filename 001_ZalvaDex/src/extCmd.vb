' Defines a Revit external command that gets the running UI application and the folder holding its
' own assembly, then reports success to Revit.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports System.IO
Imports System.Reflection

''' <summary>
''' With manual transaction mode, Revit opens no transaction, so any model edit must start its own.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class extCmd
    Implements Autodesk.Revit.UI.IExternalCommand

        Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

            Dim uiApp As UIApplication = commandData.Application
            Dim location As String = Assembly.GetExecutingAssembly().Location
            ' This strips the file name, leaving the folder the add-in was loaded from.
            Dim path As String = System.IO.Path.GetDirectoryName(location)

            Return Result.Succeeded
        End Function
End Class
