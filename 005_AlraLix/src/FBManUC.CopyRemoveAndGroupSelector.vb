' Keeps the family-browser database and its selector trees in step with user actions: linking
' folders to tabs, copying and deleting user groups, groups and tabs, and reacting to tab changes.
' All SQL runs on the shared sqlConnection1, and the copy and delete paths walk the hierarchy
' recursively, from UserGroups to Groups (nested through GroupPar) to Tabs to TabItems. Handlers
' that change data set isDBModified first, then rebuild AdvTree2 with LoadEXGroups2Tree and the
' group selector with rebuilduserGroupSelctor. The selector is rebuilt from the user picked in
' CT_User, and the chosen user is saved to My.Settings so later runs can restore it.
Imports System.IO
Imports System.Data.SQLite
Imports Autodesk.Revit.UI
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar

Partial Public Class FBManUC
    Inherits System.Windows.Forms.Form

    Private Sub addLiveLinkFlderImport(ByVal tabName As String, ByVal tabpath As String, ByVal groupID As String, ByVal computeParmVales As Boolean, ByVal importFromFB As Boolean)
#Region "Connects Libraries to Tabs"
        Dim objSQLCommand As SQLiteCommand
        Dim info As String

        ' The folder is identified by its DirectoryInfo. doesFolderExitinDB returns the Family ID
        ' of the folder's row, or Nothing when the folder has never been recorded.
        Dim tabPathinfo As New DirectoryInfo(tabpath)

        Dim parentfolderid As String = doesFolderExitinDB(tabPathinfo)

        ' A new folder is stored as a Family row named 'FB_Folder' with a fresh GUID. It is then
        ' linked to the current tab (selectedTabID, not a parameter) as a live item, and its
        ' families are imported.
        If parentfolderid = Nothing Then 'DoesFolderExist
            'AddFolder
            Dim g As Guid
            g = Guid.NewGuid()

            Dim famid As String = g.ToString

            info = "INSERT INTO [Family] ([FamilyID],[FamilyName],[FamilyPath]) VALUES(@FamilyID, 'FB_Folder', @FamilyPath)"
            objSQLCommand = New SQLiteCommand
            objSQLCommand.CommandText = info
            objSQLCommand.CommandType = CommandType.Text
            objSQLCommand.Connection = sqlConnection1
            objSQLCommand.Parameters.AddWithValue("@FamilyID", famid)
            objSQLCommand.Parameters.AddWithValue("@FamilyPath", tabPathinfo.FullName)
            objSQLCommand.ExecuteNonQuery()

            info = "INSERT INTO [TabItems] ([TabID],[FamilyID],[Live]) VALUES(@TabID, @FamilyID, 'True')"
            objSQLCommand = New SQLiteCommand
            objSQLCommand.CommandText = info
            objSQLCommand.CommandType = CommandType.Text
            objSQLCommand.Connection = sqlConnection1
            objSQLCommand.Parameters.AddWithValue("@TabID", selectedTabID)
            objSQLCommand.Parameters.AddWithValue("@FamilyID", famid)
            objSQLCommand.ExecuteNonQuery()

            ' Only the folder's top level is scanned, because GetFiles is called without a search
            ' option. Files are imported when they have a .rfa extension in any letter case, are
            ' not backups and are not yet in the database.
            Dim arrFBFilesInoff() As FileInfo = tabPathinfo.GetFiles()
            Dim postrfaname As String
            For Each filename As FileInfo In arrFBFilesInoff
                If filename.Extension.ToLower = ".rfa" Then
                    If isFileABackup(filename.Name) = False Then

                        postrfaname = Me.doesfamilyExitinDB(filename, Nothing, Nothing, Nothing)

                        If postrfaname = Nothing Then 'DoesFB Exist
                            ' processingFamilyName is set before ReportProgress so the import
                            ' worker's progress report carries the name of the family about to be
                            ' added.
                            processingFamilyName = filename.Name
                            BKWker_ImportExistingFB.ReportProgress(0)
                            ' In this branch the caller's computeParmVales decides whether
                            ' parameter values are computed. The existing-folder branch below
                            ' always passes True.
                            addFamRFADatatoDB(filename, computeParmVales, True, postrfaname)
                        End If
                    End If
                End If
            Next filename

        Else 'Folder Exists, Update FamFiles Only
            ' The folder's Family row already exists, so only a missing link to the current tab is
            ' added. This keeps a folder from appearing twice in one tab.
            If checkIfFolderExistsInTabItems(selectedTabID, parentfolderid) = False Then
                info = "INSERT INTO [TabItems] ([TabID],[FamilyID],[Live]) VALUES(@TabID, @FamilyID, 'True')"
                objSQLCommand = New SQLiteCommand
                objSQLCommand.CommandText = info
                objSQLCommand.CommandType = CommandType.Text
                objSQLCommand.Connection = sqlConnection1
                objSQLCommand.Parameters.AddWithValue("@TabID", selectedTabID)
                objSQLCommand.Parameters.AddWithValue("@FamilyID", parentfolderid)
                objSQLCommand.ExecuteNonQuery()
            End If

            Dim arrFBFilesInoff() As FileInfo = tabPathinfo.GetFiles()
            Dim postrfaname As String
            For Each filename As FileInfo In arrFBFilesInoff
                If filename.Extension.ToLower = ".rfa" Then
                    If isFileABackup(filename.Name) = False Then

                        postrfaname = Me.doesfamilyExitinDB(filename, Nothing, Nothing, Nothing)

                        If postrfaname = Nothing Then 'DoesFB Exist
                            processingFamilyName = filename.Name
                            BKWker_ImportExistingFB.ReportProgress(0)
                            ' computeParmVales is not used here. New families found in an
                            ' already-known folder always have their parameter values computed.
                            addFamRFADatatoDB(filename, True, True, postrfaname)
                        End If
                    End If
                End If
            Next

        End If
#End Region
    End Sub

    ''' <summary>
    ''' Picking a node in the group tree enables the add and remove group buttons, records the node
    ''' through getuserGroupNode and rebuilds the group selector so it reflects the change.
    ''' </summary>
    Private Sub AdvTree2_AfterNodeSelect(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeNodeEventArgs) Handles AdvTree2.AfterNodeSelect

        BTN_AddGroup.Enabled = True
        BTN_RemoveGroup.Enabled = True
        getuserGroupNode(AdvTree2.SelectedNode)
        rebuilduserGroupSelctor()

    End Sub

    ''' <summary>
    ''' Duplicates the selected user group with all its nested groups, their tabs and their tab
    ''' items under new GUIDs. The copy is named after the source with " (Copy)" appended.
    ''' </summary>
    Private Sub BTN_CopyUserGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_CopyUserGroup.Click
        isDBModified = True
        Dim objSQLCommand As SQLiteCommand
        Dim info As String
        info = "SELECT UserGroupID, UserGroupName " &
               "FROM UserGroups " &
               "WHERE  UserGroupID = @UserGroupID"

        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@UserGroupID", SelectedUserGroup)

        Dim objUserReader As SQLiteDataReader = objSQLCommand.ExecuteReader()
        Dim SelUG_Id As String = ""
        Dim SelUG_Name As String = ""
        ' UserGroupID is looked up by equality, so at most one row is expected. If several came
        ' back, the last one read would win.
        Do While objUserReader.Read
            SelUG_Id = (objUserReader.GetString(0))
            SelUG_Name = (objUserReader.GetString(1))
        Loop
        objUserReader.Close()

        ' The new user group's order is the number of root nodes in AdvTree2. For example, with 3
        ' user groups shown, the copy gets order 3.
        Dim orderval As Integer = AdvTree2.Nodes.Count

        Dim g As Guid
        g = Guid.NewGuid()

        Dim newUsergroupId As String = g.ToString


        info = "INSERT INTO [UserGroups] ([UserGroupID],[UserGroupName],[UserGroupOrder]) VALUES(@UserGroupID, @UserGroupName, @UserGroupOrder)"
        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@UserGroupID", newUsergroupId)
        objSQLCommand.Parameters.AddWithValue("@UserGroupName", SelUG_Name & " (Copy)")
        objSQLCommand.Parameters.AddWithValue("@UserGroupOrder", orderval)
        objSQLCommand.ExecuteNonQuery()

        ' Top-level groups of a user group have that user group's ID as their GroupPar, so this
        ' selects only the first level. copyGroupstoNewGroups recurses into the deeper levels.
        info = "SELECT GroupID, GroupName, GroupPar, GroupOrder " &
               "FROM Groups " &
               "WHERE  GroupPar = @GroupPar"

        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@GroupPar", SelUG_Id)

        objUserReader = objSQLCommand.ExecuteReader()

        Do While objUserReader.Read
            ' The new user group ID is passed both as the new parent and as the owning user group,
            ' so copied top-level groups hang directly under the copy.
            copyGroupstoNewGroups((objUserReader.GetString(0)), (objUserReader.GetString(1)), newUsergroupId, objUserReader.GetValue(3), newUsergroupId)
        Loop
        objUserReader.Close()

        ' The tree is cleared and reloaded from the database so the copy appears in order with its
        ' subtree.
        AdvTree2.Nodes.Clear()
        LoadEXGroups2Tree(AdvTree2, Nothing, sqlConnection1, CMS_CollectionRMC)
        rebuilduserGroupSelctor()

    End Sub

    ''' <summary>
    ''' Copies one group depth-first: insert the new group row, copy the tabs of the source group
    ''' under it, then recurse for the source's child groups with the new group as parent. For user
    ''' group U' holding group A with subgroup B and tab T, the result is A' (parent U'), then T' in
    ''' A', then B' (parent A'), and every new group gets GroupUser = U'.
    ''' </summary>
    Public Sub copyGroupstoNewGroups(ByVal EXgroupId As String, ByVal EXgroupName As String, ByVal EXgroupPar As String, ByVal EXgroupOrder As Integer, ByVal UsergroupID As String)


        Dim objSQLCommand As SQLiteCommand
        Dim info As String

        Dim aa As Integer = AdvTree2.Nodes.Count

        Dim objUserReader As SQLiteDataReader

        Dim g As Guid
        g = Guid.NewGuid()

        ' Each copied group gets a fresh GUID, so the source group and the copy never share an ID.
        ' Child rows are therefore found by the old ID and written under the new one.
        Dim newGroupID As String = g.ToString


        info = "INSERT INTO [Groups] ([GroupID],[GroupName],[GroupPar],[GroupOrder],[GroupUser]) VALUES(@GroupID, @GroupName, @GroupPar, @GroupOrder, @GroupUser)"
        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@GroupID", newGroupID)
        objSQLCommand.Parameters.AddWithValue("@GroupName", EXgroupName)
        objSQLCommand.Parameters.AddWithValue("@GroupPar", EXgroupPar)
        objSQLCommand.Parameters.AddWithValue("@GroupOrder", EXgroupOrder)
        objSQLCommand.Parameters.AddWithValue("@GroupUser", UsergroupID)
        objSQLCommand.ExecuteNonQuery()

        info = "SELECT TabID, TabName, TabGroupID, TabOrder " &
               "FROM Tabs " &
               "WHERE  TabGroupID = @TabGroupID"

        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@TabGroupID", EXgroupId)

        objUserReader = objSQLCommand.ExecuteReader()


        If objUserReader.HasRows = True Then
            Do While objUserReader.Read

                ' The new group's ID becomes the copied tab's TabGroupID, so the tab moves with
                ' the copy and the source tab is left alone.
                copyTabstoNewGroups((objUserReader.GetString(0)), (objUserReader.GetString(1)), (objUserReader.GetString(2)), objUserReader.GetValue(3), newGroupID)
            Loop
        End If


        info = "SELECT GroupID, GroupName, GroupPar, GroupOrder " &
         "FROM Groups " &
         "WHERE  GroupPar = @GroupPar"

        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@GroupPar", EXgroupId)

        objUserReader = objSQLCommand.ExecuteReader()

        If objUserReader.HasRows = True Then
            Do While objUserReader.Read()
                ' The original UsergroupID is passed unchanged at every depth.
                ' removeSelectedUserGroup relies on GroupUser to find every group belonging to a
                ' user group.
                copyGroupstoNewGroups((objUserReader.GetString(0)), (objUserReader.GetString(1)), newGroupID, objUserReader.GetValue(3), UsergroupID)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Creates a tab with a new GUID but the same name and order in the new group. It then repeats
    ''' each of the source tab's TabItems rows against the new tab.
    ''' </summary>
    Private Sub copyTabstoNewGroups(ByVal tabID As String, ByVal tabName As String, ByVal tabGroupID As String, ByVal tabOrder As Integer, ByVal GroupId As String)

        Dim objSQLCommand As SQLiteCommand
        Dim info As String
        Dim objUserReader As SQLiteDataReader
        Dim g As Guid
        g = Guid.NewGuid()

        Dim newTabID As String = g.ToString

        'Add New tab.
        info = "INSERT INTO [Tabs] ([TabID],[TabName],[TabGroupID],[TabOrder]) VALUES(@TabID, @TabName, @TabGroupID, @TabOrder)"
        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@TabID", newTabID)
        objSQLCommand.Parameters.AddWithValue("@TabName", tabName)
        objSQLCommand.Parameters.AddWithValue("@TabGroupID", GroupId)
        objSQLCommand.Parameters.AddWithValue("@TabOrder", tabOrder)
        objUserReader = objSQLCommand.ExecuteReader()


        'Copy the tab items to the new tab.
        info = "SELECT TabID, FamilyID, Live " &
        "FROM TabItems " &
        "WHERE  TabID = @TabID"

        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@TabID", tabID)

        objUserReader = objSQLCommand.ExecuteReader()
        If objUserReader.HasRows = True Then
            Do While objUserReader.Read
                ' Only the TabItems link is copied. Both tabs then point to the same Family rows,
                ' which are not duplicated, and each keeps its Live flag.
                CopyTabItemstoNewTab(newTabID, (objUserReader.GetString(1)), (objUserReader.GetString(2)))
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Inserts one link between a tab and a family, passing the Live value through as the string
    ''' read from the source row.
    ''' </summary>
    Private Sub CopyTabItemstoNewTab(ByVal tabID As String, ByVal FamilyId As String, ByVal Live As String)
        Dim objSQLCommand As SQLiteCommand
        Dim info As String
        Dim objUserReader As SQLiteDataReader

        info = "INSERT INTO [TabItems] ([TabID],[FamilyID],[Live]) VALUES(@TabID, @FamilyID, @Live)"
        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@TabID", tabID)
        objSQLCommand.Parameters.AddWithValue("@FamilyID", FamilyId)
        objSQLCommand.Parameters.AddWithValue("@Live", Live)
        objSQLCommand.ExecuteNonQuery()


    End Sub
    ''' <summary>
    ''' Closing a browser tab deletes its database rows when TD_CloseTab returns True. On False,
    ''' e.Cancel keeps the tab open and leaves the database unchanged. Tag(0) holds the tab's GUID.
    ''' </summary>
    Private Sub TC_FamilyBrwoser_TabItemClose(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.SuperTabStripTabItemCloseEventArgs) Handles TC_FamilyBrwoser.TabItemClose
        isDBModified = True
        If TD_CloseTab() = True Then

            Me.removeTabandContents(e.Tab.Tag(0))
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Deletes the tab row and then every TabItems link to it. The Family rows the links point to
    ''' are kept, because other tabs or copies may still refer to them.
    ''' </summary>
    Private Sub removeTabandContents(ByVal tabGUID As String)
        Dim objSQLCommand As SQLiteCommand
        Dim info As String
        info = "DELETE FROM [Tabs] WHERE TabID = @TabID"
        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@TabID", tabGUID)
        objSQLCommand.ExecuteNonQuery()
        info = "DELETE FROM [TabItems] WHERE TabID = @TabID"
        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@TabID", tabGUID)
        objSQLCommand.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Returns True without showing any prompt, because the explicit Return replaces the False set
    ''' on the function name.
    ''' </summary>
    Public Function TD_CloseTab() As Boolean
        TD_CloseTab = False

        Return True

    End Function

    ''' <summary>
    ''' Asks through a Revit TaskDialog whether a live family should be moved to a temporary folder,
    ''' and returns True only when Yes is chosen.
    ''' </summary>
    Public Function TD_DeleteLiveFamily(ByVal path As String) As Boolean

        TD_DeleteLiveFamily = False

        Dim tDialog As Autodesk.Revit.UI.TaskDialog = New Autodesk.Revit.UI.TaskDialog("Live Family Selected.")
        tDialog.Id = "TD_ID"
        ' The only buttons are Yes and No, No is the default, and cancellation is off. The Select
        ' Case therefore covers every result the dialog can return.
        tDialog.CommonButtons = TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No
        tDialog.DefaultButton = TaskDialogResult.No
        tDialog.AllowCancellation = False
        tDialog.MainIcon = TaskDialogIcon.TaskDialogIconWarning
        tDialog.MainInstruction = "Warning:"
        tDialog.MainContent = "This is a live family.  Do you want it to be shifted to a Tmp Folder?" & vbNewLine & vbNewLine & path

        Dim tResult As TaskDialogResult = tDialog.Show()

        Select Case tResult
            Case TaskDialogResult.No
                TD_DeleteLiveFamily = False

            Case TaskDialogResult.Yes
                TD_DeleteLiveFamily = True
        End Select


    End Function

    ''' <summary>
    ''' Root nodes in AdvTree2 are user groups. Only a selected node with a parent is treated as a
    ''' group here, and a root node gets the same message as no selection at all.
    ''' </summary>
    Private Sub BTN_RemoveGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_RemoveGroup.Click
        isDBModified = True
        If AdvTree2.SelectedNode Is Nothing Then
            MsgBox("Please Select a Group to delete.")
            Exit Sub
        Else
            If AdvTree2.SelectedNode.Parent Is Nothing Then
                MsgBox("Please Select a Group to delete.")
                Exit Sub


            End If
            Me.removeSelectedGroup(AdvTree2.SelectedNode.Tag(0))
            LoadEXGroups2Tree(AdvTree2, Nothing, sqlConnection1, CMS_CollectionRMC)
            rebuilduserGroupSelctor()
        End If


    End Sub

    ''' <summary>
    ''' Deletes a group together with everything under it. The group row goes first, then its tabs
    ''' through removeTabandContents, then each child group recursively. Deleting the parent row
    ''' first does no harm, because children are found by GroupPar and not through a join.
    ''' </summary>
    Private Sub removeSelectedGroup(ByVal nGUID As String)

        Dim objSQLCommand As SQLiteCommand
        Dim info As String
        Dim objUserReader As SQLiteDataReader


        info = "DELETE FROM [Groups] WHERE GroupID = @GroupID"
        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@GroupID", nGUID)
        objSQLCommand.ExecuteNonQuery()

        'Remove tabs.

        info = "SELECT TabID FROM Tabs " &
            "WHERE  TabGroupID = @TabGroupID"

        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@TabGroupID", nGUID)

        objUserReader = objSQLCommand.ExecuteReader()

        If objUserReader.HasRows = True Then
            Do While objUserReader.Read
                removeTabandContents((objUserReader.GetString(0)))
            Loop
        End If
        objUserReader.Close()

        'Get subGroups

        info = "SELECT GroupID FROM Groups " &
            "WHERE  GroupPar = @GroupPar"

        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@GroupPar", nGUID)

        objUserReader = objSQLCommand.ExecuteReader()

        If objUserReader.HasRows = True Then
            Do While objUserReader.Read
                removeSelectedGroup((objUserReader.GetString(0)))
            Loop
        End If
        objUserReader.Close()


    End Sub

    ''' <summary>
    ''' Deletes a user group in three steps: its row, every group whose GroupUser points to it (each
    ''' removed recursively), and its UserGroupItems membership rows.
    ''' </summary>
    Private Sub removeSelectedUserGroup(ByVal nGUID As String)

        Dim objSQLCommand As SQLiteCommand
        Dim info As String
        Dim objUserReader As SQLiteDataReader


        info = "DELETE FROM [UserGroups] WHERE UserGroupID = @UserGroupID"
        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@UserGroupID", nGUID)
        objSQLCommand.ExecuteNonQuery()

        info = "SELECT GroupID FROM Groups " &
    "WHERE  GroupUser = @GroupUser"

        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@GroupUser", nGUID)

        objUserReader = objSQLCommand.ExecuteReader()

        ' A nested group can be reached twice, once as a GroupUser match and once through its
        ' parent's recursion. The second delete then matches no rows.
        If objUserReader.HasRows = True Then
            Do While objUserReader.Read
                removeSelectedGroup((objUserReader.GetString(0)))
            Loop
        End If

        info = "DELETE FROM [UserGroupItems] WHERE UserGroupID = @UserGroupID"
        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@UserGroupID", nGUID)
        objSQLCommand.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Only a root node, meaning a user group, is accepted here. A nested group selection is
    ''' refused with a message.
    ''' </summary>
    Private Sub Btn_removeuserGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_removeuserGroup.Click
        isDBModified = True

        If AdvTree2.SelectedNode Is Nothing Then
            MsgBox("Please Select a User Group to delete.")
            Exit Sub
        Else
            If AdvTree2.SelectedNode.Parent Is Nothing Then
                Me.removeSelectedUserGroup(AdvTree2.SelectedNode.Tag(0))
                AdvTree2.Nodes.Clear()
                LoadEXGroups2Tree(AdvTree2, Nothing, sqlConnection1, CMS_CollectionRMC)
                rebuilduserGroupSelctor()
            Else
                MsgBox("Please Select a user Group to delete.")
            End If
        End If

    End Sub

    Private Sub CT_User_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CT_User.SelectedIndexChanged
        rebuilduserGroupSelctor()
    End Sub

    ''' <summary>
    ''' Rebuilds the group selector for the user picked in CT_User, saves that user to My.Settings,
    ''' and selects the first group under the first user group.
    ''' </summary>
    Private Sub rebuilduserGroupSelctor()
        ' Errors are swallowed. With no user selected, the build fails silently inside its own
        ' Try, the Tag read below throws, and the setting is left unsaved.
        Try
            CT_GroupSelector.AdvTree.Nodes.Clear()
            ' A backslash is used as the selector's path separator.
            CT_GroupSelector.AdvTree.PathSeparator = "\"
            BuildGroupSelectorForUser()
            My.Settings.prevSelUser = CT_User.SelectedNode.Tag
            My.Settings.Save()


            ' The inner Try covers a selector with no user group, or a first user group with no
            ' groups. Nothing is selected then, and the outer code still completes.
            Try
                CT_GroupSelector.SelectedNode = CT_GroupSelector.Nodes(0).Nodes(0)
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Restores the remembered group selection among pNode's direct children. With nothing stored,
    ''' it selects the first grandchild under the first child and stores that as the new default.
    ''' Otherwise it selects the child whose ID matches the stored one. Deeper levels are not
    ''' searched.
    ''' </summary>
    Private Sub CT_GroupselctorCheckSubNodes(ByVal pNode As Node)

        For Each childNode As Node In pNode.Nodes


            If My.Settings.prevSelGroup = Nothing Then
                CT_GroupSelector.SelectedNode = childNode.Nodes(0)
                My.Settings.prevSelGroup = childNode.Nodes(0).Tag(0)
                My.Settings.Save()


                Exit Sub
            Else
                If childNode.Tag(0) = My.Settings.prevSelGroup Then

                    CT_GroupSelector.SelectedNode = childNode
                    My.Settings.prevSelGroup = childNode.Tag(0)
                    My.Settings.Save()
                    Exit Sub

                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Adds one user group as a root node of the selector, then its group subtree. The user group
    ''' is skipped when its ColMetricImp value conflicts with the current document's units.
    ''' </summary>
    Private Sub buildCT_GroupSlector(ByVal userGroupGuid As String)

        Dim objSQLCommand As SQLiteCommand
        Dim info As String
        Dim objUserReader As SQLiteDataReader
        info = "SELECT UserGroupID, UserGroupName, ColMetricImp " &
               "FROM UserGroups " &
               "WHERE UserGroupID = @UserGroupID " &
               "ORDER BY UserGroupOrder"

        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@UserGroupID", userGroupGuid)

        objUserReader = objSQLCommand.ExecuteReader()

        Do While objUserReader.Read

            ' A metric document hides "Imperial" user groups and any other document hides "Metric"
            ' ones. Every other ColMetricImp value is shown in both cases.
            If isDocMetric = True Then
                If objUserReader.GetString(2) = "Imperial" Then
                    Continue Do
                End If
            Else
                If objUserReader.GetString(2) = "Metric" Then
                    Continue Do
                End If
            End If


            Dim newnode As New Node
            Dim tagDetails As New List(Of String)
            ' The tag holds the ID, the name and the marker "UserGroup". Group nodes put their
            ' parent's GUID in the third slot instead, which tells the two kinds of node apart.
            tagDetails.Add(objUserReader.GetString(0))
            tagDetails.Add(objUserReader.GetString(1))
            tagDetails.Add("UserGroup")
            newnode.Tag = tagDetails
            newnode.Tooltip = newnode.Tag(0)
            newnode.Text = newnode.Tag(1)
            ' User group roots cannot be selected and get a beige style, so only groups can be
            ' chosen in the selector.
            newnode.Selectable = False
            Dim NStyle2 As ElementStyle = New ElementStyle
            NStyle2.Class = ""
            NStyle2.CornerType = eCornerType.Square
            NStyle2.Name = "ElementStyle1"
            NStyle2.TextColor = System.Drawing.SystemColors.ControlText
            NStyle2.BackColor = System.Drawing.Color.Beige
            newnode.Style = NStyle2
            newnode.Expanded = True
            CT_GroupSelector.Nodes.Add(newnode)
            buildCT_GroupSlectorSubNodes(objUserReader.GetString(0), newnode)
        Loop
        objUserReader.Close()
    End Sub

    ''' <summary>
    ''' Recursively adds the child groups of parentGuid, each level sorted by GroupOrder. The result
    ''' mirrors the GroupPar hierarchy with selectable, expanded nodes.
    ''' </summary>
    Private Sub buildCT_GroupSlectorSubNodes(ByVal parentGuid As String, ByVal pNode As Node)
        Dim objSQLCommand As SQLiteCommand
        Dim info As String
        Dim objUserReader As SQLiteDataReader

        info = "SELECT GroupID,GroupName,GroupPar " &
               "FROM Groups " &
               "WHERE GroupPar = @GroupPar " &
               "ORDER BY GroupOrder"

        objSQLCommand = New SQLiteCommand
        objSQLCommand.CommandText = info
        objSQLCommand.CommandType = CommandType.Text
        objSQLCommand.Connection = sqlConnection1
        objSQLCommand.Parameters.AddWithValue("@GroupPar", parentGuid)

        objUserReader = objSQLCommand.ExecuteReader()
        If objUserReader.HasRows = True Then
            Do While objUserReader.Read
                Dim newnode As New Node
                Dim tagDetails As New List(Of String)
                tagDetails.Add(objUserReader.GetString(0))
                tagDetails.Add(objUserReader.GetString(1))
                tagDetails.Add(parentGuid)
                newnode.Tag = tagDetails
                newnode.Tooltip = newnode.Tag(0)
                newnode.Text = newnode.Tag(1)
                newnode.Selectable = True
                newnode.Expanded = True
                pNode.Nodes.Add(newnode)

                buildCT_GroupSlectorSubNodes(objUserReader.GetString(0), newnode)


            Loop

        End If
    End Sub

    ''' <summary>
    ''' Reads the selected user's memberships from UserGroupItems in UserGroupOrder and builds one
    ''' selector root for each. Any failure, including having no selected user, is swallowed and can
    ''' leave the tree partly built.
    ''' </summary>
    Private Sub BuildGroupSelectorForUser()

        Try
            Dim objSQLCommand As SQLiteCommand
            Dim info As String
            Dim objUserReader As SQLiteDataReader
            Dim prevSelUser As String = CT_User.SelectedNode.Tag

            info = "SELECT UserGroupID FROM UserGroupItems " &
        "WHERE UserID = @UserID " &
        "ORDER BY UserGroupOrder"

            objSQLCommand = New SQLiteCommand
            objSQLCommand.CommandText = info
            objSQLCommand.CommandType = CommandType.Text
            objSQLCommand.Connection = sqlConnection1
            objSQLCommand.Parameters.AddWithValue("@UserID", prevSelUser)

            objUserReader = objSQLCommand.ExecuteReader()

            Do While objUserReader.Read()
                buildCT_GroupSlector(objUserReader.GetString(0))
            Loop

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Runs before the main tab changes. It hides the selection buttons, opens About/Settings as a
    ''' modal dialog instead of switching to it, and prepares the tab being opened.
    ''' </summary>
    Private Sub SuperTabControl1_SelectedTabChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.SuperTabStripSelectedTabChangingEventArgs) Handles SuperTabControl1.SelectedTabChanging
        Btn_RemoveSel.Visible = False
        Btn_AddSel.Visible = False

        If e.NewValue.Text = "About/Settings" Then
            ' Cancelling the change keeps the current tab on screen while the About dialog is
            ' open.
            e.Cancel = True
            Dim newForm_aboutsettings As New Frm_About()
            newForm_aboutsettings.ShowDialog()
            Exit Sub
        End If


        ' The Try guards e.OldValue, which can be Nothing, as the explicit check below allows.
        ' When the old tab is Search Manager, its three result trees are emptied on the way out.
        Try

            If e.OldValue.Text = "Search Manager" Then
                advTree_IndexedFamilies.Nodes.Clear()
                advTree_InIndexedFamilies.Nodes.Clear()
                advTree_InvalidFamilies.Nodes.Clear()
            End If
        Catch ex As Exception

        End Try

        If e.OldValue IsNot Nothing Then

            If e.OldValue.Text = "User Manager" Then
                ' Leaving User Manager refreshes the user groups so that edits made there are
                ' picked up.
                refreshUserGroups()
            End If

        End If

        If e.NewValue.Text = "User Manager" Then
            Btn_RemoveSel.Visible = True
            Btn_AddSel.Visible = True
            LoadUserManagerControl()

        ElseIf e.NewValue.Text = "Search Manager" Then
            SuperTabControl2.SelectedTabIndex = 0

            ' The status check is started only when its worker is idle, because RunWorkerAsync on
            ' a busy BackgroundWorker throws. The DB Manager branch below uses the same guard.
            If BKWker_CheckFamStatus.IsBusy Then
                Exit Sub
            Else
                BKWker_CheckFamStatus.RunWorkerAsync()
            End If

        ElseIf e.NewValue.Text = "DB Manager" Then
            SuperTabControl3.SelectedTabIndex = 0
            If Not BKWKer_DBManager.IsBusy Then
                BKWKer_DBManager.RunWorkerAsync()
            End If

        End If

    End Sub

End Class
