' Synchronises a user and user-group grid with the Users and UserGroupItems tables of the SQLite
' database. It also builds the Revit project branch of the family browser tree. The grid pass
' reads each row as a user, keyed by its Tag. Each checkbox column is a user group, keyed by the
' column Tag, and checking it inserts a membership row while clearing it deletes one. For Revit
' projects, the node-add handler gives each .rvt node a placeholder child, and expanding the node
' calls LoadRevitFile and removes the placeholder. populateViewTree fills the System Families,
' Schedules, Legends, Drafting Views and Groups branches from templateDOc. Check changes set
' isDBModified and, while nodeCheckedHandlerOn is True, route to RevitSysFamChecked or
' fileNodeChecked before refreshing the selected tab.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Linq
Imports System.IO
Imports System
Imports System.Data.SQLite
Partial Public Class FBManUC
    Inherits System.Windows.Forms.Form

#Region "   Users Tab   "

    ''' <summary>
    ''' Writes every cell of DataGridView1 back to the database through sqlConnection1, which must
    ''' already be open or the first command throws. Row Tag holds the UserID, and the row header
    ''' text is compared with the Windows user name. Checked cells insert only when no row exists
    ''' and unchecked cells delete, so running it twice leaves the same rows.
    ''' </summary>
    Private Sub refreshUserGroups()

        For Each r As DataGridViewRow In Me.DataGridView1.Rows
            Dim currentUserId As String = r.Tag
            For Each c In r.Cells
                ' The column type decides what a cell means: a checkbox column is one user group,
                ' and any other column holds the user type text.
                If TypeOf Me.DataGridView1.Columns.Item(c.ColumnIndex) Is DataGridViewCheckBoxColumn Then
                    Dim ugCol As DataGridViewCheckBoxColumn = Me.DataGridView1.Columns.Item(c.ColumnIndex)
                    Dim currentUserGID As String = ugCol.Tag
                    ' The comparison is late bound, so a Nothing cell value compares as False and
                    ' is treated as unchecked, taking the delete branch.
                    If c.Value = True Then
                        'Check if EXISTS then add
                        Dim sqlstring As String = "SELECT UserID, UserGroupID FROM UserGroupItems WHERE UserID = @UserID AND UserGroupID = @UserGroupID"

                        Dim cmd As New SQLiteCommand
                        With cmd
                            .CommandText = sqlstring
                            .CommandType = CommandType.Text
                            .Connection = sqlConnection1
                            .Parameters.AddWithValue("@UserID", currentUserId)
                            .Parameters.AddWithValue("@UserGroupID", currentUserGID)
                            Dim reader1 As SQLiteDataReader = .ExecuteReader()
                            ' Inserting only when the lookup finds no row keeps a single
                            ' membership row per user and group pair, so saving again does not
                            ' duplicate it.
                            If reader1.HasRows() = False Then
                                ' The new membership row's key is a fresh GUID string.
                                Dim userItemsID As String = Guid.NewGuid.ToString
                                Dim insertSqlstring As String = "INSERT INTO [UserGroupItems] ([UserGroupItemsID],[UserID],[UserGroupID],[UserGroupOrder]) VALUES(@UserGroupItemsID, @UserID, @UserGroupID, @UserGroupOrder)"
                                Dim insCmd As New SQLiteCommand
                                With insCmd
                                    .CommandText = insertSqlstring
                                    .CommandType = CommandType.Text
                                    .Connection = sqlConnection1
                                    .Parameters.AddWithValue("@UserGroupItemsID", userItemsID)
                                    .Parameters.AddWithValue("@UserID", currentUserId)
                                    .Parameters.AddWithValue("@UserGroupID", currentUserGID)
                                    ' UserGroupOrder is the checkbox column's grid index as text;
                                    ' only newly inserted rows get it, and existing rows keep
                                    ' whatever order they were stored with.
                                    .Parameters.AddWithValue("@UserGroupOrder", ugCol.Index.ToString)
                                    insCmd.ExecuteNonQuery()

                                End With
                                insCmd.Dispose()
                            End If
                            reader1.Close()
                        End With
                        cmd.Dispose()


                    Else
                        'Remove entries
                        'Item to remove is {currentUserId && currentUserGID}
                        Dim sqlstring As String = "DELETE FROM [UserGroupItems] WHERE UserID = @UserID AND UserGroupID = @UserGroupID"

                        ' Deleting a pair that was never stored affects no rows, so unchecked
                        ' groups are deleted without checking first.
                        Dim cmd As New SQLiteCommand
                        With cmd
                            .CommandText = sqlstring
                            .CommandType = CommandType.Text
                            .Connection = sqlConnection1
                            .Parameters.AddWithValue("@UserID", currentUserId)
                            .Parameters.AddWithValue("@UserGroupID", currentUserGID)
                            cmd.ExecuteNonQuery()
                        End With
                    End If

                Else
                    ' Non-checkbox cells are read as the user type string, for example "User".
                    Dim userType As String = c.Value
                    Dim currentUserName As String = r.HeaderCell.Value

                    ' Setting the current Windows user to "User" asks for confirmation first;
                    ' answering No skips the update for this cell only and goes on to the next
                    ' cell of the row.
                    If currentUserName = System.Environment.UserName AndAlso userType = "User" Then
                        Dim resp As DialogResult = MessageBox.Show("You are setting yourself as a ""User"".  This will mean you loose access to setup the structure of Family Browser." & vbNewLine & vbNewLine & "Are you sure you want to do this?", "Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                        If resp = Windows.Forms.DialogResult.No Then
                            Continue For
                        End If
                    End If


                    ' The update runs for every non-checkbox cell, even when the type has not
                    ' changed.
                    Dim sqlstring As String = "Update Users SET UserType = @UserType WHERE UserID = @UserID"
                    Dim cmd As New SQLiteCommand
                    With cmd
                        .CommandText = sqlstring
                        .CommandType = CommandType.Text
                        .Connection = sqlConnection1
                        .Parameters.AddWithValue("@UserType", userType)
                        .Parameters.AddWithValue("@UserID", currentUserId)
                        cmd.ExecuteNonQuery()
                    End With

                End If
            Next
        Next

    End Sub

#End Region

#Region "   Import Existing FB   "

    ''' <summary>
    ''' isDBModified is set before the confirmation, so it stays True even when the user answers No.
    ''' </summary>
    Private Sub BTN_ImportFB_Click(sender As Object, e As EventArgs) Handles BTN_ImportFB.Click

        'Import existing Family Browser Tree structure and  files

        Me.isDBModified = True

        'Check with user if they are sure.
        Dim msgResp As DialogResult = MessageBox.Show("Depending on the size of your exisitng Family Browser Library, this may take some time." & vbCrLf & vbCrLf & "Do you want to continue?", "Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
        ' No is the default button, and anything but Yes stops here before the background import
        ' starts.
        If msgResp <> Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If

        'Use backgrounddworker control
        Me.BKWker_ImportExistingFB.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Builds the Drafting Views, Legends, Schedules, System Families and Groups branches under
    ''' pNode from elements of templateDOc. Each leaf's UserData gets a cl_sysFamily holding path, a
    ''' kind string, the element Id as text and an image, and its FamilyGUID is the result of
    ''' doesSysFamExistinDB for that node. Double quotes in names become two apostrophes. Every
    ''' child is added as the first node, which reverses insertion order, so each branch is sorted
    ''' once filled.
    ''' </summary>
    Private Sub populateViewTree(ByVal path As String, ByVal pNode As LogicNP.FolderViewControl.FOVTreeNode)

        Dim docs As FilteredElementCollector = New FilteredElementCollector(Me.templateDOc).OfClass(GetType(View))
        Dim views = From vw As View In docs Order By vw.Name Ascending
        Dim wTypes = From vw As WallType In (From wtp As Element In New FilteredElementCollector(Me.templateDOc).OfClass(GetType(WallType)) Select wtp) Order By vw.Name Ascending

        'Models
        Dim mNode As LogicNP.FolderViewControl.FOVTreeNode
        Dim mgNode As LogicNP.FolderViewControl.FOVTreeNode
        Dim DVNode As LogicNP.FolderViewControl.FOVTreeNode
        Dim legNode As LogicNP.FolderViewControl.FOVTreeNode
        Dim schNode As LogicNP.FolderViewControl.FOVTreeNode
        Dim sysNode As LogicNP.FolderViewControl.FOVTreeNode

        'All Types
        Dim groupColl As FilteredElementCollector = New FilteredElementCollector(Me.templateDOc).OfClass(GetType(Group))
        Dim groups = From grp As Group In (From grp As Element In groupColl Select grp) Order By grp.Name Ascending

        ' Each AddAsFirstNode goes ahead of earlier siblings, so after these four and the later
        ' Groups node the order under pNode is Groups, System Families, Schedules, Legends,
        ' Drafting Views.
        DVNode = Me.FolderView1.AddCustomNode(pNode, LogicNP.FolderViewControl.NodeAddRelationTypes.AddAsFirstNode, "Drafting Views", Me.drftingViewIcon, Me.drftingViewIcon)
        legNode = Me.FolderView1.AddCustomNode(pNode, LogicNP.FolderViewControl.NodeAddRelationTypes.AddAsFirstNode, "Legends", Me.drftingViewIcon, Me.drftingViewIcon)
        schNode = Me.FolderView1.AddCustomNode(pNode, LogicNP.FolderViewControl.NodeAddRelationTypes.AddAsFirstNode, "Schedules", Me.SchViewIcon, Me.SchViewIcon)
        sysNode = Me.FolderView1.AddCustomNode(pNode, LogicNP.FolderViewControl.NodeAddRelationTypes.AddAsFirstNode, "System Families", Me.sysFamIcon, Me.sysFamIcon)

        'Revit default types
        Dim fColl As FilteredElementCollector = New FilteredElementCollector(Me.templateDOc).WhereElementIsElementType()

        Dim elemf As ElementClassFilter
        ' With the inverted flag True, this filter keeps element types that are not FamilySymbol,
        ' leaving system family types.
        elemf = New ElementClassFilter(GetType(FamilySymbol), True)
        fColl.WherePasses(elemf)

        ' The loop runs once per type, but a category node is built only for the first type seen
        ' in that category. Later types of the same category find it through FindChild and add
        ' nothing, because the inner collector already lists every type of that category.
        For Each ftype As Element In fColl.ToElements

            ' Any exception for one type, such as a type with no category, is swallowed and the
            ' loop moves on to the next type.
            Try

                'Check if Value exisits for "Category Path"

                Dim msNode As LogicNP.FolderViewControl.FOVTreeNode = Nothing
                msNode = sysNode.FindChild(ftype.Category.Name)
                If msNode Is Nothing Then
                    ' A category node is created only when this built-in parameter exists on the
                    ' type; types without it are passed over and may be met again by a later type
                    ' of the same category.
                    Dim famcatParam = ftype.Parameter(CType(-1140422, BuiltInParameter))
                    If famcatParam IsNot Nothing Then
                        'Check if Sub Fam Category already exisits
                        mNode = Me.FolderView1.AddCustomNode(sysNode, LogicNP.FolderViewControl.NodeAddRelationTypes.AddAsFirstNode, ftype.Category.Name, 0, 0)
                        mNode.DisplayName = ftype.Category.Name
                        mNode.Text = ftype.Category.Name
                        ' The category Id is stored as text so it can be read back as an integer
                        ' for the category collector below.
                        mNode.UserData = ftype.Category.Id.ToString
                        mNode.ShowCheckBox = False
                        mNode.OverlayIconIndex = LogicNP.FolderViewControl.OverlayIcons.None
                        mNode.IconIndex = 0

                        'Sub Dir level.
                        Dim sysFF1 As ElementFilter = New LogicalOrFilter(New ElementIsElementTypeFilter(False), New ElementIsElementTypeFilter(True))
                        Dim fColl2 As FilteredElementCollector = New FilteredElementCollector(Me.templateDOc)
                        fColl2.WherePasses(sysFF1)
                        ' The text UserData converts implicitly to Integer, and OfCategory
                        ' receives it as a BuiltInCategory value.
                        Dim cat As Integer = mNode.UserData
                        fColl2.OfCategory(cat)
                        fColl2.WhereElementIsElementType()

                        Dim allfams = From fam As Element In fColl2 Order By fam.Name Ascending Select fam

                        For Each ftype2 As Element In allfams
                            ' If the element is not an ElementType, sfam is Nothing and the next
                            ' line throws; the outer Catch absorbs it, which ends the rest of this
                            ' category's list.
                            Dim sfam As ElementType = TryCast(Me.templateDOc.GetElement(ftype2.Id), ElementType)

                            'Retreive the Preview Image for the ELEMENT

                            Dim ni As LogicNP.FolderViewControl.FOVTreeNode
                            ni = Me.FolderView1.AddCustomNode(mNode, LogicNP.FolderViewControl.NodeAddRelationTypes.AddAsFirstNode, sfam.Name.Replace("""", "''"), Me.sysFamIcon, Me.sysFamIcon)

                            Dim icon As Image = Nothing
                            Dim largeimg As Image = Nothing
                            ' Preview images are taken at 16 by 16 for the tree icon and 128 by
                            ' 128 for the stored image.
                            Try
                                icon = sfam.GetPreviewImage(New Size(16, 16))
                                largeimg = sfam.GetPreviewImage(New Size(128, 128))
                            Catch ex As Exception
                                'Image Threw an error getting thumbnail show standard icon
                                'Just display standard Thumbnail
                                icon = My.Resources.noPreviewS
                                largeimg = My.Resources.noPreviewS
                            End Try
                            ' A Nothing preview and a thrown error are handled alike: both sizes
                            ' fall back to the small no-preview resource.
                            If icon Is Nothing Then
                                icon = My.Resources.noPreviewS
                                largeimg = My.Resources.noPreviewS
                            End If

                            ' Each system type registers its own icon with FolderView1, and the
                            ' node uses the index returned.
                            Dim iconIndex As Integer = Me.FolderView1.AddCustomIcon(icon)
                            ni.IconIndex = iconIndex
                            Dim ncl As New cl_sysFamily
                            ncl.Path = path
                            ncl.FamilyType = "SysFam"
                            ncl.FamilyID = sfam.Id.ToString
                            ncl.FamilyCat = ftype2.Category.Name
                            ncl.FamilyImage = largeimg
                            ni.UserData = ncl
                            ' The node is passed with its cl_sysFamily already attached as
                            ' UserData, and the result is stored back on that object.
                            ncl.FamilyGUID = doesSysFamExistinDB(ni)

                        Next

                        'Sort the mnode
                        mNode.Sort()
                    End If
                End If

            Catch ex As Exception

            End Try
        Next

        'Sort all the System Families Nodes
        sysNode.Sort()

        'Populate other Revit object..
        For Each vw As View In views


            'Drafing nodes
            If vw.ViewType = ViewType.DraftingView Then
                ' Drafting views use the shared drafting icon index, not a per-view preview.
                Dim ni As LogicNP.FolderViewControl.FOVTreeNode = Me.FolderView1.AddCustomNode(DVNode, LogicNP.FolderViewControl.NodeAddRelationTypes.AddAsFirstNode, vw.Name.Replace("""", "''"), 0, 0)

                Dim sysimg As Image = Nothing
                sysimg = My.Resources.DFViewIcon
                ni.IconIndex = Me.drftingViewIcon

                Dim ncl As New cl_sysFamily

                ncl.Path = path
                ncl.FamilyType = "DraftingView"
                ncl.FamilyCat = "DraftingView"
                ncl.FamilyID = vw.Id.ToString
                ncl.FamilyImage = My.Resources.DFViewIcon
                ni.UserData = ncl
                ncl.FamilyGUID = doesSysFamExistinDB(ni)

            ElseIf vw.ViewType = ViewType.Legend Then
                ' Legends are stored with the same "DraftingView" type and category strings as
                ' drafting views; only the parent branch tells them apart.
                Dim ni As LogicNP.FolderViewControl.FOVTreeNode = Me.FolderView1.AddCustomNode(legNode, LogicNP.FolderViewControl.NodeAddRelationTypes.AddAsFirstNode, vw.Name.Replace("""", "''"), 0, 0)

                Dim sysimg As Image = Nothing
                sysimg = My.Resources.DFViewIcon
                ni.IconIndex = Me.drftingViewIcon

                Dim ncl As New cl_sysFamily

                ncl.Path = path
                ncl.FamilyType = "DraftingView"
                ncl.FamilyCat = "DraftingView"
                ncl.FamilyID = vw.Id.ToString
                ncl.FamilyImage = My.Resources.DFViewIcon
                ni.UserData = ncl
                ncl.FamilyGUID = doesSysFamExistinDB(ni)

            ElseIf vw.ViewType = ViewType.Schedule Then
                ' Views whose name contains "<Revision Schedule>" are left out of the tree.
                If vw.Name.Contains("<Revision Schedule>") Then
                    'Skip it
                Else
                    'Add it
                    Dim ni As LogicNP.FolderViewControl.FOVTreeNode = Me.FolderView1.AddCustomNode(schNode, LogicNP.FolderViewControl.NodeAddRelationTypes.AddAsFirstNode, vw.Name.Replace("""", "''"), 0, 0)

                    Dim sysimg As Image = Nothing
                    sysimg = My.Resources.SchViewIcon
                    Dim ncl As New cl_sysFamily
                    ncl.Path = path
                    ncl.FamilyType = "Schedule"
                    ncl.FamilyCat = "Schedule"
                    ncl.FamilyID = vw.Id.ToString
                    ncl.FamilyImage = My.Resources.SchViewIcon
                    ni.UserData = ncl
                    ncl.FamilyGUID = doesSysFamExistinDB(ni)
                    ni.IconIndex = Me.SchViewIcon
                End If
            End If
        Next
        ' Sorting after the loop undoes the reversed order produced by AddAsFirstNode.
        DVNode.Sort()
        legNode.Sort()
        schNode.Sort()
        ' Groups is created after the view loop, so it ends up first under pNode; DVNode and mNode
        ' are reused here as its Detail and Model children.
        mgNode = Me.FolderView1.AddCustomNode(pNode, LogicNP.FolderViewControl.NodeAddRelationTypes.AddAsFirstNode, "Groups", Me.drftingViewIcon, Me.drftingViewIcon)

        DVNode = Me.FolderView1.AddCustomNode(mgNode, LogicNP.FolderViewControl.NodeAddRelationTypes.AddAsFirstNode, "Detail", Me.drftingViewIcon, Me.drftingViewIcon)
        mNode = Me.FolderView1.AddCustomNode(mgNode, LogicNP.FolderViewControl.NodeAddRelationTypes.AddAsFirstNode, "Model", Me.drftingViewIcon, Me.drftingViewIcon)

        For Each grp As Group In groups
            Dim gNode As LogicNP.FolderViewControl.FOVTreeNode = Nothing

            ' The group's category decides the branch: detail groups go under Detail and model
            ' groups under Model.
            Select Case grp.Category.Id.IntegerValue
                Case BuiltInCategory.OST_IOSDetailGroups
                    gNode = Me.FolderView1.AddCustomNode(DVNode, LogicNP.FolderViewControl.NodeAddRelationTypes.AddAsFirstNode, grp.Name.Replace("""", "''"), 0, 0)
                Case BuiltInCategory.OST_IOSModelGroups
                    gNode = Me.FolderView1.AddCustomNode(mNode, LogicNP.FolderViewControl.NodeAddRelationTypes.AddAsFirstNode, grp.Name.Replace("""", "''"), 0, 0)
                Case Else
                    ' Groups in any other category get no node and no cl_sysFamily.
                    Continue For
            End Select

            Dim sysimg As Image = Nothing
            sysimg = My.Resources.GroupLarge
            Dim ncl As New cl_sysFamily
            ncl.Path = path
            ncl.FamilyType = "GroupView"
            ncl.FamilyCat = "GroupView"
            ncl.FamilyID = grp.Id.ToString
            ncl.FamilyImage = My.Resources.GroupLarge
            gNode.UserData = ncl
            ncl.FamilyGUID = doesSysFamExistinDB(gNode)


        Next


    End Sub

    ''' <summary>
    ''' Runs as FolderView1 adds each node. It first shows a checkbox, then deletes files that are
    ''' not .rvt, .rfa, .docx, .pdf or .mp4. It also deletes .rfa and .rvt files that isFileABackup
    ''' reports as backups. A remaining .rvt node loses its checkbox and gets a placeholder child,
    ''' so it shows as expandable until FolderView1_AfterExpand loads the project.
    ''' </summary>
    Private Sub FolderView1_NodeAdd(ByVal sender As Object, ByVal e As LogicNP.FolderViewControl.FolderViewEventArgs) Handles FolderView1.NodeAdd

        Try
            Dim node As LogicNP.FolderViewControl.FOVTreeNode = e.Node
            node.ShowCheckBox = True
            ' Folders keep their checkbox and are never removed here.
            If node.IsFolder() = False Then
                If node.Path.ToLower.EndsWith(".rvt") = False Then
                    If node.Path.ToLower.EndsWith(".rfa") = False Then
                        'Keep other files like Word, PDF or MP4
                        If node.Path.ToLower.EndsWith(".docx") Then

                        ElseIf node.Path.ToLower.EndsWith(".pdf") Then

                        ElseIf node.Path.ToLower.EndsWith(".mp4") Then

                        Else
                            node.Delete()
                        End If
                    Else
                        'It is a rfa check if file is a backup
                        If isFileABackup(node.Path.ToString) Then
                            node.Delete()
                        End If
                    End If
                End If


                If node.Path.ToLower.EndsWith(".rvt") Then
                    'Check if the file is a backup
                    If isFileABackup(node.Path.ToString) Then
                        node.Delete()
                    Else
                        node.ShowCheckBox = False

                        ' The "Test Sub Node" display name is the marker FolderView1_AfterExpand
                        ' looks for to decide whether the project still needs loading.
                        Me.FolderView1.AddCustomNode(node, LogicNP.FolderViewControl.NodeAddRelationTypes.AddAsFirstNode, "Test Sub Node", 0, 0)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Every check change marks the database as modified, even while nodeCheckedHandlerOn is False.
    ''' </summary>
    Private Sub FolderView1_AfterCheck(sender As Object, e As LogicNP.FolderViewControl.FolderViewEventArgs) Handles FolderView1.AfterCheck

        Me.isDBModified = True
        ' When nodeCheckedHandlerOn is False, only the flag is set; no database routing and no tab
        ' refresh take place.
        If Me.nodeCheckedHandlerOn = True Then
            If e.Node.IsFolder = False Then
                ' A leaf three levels under an .rvt node is a system type (project, System
                ' Families, category, type) or a group (project, Groups, Detail or Model, group),
                ' and both go to RevitSysFamChecked.
                If e.Node.Parent.Parent.Parent.Path.ToLower.EndsWith(".rvt") Then
                    'If it is a revit sys family
                    RevitSysFamChecked(e.Node, e.Node.Checked)
                ElseIf e.Node.Parent.DisplayName = "Drafting Views" Then
                    ' Drafting views, schedules and legends sit two levels below the project node,
                    ' so they are matched by parent name and grandparent path.
                    If e.Node.Parent.Parent.Path.ToLower.EndsWith(".rvt") Then
                        'If  it is a revit sys family buty is a drafting view
                        RevitSysFamChecked(e.Node, e.Node.Checked)
                    End If
                ElseIf e.Node.Parent.DisplayName = "Schedules" Then
                    If e.Node.Parent.Parent.Path.ToLower.EndsWith(".rvt") Then
                        RevitSysFamChecked(e.Node, e.Node.Checked)
                    End If
                ElseIf e.Node.Parent.DisplayName = "Legends" Then
                    If e.Node.Parent.Parent.Path.ToLower.EndsWith(".rvt") Then
                        RevitSysFamChecked(e.Node, e.Node.Checked)
                    End If
                Else
                    'Its treated as a file
                    If e.Node.Path.ToLower.EndsWith(".rfa") Then
                        Dim f As New FileInfo(e.Node.Path)
                        fileNodeChecked(Nothing, Nothing, f, e.Node.Checked)
                    Else : Dim f As New FileInfo(e.Node.Path)
                        fileNodeChecked(Nothing, Nothing, f, e.Node.Checked)
                    End If
                End If
            End If

            'Call the Tab Clisk to update the Listview Selectioned
            tabClick(TC_FamilyBrwoser.SelectedTab, Nothing)

        End If
    End Sub

    ''' <summary>
    ''' The first expansion of an .rvt node finds the placeholder, shows "Opening Revit Project" on
    ''' it while LoadRevitFile runs, then deletes it. Later expansions find no placeholder and do
    ''' not reload.
    ''' </summary>
    Private Sub FolderView1_AfterExpand(sender As Object, e As LogicNP.FolderViewControl.FolderViewEventArgs) Handles FolderView1.AfterExpand
        If e.Node.Path.ToLower.EndsWith(".rvt") Then
            Dim n As LogicNP.FolderViewControl.FOVTreeNode = e.Node.GetChild(False)
            If n IsNot Nothing AndAlso n.DisplayName = "Test Sub Node" Then
                n.Text = "Opening Revit Project"
                Dim f As New FileInfo(e.Node.Path)
                LoadRevitFile(e.Node, f)
                n.Delete()
            End If
        End If
        ' Each expansion, of any node, reapplies check states from currentTabfamNodeLst, so newly
        ' shown children reflect the current tab's selection.
        Me.checkFileBrowserCheckedStatus(Me.currentTabfamNodeLst)

    End Sub


#End Region

End Class
