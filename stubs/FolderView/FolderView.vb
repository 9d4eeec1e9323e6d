' Stand-in for the LogicNP FolderView control (LogicNP.FolderViewControl): a WinForms TreeView over the
' real file system. Under Desktop are the user's home folder and Computer (the file-system root); a folder's
' entries are read when it is first expanded, each raising NodeAdd (whose handler may delete it).
' Custom nodes with their own icons can be added anywhere. Checking and expanding raise
' BeforeCheck/AfterCheck and BeforeExpand/AfterExpand; BeforeNodeSort and CompareNodes order the
' children of an expanded node. Initialize is raised once, when the control is first shown.
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

Namespace LogicNP.FolderViewControl

    Public Enum NodeAddRelationTypes
        AddAsFirstNode
        AddAsLastNode
        AddAsNextSibling
        AddAsPrevSibling
    End Enum

    Public Enum SortMethods
        None
        [Default]
        Custom
    End Enum

    Public Enum OverlayIcons
        None
        Share
        Link
    End Enum

    Partial Public Class FolderViewEventArgs
        Inherits EventArgs
        Public Sub New(node As FOVTreeNode)
            Me.Node = node
        End Sub
        Public ReadOnly Property Node As FOVTreeNode
    End Class

    Partial Public Class FolderViewCancelEventArgs
        Inherits CancelEventArgs
        Public Sub New(node As FOVTreeNode)
            Me.Node = node
        End Sub
        Public ReadOnly Property Node As FOVTreeNode
    End Class

    Partial Public Class BeforeNodeSortEventArgs
        Inherits EventArgs
        Public Sub New(node As FOVTreeNode)
            Me.Node = node
        End Sub
        Public ReadOnly Property Node As FOVTreeNode
        Public Property SortMethod As SortMethods = SortMethods.Default
    End Class

    Partial Public Class CompareNodesEventArgs
        Inherits EventArgs
        Public Sub New(node1 As FOVTreeNode, node2 As FOVTreeNode)
            Me.Node1 = node1
            Me.Node2 = node2
        End Sub
        Public ReadOnly Property Node1 As FOVTreeNode
        Public ReadOnly Property Node2 As FOVTreeNode
        Public Property Comparison As Integer
    End Class

    Partial Public Class InitializeEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>A node: a file, a folder, or a custom node the program added.</summary>
    Partial Public Class FOVTreeNode
        Inherits TreeNode

        Friend Loaded As Boolean
        Private _iconIndex As Integer

        Public Sub New(text As String, path As String, isFolder As Boolean, isCustom As Boolean)
            MyBase.New(text)
            DisplayName = text
            Me.Path = path
            Me.IsFolderNode = isFolder
            Me.IsCustomNode = isCustom
        End Sub

        Public ReadOnly Property Path As String
        Public Property DisplayName As String
        Public Property UserData As Object
        Private _showCheckBox As Boolean = True

        ''' <summary>Whether this node has a check box (shown even when the tree's ShowCheckBoxes is off).</summary>
        Public Property ShowCheckBox As Boolean
            Get
                Return _showCheckBox
            End Get
            Set(value As Boolean)
                _showCheckBox = value
                If value Then TryCast(TreeView, FolderView)?.ShowNodeCheckBox()
            End Set
        End Property
        Public Property OverlayIconIndex As OverlayIcons
        Private ReadOnly IsFolderNode As Boolean
        Private ReadOnly IsCustomNode As Boolean

        Public Function IsFolder() As Boolean
            Return IsFolderNode
        End Function

        Public Function IsCustom() As Boolean
            Return IsCustomNode
        End Function

        Public Property IconIndex As Integer
            Get
                Return _iconIndex
            End Get
            Set(value As Integer)
                _iconIndex = value
                ImageIndex = value
                SelectedImageIndex = value
            End Set
        End Property

        Public Shadows ReadOnly Property Parent As FOVTreeNode
            Get
                Return TryCast(MyBase.Parent, FOVTreeNode)
            End Get
        End Property

        ''' <summary>True when the node has (or, for an unread folder, may have) children.</summary>
        Public Function HasChildren() As Boolean
            Return Nodes.Count > 0
        End Function

        ''' <summary>The child nodes (the placeholder of an unread folder left out).</summary>
        Public Function GetChildNodes(includeHidden As Boolean) As List(Of FOVTreeNode)
            Return Nodes.OfType(Of FOVTreeNode)().Where(Function(n) Not TypeOf n Is Placeholder).ToList()
        End Function

        ''' <summary>The first child node, or Nothing.</summary>
        Public Function GetChild(includeHidden As Boolean) As FOVTreeNode
            Return GetChildNodes(includeHidden).FirstOrDefault()
        End Function

        ''' <summary>The child whose name is the given text, or Nothing.</summary>
        Public Function FindChild(name As String) As FOVTreeNode
            Return GetChildNodes(True).FirstOrDefault(Function(n) String.Equals(n.DisplayName, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Orders the children as the control does (BeforeNodeSort, then CompareNodes).</summary>
        Public Sub Sort()
            TryCast(TreeView, FolderView)?.SortChildren(Me)
        End Sub

        ''' <summary>Removes the node from the tree.</summary>
        Public Sub Delete()
            Remove()
        End Sub
    End Class

    ''' <summary>The child that makes an unread folder expandable.</summary>
    Friend Class Placeholder
        Inherits FOVTreeNode
        Public Sub New()
            MyBase.New("", "", False, True)
        End Sub
    End Class

    ''' <summary>A folder tree over the file system.</summary>
    Partial Public Class FolderView
        Inherits TreeView

        Private ReadOnly icons As New ImageList() With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(16, 16)}
        Private initialized As Boolean
        Private checking As Boolean

        Public Sub New()
            ImageList = icons
            icons.Images.Add(New Bitmap(16, 16))
            HideSelection = False
        End Sub

        Public Property AllowDragDrop As Boolean
        Public Property AllowNodeRenaming As Boolean
        Public Property QueryHasSubFolders As Boolean = True
        Public Property ShowContextMenus As Boolean
        Public Property ShowFiles As Boolean
        Public Property ShowSpecialFolders As Boolean
        Public Property ShowUIDialogs As Boolean

        ''' <summary>
        ''' These events shadow TreeView's events of the same names but carry other argument types.
        ''' A handler attached through a TreeView-typed reference gets TreeView's own events instead
        ''' of these.
        ''' </summary>
        Public Shadows Event BeforeCheck As EventHandler(Of FolderViewCancelEventArgs)
        Public Shadows Event AfterCheck As EventHandler(Of FolderViewEventArgs)
        Public Shadows Event BeforeExpand As EventHandler(Of FolderViewCancelEventArgs)
        Public Shadows Event AfterExpand As EventHandler(Of FolderViewEventArgs)
        Public Event NodeAdd As EventHandler(Of FolderViewEventArgs)
        Public Event BeforeNodeSort As EventHandler(Of BeforeNodeSortEventArgs)
        Public Event CompareNodes As EventHandler(Of CompareNodesEventArgs)
        Public Event Initialize As EventHandler(Of InitializeEventArgs)

        Private _showCheckBoxes As Boolean

        ''' <summary>Check boxes on every node; off, only the nodes whose ShowCheckBox is on can be ticked.</summary>
        Public Property ShowCheckBoxes As Boolean
            Get
                Return _showCheckBoxes
            End Get
            Set(value As Boolean)
                _showCheckBoxes = value
                ' TreeView can show check boxes only on every node or on none. So when any node's
                ' ShowCheckBox is on, every node in this stub draws a box, and OnBeforeCheck
                ' refuses user ticks on nodes whose ShowCheckBox is off.
                CheckBoxes = value OrElse Nodes.Any(Function(n) n.ShowCheckBox)
            End Set
        End Property

        ''' <summary>A node asks for its check box: the tree shows check boxes (nodes without one refuse the tick).</summary>
        Friend Sub ShowNodeCheckBox()
            If Not CheckBoxes Then CheckBoxes = True
        End Sub

        ''' <summary>Every node of the tree, depth first.</summary>
        Public Shadows ReadOnly Property Nodes As List(Of FOVTreeNode)
            Get
                Dim all As New List(Of FOVTreeNode)
                Collect(MyBase.Nodes, all)
                Return all
            End Get
        End Property

        Private Shared Sub Collect(nodes As TreeNodeCollection, all As List(Of FOVTreeNode))
            For Each n As TreeNode In nodes
                If TypeOf n Is FOVTreeNode AndAlso Not TypeOf n Is Placeholder Then
                    all.Add(DirectCast(n, FOVTreeNode))
                    Collect(n.Nodes, all)
                End If
            Next
        End Sub

        ''' <summary>Raises Initialize and lists the roots, once.</summary>
        Public Sub EnsureInitialized()
            If initialized Then Return
            initialized = True
            RaiseEvent Initialize(Me, New InitializeEventArgs())
            ' As the control shows the shell: Desktop at the top, holding the home folder and the
            ' computer, which holds the file-system root (so a file sits at least three levels down).
            Dim home = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            Dim desktop As New FOVTreeNode("Desktop", home, True, True) With {.Loaded = True, .ShowCheckBox = False}
            Dim computer As New FOVTreeNode("Computer", "", True, True) With {.Loaded = True, .ShowCheckBox = False}
            MyBase.Nodes.Add(desktop)
            If home <> "" AndAlso Directory.Exists(home) Then AddEntry(desktop.Nodes, home, home, True)
            desktop.Nodes.Add(computer)
            AddEntry(computer.Nodes, Path.GetPathRoot(If(home, "/")), Path.GetPathRoot(If(home, "/")), True)
            desktop.Expand()
            computer.Expand()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            EnsureInitialized()
        End Sub

        Public Function AddCustomIcon(img As Image) As Integer
            icons.Images.Add(img)
            Return icons.Images.Count - 1
        End Function

        Public Function AddCustomNode(relative As FOVTreeNode, relation As NodeAddRelationTypes, text As String, iconIndex As Integer, selectedIconIndex As Integer) As FOVTreeNode
            Dim n As New FOVTreeNode(text, "", False, True) With {.IconIndex = iconIndex}
            n.SelectedImageIndex = selectedIconIndex
            Dim target = If(relative Is Nothing, MyBase.Nodes, relative.Nodes)
            Select Case relation
                Case NodeAddRelationTypes.AddAsFirstNode
                    target.Insert(0, n)
                Case NodeAddRelationTypes.AddAsLastNode
                    target.Add(n)
                Case Else
                    Dim siblings = If(relative.Parent Is Nothing, MyBase.Nodes, relative.Parent.Nodes)
                    siblings.Insert(relative.Index + If(relation = NodeAddRelationTypes.AddAsNextSibling, 1, 0), n)
            End Select
            n.Loaded = True
            Return n
        End Function

        Private Sub AddEntry(target As TreeNodeCollection, fullPath As String, name As String, isFolder As Boolean)
            Dim n As New FOVTreeNode(name, fullPath, isFolder, False)
            target.Add(n)
            If isFolder Then n.Nodes.Add(New Placeholder())
            RaiseEvent NodeAdd(Me, New FolderViewEventArgs(n))
        End Sub

        ''' <summary>Reads a folder's entries into its node.</summary>
        Private Sub LoadChildren(n As FOVTreeNode)
            If n.Loaded Then Return
            n.Loaded = True
            For Each p In n.Nodes.OfType(Of Placeholder)().ToList()
                p.Remove()
            Next
            If Not n.IsFolder() OrElse n.IsCustom() Then Return
            Try
                For Each d In New DirectoryInfo(n.Path).GetDirectories().OrderBy(Function(x) x.Name)
                    If (d.Attributes And FileAttributes.Hidden) = 0 AndAlso Not d.Name.StartsWith(".") Then AddEntry(n.Nodes, d.FullName, d.Name, True)
                Next
                If ShowFiles Then
                    For Each f In New DirectoryInfo(n.Path).GetFiles().OrderBy(Function(x) x.Name)
                        If (f.Attributes And FileAttributes.Hidden) = 0 AndAlso Not f.Name.StartsWith(".") Then AddEntry(n.Nodes, f.FullName, f.Name, False)
                    Next
                End If
            Catch ex As UnauthorizedAccessException
            Catch ex As IOException
            End Try
        End Sub

        Friend Sub SortChildren(n As FOVTreeNode)
            Dim args As New BeforeNodeSortEventArgs(n)
            RaiseEvent BeforeNodeSort(Me, args)
            If args.SortMethod <> SortMethods.Custom Then Return
            Dim children = n.GetChildNodes(True)
            children.Sort(Function(a, b)
                              Dim c As New CompareNodesEventArgs(a, b)
                              RaiseEvent CompareNodes(Me, c)
                              Return c.Comparison
                          End Function)
            For Each c In children
                c.Remove()
            Next
            For Each c In children
                n.Nodes.Add(c)
            Next
        End Sub

        Protected Overrides Sub OnBeforeExpand(e As TreeViewCancelEventArgs)
            MyBase.OnBeforeExpand(e)
            Dim n = TryCast(e.Node, FOVTreeNode)
            If n Is Nothing Then Return
            Dim args As New FolderViewCancelEventArgs(n)
            RaiseEvent BeforeExpand(Me, args)
            ' This overwrites any Cancel that TreeView's own BeforeExpand handlers set in
            ' MyBase.OnBeforeExpand. Only the FolderView handlers decide whether the node expands.
            e.Cancel = args.Cancel
            If e.Cancel Then Return
            LoadChildren(n)
            SortChildren(n)
        End Sub

        Protected Overrides Sub OnAfterExpand(e As TreeViewEventArgs)
            MyBase.OnAfterExpand(e)
            Dim n = TryCast(e.Node, FOVTreeNode)
            If n IsNot Nothing Then RaiseEvent AfterExpand(Me, New FolderViewEventArgs(n))
        End Sub

        Protected Overrides Sub OnBeforeCheck(e As TreeViewCancelEventArgs)
            MyBase.OnBeforeCheck(e)
            Dim n = TryCast(e.Node, FOVTreeNode)
            If n Is Nothing Then Return
            ' Only ticks made by the user are refused here. A Checked value set from code arrives
            ' with TreeViewAction.Unknown and still goes through on a node whose ShowCheckBox is
            ' off.
            If Not n.ShowCheckBox AndAlso e.Action <> TreeViewAction.Unknown Then
                e.Cancel = True
                Return
            End If
            Dim args As New FolderViewCancelEventArgs(n)
            RaiseEvent BeforeCheck(Me, args)
            e.Cancel = args.Cancel
        End Sub

        Protected Overrides Sub OnAfterCheck(e As TreeViewEventArgs)
            MyBase.OnAfterCheck(e)
            Dim n = TryCast(e.Node, FOVTreeNode)
            If n IsNot Nothing Then RaiseEvent AfterCheck(Me, New FolderViewEventArgs(n))
        End Sub
    End Class

End Namespace
