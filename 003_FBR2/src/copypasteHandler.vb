Imports Autodesk.Revit.DB

''' <summary>
''' Answers the duplicate type names question of a copy between documents: the types already in the
''' destination document are used, so no dialog stops the drop.
''' </summary>
Public Class copypasteHandler
    Implements IDuplicateTypeNamesHandler

    Public Function OnDuplicateTypeNamesFound(args As DuplicateTypeNamesHandlerArgs) As DuplicateTypeAction Implements IDuplicateTypeNamesHandler.OnDuplicateTypeNamesFound
        Return DuplicateTypeAction.UseDestinationTypes
    End Function
End Class
