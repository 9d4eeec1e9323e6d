Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class ExtEvent_ExtractPartAtom
    Implements IExternalEventHandler
    ''' <summary>
    ''' Set this to the family file path before raising the external event; Execute reads it when
    ''' Revit runs the handler.
    ''' </summary>
    Public famPath As String = ""

    Public Sub New()

    End Sub

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim xmlWriteToPath As String = IO.Path.GetFileNameWithoutExtension(famPath) & ".xml"
        ' The XML is named after the family file, so Door.rfa gives Door.xml, written under a
        ' Revit-version folder in roaming application data.
        app.ActiveUIDocument.Document.Application.ExtractPartAtomFromFamilyFile(famPath, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\dashboard\mined\" & xmlWriteToPath)
        ' Tmr_DataMine starts only after extraction returns; an exception in extraction leaves it
        ' unstarted.
        Tmr_DataMine.Start()
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName

    End Function
End Class
