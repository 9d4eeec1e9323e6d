' Stand-in for DevComponents.WPF.Controls (the WPF tree and tool bar of DevComponents), compile-only: WPF
' does not run under Mono. Plain WPF tree and tool bar controls carry the members the palette calls.
Namespace DevComponents.WPF.Controls

    Partial Public Class AdvTree
        Inherits System.Windows.Controls.TreeView
    End Class

    Partial Public Class AdvTreeNode
        Inherits System.Windows.Controls.TreeViewItem
        Public Property ImageSource As System.Windows.Media.ImageSource
    End Class

    Partial Public Class AdvToolBar
        Inherits System.Windows.Controls.ToolBar
    End Class

    Public Module ItemsControlExtensions
        ''' <summary>Removes an item from an items control.</summary>
        Public Sub RemoveItem(control As System.Windows.Controls.ItemsControl, item As Object)
            control.Items.Remove(item)
        End Sub
    End Module

End Namespace

Namespace DevComponents.WPF.Controls

    Partial Public Class NewItemAddedEventArgs
        Inherits System.Windows.RoutedEventArgs
        Public Property NewItem As Object
    End Class

End Namespace
