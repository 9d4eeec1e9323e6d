' Stand-in for Autodesk.Revit.DB (see Attributes.vb): a document is a list of elements.
Namespace Autodesk.Revit.DB

    Partial Public Class Element
        Public Property Document As Document
        Public Property Name As String = ""
        Public Property Id As ElementId
    End Class

    Partial Public Class ElementId
        Public Sub New(id As Integer)
            IntegerValue = id
        End Sub
        Public ReadOnly Property IntegerValue As Integer
        Public Shared ReadOnly Property InvalidElementId As New ElementId(-1)
        Public Shared Operator =(a As ElementId, b As ElementId) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return a Is b
            Return a.IntegerValue = b.IntegerValue
        End Operator
        Public Shared Operator <>(a As ElementId, b As ElementId) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is ElementId AndAlso Me = DirectCast(obj, ElementId)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return IntegerValue
        End Function
        Public Overrides Function ToString() As String
            Return IntegerValue.ToString()
        End Function
    End Class

    Partial Public Class ElementSet
        Inherits List(Of Element)
    End Class

    Partial Public Class Document
        Private nextId As Integer = 1
        Public ReadOnly Property Elements As New List(Of Element)
        Public Property Title As String = "Project1"
        Public Property PathName As String = ""
        Public Property IsFamilyDocument As Boolean

        ''' <summary>Adds an element to the document and gives it the next id.</summary>
        Public Function Add(Of T As Element)(el As T) As T
            el.Document = Me
            ' Ids come from a counter that starts at 1 in each document, so an element added twice
            ' gets a new id each time and appears twice in Elements.
            el.Id = New ElementId(nextId)
            nextId += 1
            Elements.Add(el)
            Return el
        End Function
    End Class

End Namespace

Namespace Autodesk.Revit.DB.Electrical
End Namespace

Namespace Autodesk.Revit.DB.Mechanical
End Namespace

Namespace Autodesk.Revit.DB.Events
    Public Class ApplicationInitializedEventArgs
        Inherits EventArgs
    End Class
End Namespace
