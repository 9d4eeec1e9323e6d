' Stand-in for the items of DevComponents DotNetBar for Windows Forms that the Metro tile panel holds: BaseItem,
' its collection of sub-items and ItemContainer.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar
    ' An item shown by a control (such as a tile panel): it has a name and a text, holds sub-items and raises Click.
    Partial Public Class BaseItem
        Inherits Component

        Private _text As String = ""

        Public Sub New()
            SubItems = New SubItemsCollection(Me, Nothing)
        End Sub

        Public Event Click As EventHandler

        Public Property Name As String = ""
        Public ReadOnly Property SubItems As SubItemsCollection
        Friend Property Parent As BaseItem
        ' The control that shows the item, for a top-level item.
        Friend Property OwnerControl As Control

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                Refresh()
            End Set
        End Property

        ' Clicks the item, as a click on it in its control does.
        Public Sub PerformClick()
            OnClick(EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnClick(e As EventArgs)
            RaiseEvent Click(Me, e)
        End Sub

        ' The control that shows the item or its parent.
        Friend ReadOnly Property ContainerControl As Control
            Get
                If OwnerControl IsNot Nothing Then Return OwnerControl
                If Parent IsNot Nothing Then Return Parent.ContainerControl
                Return Nothing
            End Get
        End Property

        ' Repaints the item's control; an item may be changed from any thread.
        Friend Sub Refresh()
            Dim c = ContainerControl
            If c Is Nothing OrElse Not c.IsHandleCreated OrElse c.IsDisposed Then Return
            If c.InvokeRequired Then
                c.BeginInvoke(New MethodInvoker(AddressOf c.Invalidate))
            Else
                c.Invalidate()
            End If
        End Sub
    End Class

    ' The sub-items of an item, or the items of a control.
    Partial Public Class SubItemsCollection
        Inherits ObjectModel.Collection(Of BaseItem)

        Private ReadOnly _parent As BaseItem
        Private ReadOnly _control As Control

        Friend Sub New(parent As BaseItem, control As Control)
            _parent = parent
            _control = control
        End Sub

        Public Sub AddRange(items As BaseItem())
            For Each i In items
                Add(i)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, newItem As BaseItem)
            newItem.Parent = _parent
            newItem.OwnerControl = _control
            MyBase.InsertItem(index, newItem)
            newItem.Refresh()
        End Sub
    End Class

    ' A group of items under a title; with MultiLine its items wrap onto further rows.
    Partial Public Class ItemContainer
        Inherits BaseItem

        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public ReadOnly Property TitleStyle As New ElementStyle()
        Public Property TitleText As String = ""
        Public Property ItemSpacing As Integer = 1
        Public Property MultiLine As Boolean
        Public Property KeyboardNavigationEnabled As Boolean = True
    End Class
End Namespace
