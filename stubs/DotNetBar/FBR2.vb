' Stand-in for the parts of DevComponents DotNetBar for Windows Forms that only FBR2 uses: the validators of
' its user dialog (SuperValidator with its required-field and regular-expression validators and the
' highlighter), the check box item and the masked text box.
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
