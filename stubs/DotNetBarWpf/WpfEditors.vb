' Stand-in for DevComponents.WpfEditors (the WPF super tab control of DevComponents), compile-only: WPF does
' not run under Mono. Plain WPF tab controls carry the members the palette calls.
Namespace DevComponents.WpfEditors

    Partial Public Class SuperTabControl
        Inherits System.Windows.Controls.TabControl
    End Class

    Partial Public Class SuperTabItem
        Inherits System.Windows.Controls.TabItem
    End Class

End Namespace
