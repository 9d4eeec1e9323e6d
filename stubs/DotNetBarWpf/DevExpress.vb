' Stand-in for the DevExpress WPF editors (DevExpress.Xpf.Editors, DevExpress.Mvvm) used by FBR2's palette,
' compile-only: WPF does not run under Mono. A combo box carries the members the palette calls.
Namespace DevExpress.Xpf.Editors

    Partial Public Class ComboBoxEdit
        Inherits System.Windows.Controls.ComboBox
        Public Property EditValue As Object
        Public Property StyleSettings As Object
        Public Event EditValueChanged As EditValueChangedEventHandler
    End Class

    Public Delegate Sub EditValueChangedEventHandler(sender As Object, e As EditValueChangedEventArgs)

    Partial Public Class TokenComboBoxStyleSettings
    End Class

    Partial Public Class TokenEditorBehavior
        Inherits DevExpress.Mvvm.UI.Interactivity.Behavior
        Public Event TokensChanged As EventHandler(Of TokensChangedEventArgs)
    End Class

    Partial Public Class TokensChangedEventArgs
        Inherits EventArgs
        Public Property AddedTokens As IList(Of Object)
        Public Property RemovedTokens As IList(Of Object)
    End Class

    Partial Public Class EditValueChangedEventArgs
        Inherits System.Windows.RoutedEventArgs
        Public Property OldValue As Object
        Public Property NewValue As Object
    End Class

End Namespace

Namespace DevExpress.Mvvm.UI.Interactivity

    Partial Public Class Behavior
    End Class

    Partial Public Class Interaction
        Private Shared ReadOnly behaviors As New System.Runtime.CompilerServices.ConditionalWeakTable(Of System.Windows.DependencyObject, List(Of Behavior))

        ''' <summary>The behaviours attached to an object.</summary>
        Public Shared Function GetBehaviors(obj As System.Windows.DependencyObject) As List(Of Behavior)
            Return behaviors.GetOrCreateValue(obj)
        End Function
    End Class

End Namespace
