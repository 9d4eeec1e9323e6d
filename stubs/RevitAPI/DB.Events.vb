' Stand-in for the document and family events of Autodesk.Revit.DB.Events and the application events that
' raise them (see Attributes.vb).
Namespace Autodesk.Revit.DB.Events

    Partial Public Class RevitAPIEventArgs
        Inherits EventArgs
    End Class

    Partial Public Class DocumentOpenedEventArgs
        Inherits RevitAPIEventArgs
        Public Property Document As Document
    End Class

    Partial Public Class DocumentCreatedEventArgs
        Inherits RevitAPIEventArgs
        Public Property Document As Document
    End Class

    Partial Public Class DocumentClosingEventArgs
        Inherits RevitAPIEventArgs
        Public Property Document As Document
    End Class

    Partial Public Class FamilyLoadingIntoDocumentEventArgs
        Inherits RevitAPIEventArgs
        Public Property Document As Document
        Public Property FamilyName As String = ""
        Public Property FamilyPath As String = ""
    End Class

End Namespace

Namespace Autodesk.Revit.ApplicationServices

    Partial Public Class Application
        Public Event FamilyLoadingIntoDocument As EventHandler(Of DB.Events.FamilyLoadingIntoDocumentEventArgs)
        Public Event DocumentOpened As EventHandler(Of DB.Events.DocumentOpenedEventArgs)
        Public Event DocumentCreated As EventHandler(Of DB.Events.DocumentCreatedEventArgs)

        ''' <summary>Raised by the document as a family file starts to load into it.</summary>
        Public Sub RaiseFamilyLoadingIntoDocument(doc As DB.Document, familyPath As String)
            ' Revit raises this event itself and offers no public raise method, so here the stub's
            ' own code must call it. FamilyPath is given only the folder of the file, not its full
            ' path.
            RaiseEvent FamilyLoadingIntoDocument(Me, New DB.Events.FamilyLoadingIntoDocumentEventArgs With {.Document = doc,
                .FamilyName = IO.Path.GetFileNameWithoutExtension(familyPath), .FamilyPath = IO.Path.GetDirectoryName(familyPath)})
        End Sub
    End Class

    Partial Public Class ControlledApplication
        Public Custom Event DocumentOpened As EventHandler(Of DB.Events.DocumentOpenedEventArgs)
            AddHandler(value As EventHandler(Of DB.Events.DocumentOpenedEventArgs))
                AddHandler Application.DocumentOpened, value
            End AddHandler
            RemoveHandler(value As EventHandler(Of DB.Events.DocumentOpenedEventArgs))
                RemoveHandler Application.DocumentOpened, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As DB.Events.DocumentOpenedEventArgs)
            End RaiseEvent
        End Event
        Public Custom Event DocumentCreated As EventHandler(Of DB.Events.DocumentCreatedEventArgs)
            AddHandler(value As EventHandler(Of DB.Events.DocumentCreatedEventArgs))
                AddHandler Application.DocumentCreated, value
            End AddHandler
            RemoveHandler(value As EventHandler(Of DB.Events.DocumentCreatedEventArgs))
                RemoveHandler Application.DocumentCreated, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As DB.Events.DocumentCreatedEventArgs)
            End RaiseEvent
        End Event
    End Class

End Namespace
