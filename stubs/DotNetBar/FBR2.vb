' Stand-in for the parts of DevComponents DotNetBar for Windows Forms that only FBR2 uses: the validators of
' its user dialog (SuperValidator with its required-field and regular-expression validators and the
' highlighter), the check box item, the masked text box, the popup control the combo tree derives from, the
' node collection (on CollectionBase, doing to the tree what is done to it), finding a node by name, a node's
' double click, and the settings of the label, progress bar, token editor and combo tree that FBR2 sets.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    Partial Public Class CheckBoxChangeEventArgs
        Inherits EventArgs
        Public Sub New(action As eEventSource)
            EventSource = action
        End Sub
        Public ReadOnly Property EventSource As eEventSource
    End Class

    Public Enum eEventSource
        Code
        Mouse
        Keyboard
    End Enum

    ' An item with a check box: clicking it toggles Checked, which raises CheckedChanged.
    Partial Public Class CheckBoxItem
        Inherits BaseItem

        Private _checked As Boolean

        Public Event CheckedChanged As CheckBoxChangeEventHandler

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If _checked = value Then Return
                _checked = value
                RaiseEvent CheckedChanged(Me, New CheckBoxChangeEventArgs(eEventSource.Code))
            End Set
        End Property
    End Class

    Public Delegate Sub CheckBoxChangeEventHandler(sender As Object, e As CheckBoxChangeEventArgs)

End Namespace

Namespace DevComponents.DotNetBar.Controls

    Partial Public Class MaskedTextBoxAdv
        Inherits MaskedTextBox
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Validator

    Public Enum eHighlightColor
        None
        Red
        Blue
        Green
        Orange
    End Enum

    Public Enum eValidationType
        Manual
        ValidatingEventPerControl
        ValidatingEventOnContainer
    End Enum

    ' A rule a control's text must meet.
    Partial Public MustInherit Class ValidatorBase
        Public Property ErrorMessage As String = ""
        Public Property HighlightColor As eHighlightColor = eHighlightColor.None
        Public MustOverride Function Validate(input As Control) As Boolean
    End Class

    ' The control's text must not be empty.
    Partial Public Class RequiredFieldValidator
        Inherits ValidatorBase
        Public Sub New()
        End Sub
        Public Sub New(errorMessage As String)
            Me.ErrorMessage = errorMessage
        End Sub
        Public Overrides Function Validate(input As Control) As Boolean
            Return input.Text.Trim() <> ""
        End Function
    End Class

    ' The control's text must match ValidationExpression (an empty text passes unless EmptyValueIsValid is False).
    Partial Public Class RegularExpressionValidator
        Inherits ValidatorBase
        Public Property ValidationExpression As String = ""
        Public Property EmptyValueIsValid As Boolean = False
        Public Overrides Function Validate(input As Control) As Boolean
            If input.Text = "" Then Return EmptyValueIsValid
            Return System.Text.RegularExpressions.Regex.IsMatch(input.Text, ValidationExpression)
        End Function
    End Class

    ' Colours the background of a control that failed validation.
    Partial Public Class Highlighter
        Inherits Component
        Private ReadOnly original As New Dictionary(Of Control, Color)
        Public Property ContainerControl As Control
        Public Property LicenseKey As String = ""

        Public Sub SetHighlightColor(c As Control, highlight As eHighlightColor)
            If highlight = eHighlightColor.None Then
                If original.ContainsKey(c) Then
                    c.BackColor = original(c)
                    original.Remove(c)
                End If
                Return
            End If
            If Not original.ContainsKey(c) Then original(c) = c.BackColor
            c.BackColor = If(highlight = eHighlightColor.Red, Color.MistyRose, Color.LightYellow)
        End Sub
    End Class

    ' Checks the controls given validators: per control as it is left (ValidatingEventPerControl) or all at
    ' once with Validate. A failing control shows the validator's message in the error provider.
    Partial Public Class SuperValidator
        Inherits Component
        Private ReadOnly rules As New Dictionary(Of Control, ValidatorBase)
        Public Property ContainerControl As Control
        Public Property ErrorProvider As ErrorProvider
        Public Property Highlighter As Highlighter
        Public Property LicenseKey As String = ""
        Public Property ValidationType As eValidationType = eValidationType.Manual

        Public Sub SetValidator1(c As Control, validator As ValidatorBase)
            If Not rules.ContainsKey(c) Then AddHandler c.Validating, AddressOf ControlValidating
            rules(c) = validator
        End Sub

        Public Function GetValidator1(c As Control) As ValidatorBase
            Dim v As ValidatorBase = Nothing
            rules.TryGetValue(c, v)
            Return v
        End Function

        Private Sub ControlValidating(sender As Object, e As CancelEventArgs)
            If ValidationType = eValidationType.ValidatingEventPerControl Then ValidateControl(DirectCast(sender, Control))
        End Sub

        Private Function ValidateControl(c As Control) As Boolean
            Dim rule = rules(c)
            Dim ok = rule.Validate(c)
            If ErrorProvider IsNot Nothing Then ErrorProvider.SetError(c, If(ok, "", rule.ErrorMessage))
            If Highlighter IsNot Nothing Then Highlighter.SetHighlightColor(c, If(ok, eHighlightColor.None, rule.HighlightColor))
            Return ok
        End Function

        ''' <summary>Checks every control; True when all pass.</summary>
        Public Function Validate() As Boolean
            Dim all = True
            For Each c In rules.Keys.ToList()
                all = ValidateControl(c) And all
            Next
            Return all
        End Function
    End Class

End Namespace

Namespace DevComponents.DotNetBar

    Public Enum eProgressItemType
        Standard
        Marquee
    End Enum

    Public Enum eWatermarkBehavior
        HideOnFocus
        HideNonEmpty
    End Enum

    ' A control that drops a popup down: PopupOpen is raised as the popup opens.
    Partial Public Class PopupItemControl
        Inherits Control
        Public Event PopupOpen As EventHandler
        Protected Sub OnPopupOpen()
            RaiseEvent PopupOpen(Me, EventArgs.Empty)
        End Sub
    End Class

    Partial Public Class LabelX
        Public Property Style As eDotNetBarStyle = eDotNetBarStyle.StyleManagerControlled
        ''' <summary>The horizontal placing of the text.</summary>
        Public Property TextAlignment As StringAlignment
            Get
                Select Case TextAlign
                    Case ContentAlignment.MiddleCenter : Return StringAlignment.Center
                    Case ContentAlignment.MiddleRight : Return StringAlignment.Far
                    Case Else : Return StringAlignment.Near
                End Select
            End Get
            Set(value As StringAlignment)
                TextAlign = If(value = StringAlignment.Center, ContentAlignment.MiddleCenter, If(value = StringAlignment.Far, ContentAlignment.MiddleRight, ContentAlignment.MiddleLeft))
            End Set
        End Property
    End Class

    Partial Public Class Office2007Form
        Public Property EnableGlass As Boolean
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Controls

    Partial Public Class ProgressBarX
        Public Property TextVisible As Boolean
        ''' <summary>Marquee runs the bar without a value; Standard shows the value.</summary>
        Public Property ProgressType As eProgressItemType
            Get
                Return If(Style = ProgressBarStyle.Marquee, eProgressItemType.Marquee, eProgressItemType.Standard)
            End Get
            Set(value As eProgressItemType)
                Style = If(value = eProgressItemType.Marquee, ProgressBarStyle.Marquee, ProgressBarStyle.Blocks)
            End Set
        End Property
    End Class

    Public Delegate Sub ValidateTokenEventHandler(sender As Object, ea As ValidateTokenEventArgs)

    Partial Public Class TokenEditor
        Public Property RemoveTokenButtonVisible As Boolean
        Public Property EnterKeyValidatesToken As Boolean = True
        Public Property WatermarkBehavior As eWatermarkBehavior = eWatermarkBehavior.HideOnFocus
    End Class

    Partial Public Class ComboTree
        Public Property DropDownWidth As Integer
        Public Property UseHook As Boolean
        ''' <summary>The index of the selected top-level node.</summary>
        Public Property SelectedIndex As Integer
            Get
                Return AdvTree.SelectedIndex
            End Get
            Set(value As Integer)
                AdvTree.SelectedIndex = value
            End Set
        End Property
    End Class

End Namespace

Namespace DevComponents.AdvTree

    ' The child nodes of a node or tree as a collection: what is added, inserted, removed or cleared here is
    ' done to the tree's nodes.
    Partial Public Class NodeCollection
        Inherits CollectionBase
        Private ReadOnly owner As TreeNodeCollection

        Friend Sub New(owner As TreeNodeCollection)
            Me.owner = owner
            For Each n As TreeNode In owner
                InnerList.Add(n)
            Next
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Node
            Get
                Return TryCast(InnerList(index), Node)
            End Get
        End Property

        Public Function Add(n As Node) As Integer
            Return List.Add(n)
        End Function
        Public Sub AddRange(nodes As Node())
            For Each n In nodes
                Add(n)
            Next
        End Sub
        Public Sub Insert(index As Integer, n As Node)
            List.Insert(index, n)
        End Sub
        Public Sub Remove(n As Node)
            If List.Contains(n) Then List.Remove(n)
        End Sub
        Public Function IndexOf(n As Node) As Integer
            Return List.IndexOf(n)
        End Function
        Public Function Contains(n As Node) As Boolean
            Return List.Contains(n)
        End Function

        Protected Overrides Sub OnInsertComplete(index As Integer, value As Object)
            owner.Insert(index, DirectCast(value, TreeNode))
        End Sub
        Protected Overrides Sub OnRemoveComplete(index As Integer, value As Object)
            owner.Remove(DirectCast(value, TreeNode))
        End Sub
        Protected Overrides Sub OnClearComplete()
            owner.Clear()
        End Sub
        Protected Overrides Sub OnSetComplete(index As Integer, oldValue As Object, newValue As Object)
            owner(index) = DirectCast(newValue, TreeNode)
        End Sub
    End Class

    Partial Public Class Node
        ''' <summary>Raised by a double click on the node.</summary>
        Public Event NodeDoubleClick As EventHandler
        Friend Sub RaiseNodeDoubleClick()
            RaiseEvent NodeDoubleClick(Me, EventArgs.Empty)
        End Sub

        Public Shadows ReadOnly Property Nodes As NodeCollection
            Get
                Return New NodeCollection(MyBase.Nodes)
            End Get
        End Property
    End Class

    Partial Public Class AdvTree
        Public Shadows ReadOnly Property Nodes As NodeCollection
            Get
                Return New NodeCollection(MyBase.Nodes)
            End Get
        End Property

        ''' <summary>The first node, at any depth, with the name.</summary>
        Public Function FindNodeByName(name As String) As Node
            Return FindIn(MyBase.Nodes, name)
        End Function

        Private Shared Function FindIn(nodes As TreeNodeCollection, name As String) As Node
            For Each t As TreeNode In nodes
                Dim n = TryCast(t, Node)
                If n IsNot Nothing AndAlso n.Name = name Then Return n
                Dim found = FindIn(t.Nodes, name)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnNodeMouseDoubleClick(e As TreeNodeMouseClickEventArgs)
            MyBase.OnNodeMouseDoubleClick(e)
            Dim n = TryCast(e.Node, Node)
            If n IsNot Nothing Then n.RaiseNodeDoubleClick()
        End Sub
    End Class

End Namespace
