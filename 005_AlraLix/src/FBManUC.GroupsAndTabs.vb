' Keeps a SQLite database in step with the form's group tree, its tab strip and its sub-folder
' trees. Group renames and drags go through nodeUpdate, which writes names, parents, the owning
' collection and sibling order, while tab creation, renaming and reordering write to the Tabs
' table from the tab strip's events. Choosing a group in CT_GroupSelector rebuilds the tabs and
' records selectedGroupID, which AddTab then stores with each new tab, so a group should be chosen
' before tabs are added. The lookup functions report whether a family, folder or sub-folder path
' already has a row, and the sub-folder loaders fill tree nodes one level at a time. Every command
' runs on the shared sqlConnection1, which must already be open.
Imports System.Data.SQLite
Imports System.IO
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar

Partial Public Class FBManUC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tag(2) selects the table: "UserGroup" updates UserGroups, any other value is written as the
    ''' group's GroupPar, after a drop's new parent pn is put there. Tag(0) is the row id in both cases.
    ''' </summary>
    Private Sub nodeUpdate(ByVal n As Node, ByVal pn As Node, ByVal reorder As Boolean)
        ' User groups form a single flat level, so pn is not used in this branch and their order
        ' is renumbered over AdvTree2's root nodes.
        If n.Tag(2) = "UserGroup" Then
            Dim sql As String = "Update UserGroups SET UserGroupName = @UserGroupName WHERE UserGroupID = @UserGroupID"

            Dim sqlCnt As SQLiteCommand
            sqlCnt = New SQLiteCommand()
            sqlCnt.CommandText = sql
            sqlCnt.CommandType = CommandType.Text
            sqlCnt.Connection = sqlConnection1
            sqlCnt.Parameters.AddWithValue("@UserGroupName", removeQuotes(n.Text))
            sqlCnt.Parameters.AddWithValue("@UserGroupID", n.Tag(0))
            sqlCnt.ExecuteNonQuery()

            ' Every root node is renumbered, not just n, each getting its current 0-based index:
            ' roots A, B, C in tree order get UserGroupOrder 0, 1 and 2.
            If reorder Then
                Dim nodeList As New List(Of Node)
                For Each nc As Node In AdvTree2.Nodes
                    nodeList.Add(nc)
                Next

                Dim i As Integer = 0
                For Each n2 As Node In nodeList
                    Dim _sql As String = "Update UserGroups SET UserGroupOrder = " & i.ToString() & " WHERE UserGroupID = @UserGroupID"

                    sqlCnt = New SQLiteCommand()
                    sqlCnt.CommandText = _sql
                    sqlCnt.CommandType = CommandType.Text
                    sqlCnt.Connection = sqlConnection1
                    sqlCnt.Parameters.AddWithValue("@UserGroupID", n2.Tag(0))
                    sqlCnt.ExecuteNonQuery()
                    i += 1
                Next
            End If

        Else
            ' On a drop, the parent's id overwrites Tag(2) before it is read, so the node keeps
            ' its new parent for later calls. With pn Nothing, the existing Tag(2) is written back
            ' unchanged.
            If pn IsNot Nothing Then n.Tag(2) = pn.Tag(0)
            Dim groupPar As String = n.Tag(2)

            Dim sql As String = "Update Groups SET GroupName = @GroupName,GroupPar = @GroupPar WHERE GroupID = @GroupID"
            Dim sqlCnt As SQLiteCommand
            sqlCnt = New SQLiteCommand()
            sqlCnt.CommandText = sql
            sqlCnt.CommandType = CommandType.Text
            sqlCnt.Connection = sqlConnection1
            sqlCnt.Parameters.AddWithValue("@GroupName", removeQuotes(n.Text))
            sqlCnt.Parameters.AddWithValue("@GroupPar", groupPar)
            sqlCnt.Parameters.AddWithValue("@GroupID", n.Tag(0))
            sqlCnt.ExecuteNonQuery()

            ' A drop also hands the moved group, and the groups under it, the collection at the top
            ' of the new parent's branch, as GroupUser names it at every depth.
            If pn IsNot Nothing Then
                ' Climbing Parent until it is Nothing reaches the root of pn's branch. Dropping
                ' onto C, which sits under B under root A, gives A, and a root pn is its own
                ' collection.
                Dim collection As Node = pn
                While collection.Parent IsNot Nothing
                    collection = collection.Parent
                End While
                ' The recursive CTE starts at the moved group and adds each row whose GroupPar is
                ' an id it has already found, so it gathers the whole subtree from the database,
                ' including groups not loaded into the tree. UNION discards rows already produced,
                ' so the recursion ends.
                sqlCnt = New SQLiteCommand("WITH RECURSIVE moved(id) AS (SELECT @GroupID UNION SELECT g.GroupID FROM Groups g JOIN moved ON g.GroupPar = moved.id) " &
                                           "UPDATE Groups SET GroupUser = @GroupUser WHERE GroupID IN moved", sqlConnection1)
                sqlCnt.Parameters.AddWithValue("@GroupUser", collection.Tag(0))
                sqlCnt.Parameters.AddWithValue("@GroupID", n.Tag(0))
                sqlCnt.ExecuteNonQuery()
            End If

            If reorder Then

                Dim nodeList As New List(Of Node)
                ' After a drop, the siblings to renumber are pn's children. Without a new parent,
                ' the group is treated as a root and AdvTree2's top nodes are renumbered.
                If pn IsNot Nothing Then
                    For Each nc As Node In pn.Nodes
                        nodeList.Add(nc)
                    Next
                Else
                    For Each nc As Node In AdvTree2.Nodes
                        nodeList.Add(nc)
                    Next
                End If

                ' A collapsed parent still holds the empty placeholder child that gives it its expand
                ' button; it has no Tag and is passed over before i counts it.
                Dim i As Integer = 0
                For Each n2 As Node In nodeList
                    If n2.Tag Is Nothing Then Continue For
                    Dim _sql As String = "Update Groups SET GroupOrder = " & i.ToString() & " WHERE GroupID = @GroupID"
                    sqlCnt = New SQLiteCommand()
                    sqlCnt.CommandText = _sql
                    sqlCnt.CommandType = CommandType.Text
                    sqlCnt.Connection = sqlConnection1
                    sqlCnt.Parameters.AddWithValue("@GroupID", n2.Tag(0))
                    sqlCnt.ExecuteNonQuery()
                    i += 1
                Next

            End If

        End If
    End Sub
    ''' <summary>
    ''' Each expand of a group node is handed, with the shared connection, to beforeGroupNodeExpand
    ''' before AdvTree2 opens it.
    ''' </summary>
    Private Sub AdvTree2_BeforeExpand(sender As Object, e As AdvTreeNodeCancelEventArgs) Handles AdvTree2.BeforeExpand
        beforeGroupNodeExpand(e.Node, sqlConnection1)
    End Sub
    Private Sub AddNewControlBoxItem()

        ' Any failure while registering the colour table is swallowed, so the plus button is still
        ' added.
        Try
            AddControlBoxColorTable()
        Catch ex As Exception

        End Try
        Dim bt As New DevComponents.DotNetBar.ButtonItem
        With bt
            .Image = My.Resources.PlusSign
            ' This name must match the Name given to the table in AddControlBoxColorTable for the
            ' custom colours to be looked up.
            .CustomColorName = "ControlBoxColorTable"
        End With
        ' Clicking the plus button creates a tab named "New Tab" through AddTab.
        AddHandler bt.Click, AddressOf AddTabClick
        TC_FamilyBrwoser.ControlBox.SubItems.Add(bt)
    End Sub
    Private Sub AddControlBoxColorTable()
        ' Only the Office 2007 renderer receives the table; under any other global renderer
        ' nothing is registered.
        If (TypeOf DevComponents.DotNetBar.Rendering.GlobalManager.Renderer Is DevComponents.DotNetBar.Rendering.Office2007Renderer) Then
            Dim colorTable As New DevComponents.DotNetBar.Rendering.Office2007ButtonItemColorTable()
            colorTable.Name = "ControlBoxColorTable"
            colorTable.Default = New DevComponents.DotNetBar.Rendering.Office2007ButtonItemStateColorTable()
            colorTable.MouseOver = New DevComponents.DotNetBar.Rendering.Office2007ButtonItemStateColorTable()
            Dim baseColor As Color = System.Drawing.Color.FromArgb(CType((CType(255, Byte)), Integer), CType((CType(189, Byte)), Integer), CType((CType(105, Byte)), Integer))
            colorTable.MouseOver.OuterBorder.Start = baseColor
            colorTable.MouseOver.OuterBorder.End = baseColor
            baseColor = System.Drawing.Color.FromArgb(CType((CType(255, Byte)), Integer), CType((CType(231, Byte)), Integer), CType((CType(162, Byte)), Integer))
            colorTable.MouseOver.TopBackground.Start = baseColor
            colorTable.MouseOver.TopBackground.End = baseColor
            colorTable.MouseOver.BottomBackground.Start = baseColor
            colorTable.MouseOver.BottomBackground.End = baseColor
            ' Pressed reuses the mouse-over border colour but fills its top and bottom with this
            ' third colour.
            baseColor = System.Drawing.Color.FromArgb(CType((CType(251, Byte)), Integer), CType((CType(140, Byte)), Integer), CType((CType(60, Byte)), Integer))
            colorTable.Pressed = New DevComponents.DotNetBar.Rendering.Office2007ButtonItemStateColorTable()
            colorTable.Pressed.OuterBorder.Start = System.Drawing.Color.FromArgb(CType((CType(255, Byte)), Integer), CType((CType(189, Byte)), Integer), CType((CType(105, Byte)), Integer))
            colorTable.Pressed.OuterBorder.End = System.Drawing.Color.FromArgb(CType((CType(255, Byte)), Integer), CType((CType(189, Byte)), Integer), CType((CType(105, Byte)), Integer))
            colorTable.Pressed.TopBackground.Start = baseColor
            colorTable.Pressed.TopBackground.End = baseColor
            colorTable.Pressed.BottomBackground.Start = baseColor
            colorTable.Pressed.BottomBackground.End = baseColor
            ' TryCast cannot yield Nothing here, because the TypeOf test above has already passed.
            Dim render As DevComponents.DotNetBar.Rendering.Office2007Renderer = TryCast(DevComponents.DotNetBar.Rendering.GlobalManager.Renderer, DevComponents.DotNetBar.Rendering.Office2007Renderer)
            render.ColorTable.ButtonItemColors.Add(colorTable)
        End If
    End Sub
    Private Sub AddTabClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' An empty Order is accepted here because AddTab recomputes it whenever
        ' importFromExistingFB is False.
        AddTab("New Tab", False, "")
    End Sub


    ''' <summary>
    ''' With importFromExistingFB False, a new tab is created, given an order from the tab count and
    ''' selected. With True, no tab is created: the tab held in Me.tab receives the details, and
    ''' Order must be text that Long.Parse accepts under the invariant culture.
    ''' </summary>
    Private Sub AddTab(ByVal TabName As String, ByVal importFromExistingFB As Boolean, ByVal Order As String)
        Try
            Dim newName As String = TabName
            ' A tab of its own, so a new tab leaves the Search Manager's tab field as it is.
            Dim tab As SuperTabItem = Me.tab
            If importFromExistingFB = False Then
                tab = TC_FamilyBrwoser.CreateTab(newName)
                With tab
                    .ImageIndex = 2
                    ' After CreateTab the count includes the new tab, so with three tabs Order
                    ' becomes "2", the new tab's 0-based position, matching the 0-based TabOrder
                    ' written when tabs are moved.
                    Order = (TC_FamilyBrwoser.Tabs.Count - 1.ToString())
                End With
                AddHandler tab.Click, AddressOf tabClickEvent

            End If

            ' A new GUID string is the tab's id. It goes into Tag(0), the Tooltip and the TabID
            ' column, and the rename and move handlers find the row through Tag(0).
            Dim tabId = Guid.NewGuid.ToString()

            Dim tabDetails As New List(Of String)
            tabDetails.Add(tabId)
            tabDetails.Add(newName)
            ' selectedGroupID is the group last chosen in CT_GroupSelector, so the tab is filed
            ' under that group.
            tabDetails.Add(selectedGroupID)
            tab.Tag = tabDetails
            tab.Tooltip = tabId

            Dim sql As String = "INSERT INTO [Tabs] ([TabID],[TabName],[TabGrouPID],[TabOrder]) VALUES(@TabID, @TabName,@TabGroupID,@TabOrder)"

            Dim sqlCnt As SQLiteCommand
            sqlCnt = New SQLiteCommand()
            sqlCnt.CommandText = sql
            sqlCnt.CommandType = CommandType.Text
            sqlCnt.Connection = sqlConnection1
            sqlCnt.Parameters.AddWithValue("@TabID", tabId)
            sqlCnt.Parameters.AddWithValue("@TabName", removeQuotes(newName))
            sqlCnt.Parameters.AddWithValue("@TabGroupID", selectedGroupID)
            ' Long.Parse throws on empty or non-numeric Order. The catch then shows the error, the
            ' row is not inserted, and a tab created above stays in the strip.
            sqlCnt.Parameters.AddWithValue("@TabOrder", Long.Parse(Order, Globalization.CultureInfo.InvariantCulture))
            sqlCnt.ExecuteNonQuery()
            If importFromExistingFB = False Then
                Me.TC_FamilyBrwoser.SelectedTab = tab
            End If

            ' selectedTabID changes only after the insert succeeds; doesSubFolderExitinDB and
            ' getSubFoldersforRootTab read it.
            selectedTabID = tabId
        Catch ex As Exception
            MsgBox(ex.Message.ToString() & vbNewLine & ex.StackTrace.ToString())
            MsgBox(ex.StackTrace.ToString())
        End Try
    End Sub

    Private Sub AdvTree2_NodeClick(ByVal sender As Object, ByVal e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles AdvTree2.NodeClick
    End Sub

    ''' <summary>
    ''' Clearing first means the strip shows only the chosen group's tabs. With no node selected, it
    ''' stays empty and selectedGroupID keeps its old value.
    ''' </summary>
    Private Sub CT_GroupSelector_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CT_GroupSelector.SelectedIndexChanged
        Dim tabs = TC_FamilyBrwoser.Tabs
        tabs.Clear()
        Dim advtreeSelectedNode As Node = CT_GroupSelector.AdvTree.SelectedNode
        If advtreeSelectedNode IsNot Nothing Then
            PopulateTabsFromSlectedGroup(advtreeSelectedNode.Tag(0), sqlConnection1, TC_FamilyBrwoser)
            selectedGroupID = advtreeSelectedNode.Tag(0)

            ' The first tab is opened through tabClick as if the user had clicked it, so a group
            ' switch always shows a tab's content when one exists.
            If tabs.Count > 0 Then
                Dim stItem As SuperTabItem = tabs(0)
                tabClick(stItem, Nothing)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Any double-click on the tab strip renames the selected tab, and isDBModified is set before
    ''' the rename dialog returns.
    ''' </summary>
    Private Sub SuperTabControl2_TabStripMouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TC_FamilyBrwoser.TabStripMouseDoubleClick
        isDBModified = True
        Dim currentTab As DevComponents.DotNetBar.SuperTabItem = TC_FamilyBrwoser.SelectedTab

        Dim frm_Settings As New frm_TabRename
        ' The dialog's result is stored as it comes, without the removeQuotes step that AddTab
        ' applies to tab names.
        Dim newTabName As String = frm_Settings.rename(currentTab.Text)
        Dim sql As String = "Update Tabs SET TabName = @TabName WHERE TabID = @TabID"

        Dim sqlCnt As SQLiteCommand
        sqlCnt = New SQLiteCommand()
        sqlCnt.CommandText = sql
        sqlCnt.CommandType = CommandType.Text
        sqlCnt.Connection = sqlConnection1
        sqlCnt.Parameters.AddWithValue("@TabName", newTabName)
        sqlCnt.Parameters.AddWithValue("@TabID", currentTab.Tag(0))
        sqlCnt.ExecuteNonQuery()
        currentTab.Text = newTabName
    End Sub

    ''' <summary>
    ''' e.NewOrder lists all tabs after the move, so every TabOrder is rewritten to its 0-based
    ''' position. Moving the third of A, B, C to the front gives C 0, A 1 and B 2.
    ''' </summary>
    Private Sub SuperTabControl2_TabMoved(sender As Object, e As SuperTabStripTabMovedEventArgs) Handles TC_FamilyBrwoser.TabMoved
        isDBModified = True
        Dim i As Integer = 0
        For Each t As SuperTabItem In e.NewOrder
            Dim sql As String = "Update Tabs SET TabOrder = " & i.ToString() & " WHERE TabID = @TabID"
            Dim sqlCnt As SQLiteCommand

            sqlCnt = New SQLiteCommand()
            sqlCnt.CommandText = sql
            sqlCnt.CommandType = CommandType.Text
            sqlCnt.Connection = sqlConnection1
            sqlCnt.Parameters.AddWithValue("@TabID", t.Tag(0))
            sqlCnt.ExecuteNonQuery()

            i += 1
        Next
    End Sub
    ''' <summary>
    ''' Reads every TabItems row of the tab and compares each FamilyID with familyGUID in code. It
    ''' returns False when the tab has no rows or none matches.
    ''' </summary>
    Private Function checkIfFamilyExistsInTabItems(selectedTabId As String, familyGUID As String) As Boolean
        Dim sql As String = "SELECT FamilyID FROM TabItems WHERE TabID = @TabID"

        Dim sqlCnt As SQLiteCommand

        sqlCnt = New SQLiteCommand()
        sqlCnt.CommandText = sql
        sqlCnt.CommandType = CommandType.Text
        sqlCnt.Connection = sqlConnection1
        sqlCnt.Parameters.AddWithValue("@TabID", selectedTabId)
        Using myReader As SQLiteDataReader = sqlCnt.ExecuteReader()
            If myReader.HasRows Then
                While myReader.Read()
                    If myReader.GetString(0) = familyGUID Then
                        Return True
                    End If
                End While
            Else
                Return False
            End If
        End Using
        Return False
    End Function
    ''' <summary>
    ''' Matches both columns in SQL instead, so any returned row means the pair exists.
    ''' </summary>
    Private Function checkIfLiveFolderExistsInTabItems(selectedTabId As String, familyGUID As String) As Boolean
        Dim sql As String = "SELECT FamilyID FROM TabItems WHERE TabID = @TabID AND FamilyID = @FamilyID"
        Dim sqlCnt As SQLiteCommand
        sqlCnt = New SQLiteCommand()
        sqlCnt.CommandText = sql
        sqlCnt.CommandType = CommandType.Text
        sqlCnt.Connection = sqlConnection1
        sqlCnt.Parameters.AddWithValue("@TabID", selectedTabId)
        sqlCnt.Parameters.AddWithValue("@FamilyID", familyGUID)

        Using myReader As SQLiteDataReader = sqlCnt.ExecuteReader()
            If myReader.HasRows Then
                Return True
            Else
                Return False
            End If
        End Using
    End Function
    ''' <summary>
    ''' Runs the same query and scan as checkIfFamilyExistsInTabItems, so both give the same answer
    ''' for the same arguments.
    ''' </summary>
    Private Function checkIfFolderExistsInTabItems(selectedTabId As String, familyGUID As String) As Boolean

        Dim sql As String = "SELECT FamilyID FROM TabItems WHERE TabID = @TabID"
        Dim sqlCnt As SQLiteCommand
        sqlCnt = New SQLiteCommand()
        sqlCnt.CommandText = sql
        sqlCnt.CommandType = CommandType.Text
        sqlCnt.Connection = sqlConnection1
        sqlCnt.Parameters.AddWithValue("@TabID", selectedTabId)
        Using myReader As SQLiteDataReader = sqlCnt.ExecuteReader()
            If myReader.HasRows Then
                While myReader.Read()
                    If myReader.GetString(0) = familyGUID Then
                        Return True
                    End If
                End While
            Else
                Return False
            End If
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Looks a family up by its full path and returns its FamilyID, or Nothing when no row exists.
    ''' The ByRef outputs are set only when a row is found, and a column that cannot be read becomes
    ''' an empty string.
    ''' </summary>
    Private Function doesfamilyExitinDB(fi As FileInfo, ByRef famDate As String, ByRef status As String, ByRef ver As String) As String

        Dim sql As String = "SELECT FamilyID, FamilyDate, Status, Version FROM Family WHERE FamilyPath = @FamilyPath"
        ' Any error is swallowed and falls through to Nothing, so a caller cannot tell a failed
        ' query from a missing row.
        Try
            Dim sqlCnt As SQLiteCommand
            sqlCnt = New SQLiteCommand()
            sqlCnt.CommandText = sql
            sqlCnt.CommandType = CommandType.Text
            sqlCnt.Connection = sqlConnection1
            sqlCnt.Parameters.AddWithValue("@FamilyPath", fi.FullName)
            Using myReader As SQLiteDataReader = sqlCnt.ExecuteReader()
                If myReader.HasRows Then
                    While myReader.Read()
                        Try
                            status = myReader.GetString(2)
                        Catch ex As Exception
                            status = ""
                        End Try

                        Try
                            famDate = myReader.GetString(1)
                        Catch ex As Exception
                            famDate = ""
                        End Try
                        Try
                            ' Version is read with GetValue and ToString, so non-text values are
                            ' accepted too, and a NULL gives an empty string.
                            ver = myReader.GetValue(3).ToString()
                        Catch ex As Exception
                            ver = ""
                        End Try

                        ' Returning inside the loop means only the first matching row is used when
                        ' a path appears more than once.
                        Return myReader.GetString(0)

                    End While
                Else
                    Return Nothing
                End If
            End Using
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A directory is looked up in the Family table by path; unlike doesfamilyExitinDB, the path
    ''' here is first passed through removeQuotes.
    ''' </summary>
    Private Function doesFolderExitinDB(di As DirectoryInfo) As String

        Dim sql As String = "SELECT FamilyID FROM Family WHERE FamilyPath = @FamilyPath"
        Dim sqlCnt As SQLiteCommand
        sqlCnt = New SQLiteCommand()
        sqlCnt.CommandText = sql
        sqlCnt.CommandType = CommandType.Text
        sqlCnt.Connection = sqlConnection1
        sqlCnt.Parameters.AddWithValue("@FamilyPath", removeQuotes(di.FullName))
        Using myReader As SQLiteDataReader = sqlCnt.ExecuteReader()
            If myReader.HasRows Then
                While myReader.Read()
                    Return myReader.GetString(0)

                End While
            Else
                Return Nothing
            End If
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' A match needs the same path, the current selectedTabID and selectedSubFolderID as parent, so
    ''' the same directory under another tab or parent is not found.
    ''' </summary>
    Private Function doesSubFolderExitinDB(di As DirectoryInfo) As String

        Dim sql As String = "SELECT SubFolderID FROM SubFolders WHERE SubFolderPath = @SubFolderPath AND TabID = @TabID AND " & "ParantID = @ParantID"
        Dim sqlCnt As SQLiteCommand
        sqlCnt = New SQLiteCommand()
        sqlCnt.CommandText = sql
        sqlCnt.CommandType = CommandType.Text
        sqlCnt.Connection = sqlConnection1
        sqlCnt.Parameters.AddWithValue("@SubFolderPath", removeQuotes(di.FullName))
        sqlCnt.Parameters.AddWithValue("@TabID", selectedTabID)
        sqlCnt.Parameters.AddWithValue("@ParantID", selectedSubFolderID)
        Using myReader As SQLiteDataReader = sqlCnt.ExecuteReader()
            If myReader.HasRows Then
                While myReader.Read()
                    Return myReader.GetString(0)

                End While
            Else
                Return Nothing
            End If
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Adapts a tab's Click event to tabClick, passing the clicked tab as sender.
    ''' </summary>
    Private Sub tabClickEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        tabClick(sender, Nothing)
    End Sub

    ''' <summary>
    ''' A new style object is built on each call, so every folder node gets its own instance.
    ''' </summary>
    Private Function boldNodeStyle() As ElementStyle
        Dim style As New ElementStyle
        With style
            .Class = ""
            .Name = "BoldNodeStyle"
            .TextColor = Color.Black
            .Font = New Font("Arial", 10, FontStyle.Bold)
        End With
        Return style
    End Function


    ''' <summary>
    ''' Loads only the first level: rows for selectedTabID whose ParantID is the literal 'root',
    ''' sorted by name. Deeper levels are loaded per node by getSubFoldersforSubFolder.
    ''' </summary>
    Private Sub getSubFoldersforRootTab(tree As AdvTree)
        Try


            Dim sql As String = "SELECT SubFolderID, TabID, ParantID, SubFolderPath, SubFolderName, Live FROM SubFolders WHERE TabID = @TabID" & " AND ParantID = 'root'" & " ORDER BY SubFolderName"


            Dim sqlCnt As SQLiteCommand
            sqlCnt = New SQLiteCommand()
            sqlCnt.CommandText = sql
            sqlCnt.CommandType = CommandType.Text
            sqlCnt.Connection = sqlConnection1
            sqlCnt.Parameters.AddWithValue("@TabID", selectedTabID)
            Using myReader As SQLiteDataReader = sqlCnt.ExecuteReader()
                Dim parentNodeId As String = ""

                If myReader.HasRows Then
                    While myReader.Read()
                        Dim sbF As New cl_SubFolder
                        sbF.Name = myReader.GetString(4)
                        sbF.Path = myReader.GetString(3)
                        sbF.SubFolderID = myReader.GetString(0)
                        sbF.TabID = myReader.GetString(1)
                        sbF.ParantID = myReader.GetString(2)
                        ' Each column is read with GetString, so a NULL in any of them throws. The
                        ' catch reports it, and nodes already added stay in the tree.
                        sbF.Live = myReader.GetString(5)
                        Dim root_subFolderNode As New Node(myReader.GetString(4))
                        root_subFolderNode.Tag = sbF
                        root_subFolderNode.DragDropEnabled = True
                        Dim folderIcon As Image = My.Resources.folder
                        root_subFolderNode.ContextMenu = ContextMenuStrip2
                        root_subFolderNode.Image = folderIcon
                        root_subFolderNode.Style = boldNodeStyle()
                        ' The empty child has no Tag. It only gives the collapsed node its expand
                        ' button until real children are loaded.
                        Dim root_emptyChildNode As New Node
                        root_subFolderNode.Nodes.Add(root_emptyChildNode)
                        root_subFolderNode.Editable = True
                        tree.Nodes.Add(root_subFolderNode)
                        root_subFolderNode.Expanded = False
                    End While

                End If
            End Using
        Catch ex As Exception
            MsgBox(ex.Message.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Children are selected by the parent's SubFolderID alone, with no TabID filter. A placeholder
    ''' node, whose Tag is Nothing, makes reading SubFolderID throw into the catch.
    ''' </summary>
    Private Sub getSubFoldersforSubFolder(pNode As Node)
        Try
            Dim cSbF As cl_SubFolder = pNode.Tag
            Dim sql As String = "SELECT SubFolderID, TabID, ParantID, SubFolderPath, SubFolderName, Live FROM SubFolders WHERE ParantID = @ParantID" & " ORDER BY SubFolderName"
            Logger("getSubFoldersforSubFolder -> MSQL String = " & sql)
            Dim sqlCnt As SQLiteCommand
            sqlCnt = New SQLiteCommand()
            sqlCnt.CommandText = sql
            sqlCnt.CommandType = CommandType.Text
            sqlCnt.Connection = sqlConnection1
            sqlCnt.Parameters.AddWithValue("@ParantID", cSbF.SubFolderID)
            Using myReader As SQLiteDataReader = sqlCnt.ExecuteReader()
                Dim parentNodeId As String = ""

                If myReader.HasRows Then
                    While myReader.Read()
                        Dim sbF As New cl_SubFolder
                        sbF.Name = myReader.GetString(4)
                        sbF.Path = myReader.GetString(3)
                        sbF.SubFolderID = myReader.GetString(0)
                        sbF.TabID = myReader.GetString(1)
                        sbF.ParantID = myReader.GetString(2)
                        sbF.Live = myReader.GetString(5)
                        Dim root_subFolderNode As New Node(myReader.GetString(4))
                        root_subFolderNode.Tag = sbF
                        root_subFolderNode.DragDropEnabled = True
                        Dim folderIcon As Image = My.Resources.folder
                        root_subFolderNode.ContextMenu = ContextMenuStrip2
                        root_subFolderNode.Image = folderIcon
                        root_subFolderNode.Style = boldNodeStyle()
                        Dim root_emptyChildNode As New Node
                        root_subFolderNode.Nodes.Add(root_emptyChildNode)
                        root_subFolderNode.Editable = True
                        ' This method does not remove pNode's placeholder or any children already
                        ' present, so they remain beside the newly loaded nodes.
                        pNode.Nodes.Add(root_subFolderNode)
                        root_subFolderNode.Expanded = False
                    End While

                End If
            End Using
        Catch ex As Exception
            MsgBox(ex.Message.ToString())
        End Try
    End Sub
End Class
