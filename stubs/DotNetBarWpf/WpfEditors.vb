' Stand-in for DevComponents.WpfEditors (the WPF super tab control of DevComponents), compile-only: WPF does
' not run under Mono. Plain WPF tab controls carry the members the palette calls.
Namespace DevComponents.WpfEditors

    Public Enum eSuperTabControlLayoutType
        Fixed
        FixedWithNavigationBox
        MultiLine
    End Enum

    Public Enum eTabCloseButtonVisibility
        Visible
        Hidden
        Collapsed
    End Enum

    Partial Public Class SuperTabControl
        Inherits System.Windows.Controls.TabControl
        Public Property TabLayoutType As eSuperTabControlLayoutType
    End Class

    Partial Public Class SuperTabItem
        Inherits System.Windows.Controls.TabItem

        Public Shared ReadOnly ClosedEvent As System.Windows.RoutedEvent = System.Windows.EventManager.RegisterRoutedEvent(
            "Closed", System.Windows.RoutingStrategy.Bubble, GetType(System.Windows.RoutedEventHandler), GetType(SuperTabItem))

        ''' <summary>Raised when the tab is closed.</summary>
        Public Custom Event Closed As System.Windows.RoutedEventHandler
            AddHandler(value As System.Windows.RoutedEventHandler)
                [AddHandler](ClosedEvent, value)
            End AddHandler
            RemoveHandler(value As System.Windows.RoutedEventHandler)
                [RemoveHandler](ClosedEvent, value)
            End RemoveHandler
            RaiseEvent(sender As Object, e As System.Windows.RoutedEventArgs)
                [RaiseEvent](e)
            End RaiseEvent
        End Event

        Public Property CloseButtonVisibility As eTabCloseButtonVisibility = eTabCloseButtonVisibility.Collapsed
        Public Property CloseButtonPosition As System.Windows.Controls.Dock = System.Windows.Controls.Dock.Right

        ''' <summary>Closes the tab: raises Closed.</summary>
        Public Sub Close()
            [RaiseEvent](New System.Windows.RoutedEventArgs(ClosedEvent, Me))
        End Sub
    End Class

End Namespace
