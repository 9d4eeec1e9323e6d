' Stand-in for views, project information and extensible storage in Autodesk.Revit.DB (see Attributes.vb):
' plain elements; a schema is registered once per program run, and an entity holds its fields' values.
Namespace Autodesk.Revit.DB

    ''' <summary>The kinds of view, named as the add-ins spell them.</summary>
    Public Enum ViewType
        ''' <summary>
        ''' The members here count up from zero in this stub, but Revit's ViewType values are not
        ''' consecutive, so only the names match Revit and the numbers do not.
        ''' </summary>
        Undefined
        FloorPlan
        EngineeringPlan
        AreaPlan
        CeilingPlan
        Elevation
        Section
        Detail
        ThreeD
        Schedule
        DraftingView
        DrawingSheet
        Legend
        Report
        ProjectBrowser
        SystemBrowser
        CostReport
        LoadsReport
        PresureLossReport
        PanelSchedule
        ColumnSchedule
        Walkthrough
        Rendering
        Internal
    End Enum

    Partial Public Class View
        Public Property IsTemplate As Boolean
    End Class

    Partial Public Class ProjectInfo
        Inherits Element
        Private ReadOnly entities As New Dictionary(Of Guid, ExtensibleStorage.Entity)
        Public Function GetEntity(schema As ExtensibleStorage.Schema) As ExtensibleStorage.Entity
            Dim e As ExtensibleStorage.Entity = Nothing
            If entities.TryGetValue(schema.GUID, e) Then Return e
            Return New ExtensibleStorage.Entity()
        End Function
        Public Sub SetEntity(entity As ExtensibleStorage.Entity)
            Document.CheckModifiableFor()
            entities(entity.Schema.GUID) = entity
        End Sub
    End Class

    Partial Public Class Document
        Private projectInfo As ProjectInfo
        Public ReadOnly Property ProjectInformation As ProjectInfo
            Get
                ' In this stub the project information element is created and added on the first
                ' read, so it gets whatever id is next at that moment; Revit's document already
                ' has it.
                If projectInfo Is Nothing Then projectInfo = Add(New ProjectInfo With {.Name = "Project Information"})
                Return projectInfo
            End Get
        End Property
    End Class

    Partial Public Class Rectangle
        Public Sub New(left As Integer, top As Integer, right As Integer, bottom As Integer)
            Me.Left = left
            Me.Top = top
            Me.Right = right
            Me.Bottom = bottom
        End Sub
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Right As Integer
        Public Property Bottom As Integer
    End Class

    Partial Public Class UpdaterId
        Public Sub New(addInId As AddInId, guid As Guid)
            Me.AddInId = addInId
            Me.Guid = guid
        End Sub
        Public ReadOnly Property AddInId As AddInId
        Public ReadOnly Property Guid As Guid
    End Class

    Partial Public Class AddInId
        Public Sub New(val As Guid)
            GUID = val
        End Sub
        Public ReadOnly Property GUID As Guid
    End Class

End Namespace

Namespace Autodesk.Revit.DB.ExtensibleStorage

    Public Enum AccessLevel
        [Public]
        Vendor
        Application
    End Enum

    Partial Public Class Field
        Public Property FieldName As String
        Public Property ValueType As Type
        Public Property Documentation As String = ""
    End Class

    Partial Public Class FieldBuilder
        Friend ReadOnly Field As Field
        Friend Sub New(field As Field)
            Me.Field = field
        End Sub
        Public Sub SetDocumentation(documentation As String)
            Field.Documentation = documentation
        End Sub
    End Class

    Partial Public Class SchemaBuilder
        Private ReadOnly schema As Schema
        Public Sub New(guid As Guid)
            schema = New Schema(guid)
        End Sub
        Public Sub SetReadAccessLevel(level As AccessLevel)
            schema.ReadAccessLevel = level
        End Sub
        Public Sub SetWriteAccessLevel(level As AccessLevel)
            schema.WriteAccessLevel = level
        End Sub
        Public Sub SetVendorId(vendorId As String)
            schema.VendorId = vendorId
        End Sub
        Public Sub SetSchemaName(name As String)
            schema.SchemaName = name
        End Sub
        Public Function AddArrayField(fieldName As String, fieldType As Type) As FieldBuilder
            Dim f As New Field With {.FieldName = fieldName, .ValueType = fieldType}
            schema.Fields.Add(f)
            Return New FieldBuilder(f)
        End Function
        Public Function AddSimpleField(fieldName As String, fieldType As Type) As FieldBuilder
            ' In this stub a simple field is built exactly like an array field and records no
            ' container kind, whereas Revit keeps the two apart.
            Return AddArrayField(fieldName, fieldType)
        End Function
        ''' <summary>Registers the schema for the rest of the run.</summary>
        Public Function Finish() As Schema
            Schema.registered(schema.GUID) = schema
            Return schema
        End Function
    End Class

    Partial Public Class Schema
        Friend Shared ReadOnly registered As New Dictionary(Of Guid, Schema)
        Friend Sub New(guid As Guid)
            Me.GUID = guid
        End Sub
        Public ReadOnly Property GUID As Guid
        Public Property SchemaName As String = ""
        Public Property VendorId As String = ""
        Public Property ReadAccessLevel As AccessLevel
        Public Property WriteAccessLevel As AccessLevel
        Friend ReadOnly Fields As New List(Of Field)
        Public Function GetField(fieldName As String) As Field
            Return Fields.FirstOrDefault(Function(f) f.FieldName = fieldName)
        End Function
        Public Shared Function Lookup(guid As Guid) As Schema
            Dim s As Schema = Nothing
            registered.TryGetValue(guid, s)
            Return s
        End Function
        Public Shared Function ListSchemas() As IList(Of Schema)
            Return registered.Values.ToList()
        End Function
    End Class

    Partial Public Class Entity
        Private ReadOnly values As New Dictionary(Of String, Object)
        Public Sub New()
        End Sub
        Public Sub New(schema As Schema)
            Me.Schema = schema
        End Sub
        Public ReadOnly Property Schema As Schema
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Schema IsNot Nothing
            End Get
        End Property
        Public Sub [Set](Of T)(field As Field, value As T)
            ' In this stub the value is stored under the field's name with no checks, even on an
            ' entity without a schema; Revit throws when the field is not in the entity's schema
            ' or the type does not match.
            values(field.FieldName) = value
        End Sub
        Public Function [Get](Of T)(field As Field) As T
            If Not IsValid Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The entity is not valid.")
            ' In this stub a field that was never set throws KeyNotFoundException, whereas Revit
            ' returns the field's default value.
            Return DirectCast(values(field.FieldName), T)
        End Function
    End Class

End Namespace
