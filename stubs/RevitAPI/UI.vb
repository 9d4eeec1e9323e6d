' Stand-in for Autodesk.Revit.UI (see Attributes.vb).
Imports Autodesk.Revit.DB

Namespace Autodesk.Revit.UI

    Public Enum Result
        Failed = -1
        Succeeded = 0
        Cancelled = 1
    End Enum

    Public Interface IExternalCommand
        Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result
    End Interface

    Public Interface IExternalApplication
        Function OnStartup(application As UIControlledApplication) As Result
        Function OnShutdown(application As UIControlledApplication) As Result
    End Interface

    Partial Public Class ExternalCommandData
        Public Property Application As UIApplication
        Public Property JournalData As New Dictionary(Of String, String)
    End Class

    Partial Public Class UIDocument
        Public Sub New(doc As Document)
            Document = doc
        End Sub
        Public ReadOnly Property Document As Document
    End Class

    Partial Public Class UIApplication
        Public Sub New(app As ApplicationServices.Application)
            Application = app
        End Sub
        Public ReadOnly Property Application As ApplicationServices.Application
        ''' <summary>
        ''' Settable here so the host can open a document in it; in Revit this property is
        ''' read-only.
        ''' </summary>
        Public Property ActiveUIDocument As UIDocument
    End Class

    Partial Public Class UIControlledApplication
        Public Sub New(app As ApplicationServices.ControlledApplication)
            ControlledApplication = app
        End Sub
        Public ReadOnly Property ControlledApplication As ApplicationServices.ControlledApplication
    End Class

End Namespace
