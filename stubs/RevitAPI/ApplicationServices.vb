' Stand-in for Autodesk.Revit.ApplicationServices (see Attributes.vb).
Namespace Autodesk.Revit.ApplicationServices

    Partial Public Class Application
        ''' <summary>
        ''' Fixed at release 2017 and settable here; in Revit these properties are read-only and
        ''' report the release actually running.
        ''' </summary>
        Public Property VersionNumber As String = "2017"
        Public Property VersionName As String = "Autodesk Revit 2017"
        Public Property Username As String = Environment.UserName
    End Class

    Partial Public Class ControlledApplication
        Public Sub New(app As Application)
            Me.Application = app
        End Sub
        ''' <summary>The running program's application, the sender of ApplicationInitialized.</summary>
        Public ReadOnly Property Application As Application
        Public ReadOnly Property VersionNumber As String
            Get
                Return Application.VersionNumber
            End Get
        End Property
        Public ReadOnly Property VersionName As String
            Get
                Return Application.VersionName
            End Get
        End Property

        Public Event ApplicationInitialized As EventHandler(Of DB.Events.ApplicationInitializedEventArgs)

        ''' <summary>Called by the host once every add-in has started.</summary>
        Public Sub RaiseApplicationInitialized()
            RaiseEvent ApplicationInitialized(Application, New DB.Events.ApplicationInitializedEventArgs())
        End Sub
    End Class

End Namespace
