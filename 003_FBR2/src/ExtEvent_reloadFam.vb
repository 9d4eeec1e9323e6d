Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class ExtEvent_reloadFam
    Implements IExternalEventHandler, IFamilyLoadOptions
    ''' <summary>
    ''' Path of the family file to load; set it before raising the event.
    ''' </summary>
    Public famPath As String = ""

    Public Sub New()
        'NA
    End Sub

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        ' Loading a family changes the document, so it runs in its own transaction; if LoadFamily
        ' throws, Commit is skipped and disposal at End Using rolls the transaction back.
        Using rt1 As New Autodesk.Revit.DB.Transaction(app.ActiveUIDocument.Document, "Family Browser Reload")
            rt1.Start()
            ' Me is passed as the load options, so the two callbacks below decide what happens
            ' when the family already exists in the project.
            app.ActiveUIDocument.Document.LoadFamily(famPath, Me, Nothing)
            rt1.Commit()
        End Using
    End Sub

    'IfamilyLoadOptions
    Public Function OnFamilyFound(familyInUse As Boolean, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnFamilyFound
        ' Returning True lets the reload go ahead even when the family is in use;
        ' overwriteParameterValues is left as Revit passed it.
        Return True
    End Function

    Public Function OnSharedFamilyFound(sharedFamily As Family, familyInUse As Boolean, ByRef source As FamilySource, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnSharedFamilyFound
        ' Shared families met during the load are loaded too, with source left as Revit passed it.
        Return True
    End Function

    Public Function GetName() As String Implements IExternalEventHandler.GetName

    End Function
End Class
