' Stand-in for the dockable panes, external events and drag-and-drop of Autodesk.Revit.UI (see
' Attributes.vb): a registered pane remembers its provider and whether it is shown; an external event runs
' its handler on the running application when raised.
Imports Autodesk.Revit.DB

Namespace Autodesk.Revit.UI

    Partial Public Class DockablePaneId
        Public Sub New(guid As Guid)
            Me.Guid = guid
        End Sub
        Public ReadOnly Property Guid As Guid
        Public Shared Operator =(a As DockablePaneId, b As DockablePaneId) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return a Is b
            Return a.Guid = b.Guid
        End Operator
        Public Shared Operator <>(a As DockablePaneId, b As DockablePaneId) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is DockablePaneId AndAlso Me = DirectCast(obj, DockablePaneId)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return Guid.GetHashCode()
        End Function
    End Class

    Public Enum DockPosition
        Top
        Left
        Right
        Bottom
        Tabbed
        Floating
    End Enum

    Partial Public Class DockablePaneState
        Public Property DockPosition As DockPosition = DockPosition.Tabbed
        Public Property FloatingRectangle As Rectangle
        Public Sub SetFloatingRectangle(rect As Rectangle)
            FloatingRectangle = rect
        End Sub
    End Class

    Partial Public Class DockablePaneProviderData
        Public Property FrameworkElement As System.Windows.FrameworkElement
        Public Property InitialState As DockablePaneState
        Public Property VisibleByDefault As Boolean
    End Class

    Public Interface IDockablePaneProvider
        Sub SetupDockablePane(data As DockablePaneProviderData)
    End Interface

    ''' <summary>A pane registered with the application; Show and Hide set whether it is shown.</summary>
    Partial Public Class DockablePane
        Public Sub New(id As DockablePaneId, title As String, data As DockablePaneProviderData)
            Me.Id = id
            Me.Title = title
            Me.Data = data
            IsShown = data.VisibleByDefault
        End Sub
        Public ReadOnly Property Id As DockablePaneId
        Public ReadOnly Property Title As String
        Public ReadOnly Property Data As DockablePaneProviderData
        Public ReadOnly Property IsShown As Boolean
        Public Sub Show()
            _IsShown = True
        End Sub
        Public Sub Hide()
            _IsShown = False
        End Sub
    End Class

    Partial Public Class UIControlledApplication
        ''' <summary>Registers a pane: the provider sets up its data at once, as Revit does.</summary>
        Public Sub RegisterDockablePane(id As DockablePaneId, title As String, provider As IDockablePaneProvider)
            Dim data As New DockablePaneProviderData()
            provider.SetupDockablePane(data)
            DockablePanes(id.Guid) = New DockablePane(id, title, data)
        End Sub
        ''' <summary>The panes registered by every add-in, shared by the running application.</summary>
        Public Shared ReadOnly DockablePanes As New Dictionary(Of Guid, DockablePane)
    End Class

    Partial Public Class UIApplication
        Public Function GetDockablePane(id As DockablePaneId) As DockablePane
            Dim pane As DockablePane = Nothing
            If Not UIControlledApplication.DockablePanes.TryGetValue(id.Guid, pane) Then
                Throw New Autodesk.Revit.Exceptions.InvalidOperationException("No dockable pane is registered with this id.")
            End If
            Return pane
        End Function
        Public Event DockableFrameVisibilityChanged As EventHandler(Of Events.DockableFrameVisibilityChangedEventArgs)
        Public Event DockableFrameFocusChanged As EventHandler(Of Events.DockableFrameFocusChangedEventArgs)
        Public Event ViewActivating As EventHandler(Of Events.ViewActivatingEventArgs)

        ''' <summary>Starts a drag of data onto the document; the drop runs the handler on the active document.</summary>
        Public Shared Sub DoDragDrop(data As Object, handler As IDropHandler)
            ' Runs the drop handler at once on the active document, and does nothing when there is
            ' none, whereas Revit only starts a drag here and calls the handler when the user
            ' drops.
            If Running IsNot Nothing AndAlso Running.ActiveUIDocument IsNot Nothing Then handler.Execute(Running.ActiveUIDocument, data)
        End Sub

        ''' <summary>The running program's application (set by the host), on which external events and drops run.</summary>
        Public Shared Property Running As UIApplication
    End Class

    Public Interface IDropHandler
        Sub Execute(document As UIDocument, data As Object)
    End Interface

    Public Interface IExternalEventHandler
        Sub Execute(app As UIApplication)
        Function GetName() As String
    End Interface

    Public Enum ExternalEventRequest
        Accepted
        Pending
        Denied
        TimedOut
    End Enum

    ''' <summary>An event an add-in raises from outside a command; the handler runs on the running application.</summary>
    Partial Public Class ExternalEvent
        Implements IDisposable
        Private ReadOnly handler As IExternalEventHandler
        Private Sub New(handler As IExternalEventHandler)
            Me.handler = handler
        End Sub
        Public Shared Function Create(handler As IExternalEventHandler) As ExternalEvent
            Return New ExternalEvent(handler)
        End Function
        Public Function Raise() As ExternalEventRequest
            If UIApplication.Running Is Nothing Then Return ExternalEventRequest.Denied
            ' The handler runs at once, inside Raise, whereas Revit only queues the request and
            ' calls the handler later, when it is idle.
            handler.Execute(UIApplication.Running)
            Return ExternalEventRequest.Accepted
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Autodesk.Revit.UI.Events

    Partial Public Class DockableFrameVisibilityChangedEventArgs
        Inherits EventArgs
        Public Property PaneId As DockablePaneId
        Public Property DockableFrameShown As Boolean
    End Class

    Partial Public Class DockableFrameFocusChangedEventArgs
        Inherits EventArgs
        Public Property PaneId As DockablePaneId
        Public Property FocusGained As Boolean
    End Class

    Partial Public Class ViewActivatingEventArgs
        Inherits EventArgs
        Public Property Document As Document
        Public Property CurrentActiveView As View
        Public Property NewActiveView As View
    End Class

    Partial Public Class BeforeExecutedEventArgs
        Inherits EventArgs
        Public Property Document As Document
        Public Property CommandId As RevitCommandId
    End Class

End Namespace

Namespace Autodesk.Revit.Exceptions
    Partial Public Class InvalidOperationException
        Inherits System.InvalidOperationException
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
