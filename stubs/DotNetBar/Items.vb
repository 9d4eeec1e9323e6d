' Stand-in for DevComponents DotNetBar for Windows Forms: the items (BaseItem, its collection of sub-items,
' ItemContainer, ButtonItem, LabelItem) that tile panels, tab strips and bars hold; the shared enums; the
' style objects the designers set; and the plain controls and forms (ButtonX, PanelEx, BalloonTip,
' Office2007Form, RibbonForm), each on the nearest WinForms control.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    Public Enum eCornerType
        [Default]
        Square
        Rounded
        Diagonal
    End Enum

    Public Enum eDotNetBarStyle
        Office2000
        OfficeXP
        Office2003
        VS2005
        Office2007
        Office2010
        Windows7
        StyleManagerControlled
        Metro
    End Enum

    Public Enum eButtonColor
        [Default]
        BlueOrb
        Flat
        Office2007WithBackground
        OrangeWithBackground
    End Enum

    Public Enum eColorSchemePart
        None
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
    End Enum

    Public Enum eBorderType
        None
        SingleLine
        DoubleLine
        Etched
        Raised
        Sunken
        Bump
    End Enum

    Public Enum eStyleBorderType
        None
        Solid
        Dash
        Dot
        [Double]
        Etched
    End Enum

    Public Enum eStyleTextAlignment
        Near
        Center
        Far
    End Enum

    Public Enum eShortcut
        None
        F2
    End Enum

    Public Enum eSuperTabStyle
        Office2007
        Office2010BackstageBlue
        OneNote2007
        VisualStudio2008Dock
        VisualStudio2008Document
        WinMediaPlayer12
        Office2013
    End Enum

    Public Enum eTabStripAlignment
        Top
        Bottom
        Left
        Right
    End Enum

    Public Enum eBallonStyle
        Balloon
        Alert
        Office2007Alert
    End Enum

    ' An item shown by a control (a tile panel, a tab strip, a bar): it has a name and a text, holds sub-items
    ' and raises Click.
    <DesignTimeVisible(False), ToolboxItem(False)>
    Partial Public Class BaseItem
        Inherits Component

        Private _text As String = ""
        Private _visible As Boolean = True

        Public Sub New()
            SubItems = New SubItemsCollection(Me, Nothing)
        End Sub

        Public Event Click As EventHandler
        Public Event TextChanged As EventHandler

        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property GlobalItem As Boolean = True
        Public Property Tooltip As String = ""
        Public Property Image As Image
        Public Property ImageIndex As Integer = -1
        Public ReadOnly Property SubItems As SubItemsCollection
        Friend Property Parent As BaseItem
        ' The control that shows the item, for a top-level item.
        Friend Property OwnerControl As Control

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                If _text = value Then Return
                _text = value
                RaiseEvent TextChanged(Me, EventArgs.Empty)
                Refresh()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible = value Then Return
                _visible = value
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
        Public Sub Refresh()
            Dim c = ContainerControl
            If c Is Nothing OrElse Not c.IsHandleCreated OrElse c.IsDisposed Then Return
            If c.InvokeRequired Then
                c.BeginInvoke(New MethodInvoker(AddressOf c.Invalidate))
            Else
                c.Invalidate()
            End If
        End Sub
    End Class

    ' The sub-items of an item, or the items of a control; Changed is raised after each change.
    Partial Public Class SubItemsCollection
        Inherits ObjectModel.Collection(Of BaseItem)

        Private ReadOnly _parent As BaseItem
        Private ReadOnly _control As Control

        Public Event Changed As EventHandler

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
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As BaseItem)
            MyBase.SetItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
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

    Partial Public Class ButtonItem
        Inherits BaseItem
        Public Property CustomColorName As String = ""
    End Class

    Partial Public Class LabelItem
        Inherits BaseItem
    End Class

    ''' <summary>A colour taken from the colour scheme or set directly.</summary>
    Partial Public Class ColorEx
        Public Property Color As Color = Color.Empty
        Public Property ColorSchemePart As eColorSchemePart = eColorSchemePart.None
        Public Property Alpha As Integer = 255
    End Class

    ''' <summary>The look of a PanelEx.</summary>
    Partial Public Class ItemStyle
        Public Property Alignment As StringAlignment = StringAlignment.Near
        Public Property LineAlignment As StringAlignment = StringAlignment.Center
        Public ReadOnly Property BackColor1 As New ColorEx()
        Public ReadOnly Property BackColor2 As New ColorEx()
        Public ReadOnly Property BorderColor As New ColorEx()
        Public ReadOnly Property ForeColor As New ColorEx()
        Public Property Border As eBorderType = eBorderType.None
        Public Property GradientAngle As Integer
    End Class

    ''' <summary>A push button.</summary>
    Partial Public Class ButtonX
        Inherits Button
        Public Property ColorTable As eButtonColor = eButtonColor.Default
        Public Property Style As eDotNetBarStyle = eDotNetBarStyle.StyleManagerControlled
    End Class

    ''' <summary>A panel that paints its text and style.</summary>
    Partial Public Class PanelEx
        Inherits Panel
        Public Property CanvasColor As Color = SystemColors.Control
        Public Property ColorSchemeStyle As eDotNetBarStyle = eDotNetBarStyle.StyleManagerControlled
        Public Property DisabledBackColor As Color = Color.Empty
        Public ReadOnly Property Style As New ItemStyle()

        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always)>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Style.Border <> eBorderType.None Then ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
        End Sub
    End Class

    ''' <summary>A tooltip shown as a balloon.</summary>
    Partial Public Class BalloonTip
        Inherits ToolTip
        Public Sub New()
            IsBalloon = True
        End Sub
        Public Sub New(container As IContainer)
            MyBase.New(container)
            IsBalloon = True
        End Sub
        Public Property Style As eBallonStyle = eBallonStyle.Balloon
    End Class

    ''' <summary>A form in the Office 2007 look: a plain form here.</summary>
    Partial Public Class Office2007Form
        Inherits Form
    End Class

    ''' <summary>A form that hosts a ribbon: a plain form here.</summary>
    Partial Public Class RibbonForm
        Inherits Office2007Form
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Rendering

    ''' <summary>The renderer the controls paint with.</summary>
    Partial Public Class GlobalManager
        Public Shared Property Renderer As BaseRenderer = New Office2007Renderer()
    End Class

    Partial Public Class BaseRenderer
    End Class

    Partial Public Class Office2007Renderer
        Inherits BaseRenderer
        Public ReadOnly Property ColorTable As New Office2007ColorTable()
    End Class

    Partial Public Class Office2007ColorTable
        Public ReadOnly Property ButtonItemColors As New List(Of Office2007ButtonItemColorTable)
    End Class

    Partial Public Class Office2007ButtonItemColorTable
        Public Property Name As String = ""
        Public Property [Default] As Office2007ButtonItemStateColorTable
        Public Property MouseOver As Office2007ButtonItemStateColorTable
        Public Property Pressed As Office2007ButtonItemStateColorTable
        Public Property Checked As Office2007ButtonItemStateColorTable
    End Class

    Partial Public Class Office2007ButtonItemStateColorTable
        Public Property OuterBorder As New LinearGradientColorTable()
        Public Property InnerBorder As New LinearGradientColorTable()
        Public Property TopBackground As New LinearGradientColorTable()
        Public Property BottomBackground As New LinearGradientColorTable()
        Public Property Background As New LinearGradientColorTable()
        Public Property Text As Color = Color.Empty
    End Class

    Partial Public Class LinearGradientColorTable
        Public Property Start As Color = Color.Empty
        Public Property [End] As Color = Color.Empty
        Public Property GradientAngle As Integer = 90
    End Class

End Namespace
