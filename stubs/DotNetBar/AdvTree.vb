' Stand-in for DevComponents AdvTree (part of DotNetBar for Windows Forms): AdvTree on the WinForms
' TreeView, Node on TreeNode. Nodes show their image and their cells (drawn at the column widths);
' clicking, checking (a click on the check box of a node with CheckBoxVisible), expanding, dragging
' a node onto another, editing a node's text in place and right-clicking (selecting the node, then
' showing its ContextMenu) raise the AdvTree events the code handles.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DevComponents.DotNetBar

Namespace DevComponents.AdvTree

    Public Enum eExpandButtonType
        Rectangle
        Ellipse
        Triangle
        Image
    End Enum

    Public Enum eNodeExpandVisibility
        Auto
        Visible
        Hidden
    End Enum

    Public Enum eSelectionStyle
        HighlightCells
        FullRowSelect
        NodeMarker
    End Enum

    Public Enum eTreeAction
        Code
        Mouse
        Keyboard
        Expand
        Collapse
    End Enum

    ''' <summary>A width in pixels.</summary>
    Partial Public Class ColumnWidth
        Public Property Absolute As Integer = 100
        Public Property Relative As Integer
    End Class

    ''' <summary>A column of the tree: cell N of each node is drawn in column N.</summary>
    Partial Public Class ColumnHeader
        Public Sub New()
        End Sub
        Public Sub New(text As String)
            Me.Text = text
        End Sub
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Visible As Boolean = True
        Public ReadOnly Property Width As New ColumnWidth()
    End Class

    Partial Public Class ColumnHeaderCollection
        Inherits System.Collections.ObjectModel.Collection(Of ColumnHeader)
    End Class

    ''' <summary>How lines between nodes are drawn.</summary>
    Partial Public Class NodeConnector
        Inherits Component
        Public Property DashStyle As Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
        Public Property LineColor As Color = SystemColors.ControlDark
        Public Property LineWidth As Integer = 1
    End Class

    ''' <summary>One cell of a node. Cell 0 is the node's own text.</summary>
    Partial Public Class Cell
        Private _text As String = ""
        Public Sub New()
        End Sub
        Public Sub New(text As String)
            _text = text
        End Sub
        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property StyleNormal As ElementStyle
        Public Property StyleMouseOver As ElementStyle
        Public Property Parent As Node
        Friend IsMainCell As Boolean

        ''' <summary>The check box of the cell: the node's check box for the node's own cell.</summary>
        Public Property Checked As Boolean
            Get
                Return If(Parent IsNot Nothing AndAlso IsMainCell, Parent.Checked, _checked)
            End Get
            Set(value As Boolean)
                If Parent IsNot Nothing AndAlso IsMainCell Then Parent.Checked = value Else _checked = value
            End Set
        End Property
        Private _checked As Boolean

        Public Property Text As String
            Get
                If IsMainCell AndAlso Parent IsNot Nothing Then Return Parent.Text
                Return _text
            End Get
            Set(value As String)
                If IsMainCell AndAlso Parent IsNot Nothing Then
                    Parent.Text = value
                Else
                    _text = value
                    If Parent IsNot Nothing AndAlso Parent.TreeView IsNot Nothing Then Parent.TreeView.Invalidate()
                End If
            End Set
        End Property
    End Class

    Partial Public Class CellCollection
        Inherits System.Collections.ObjectModel.Collection(Of Cell)
        Private ReadOnly owner As Node
        Public Sub New(owner As Node)
            Me.owner = owner
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As Cell)
            item.Parent = owner
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    ''' <summary>A tree node with cells, an image, a style and its own context menu.</summary>
    Partial Public Class Node
        Inherits TreeNode

        Private _image As Image
        Private _menu As Object

        Public Sub New()
            Cells = New CellCollection(Me)
            Cells.Add(New Cell() With {.IsMainCell = True})
        End Sub

        Public Sub New(text As String)
            Me.New()
            Me.Text = text
        End Sub

        Public ReadOnly Property Cells As CellCollection
        ''' <summary>
        ''' NodesColumns is never read in this stub, so child nodes get no column headers of their
        ''' own, unlike AdvTree, where a node's NodesColumns set the columns of its children.
        ''' </summary>
        Public ReadOnly Property NodesColumns As New ColumnHeaderCollection()
        Public Property ImageExpanded As Image
        Public Property CheckBoxVisible As Boolean
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Property FullRowBackground As Boolean
        Public Property Editable As Boolean = True
        Public Property Selectable As Boolean = True
        Public Property DragDropEnabled As Boolean = True
        Public Property Style As ElementStyle
        Public Property DataKey As Object

        Public Property Tooltip As String
            Get
                Return ToolTipText
            End Get
            Set(value As String)
                ToolTipText = value
            End Set
        End Property

        Public Property ExpandVisibility As eNodeExpandVisibility
            Get
                Return If(Nodes.OfType(Of ExpandPlaceholder).Any(), eNodeExpandVisibility.Visible, eNodeExpandVisibility.Auto)
            End Get
            Set(value As eNodeExpandVisibility)
                If value = eNodeExpandVisibility.Visible AndAlso Nodes.Count = 0 Then
                    Nodes.Add(New ExpandPlaceholder())
                ElseIf value <> eNodeExpandVisibility.Visible Then
                    For Each p In Nodes.OfType(Of ExpandPlaceholder).ToList()
                        p.Remove()
                    Next
                End If
            End Set
        End Property

        ''' <summary>The node's picture, drawn before its text.</summary>
        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                ImageKey = AdvTree.ImageKeyFor(value)
                SelectedImageKey = ImageKey
            End Set
        End Property

        ''' <summary>The menu shown when the node is right-clicked.</summary>
        Public Shadows Property ContextMenu As Object
            Get
                Return _menu
            End Get
            Set(value As Object)
                _menu = value
                If TypeOf value Is ContextMenuStrip Then ContextMenuStrip = DirectCast(value, ContextMenuStrip)
            End Set
        End Property

        Public Shadows ReadOnly Property Parent As Node
            Get
                Return TryCast(MyBase.Parent, Node)
            End Get
        End Property

        Public ReadOnly Property HasChildNodes As Boolean
            Get
                Return Nodes.Count > 0
            End Get
        End Property

        Public Property Expanded As Boolean
            Get
                Return IsExpanded
            End Get
            Set(value As Boolean)
                If value Then Expand() Else Collapse()
            End Set
        End Property

        ''' <summary>Removes the node from its parent.</summary>
        Public Shadows Sub Remove()
            MyBase.Remove()
        End Sub
    End Class

    ''' <summary>The child that gives a node with ExpandVisibility Visible its expand button.</summary>
    Friend Class ExpandPlaceholder
        Inherits Node
    End Class

    Partial Public Class AdvTreeNodeEventArgs
        Inherits EventArgs
        Public Sub New(action As eTreeAction, node As Node)
            Me.Action = action
            Me.Node = node
        End Sub
        Public ReadOnly Property Action As eTreeAction
        Public ReadOnly Property Node As Node
    End Class

    Partial Public Class AdvTreeNodeCancelEventArgs
        Inherits CancelEventArgs
        Public Sub New(action As eTreeAction, node As Node)
            Me.Action = action
            Me.Node = node
        End Sub
        Public ReadOnly Property Action As eTreeAction
        Public ReadOnly Property Node As Node
    End Class

    Partial Public Class AdvTreeCellEventArgs
        Inherits EventArgs
        Public Sub New(action As eTreeAction, cell As Cell)
            Me.Action = action
            Me.Cell = cell
        End Sub
        Public ReadOnly Property Action As eTreeAction
        Public ReadOnly Property Cell As Cell
    End Class

    Partial Public Class CellEditEventArgs
        Inherits CancelEventArgs
        Public Sub New(cell As Cell, action As eTreeAction, newText As String)
            Me.Cell = cell
            Me.Action = action
            Me.NewText = newText
        End Sub
        Public ReadOnly Property Cell As Cell
        Public ReadOnly Property Action As eTreeAction
        Public Property NewText As String
    End Class

    Partial Public Class TreeNodeMouseEventArgs
        Inherits MouseEventArgs
        Public Sub New(node As Node, button As MouseButtons, clicks As Integer, x As Integer, y As Integer)
            MyBase.New(button, clicks, x, y, 0)
            Me.Node = node
        End Sub
        Public ReadOnly Property Node As Node
    End Class

    Partial Public Class TreeDragDropEventArgs
        Inherits CancelEventArgs
        Public Sub New(action As eTreeAction, node As Node, oldParentNode As Node, newParentNode As Node)
            Me.Action = action
            Me.Node = node
            Me.OldParentNode = oldParentNode
            Me.NewParentNode = newParentNode
        End Sub
        Public ReadOnly Property Action As eTreeAction
        Public ReadOnly Property Node As Node
        Public ReadOnly Property OldParentNode As Node
        Public Property NewParentNode As Node
        Public Property InsertPosition As Integer
    End Class

    ''' <summary>A tree of nodes with cells, on the WinForms TreeView.</summary>
    Partial Public Class AdvTree
        Inherits TreeView
        Implements ISupportInitialize

        Private Shared ReadOnly images As New ImageList() With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(16, 16)}
        Private Shared ReadOnly imageKeys As New Dictionary(Of Image, String)
        Private initializing As Boolean
        Private _selected As Node
        Private settingSelection As Boolean
        Private tickByMouse As Boolean

        Public Sub New()
            ImageList = images
            If images.Images.Count = 0 Then images.Images.Add("", New Bitmap(16, 16))
            ImageIndex = 0
            SelectedImageIndex = 0
            HideSelection = False
            ShowNodeToolTips = True
            DrawMode = TreeViewDrawMode.OwnerDrawText
        End Sub

        ''' <summary>The key of an image in the shared image list of the trees (added on first use).</summary>
        Friend Shared Function ImageKeyFor(img As Image) As String
            If img Is Nothing Then Return ""
            SyncLock imageKeys
                Dim key As String = Nothing
                If Not imageKeys.TryGetValue(img, key) Then
                    key = "img" & imageKeys.Count.ToString()
                    imageKeys(img) = key
                    images.Images.Add(key, img)
                End If
                Return key
            End SyncLock
        End Function

        Public ReadOnly Property Columns As New ColumnHeaderCollection()
        ''' <summary>
        ''' ColumnsVisible is never read, and this stub draws no header row at all; AdvTree shows a
        ''' header row for its Columns.
        ''' </summary>
        Public Property ColumnsVisible As Boolean = True
        ''' <summary>
        ''' The connector's DashStyle, LineColor and LineWidth are never used here; the lines
        ''' between nodes are TreeView's own, whatever connector is set.
        ''' </summary>
        Public Property NodesConnector As NodeConnector
        Public Property NodeStyle As ElementStyle
        Public ReadOnly Property Styles As New List(Of ElementStyle)
        Public Property SelectionBox As Boolean = True
        Public Property SelectionBoxStyle As eSelectionStyle
        ''' <summary>
        ''' AlternateRowColor and GridRowLines are stored but never read, so rows get no alternate
        ''' colour or grid lines in this stub, unlike AdvTree, which paints both.
        ''' </summary>
        Public Property AlternateRowColor As Color = Color.Empty
        Public Property GridRowLines As Boolean
        Public Property DragDropEnabled As Boolean = True
        ''' <summary>
        ''' MultiSelect is stored but never read. This stub keeps only one selected node, while
        ''' AdvTree with MultiSelect on lets the user select several.
        ''' </summary>
        Public Property MultiSelect As Boolean
        Public Property LicenseKey As String
        ''' <summary>
        ''' The expand-button settings are ignored; TreeView draws its own plus and minus buttons
        ''' whatever type or size is set, whereas AdvTree draws the chosen shape.
        ''' </summary>
        Public Property ExpandButtonType As eExpandButtonType
        Public Property ExpandButtonSize As Size
        Public Property ExpandWidth As Integer
        Public ReadOnly Property BackgroundStyle As New ElementStyle()

        ''' <summary>In-place editing of a node's text, started by a click on the selected node or by BeginEdit.</summary>
        Public Property CellEdit As Boolean
            Get
                Return LabelEdit
            End Get
            Set(value As Boolean)
                LabelEdit = value
            End Set
        End Property

        Public Shadows Event AfterCheck As EventHandler(Of AdvTreeCellEventArgs)
        Public Shadows Event BeforeExpand As EventHandler(Of AdvTreeNodeCancelEventArgs)
        Public Shadows Event AfterExpand As EventHandler(Of AdvTreeNodeEventArgs)
        Public Event AfterNodeSelect As EventHandler(Of AdvTreeNodeEventArgs)
        Public Event NodeClick As EventHandler(Of TreeNodeMouseEventArgs)
        Public Event NodeMouseDown As EventHandler(Of TreeNodeMouseEventArgs)
        Public Event AfterCellEditComplete As EventHandler(Of CellEditEventArgs)
        Public Event BeforeNodeDrop As EventHandler(Of TreeDragDropEventArgs)
        Public Event AfterNodeDrop As EventHandler(Of TreeDragDropEventArgs)

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            initializing = False
        End Sub

        ''' <summary>The selected node; setting it raises AfterNodeSelect.</summary>
        Public Shadows Property SelectedNode As Node
            Get
                Return _selected
            End Get
            Set(value As Node)
                If value Is _selected Then Return
                _selected = value
                settingSelection = True
                Try
                    MyBase.SelectedNode = value
                Finally
                    settingSelection = False
                End Try
                If Not initializing Then RaiseEvent AfterNodeSelect(Me, New AdvTreeNodeEventArgs(eTreeAction.Code, value))
            End Set
        End Property

        ''' <summary>The index of the selected node among the top-level nodes.</summary>
        Public Property SelectedIndex As Integer
            Get
                Return If(_selected Is Nothing, -1, Nodes.IndexOf(_selected))
            End Get
            Set(value As Integer)
                SelectedNode = If(value >= 0 AndAlso value < Nodes.Count, TryCast(Nodes(value), Node), Nothing)
            End Set
        End Property

        ''' <summary>The selected nodes (the selected node, as one node is selected at a time here).</summary>
        Public ReadOnly Property SelectedNodes As List(Of Node)
            Get
                ' The list holds at most the one selected node, even when MultiSelect is True.
                Dim l As New List(Of Node)
                If _selected IsNot Nothing Then l.Add(_selected)
                Return l
            End Get
        End Property

        Protected Overrides Sub OnAfterSelect(e As TreeViewEventArgs)
            MyBase.OnAfterSelect(e)
            If settingSelection Then Return
            Dim n = TryCast(e.Node, Node)
            If n Is _selected Then Return
            _selected = n
            If Not initializing Then RaiseEvent AfterNodeSelect(Me, New AdvTreeNodeEventArgs(eTreeAction.Mouse, n))
        End Sub

        Protected Overrides Sub OnBeforeSelect(e As TreeViewCancelEventArgs)
            MyBase.OnBeforeSelect(e)
            Dim n = TryCast(e.Node, Node)
            If n IsNot Nothing AndAlso Not n.Selectable AndAlso Not settingSelection Then e.Cancel = True
        End Sub

        Protected Overrides Sub OnBeforeCheck(e As TreeViewCancelEventArgs)
            MyBase.OnBeforeCheck(e)
            Dim n = TryCast(e.Node, Node)
            If n IsNot Nothing AndAlso (Not n.Enabled) AndAlso tickByMouse Then e.Cancel = True
        End Sub

        Protected Overrides Sub OnAfterCheck(e As TreeViewEventArgs)
            MyBase.OnAfterCheck(e)
            Dim n = TryCast(e.Node, Node)
            If n IsNot Nothing AndAlso Not initializing Then
                RaiseEvent AfterCheck(Me, New AdvTreeCellEventArgs(If(tickByMouse, eTreeAction.Mouse, eTreeAction.Code), n.Cells(0)))
            End If
        End Sub

        Protected Overrides Sub OnBeforeExpand(e As TreeViewCancelEventArgs)
            MyBase.OnBeforeExpand(e)
            Dim n = TryCast(e.Node, Node)
            If n Is Nothing Then Return
            Dim args As New AdvTreeNodeCancelEventArgs(eTreeAction.Expand, n)
            RaiseEvent BeforeExpand(Me, args)
            e.Cancel = args.Cancel
            If Not e.Cancel Then
                For Each p In n.Nodes.OfType(Of ExpandPlaceholder).ToList()
                    If n.Nodes.Count > 1 Then p.Remove()
                Next
            End If
        End Sub

        Protected Overrides Sub OnAfterExpand(e As TreeViewEventArgs)
            MyBase.OnAfterExpand(e)
            Dim n = TryCast(e.Node, Node)
            If n IsNot Nothing Then RaiseEvent AfterExpand(Me, New AdvTreeNodeEventArgs(eTreeAction.Expand, n))
            For Each p In n.Nodes.OfType(Of ExpandPlaceholder).ToList()
                If n.Nodes.Count > 1 Then p.Remove()
            Next
        End Sub

        Protected Overrides Sub OnNodeMouseClick(e As TreeNodeMouseClickEventArgs)
            MyBase.OnNodeMouseClick(e)
            Dim n = TryCast(e.Node, Node)
            If n Is Nothing Then Return
            If e.Button = MouseButtons.Right Then
                If TypeOf n.ContextMenu Is ContextMenuStrip AndAlso n.ContextMenuStrip Is Nothing Then
                    DirectCast(n.ContextMenu, ContextMenuStrip).Show(Me, e.Location)
                End If
            End If
            RaiseEvent NodeClick(Me, New TreeNodeMouseEventArgs(n, e.Button, e.Clicks, e.X, e.Y))
        End Sub

        ''' <summary>The check box of a node with CheckBoxVisible, drawn at the start of its text.</summary>
        Friend Shared Function CheckBoxBounds(nodeBounds As Rectangle) As Rectangle
            Return New Rectangle(nodeBounds.X + 1, nodeBounds.Y + (nodeBounds.Height - 13) \ 2, 13, 13)
        End Function

        ''' <summary>A click on a node's check box ticks it (no more); a right click selects the node before
        ''' its ContextMenu shows on the button's release.</summary>
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Dim n = TryCast(GetNodeAt(e.Location), Node)
            If n IsNot Nothing AndAlso n.CheckBoxVisible AndAlso e.Button = MouseButtons.Left AndAlso CheckBoxBounds(n.Bounds).Contains(e.Location) Then
                tickByMouse = True
                Try
                    n.Checked = Not n.Checked
                Finally
                    tickByMouse = False
                End Try
                Return
            End If
            If n IsNot Nothing AndAlso e.Button = MouseButtons.Right AndAlso n.Selectable Then SelectedNode = n
            MyBase.OnMouseDown(e)
            If n IsNot Nothing Then RaiseEvent NodeMouseDown(Me, New TreeNodeMouseEventArgs(n, e.Button, e.Clicks, e.X, e.Y))
        End Sub

        Protected Overrides Sub OnBeforeLabelEdit(e As NodeLabelEditEventArgs)
            MyBase.OnBeforeLabelEdit(e)
            Dim n = TryCast(e.Node, Node)
            If n IsNot Nothing AndAlso Not n.Editable Then e.CancelEdit = True
        End Sub

        Protected Overrides Sub OnAfterLabelEdit(e As NodeLabelEditEventArgs)
            MyBase.OnAfterLabelEdit(e)
            Dim n = TryCast(e.Node, Node)
            If n Is Nothing OrElse e.Label Is Nothing OrElse e.CancelEdit Then Return
            e.CancelEdit = True
            n.Text = e.Label
            RaiseEvent AfterCellEditComplete(Me, New CellEditEventArgs(n.Cells(0), eTreeAction.Keyboard, e.Label))
        End Sub

        Protected Overrides Sub OnItemDrag(e As ItemDragEventArgs)
            MyBase.OnItemDrag(e)
            Dim n = TryCast(e.Item, Node)
            If DragDropEnabled AndAlso n IsNot Nothing AndAlso n.DragDropEnabled Then
                AllowDrop = True
                SelectedNode = n
                DoDragDrop(n, DragDropEffects.Move)
            End If
        End Sub

        Protected Overrides Sub OnDragOver(e As DragEventArgs)
            MyBase.OnDragOver(e)
            If e.Data.GetDataPresent(GetType(Node)) OrElse e.Data.GetFormats().Any(Function(f) f.EndsWith("Node")) Then e.Effect = DragDropEffects.Move
        End Sub

        Protected Overrides Sub OnDragDrop(e As DragEventArgs)
            MyBase.OnDragDrop(e)
            Dim n = TryCast(e.Data.GetData(GetType(Node)), Node)
            If n Is Nothing Then
                Dim f = e.Data.GetFormats().FirstOrDefault()
                If f IsNot Nothing Then n = TryCast(e.Data.GetData(f), Node)
            End If
            If n Is Nothing Then Return
            Dim target = TryCast(GetNodeAt(PointToClient(New Point(e.X, e.Y))), Node)
            DropNode(n, target)
        End Sub

        ''' <summary>Moves a node under a new parent (Nothing: the top level) as a drop does, raising BeforeNodeDrop and AfterNodeDrop.</summary>
        Public Sub DropNode(n As Node, target As Node)
            Dim p = target
            While p IsNot Nothing
                If p Is n Then Return
                p = p.Parent
            End While
            Dim args As New TreeDragDropEventArgs(eTreeAction.Mouse, n, n.Parent, target)
            RaiseEvent BeforeNodeDrop(Me, args)
            If args.Cancel Then Return
            n.Remove()
            If target Is Nothing Then Nodes.Add(n) Else target.Nodes.Add(n)
            RaiseEvent AfterNodeDrop(Me, New TreeDragDropEventArgs(eTreeAction.Mouse, n, args.OldParentNode, target))
        End Sub

        Protected Overrides Sub OnDrawNode(e As DrawTreeNodeEventArgs)
            MyBase.OnDrawNode(e)
            Dim n = TryCast(e.Node, Node)
            If n Is Nothing OrElse e.Bounds.IsEmpty Then
                e.DrawDefault = True
                Return
            End If
            Dim sel = (e.State And TreeNodeStates.Selected) <> 0
            Dim font = If(n.Style?.Font, If(n.NodeFont, Me.Font))
            Dim color = If(sel, SystemColors.HighlightText, If(n.Style IsNot Nothing AndAlso Not n.Style.TextColor.IsEmpty, n.Style.TextColor, If(n.Enabled, ForeColor, SystemColors.GrayText)))
            Dim textWidth = TextRenderer.MeasureText(n.Text, font).Width
            Dim box = If(n.CheckBoxVisible, 16, 0)
            If n.CheckBoxVisible Then ControlPaint.DrawCheckBox(e.Graphics, CheckBoxBounds(e.Bounds), If(n.Checked, ButtonState.Checked, ButtonState.Normal) Or If(n.Enabled, ButtonState.Normal, ButtonState.Inactive))
            Dim r As New Rectangle(e.Bounds.X + box, e.Bounds.Y, textWidth, e.Bounds.Height)
            If sel Then e.Graphics.FillRectangle(SystemBrushes.Highlight, r)
            TextRenderer.DrawText(e.Graphics, n.Text, font, r, color, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.NoPrefix)
            ' The further cells go into the columns after the first, or one after another.
            Dim x = If(Columns.Count > 0, Math.Max(r.Right + 8, Columns(0).Width.Absolute), r.Right + 16)
            For i = 1 To n.Cells.Count - 1
                Dim w = If(i < Columns.Count, Columns(i).Width.Absolute, TextRenderer.MeasureText(n.Cells(i).Text, Me.Font).Width + 16)
                TextRenderer.DrawText(e.Graphics, n.Cells(i).Text, Me.Font, New Rectangle(x, e.Bounds.Y, w, e.Bounds.Height), ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
                x += w
            Next
        End Sub
    End Class

End Namespace
