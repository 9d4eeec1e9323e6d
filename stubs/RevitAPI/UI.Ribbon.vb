' Stand-in for the ribbon of Autodesk.Revit.UI (see Attributes.vb): panels hold the buttons added to them.
Namespace Autodesk.Revit.UI

    Partial Public Class UIControlledApplication
        Public ReadOnly Property RibbonPanels As New List(Of RibbonPanel)
        Public Function CreateRibbonPanel(panelName As String) As RibbonPanel
            Dim panel As New RibbonPanel With {.Name = panelName}
            ' Any name is accepted here, even one already in use, whereas Revit throws an
            ' ArgumentException for a panel name that already exists.
            RibbonPanels.Add(panel)
            Return panel
        End Function
    End Class

    Partial Public Class RibbonPanel
        Public Property Name As String
        Public ReadOnly Property Items As New List(Of RibbonItem)
        Public Function AddItem(itemData As RibbonItemData) As RibbonItem
            Dim item As RibbonItem
            If TypeOf itemData Is PushButtonData Then
                Dim d = DirectCast(itemData, PushButtonData)
                item = New PushButton With {.Name = d.Name, .ItemText = d.Text, .AssemblyName = d.AssemblyName, .ClassName = d.ClassName}
            Else
                item = New RibbonItem With {.Name = itemData.Name, .ItemText = itemData.Text}
            End If
            Items.Add(item)
            Return item
        End Function
    End Class

    Partial Public Class RibbonItemData
        Public Property Name As String
        Public Property Text As String
    End Class

    Partial Public Class PushButtonData
        Inherits RibbonItemData
        Public Sub New(name As String, text As String, assemblyName As String, className As String)
            Me.Name = name
            Me.Text = text
            Me.AssemblyName = assemblyName
            Me.ClassName = className
        End Sub
        Public Property AssemblyName As String
        Public Property ClassName As String
    End Class

    Partial Public Class RibbonItem
        Public Property Name As String
        Public Property ItemText As String
        Public Property ToolTip As String
        Public Property LongDescription As String
        Public Property ContextualHelp As ContextualHelp
        Public Sub SetContextualHelp(help As ContextualHelp)
            ContextualHelp = help
        End Sub
    End Class

    Partial Public Class RibbonButton
        Inherits RibbonItem
        Public Property Image As System.Windows.Media.ImageSource
        Public Property LargeImage As System.Windows.Media.ImageSource
    End Class

    Partial Public Class PushButton
        Inherits RibbonButton
        Public Property AssemblyName As String
        Public Property ClassName As String
    End Class

    Public Enum ContextualHelpType
        Url
        ContextId
        ChmFile
    End Enum

    Partial Public Class ContextualHelp
        Public Sub New(helpType As ContextualHelpType, helpPath As String)
            Me.HelpType = helpType
            Me.HelpPath = helpPath
        End Sub
        Public ReadOnly Property HelpType As ContextualHelpType
        Public ReadOnly Property HelpPath As String
    End Class

End Namespace
