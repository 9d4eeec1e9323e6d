' Stand-in for DevComponents DotNetBar (Windows Forms): the members the library manager uses of the Metro
' form, LabelX and ElementStyle (their other parts are in Metro.vb and Style.vb), and the Metro shell, status
' bar and app form of its dialogs.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    Public Enum eStyle
        Office2007Blue
        Office2007Silver
        Office2007Black
        Office2010Blue
        Metro
    End Enum

    ''' <summary>How text, background and border of an element are drawn.</summary>
    Partial Public Class ElementStyle
        Inherits Component
        Public Property Name As String = ""
        Public Property CornerDiameter As Integer
        Public Property TextColor As Color = Color.Empty
        Public Property BackColor As Color = Color.Empty
        Public Property BorderColor As Color = Color.Empty
        Public Property BorderWidth As Integer
        Public Property Font As Font
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property BackColorGradientAngle As Integer
        Public Property BorderColorSchemePart As eColorSchemePart
        Public Property TextColorSchemePart As eColorSchemePart
        Public Property BorderTop As eStyleBorderType
        Public Property BorderBottom As eStyleBorderType
        Public Property BorderLeft As eStyleBorderType
        Public Property BorderRight As eStyleBorderType
        Public Property BorderTopWidth As Integer
        Public Property BorderBottomWidth As Integer
        Public Property BorderLeftWidth As Integer
        Public Property BorderRightWidth As Integer
        Public Property TextAlignment As eStyleTextAlignment
        Public Property TextLineAlignment As eStyleTextAlignment
    End Class

    Partial Public Class LabelX
        Public Property TextLineAlignment As StringAlignment = StringAlignment.Center
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Metro

    ''' <summary>A form in the Metro look: a plain form here.</summary>
    Partial Public Class MetroForm
        ''' <summary>Raised by the help button of the title bar.</summary>
        Public Event HelpButtonClick As EventHandler

        ''' <summary>Shows the help button in the title bar.</summary>
        Public Property HelpButtonVisible As Boolean
            Get
                Return HelpButton
            End Get
            Set(value As Boolean)
                HelpButton = value
            End Set
        End Property

        Protected Overrides Sub OnHelpButtonClicked(e As CancelEventArgs)
            MyBase.OnHelpButtonClicked(e)
            RaiseEvent HelpButtonClick(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A Metro form for an application window: a plain form here.</summary>
    Partial Public Class MetroAppForm
        Inherits MetroForm
    End Class

    ''' <summary>The Metro title strip of an application form: a tool strip showing the form's caption
    ''' (else the shell's text), the shell's items (an application button opens its sub-items as a menu,
    ''' a tab shows its panel) and the help button; the shell's other controls fill the rest.</summary>
    Partial Public Class MetroShell
        Inherits Panel
        Private ReadOnly strip As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden, .CanOverflow = False}
        Private ReadOnly caption As New ToolStripLabel()
        Private ReadOnly help As New ToolStripButton("?") With {.Alignment = ToolStripItemAlignment.Right, .ToolTipText = "Help"}
        Public Sub New()
            Items = New SubItemsCollection(Nothing, Me)
            AddHandler Items.Changed, Sub(s, e) ShowItems()
            strip.Items.AddRange(New ToolStripItem() {caption, help})
            Controls.Add(strip)
            AddHandler caption.Click, Sub(s, e) OnClick(e)
            AddHandler help.Click, Sub(s, e) PerformHelpButtonClick()
        End Sub
        Public ReadOnly Property Items As SubItemsCollection
        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public Property CaptionVisible As Boolean
        Public Property HelpButtonText As String
        Public Property KeyTipsFont As Font
        Public Property SettingsButtonVisible As Boolean = True
        Public Property TabStripFont As Font
        Public ReadOnly Property SystemText As New SystemTexts()
        Public Event HelpButtonClick As EventHandler

        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always)>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                ShowCaption()
            End Set
        End Property

        Private Sub ShowCaption()
            Dim f = FindForm()
            caption.Text = If(CaptionVisible AndAlso f IsNot Nothing, f.Text, Text)
        End Sub

        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            Dim f = FindForm()
            If f IsNot Nothing Then AddHandler f.TextChanged, Sub(s, a) ShowCaption()
            ShowCaption()
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            ShowItems()
        End Sub

        ''' <summary>The strip stays on top of the controls that fill the shell.</summary>
        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If e.Control IsNot strip Then strip.SendToBack()
        End Sub

        Private Sub ShowItems()
            While strip.Items.Count > 2
                strip.Items.RemoveAt(1)
            End While
            Dim at = 1
            For Each i In Items
                Dim item = i
                Dim shown As ToolStripItem
                If TypeOf item Is MetroAppButton Then
                    Dim menu As New ToolStripDropDownButton(item.Text) With {.ShowDropDownArrow = False}
                    ' The menu is made when it opens: the designer adds the sub-items after the button.
                    AddHandler menu.DropDownOpening, Sub(s, e)
                                                         menu.DropDownItems.Clear()
                                                         For Each si In item.SubItems
                                                             Dim subItem = si
                                                             menu.DropDownItems.Add(subItem.Text, Nothing, Sub(s2, e2) subItem.PerformClick())
                                                         Next
                                                     End Sub
                    shown = menu
                ElseIf TypeOf item Is MetroTabItem Then
                    Dim tab = DirectCast(item, MetroTabItem)
                    shown = New ToolStripButton(item.Text) With {.Checked = tab.Checked}
                    AddHandler shown.Click, Sub(s, e)
                                                For Each other In Items.OfType(Of MetroTabItem)()
                                                    other.Checked = other Is tab
                                                Next
                                                ShowItems()
                                            End Sub
                Else
                    shown = New ToolStripButton(item.Text)
                End If
                AddHandler shown.Click, Sub(s, e) item.PerformClick()
                AddHandler item.TextChanged, Sub(s, e) shown.Text = item.Text
                strip.Items.Insert(at, shown)
                at += 1
            Next
        End Sub

        ''' <summary>Raises HelpButtonClick, as the help button of the strip does.</summary>
        Public Sub PerformHelpButtonClick()
            RaiseEvent HelpButtonClick(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>The texts of the ribbon's menus and dialogs.</summary>
    Partial Public Class SystemTexts
        Public Property MaximizeRibbonText As String
        Public Property MinimizeRibbonText As String
        Public Property QatAddItemText As String
        Public Property QatCustomizeMenuLabel As String
        Public Property QatCustomizeText As String
        Public Property QatDialogAddButton As String
        Public Property QatDialogCancelButton As String
        Public Property QatDialogCaption As String
        Public Property QatDialogCategoriesLabel As String
        Public Property QatDialogOkButton As String
        Public Property QatDialogPlacementCheckbox As String
        Public Property QatDialogRemoveButton As String
        Public Property QatPlaceAboveRibbonText As String
        Public Property QatPlaceBelowRibbonText As String
        Public Property QatRemoveItemText As String
    End Class

    ''' <summary>A status bar showing the text of its items.</summary>
    Partial Public Class MetroStatusBar
        Inherits StatusStrip
        Public Sub New()
            AddHandler Items2.Changed, Sub(s, e) ShowItems()
        End Sub
        Private ReadOnly Items2 As New SubItemsCollection(Nothing, Me)
        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public Property ContainerControlProcessDialogKey As Boolean
        Public Property DragDropSupport As Boolean
        Public Property LicenseKey As String

        ''' <summary>The items the bar shows.</summary>
        Public Shadows ReadOnly Property Items As SubItemsCollection
            Get
                Return Items2
            End Get
        End Property

        Private Sub ShowItems()
            MyBase.Items.Clear()
            For Each i In Items2
                Dim lbl As New ToolStripStatusLabel(i.Text)
                Dim item = i
                AddHandler i.TextChanged, Sub(s, e) lbl.Text = item.Text
                MyBase.Items.Add(lbl)
            Next
        End Sub
    End Class

End Namespace
