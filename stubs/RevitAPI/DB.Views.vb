' Stand-in for the kinds of view, sheets, phases, instances and the project browser's organisation in
' Autodesk.Revit.DB (see Attributes.vb): plain elements of the document.
Imports Autodesk.Revit.DB
Namespace Autodesk.Revit.DB

    Partial Public Class ViewPlan
        Inherits View
    End Class

    Partial Public Class ViewSection
        Inherits View
    End Class

    Partial Public Class View3D
        Inherits View
    End Class

    Partial Public Class ViewSheet
        Inherits View
        Public ReadOnly Property PlacedViews As New HashSet(Of ElementId)
        Public Function GetAllPlacedViews() As ISet(Of ElementId)
            Return PlacedViews
        End Function
    End Class

    Partial Public Class Phase
        Inherits Element
    End Class

    Partial Public Class FamilyInstance
        Inherits Element
        Public Property Symbol As FamilySymbol
    End Class

    Partial Public Class FolderItemInfo
        Public Property Name As String = ""
        Public Property ElementId As ElementId
    End Class

    ''' <summary>The project browser's organisation of views: every view sits in one folder named after its kind.</summary>
    Partial Public Class BrowserOrganization
        Inherits Element
        Public Shared Function GetCurrentBrowserOrganizationForViews(doc As Document) As BrowserOrganization
            Return New BrowserOrganization With {.Document = doc, .Name = "All"}
        End Function
        Public Function AreFiltersSatisfied(elementId As ElementId) As Boolean
            Return TypeOf Document.GetElement(elementId) Is View
        End Function
        Public Function GetFolderItems(elementId As ElementId) As IList(Of FolderItemInfo)
            Dim v = TryCast(Document.GetElement(elementId), View)
            Return New List(Of FolderItemInfo) From {New FolderItemInfo With {.Name = If(v Is Nothing, "???", v.ViewType.ToString()), .ElementId = elementId}}
        End Function
    End Class

    Partial Public Class ElementSet
        Public Overloads Function Insert(el As Element) As Boolean
            If Contains(el) Then Return False
            Add(el)
            Return True
        End Function
        Public ReadOnly Property Size As Integer
            Get
                Return Count
            End Get
        End Property
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Count = 0
            End Get
        End Property
    End Class

    Partial Public Class ElementTransformUtils
        ''' <summary>Copies elements between views: the copies go into the destination view's document.</summary>
        Public Shared Function CopyElements(sourceView As View, elementsToCopy As ICollection(Of ElementId), destinationView As View, additionalTransform As Transform, options As CopyPasteOptions) As ICollection(Of ElementId)
            Return CopyElements(sourceView.Document, elementsToCopy, destinationView.Document, additionalTransform, options)
        End Function
    End Class

End Namespace

Namespace Autodesk.Revit.UI

    Partial Public Class UIDocument
        ''' <summary>Asks the user to place instances of the symbol; the stand-in places one.</summary>
        Public Sub PromptForFamilyInstancePlacement(familySymbol As FamilySymbol)
            Document.Add(New FamilyInstance With {.Name = familySymbol.Name, .Symbol = familySymbol, .Category = familySymbol.Category})
        End Sub
    End Class

    Partial Public Class UIApplication
        ''' <summary>Opens a document file and makes it the active one.</summary>
        Public Function OpenAndActivateDocument(fileName As String) As UIDocument
            ActiveUIDocument = New UIDocument(Application.OpenDocumentFile(fileName))
            Return ActiveUIDocument
        End Function
    End Class

End Namespace

Namespace Autodesk.Revit.UI.Events

    Partial Public Class BeforeExecutedEventArgs
        Public Property Cancel As Boolean
    End Class

End Namespace
