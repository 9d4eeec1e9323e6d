' Stand-in for DevComponents DotNetBar (Windows Forms): the editing controls of
' DevComponents.DotNetBar.Controls and DevComponents.Editors, each on the nearest WinForms control
' (SwitchButton on CheckBox, TextBoxX on TextBox, ComboBoxEx on ComboBox, IntegerInput on
' NumericUpDown, ProgressBarX on ProgressBar, GroupPanel on GroupBox). ComboBoxEx draws its items'
' text when set to owner draw, ComboTree drops down an AdvTree, TokenEditor keeps tokens typed or
' picked, RatingStar draws five stars.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DevComponents.DotNetBar

Namespace DevComponents.DotNetBar.Controls

    ''' <summary>An on/off switch: a push-like check box showing OnText or OffText.</summary>
    Partial Public Class SwitchButton
        Inherits CheckBox
        Private _onText As String = "ON"
        Private _offText As String = "OFF"

        Public Sub New()
            Appearance = Appearance.Button
            TextAlign = ContentAlignment.MiddleCenter
            ShowState()
        End Sub

        ''' <summary>
        ''' BackgroundStyle, like the other ElementStyle properties in this stub, is never read, so
        ''' its settings change nothing on screen, unlike DotNetBar, where it styles the control's
        ''' background and border.
        ''' </summary>
        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public Property Style As eDotNetBarStyle = eDotNetBarStyle.StyleManagerControlled
        Public Event ValueChanged As EventHandler

        Public Property Value As Boolean
            Get
                Return Checked
            End Get
            Set(value As Boolean)
                Checked = value
            End Set
        End Property

        Public Property OnText As String
            Get
                Return _onText
            End Get
            Set(value As String)
                _onText = value
                ShowState()
            End Set
        End Property

        Public Property OffText As String
            Get
                Return _offText
            End Get
            Set(value As String)
                _offText = value
                ShowState()
            End Set
        End Property

        Private Sub ShowState()
            Text = If(Checked, _onText, _offText)
        End Sub

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            MyBase.OnCheckedChanged(e)
            ShowState()
            RaiseEvent ValueChanged(Me, e)
        End Sub
    End Class

    ''' <summary>A text box.</summary>
    Partial Public Class TextBoxX
        Inherits TextBox
        Public ReadOnly Property Border As New ElementStyle()
        Public Property DisabledBackColor As Color = Color.Empty
        Public Property PreventEnterBeep As Boolean
        ''' <summary>
        ''' WatermarkText is stored but never drawn in this stub, unlike DotNetBar's TextBoxX, which
        ''' shows it while the box is empty.
        ''' </summary>
        Public Property WatermarkText As String = ""
    End Class

    ''' <summary>A drop-down list; set to owner draw (as the forms set it), it draws its items' text itself.</summary>
    Partial Public Class ComboBoxEx
        Inherits ComboBox
        Public Property Style As eDotNetBarStyle = eDotNetBarStyle.StyleManagerControlled

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            If e.Index >= 0 Then
                e.DrawBackground()
                Dim sel = (e.State And DrawItemState.Selected) <> 0
                TextRenderer.DrawText(e.Graphics, GetItemText(Items(e.Index)), e.Font, e.Bounds, If(sel, SystemColors.HighlightText, ForeColor), TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.NoPrefix)
                e.DrawFocusRectangle()
            End If
            MyBase.OnDrawItem(e)
        End Sub
    End Class

    ''' <summary>A group box drawn with a caption.</summary>
    Partial Public Class GroupPanel
        Inherits GroupBox
        Public Property CanvasColor As Color = SystemColors.Control
        Public Property ColorSchemeStyle As eDotNetBarStyle = eDotNetBarStyle.StyleManagerControlled
        Public Property DisabledBackColor As Color = Color.Empty
        Public ReadOnly Property Style As New ElementStyle()
        Public ReadOnly Property StyleMouseDown As New ElementStyle()
        Public ReadOnly Property StyleMouseOver As New ElementStyle()

        ''' <summary>Children are placed below the caption, as the panel's client area starts there.</summary>
        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            e.Control.Top += 14
        End Sub
    End Class

    ''' <summary>A progress bar.</summary>
    Partial Public Class ProgressBarX
        Inherits ProgressBar
        Public ReadOnly Property BackgroundStyle As New ElementStyle()
    End Class

    Partial Public Class RatingChangeEventArgs
        Inherits EventArgs
        Public Sub New(newRating As Integer, oldRating As Integer)
            Me.NewRating = newRating
            Me.OldRating = oldRating
        End Sub
        Public ReadOnly Property NewRating As Integer
        Public ReadOnly Property OldRating As Integer
    End Class

    ''' <summary>Five stars and a text: a click on a star sets Rating and raises RatingChanged.</summary>
    Partial Public Class RatingStar
        Inherits Control
        Private _rating As Integer
        Private _average As Double

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public Property TextColor As Color = SystemColors.ControlText
        Public Property TextSpacing As Integer = 2
        Public Event RatingChanged As EventHandler

        Public Property Rating As Integer
            Get
                Return _rating
            End Get
            Set(value As Integer)
                If _rating = value Then Return
                _rating = value
                Invalidate()
                RaiseEvent RatingChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property AverageRating As Double
            Get
                Return _average
            End Get
            Set(value As Double)
                _average = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim shown = If(_rating > 0, _rating, CInt(Math.Round(_average)))
            For i = 0 To 4
                Dim r As New Rectangle(i * 16, (Height - 14) \ 2, 14, 14)
                Dim pts = StarPoints(r)
                If i < shown Then e.Graphics.FillPolygon(Brushes.Gold, pts)
                e.Graphics.DrawPolygon(Pens.DarkGoldenrod, pts)
            Next
            TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(80 + TextSpacing, 0, Math.Max(0, Width - 80 - TextSpacing), Height), TextColor, TextFormatFlags.VerticalCenter)
        End Sub

        Private Shared Function StarPoints(r As Rectangle) As PointF()
            Dim pts(9) As PointF
            Dim cx = r.X + r.Width / 2.0F, cy = r.Y + r.Height / 2.0F
            For i = 0 To 9
                Dim radius = If(i Mod 2 = 0, r.Width / 2.0F, r.Width / 4.5F)
                Dim a = Math.PI / 2 - i * Math.PI / 5
                pts(i) = New PointF(CSng(cx + radius * Math.Cos(a)), CSng(cy - radius * Math.Sin(a)))
            Next
            Return pts
        End Function

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.X < 80 Then Rating = e.X \ 16 + 1
        End Sub
    End Class

    ''' <summary>A token: its text and value.</summary>
    Partial Public Class EditToken
        Public Sub New(value As String)
            Me.Value = value
            Me.Text = value
        End Sub
        Public Sub New(value As String, text As String)
            Me.Value = value
            Me.Text = text
        End Sub
        Public Property Value As String
        Public Property Text As String
        Public Property Tag As Object
        Public Property Tooltip As String
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Partial Public Class ValidateTokenEventArgs
        Inherits EventArgs
        Public Sub New(token As EditToken, isNewToken As Boolean)
            Me.Token = token
            Me.IsNewToken = isNewToken
            Me.IsValid = True
        End Sub
        Public Property Token As EditToken
        Public ReadOnly Property IsNewToken As Boolean
        Public Property IsValid As Boolean
    End Class

    ''' <summary>A list of tokens that raises Changed.</summary>
    Partial Public Class CustomCollection(Of T)
        Inherits System.Collections.ObjectModel.Collection(Of T)
        Public Event Changed As EventHandler
        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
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
        Protected Overrides Sub SetItem(index As Integer, item As T)
            MyBase.SetItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>
    ''' Tokens typed (ended by a separator or Enter) or picked from the drop-down of known Tokens become
    ''' SelectedTokens, shown as the text of the box. Each typed token is offered to ValidateToken first.
    ''' </summary>
    Partial Public Class TokenEditor
        Inherits Control
        Private ReadOnly box As New TextBox With {.Dock = DockStyle.Fill, .BorderStyle = BorderStyle.FixedSingle}
        Private ReadOnly drop As New ContextMenuStrip()
        Private showing As Boolean

        Public Sub New()
            Controls.Add(box)
            AddHandler box.KeyDown, AddressOf BoxKeyDown
            AddHandler box.Leave, Sub(s, e) CommitTyped()
            AddHandler box.MouseClick, Sub(s, e) If DropDownButtonVisible AndAlso e.Button = MouseButtons.Right Then ShowDrop()
            AddHandler SelectedTokens.Changed, Sub(s, e)
                                                   ShowTokens()
                                                   RaiseEvent SelectedTokensChanged(Me, EventArgs.Empty)
                                               End Sub
        End Sub

        Public ReadOnly Property Tokens As New CustomCollection(Of EditToken)
        Public ReadOnly Property SelectedTokens As New CustomCollection(Of EditToken)
        Public ReadOnly Property Separators As New List(Of String)
        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public Property DropDownButtonVisible As Boolean
        Public Property WatermarkFont As Font
        ''' <summary>
        ''' WatermarkText and WatermarkFont are stored but never drawn in this stub, unlike
        ''' DotNetBar's TokenEditor, which shows the watermark while no text or token is present.
        ''' </summary>
        Public Property WatermarkText As String = ""
        Public Event ValidateToken As ValidateTokenEventHandler
        Public Event SelectedTokensChanged As EventHandler

        ''' <summary>The tokens of the text not yet made tokens.</summary>
        Private Function TypedParts() As List(Of String)
            Dim seps = If(Separators.Count = 0, {";"}, Separators.ToArray())
            Dim done = String.Join("; ", SelectedTokens.Select(Function(t) t.Text))
            Dim txt = box.Text
            If done <> "" AndAlso txt.StartsWith(done) Then txt = txt.Substring(done.Length)
            Return txt.Split(seps, StringSplitOptions.RemoveEmptyEntries).Select(Function(p) p.Trim()).Where(Function(p) p <> "").ToList()
        End Function

        ''' <summary>Makes tokens of the typed text, as Enter or a separator does.</summary>
        Public Sub CommitTyped()
            If showing Then Return
            Dim parts = TypedParts()
            For Each p In parts
                Dim known = Tokens.FirstOrDefault(Function(t) String.Equals(t.Value, p, StringComparison.CurrentCultureIgnoreCase))
                Dim args As New ValidateTokenEventArgs(If(known, New EditToken(p)), known Is Nothing)
                RaiseEvent ValidateToken(Me, args)
                If args.IsValid Then SelectedTokens.Add(args.Token)
            Next
            ShowTokens()
        End Sub

        Private Sub BoxKeyDown(sender As Object, e As KeyEventArgs)
            If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.OemSemicolon OrElse e.KeyCode = Keys.Oemcomma Then
                e.SuppressKeyPress = e.KeyCode = Keys.Enter
                BeginInvoke(New MethodInvoker(AddressOf CommitTyped))
            ElseIf e.KeyCode = Keys.Back AndAlso TypedParts().Count = 0 AndAlso SelectedTokens.Count > 0 Then
                e.SuppressKeyPress = True
                SelectedTokens.RemoveAt(SelectedTokens.Count - 1)
            ElseIf e.KeyCode = Keys.Down AndAlso DropDownButtonVisible Then
                ShowDrop()
            End If
        End Sub

        Private Sub ShowDrop()
            drop.Items.Clear()
            For Each t In Tokens.Where(Function(k) Not SelectedTokens.Contains(k))
                Dim tok = t
                drop.Items.Add(t.Text, Nothing, Sub(s, e) SelectedTokens.Add(tok))
            Next
            If drop.Items.Count > 0 Then drop.Show(Me, New Point(0, Height))
        End Sub

        Private Sub ShowTokens()
            showing = True
            box.Text = String.Join("; ", SelectedTokens.Select(Function(t) t.Text)) & If(SelectedTokens.Count > 0, "; ", "")
            box.SelectionStart = box.Text.Length
            showing = False
        End Sub
    End Class

    ''' <summary>A drop-down whose list is an AdvTree: picking a node selects it and raises SelectedIndexChanged.</summary>
    Partial Public Class ComboTree
        Inherits PopupItemControl
        Private ReadOnly display As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft, .BorderStyle = BorderStyle.FixedSingle, .BackColor = SystemColors.Window}
        Private ReadOnly button As New Button With {.Dock = DockStyle.Right, .Width = 20, .Text = "▾", .FlatStyle = FlatStyle.Flat}
        Private ReadOnly host As ToolStripControlHost
        Private ReadOnly dropDown As New ToolStripDropDown With {.AutoSize = False}

        Public Sub New()
            AdvTree = New AdvTree.AdvTree With {.Dock = DockStyle.Fill}
            host = New ToolStripControlHost(AdvTree) With {.AutoSize = False, .Margin = Padding.Empty, .Padding = Padding.Empty}
            dropDown.Items.Add(host)
            Controls.Add(display)
            Controls.Add(button)
            ButtonDropDown = New DropDownButtonSettings(button)
            AddHandler button.Click, Sub(s, e) ShowDropDown()
            AddHandler display.Click, Sub(s, e) ShowDropDown()
            AddHandler AdvTree.AfterNodeSelect, AddressOf TreeSelect
            AddHandler AdvTree.NodeClick, Sub(s, e) dropDown.Close()
        End Sub

        Public ReadOnly Property AdvTree As AdvTree.AdvTree
        Public ReadOnly Property ButtonDropDown As DropDownButtonSettings
        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public Property DropDownHeight As Integer = 200
        Public Property LicenseKey As String
        Public Property Style As eDotNetBarStyle = eDotNetBarStyle.StyleManagerControlled
        Public Event SelectedIndexChanged As EventHandler

        Public ReadOnly Property Nodes As DevComponents.AdvTree.NodeCollection
            Get
                Return AdvTree.Nodes
            End Get
        End Property

        Public Property SelectedNode As AdvTree.Node
            Get
                Return AdvTree.SelectedNode
            End Get
            Set(value As AdvTree.Node)
                AdvTree.SelectedNode = value
            End Set
        End Property

        Public Sub ShowDropDown()
            OnPopupOpen()
            host.Size = New Size(Math.Max(Math.Max(Width, DropDownWidth), 150), DropDownHeight)
            dropDown.Size = New Size(host.Width + 4, DropDownHeight + 4)
            dropDown.Show(Me, New Point(0, Height))
        End Sub

        Private Sub TreeSelect(sender As Object, e As AdvTree.AdvTreeNodeEventArgs)
            display.Text = If(e.Node Is Nothing, "", e.Node.Text)
            RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>The drop-down button of a ComboTree.</summary>
    Partial Public Class DropDownButtonSettings
        Private ReadOnly button As Control
        Public Sub New(button As Control)
            Me.button = button
        End Sub
        Public Property Visible As Boolean
            Get
                Return button.Visible
            End Get
            Set(value As Boolean)
                button.Visible = value
            End Set
        End Property
    End Class

End Namespace

Namespace DevComponents.Editors

    Public Enum eTriggerType
        Immediate
        WhenLostFocus
    End Enum

    ''' <summary>An item of a ComboBoxEx.</summary>
    Partial Public Class ComboItem
        Inherits Component
        Public Property Text As String = ""
        Public Property Value As Object
        Public Property Tag As Object
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>Settings of an editor's button.</summary>
    Partial Public Class InputButtonSettings
        Public Property Shortcut As DevComponents.DotNetBar.eShortcut
        Public Property Visible As Boolean
    End Class

    ''' <summary>A whole number between MinValue and MaxValue, with up/down buttons.</summary>
    Partial Public Class IntegerInput
        Inherits NumericUpDown
        Implements ISupportInitialize
        Private initializing As Boolean

        Public ReadOnly Property BackgroundStyle As New DevComponents.DotNetBar.ElementStyle()
        Public ReadOnly Property ButtonFreeText As New InputButtonSettings()
        Public Property ValueChangedTrigger As eTriggerType = eTriggerType.Immediate
        ''' <summary>
        ''' ShowUpDown is stored but ignored in this stub: the NumericUpDown spin buttons stay
        ''' visible when it is False, unlike DotNetBar's IntegerInput, which hides them.
        ''' </summary>
        Public Property ShowUpDown As Boolean = True

        Public Shadows Sub BeginInit() Implements ISupportInitialize.BeginInit
            initializing = True
            MyBase.BeginInit()
        End Sub

        Public Shadows Sub EndInit() Implements ISupportInitialize.EndInit
            MyBase.EndInit()
            initializing = False
        End Sub

        Public Shadows Property Value As Integer
            Get
                Return CInt(MyBase.Value)
            End Get
            Set(value As Integer)
                MyBase.Value = Math.Max(Minimum, Math.Min(Maximum, value))
            End Set
        End Property

        Public Property MinValue As Integer
            Get
                Return CInt(Minimum)
            End Get
            Set(value As Integer)
                Minimum = value
            End Set
        End Property

        Public Property MaxValue As Integer
            Get
                Return CInt(Maximum)
            End Get
            Set(value As Integer)
                Maximum = value
            End Set
        End Property

        Protected Overrides Sub OnValueChanged(e As EventArgs)
            If initializing Then Return
            MyBase.OnValueChanged(e)
        End Sub
    End Class

End Namespace
