' Stand-in for Autodesk.Revit.DB (see Attributes.vb): the element kinds, filters, collector and image
' export the library manager uses, and the document's members for them. A collector walks the
' document's elements; ExportImage writes a blank PNG per view at the asked size.
Imports System.Drawing

Namespace Autodesk.Revit.DB

    Public Enum BuiltInParameter
        INVALID = -1
        ''' <summary>
        ''' VIEW_DEPENDENCY is 0 in this stub, but every Revit built-in parameter has a negative
        ''' value.
        ''' </summary>
        VIEW_DEPENDENCY
    End Enum

    Public Enum BuiltInCategory
        INVALID = -1
        OST_IOSModelGroups = -2000095
        OST_IOSDetailGroups = -2000096
    End Enum

    Public Enum DisplayUnit
        METRIC = 0
        IMPERIAL = 1
    End Enum

    Public Enum ExportRange
        CurrentView
        VisibleRegionOfCurrentView
        SetOfViews
    End Enum

    Public Enum ImageResolution
        DPI_72
        DPI_150
        DPI_300
        DPI_600
    End Enum

    Public Enum FitDirectionType
        Horizontal
        Vertical
    End Enum

    Public Enum ImageFileType
        BMP
        JPEGLossless
        PNG
        TIFF
    End Enum

    Partial Public Class Category
        Public Property Name As String = ""
        Public Property Id As ElementId
    End Class

    Partial Public Class Parameter
        Public Property Value As Object
        Public Function AsString() As String
            ' In this stub any stored value is turned into text, whereas Revit's AsString gives
            ' Nothing for a parameter that does not store a string.
            Return If(Value Is Nothing, Nothing, Value.ToString())
        End Function
    End Class

    Partial Public Class Element
        Public Property Category As Category
        ''' <summary>The element's parameters by built-in parameter number.</summary>
        Public ReadOnly Property Parameters As New Dictionary(Of Integer, Parameter)

        Public ReadOnly Property Parameter(p As BuiltInParameter) As Parameter
            Get
                Dim result As Parameter = Nothing
                Parameters.TryGetValue(CInt(p), result)
                Return result
            End Get
        End Property
    End Class

    Partial Public Class ElementType
        Inherits Element
        ''' <summary>The type's preview picture at the asked size (blank here: the stand-in draws no model).</summary>
        Public Function GetPreviewImage(size As Size) As Bitmap
            Return New Bitmap(size.Width, size.Height)
        End Function
    End Class

    Partial Public Class FamilySymbol
        Inherits ElementType
    End Class

    Partial Public Class WallType
        Inherits ElementType
    End Class

    Partial Public Class Group
        Inherits Element
    End Class

    Partial Public Class View
        Inherits Element
        Public Property ViewType As ViewType
    End Class

    ''' <summary>A test an element passes or not.</summary>
    Partial Public MustInherit Class ElementFilter
        Public MustOverride Function PassesFilter(el As Element) As Boolean
    End Class

    Partial Public Class ElementClassFilter
        Inherits ElementFilter
        Private ReadOnly type As Type
        Private ReadOnly inverted As Boolean
        Public Sub New(type As Type)
            Me.New(type, False)
        End Sub
        Public Sub New(type As Type, inverted As Boolean)
            Me.type = type
            Me.inverted = inverted
        End Sub
        Public Overrides Function PassesFilter(el As Element) As Boolean
            Return type.IsInstanceOfType(el) <> inverted
        End Function
    End Class

    Partial Public Class ElementIsElementTypeFilter
        Inherits ElementFilter
        Private ReadOnly inverted As Boolean
        Public Sub New()
            Me.New(False)
        End Sub
        Public Sub New(inverted As Boolean)
            Me.inverted = inverted
        End Sub
        Public Overrides Function PassesFilter(el As Element) As Boolean
            Return (TypeOf el Is ElementType) <> inverted
        End Function
    End Class

    Partial Public Class LogicalOrFilter
        Inherits ElementFilter
        Private ReadOnly filters As ElementFilter()
        Public Sub New(first As ElementFilter, second As ElementFilter)
            filters = {first, second}
        End Sub
        Public Overrides Function PassesFilter(el As Element) As Boolean
            Return filters.Any(Function(f) f.PassesFilter(el))
        End Function
    End Class

    ''' <summary>The elements of a document that pass every filter applied so far.</summary>
    Partial Public Class FilteredElementCollector
        Implements IEnumerable(Of Element)
        Private ReadOnly doc As Document
        Private ReadOnly filters As New List(Of Func(Of Element, Boolean))

        Public Sub New(doc As Document)
            Me.doc = doc
        End Sub

        Public Function OfClass(type As Type) As FilteredElementCollector
            filters.Add(Function(e) type.IsInstanceOfType(e))
            Return Me
        End Function

        Public Function OfCategory(category As BuiltInCategory) As FilteredElementCollector
            filters.Add(Function(e) e.Category IsNot Nothing AndAlso e.Category.Id IsNot Nothing AndAlso e.Category.Id.IntegerValue = CInt(category))
            Return Me
        End Function

        Public Function WhereElementIsElementType() As FilteredElementCollector
            filters.Add(Function(e) TypeOf e Is ElementType)
            Return Me
        End Function

        Public Function WhereElementIsNotElementType() As FilteredElementCollector
            filters.Add(Function(e) Not TypeOf e Is ElementType)
            Return Me
        End Function

        Public Function WherePasses(filter As ElementFilter) As FilteredElementCollector
            filters.Add(AddressOf filter.PassesFilter)
            Return Me
        End Function

        Public Function ToElements() As IList(Of Element)
            Return Me.ToList()
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Element) Implements IEnumerable(Of Element).GetEnumerator
            ' In this stub a collector with no filters yields every element of the document, but
            ' Revit throws when a collector is read before any filter has been applied.
            Return doc.Elements.Where(Function(e) filters.All(Function(f) f(e))).ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Partial Public Class ImageExportOptions
        Private ReadOnly views As New List(Of ElementId)
        Public Property ExportRange As ExportRange = ExportRange.CurrentView
        Public Property FilePath As String = ""
        Public Property ImageResolution As ImageResolution = ImageResolution.DPI_72
        Public Property FitDirection As FitDirectionType = FitDirectionType.Horizontal
        Public Property PixelSize As Integer = 512
        Public Property HLRandWFViewsFileType As ImageFileType = ImageFileType.PNG

        Public Sub SetViewsAndSheets(viewIds As ICollection(Of ElementId))
            views.Clear()
            views.AddRange(viewIds)
        End Sub

        Friend ReadOnly Property ViewIds As List(Of ElementId)
            Get
                Return views
            End Get
        End Property
    End Class

    Partial Public Class Document
        Private _app As ApplicationServices.Application
        Public Property DisplayUnitSystem As DisplayUnit = DisplayUnit.METRIC
        Public Property IsClosed As Boolean

        ''' <summary>The application the document is open in.</summary>
        Public Property Application As ApplicationServices.Application
            Get
                Return If(_app, ApplicationServices.Application.Running)
            End Get
            Set(value As ApplicationServices.Application)
                _app = value
            End Set
        End Property

        Public Function GetElement(id As ElementId) As Element
            Return Elements.FirstOrDefault(Function(e) e.Id = id)
        End Function

        Public Function Close(saveModified As Boolean) As Boolean
            IsClosed = True
            If Application IsNot Nothing Then Application.Documents.Remove(Me)
            Return True
        End Function

        ''' <summary>Writes one picture per exported view: "FilePath - view name.png", PixelSize wide.</summary>
        Public Sub ExportImage(options As ImageExportOptions)
            Dim dir = IO.Path.GetDirectoryName(options.FilePath)
            If dir <> "" Then IO.Directory.CreateDirectory(dir)
            For Each id In options.ViewIds
                Dim v = GetElement(id)
                ' The picture is always a blank white square, PixelSize on each side with a
                ' minimum of 1, for example 512 by 512 by default. ExportRange, ImageResolution,
                ' FitDirection and the file type are ignored, whereas Revit draws the view and
                ' applies PixelSize only along the fit direction.
                Dim size = Math.Max(1, options.PixelSize)
                Using bmp As New Bitmap(size, size)
                    Using g = Graphics.FromImage(bmp)
                        g.Clear(Color.White)
                    End Using
                    ' Through a FileStream, whose path MONO_IOMAP maps as it does the caller's; GDI+ would take a "\" literally.
                    Using fs As New IO.FileStream(options.FilePath & " - " & If(v Is Nothing, id.ToString(), v.Name) & ".png", IO.FileMode.Create)
                        bmp.Save(fs, Imaging.ImageFormat.Png)
                    End Using
                End Using
            Next
        End Sub
    End Class

End Namespace
