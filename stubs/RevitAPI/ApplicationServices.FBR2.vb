' Stand-in for the open documents of Autodesk.Revit.ApplicationServices (see Attributes.vb).
Namespace Autodesk.Revit.ApplicationServices

    Partial Public Class Application
        ''' <summary>The documents open in the application.</summary>
        Public ReadOnly Property Documents As New DB.DocumentSet
    End Class

End Namespace

Namespace Autodesk.Revit.DB

    Partial Public Class DocumentSet
        Inherits List(Of Document)
    End Class

End Namespace
