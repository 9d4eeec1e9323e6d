' Stand-in for the views, selection and commands of Autodesk.Revit.UI (see Attributes.vb).
Imports Autodesk.Revit.DB

Namespace Autodesk.Revit.UI

    Partial Public Class UIView
        Public Sub New(viewId As ElementId)
            Me.ViewId = viewId
        End Sub
        Public ReadOnly Property ViewId As ElementId
        ''' <summary>
        ''' An empty body closes nothing, where Revit closes the view's window.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

    Partial Public Class UIDocument
        Public ReadOnly Property Selection As New Selection.Selection
        Public Property ActiveView As View
        Public ReadOnly Property PlacementRequests As New List(Of ElementType)
        Public Function GetOpenUIViews() As IList(Of UIView)
            ' Gives a UIView for every view element of the document, not only for views open in
            ' windows as Revit does.
            Return Document.Elements.OfType(Of View)().Select(Function(v) New UIView(v.Id)).ToList()
        End Function
        ''' <summary>Asks for an instance of the type to be placed, as Revit does once the command ends.</summary>
        Public Sub PostRequestForElementTypePlacement(elementType As ElementType)
            PlacementRequests.Add(elementType)
        End Sub
    End Class

    Public Enum PostableCommand
        BrowserOrganization
    End Enum

    Partial Public Class RevitCommandId
        Public Property Name As String
        Public Shared Function LookupPostableCommandId(command As PostableCommand) As RevitCommandId
            Return New RevitCommandId With {.Name = command.ToString()}
        End Function
    End Class

    Partial Public Class UIApplication
        Public ReadOnly Property PostedCommands As New List(Of RevitCommandId)
        Public Sub PostCommand(commandId As RevitCommandId)
            PostedCommands.Add(commandId)
        End Sub
    End Class

End Namespace

Namespace Autodesk.Revit.UI.Selection

    Partial Public Class Selection
        Private ids As ICollection(Of ElementId) = New List(Of ElementId)
        Public Function GetElementIds() As ICollection(Of ElementId)
            Return ids
        End Function
        Public Sub SetElementIds(elementIds As ICollection(Of ElementId))
            ids = New List(Of ElementId)(elementIds)
        End Sub
    End Class

End Namespace
