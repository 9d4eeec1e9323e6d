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

    ''' <summary>The Metro title strip of an application form: shows its text as a caption bar.</summary>
    Partial Public Class MetroShell
        Inherits Panel
        Private ReadOnly caption As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}
        Public Sub New()
            Controls.Add(caption)
            AddHandler caption.Click, Sub(s, e) OnClick(e)
        End Sub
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
                caption.Text = value
            End Set
        End Property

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
