' Turns check and uncheck events on folder nodes into database rows and tree updates, and creates
' user groups, optionally importing their groups and tabs from text files. A folder becomes "live"
' for the current tab through a Family row named 'FB_Folder' that holds its path, plus a TabItems
' row that ties that family to selectedTabID. The live state is also shown in the tree as a " -
' (Live)" suffix on the node text, and the check handler reads that suffix back to decide what to
' do. All statements run on the shared sqlConnection1 and depend on the selectedTabID,
' selectedSubFolderID and selectedGroupID fields being set first.
Imports System.IO
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports System.Data.SQLite
Imports DevComponents.DotNetBar.SuperGrid
Imports System.ComponentModel
Imports LogicNP.FolderViewControl

Partial Public Class FBManUC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles a check-state change on a folder node in the file-browser tree; the cell's Tag is
    ''' used as the folder (it is passed to the lookup and its GetFiles is called) and the node's
    ''' Tag as its DirectoryInfo. Checking asks the user through frm_LiveLink, then either links the
    ''' folder live to the selected tab or just lists and checks its .rfa files; unchecking removes
    ''' the live link and resets the file children.
    ''' </summary>
    Private Sub folderNodeChecked(c As Cell, n As Node)

        Dim liveLink As Boolean = False
        Dim returnSTR = ""
        If n.Checked = True Then
            ' A node already marked live is left alone, so re-checking it cannot add a second
            ' suffix or a second TabItems row.
            If n.Text.EndsWith("- (Live)") = True Then Exit Sub
            Dim liveLinkfrm = New frm_LiveLink
            returnSTR = liveLinkfrm.run(c.Tag)
            ' If the dialog was not confirmed, the check is rolled back so the tree matches the
            ' database.
            If liveLinkfrm.closeBtnClick = False Then
                n.Checked = False
                Exit Sub
            End If

            Logger("folderNodeChecked -> Return STR = " & returnSTR)
            ' The dialog result is "flag#tab", for example "True#Doors": field 0 equal to "True"
            ' makes the link live, and field 1 is a new tab name unless it is "Nothing". The
            ' string must hold at least two fields.
            Dim strArray() As String = Split(returnSTR, "#")

            If strArray(0) = "True" Then
                liveLink = True
            Else
                liveLink = False
            End If

            ' The new tab is added before the link rows are written, so the inserts below use the
            ' selectedTabID in effect after AddTab runs.
            If strArray(1) <> "Nothing" Then AddTab(strArray(1), False, "")

            If liveLink = True Then
                Logger("folderNodeChecked -> LiveLink = True")
                ' g is the existing FB_Folder FamilyID for this folder, or Nothing if the folder
                ' has never been recorded.
                Dim g As String = doesFolderExitinDB(c.Tag)
                Dim dInfo As DirectoryInfo = n.Tag
                If c.Checked = True Then
                    ' First time for this folder: a Family row with a fresh GUID stands for the
                    ' folder, and then it is linked to the tab.
                    If g = Nothing Then
                        Logger("folderNodeChecked -> FolderGuid = Nothing")
                        Dim folderGUID = Guid.NewGuid
                        Dim guidstring = folderGUID.ToString
                        ' The path is passed through removeQuotes because it is joined straight
                        ' into the SQL text.
                        Dim msql = "INSERT INTO [Family] ([FamilyID],[FamilyName],[FamilyPath]) VALUES('" & guidstring & "', 'FB_Folder','" & removeQuotes(dInfo.FullName) & "')"
                        Logger("folderNodeChecked -> msql = " & msql)
                        Dim myCommand As New SQLiteCommand
                        myCommand.CommandText = msql
                        myCommand.CommandType = CommandType.Text
                        myCommand.Connection = sqlConnection1
                        myCommand.ExecuteNonQuery()

                        msql = "INSERT INTO [TabItems] ([TabID],[FamilyID],[Live]) VALUES('" & selectedTabID & "', '" & guidstring & "','True')"
                        Logger("folderNodeChecked -> msql = " & msql)
                        myCommand = New SQLiteCommand
                        myCommand.CommandText = msql
                        myCommand.CommandType = CommandType.Text
                        myCommand.Connection = sqlConnection1
                        myCommand.ExecuteNonQuery()
                    Else
                        Logger("folderNodeChecked -> FolderGuid = " & g)
                        ' The folder is already known, so only the tab link is added, and only if
                        ' this tab does not have it yet; this keeps one TabItems row per tab and
                        ' folder.
                        If checkIfFolderExistsInTabItems(selectedTabID, g) = False Then
                            Dim msql = "INSERT INTO [TabItems] ([TabID],[FamilyID],[Live]) VALUES('" & selectedTabID & "', '" & g & "','True')"
                            Dim myCommand = New SQLiteCommand
                            myCommand.CommandText = msql
                            myCommand.CommandType = CommandType.Text
                            myCommand.Connection = sqlConnection1
                            myCommand.ExecuteNonQuery()
                        End If
                    End If
                    ' The suffix appended here is the marker that the early exit above and the
                    ' uncheck branch test for; green text is the visual cue for it.
                    c.Parent.Text = c.Parent.Text + " - (Live)"
                    Dim e1 As ElementStyle = New ElementStyle
                    e1.TextColor = Color.Green
                    c.Parent.Style = e1

                    'folder is live - (Live)

                    If c.Parent.HasChildNodes = True Then
                        Dim fInfosInRoot As FileInfo() = dInfo.GetFiles
                        For Each fInfo As FileInfo In fInfosInRoot
                            If fInfo.Extension.ToLower = ".rfa" Then
                                If isFileABackup(fInfo.Name) = False Then
                                    'file is a native RFA file
                                    Dim fileID As String = doesfamilyExitinDB(fInfo, Nothing, Nothing, Nothing)
                                    If fileID = Nothing Then
                                    End If
                                End If
                            End If
                        Next

                        ' Each file child of a live folder is shown as checked, labelled "File -
                        ' (Live)" and disabled, so it cannot be toggled on its own while the
                        ' folder is live.
                        For Each n1 As Node In c.Parent.Nodes
                            If TypeOf n1.Tag Is FileInfo Then
                                n1.Cells(1).Text = "File - (Live)"
                                n1.Checked = True
                                n1.Style = e1
                                n1.Enabled = False
                            End If

                        Next
                    End If
                Else
                    ' This branch runs when the node is checked but the cell is not; it removes
                    ' only this tab's link and leaves the Family row in place.
                    If g IsNot Nothing Then
                        Dim msql As String = "DELETE FROM [TabItems] WHERE TabID = '" & selectedTabID & "' AND FamilyID = '" & g & "'"
                        Dim deleteCommand1 = New SQLiteCommand
                        deleteCommand1.CommandText = msql
                        deleteCommand1.CommandType = CommandType.Text
                        deleteCommand1.Connection = sqlConnection1
                        deleteCommand1.ExecuteNonQuery()
                    End If

                End If
            Else

                ' Not live: if the folder is already expanded, every file child is checked;
                ' otherwise the file nodes are built from disk below.
                If n.HasChildNodes = True Then
                    If n.Checked = True Then
                        For Each n1 As Node In n.Nodes
                            If TypeOf n1.Tag Is FileInfo Then
                                n1.Checked = True
                            End If
                        Next
                    Else
                        For Each n1 As Node In n.Nodes
                            If TypeOf n1.Tag Is FileInfo Then
                                n1.Checked = False
                            End If
                        Next
                    End If
                Else

                    ' Only .rfa files that isFileABackup rejects are listed, each with a "File"
                    ' cell and a size cell, for example 1234567 bytes shown as "1,234,567".
                    Dim fInfosInRoot As FileInfo() = c.Tag.GetFiles
                    For Each fInfo As FileInfo In fInfosInRoot
                        If fInfo.Extension.ToLower = ".rfa" Then
                            If isFileABackup(fInfo.Name) = False Then
                                Dim fileNode = New Node
                                fileNode.Text = fInfo.Name
                                fileNode.Tag = fInfo
                                fileNode.Image = My.Resources.Document
                                fileNode.Cells.Add(New Cell("File"))
                                fileNode.CheckBoxVisible = True
                                Dim fInfoCell As New Cell(fInfo.Length.ToString("N0"))
                                fInfoCell.StyleNormal = _RightAlignFileSizeStyle
                                fileNode.Cells.Add(fInfoCell)
                                n.Nodes.Add(fileNode)
                                ' Each file node is checked only after it is added under the
                                ' folder, so the check applies to a node that is already in the
                                ' tree.
                                fileNode.Checked = True
                            End If
                        End If
                    Next
                End If
            End If

        Else
            Dim e1 As ElementStyle = New ElementStyle
            e1.TextColor = SystemColors.ControlText
            ' Uncheck of a live folder: the tab link is deleted and the suffix removed, for
            ' example "Families - (Live)" goes back to "Families".
            If n.Text.EndsWith("- (Live)") Then
                Dim g As String = doesFolderExitinDB(c.Tag)
                If g IsNot Nothing Then
                    Dim msql As String = "DELETE FROM [TabItems] WHERE TabID = '" & selectedTabID & "' AND FamilyID = '" & g & "'"
                    Dim deleteCommand1 = New SQLiteCommand
                    deleteCommand1.CommandText = msql
                    deleteCommand1.CommandType = CommandType.Text
                    deleteCommand1.Connection = sqlConnection1
                    deleteCommand1.ExecuteNonQuery()
                End If
                n.Text = n.Text.Replace(" - (Live)", "")
                n.Style = e1

                If n.HasChildNodes = True Then
                    For Each n1 As Node In n.Nodes
                        If TypeOf n1.Tag Is FileInfo Then
                            n1.Cells(1).Text = "File"
                            n1.Enabled = True
                            n1.Checked = False
                            n1.Style = e1
                        End If
                    Next
                End If
            Else
                ' Uncheck of a plain folder: the file children get the same reset as a live
                ' folder's, but no database row changes.
                If n.HasChildNodes Then
                    For Each n1 As Node In n.Nodes
                        If TypeOf n1.Tag Is FileInfo Then
                            n1.Cells(1).Text = "File"
                            n1.Enabled = True
                            n1.Style = e1
                            n1.Checked = False
                        End If
                    Next
                End If
            End If
        End If

        Dim autoIndex As Boolean = My.Settings.autoIndex
    End Sub

    ''' <summary>
    ''' Variant for FOVTreeNode folders that gets the live flag and tab name from its caller instead
    ''' of a dialog, and acts only when n.Checked is False at the time of the call. tabStr Nothing
    ''' means no new tab is added.
    ''' </summary>
    Private Sub folderNodeChecked2(n As FOVTreeNode, liveLink As Boolean, tabStr As String)
        Dim returnSTR = ""

        If n.Checked = False Then
            If tabStr IsNot Nothing Then AddTab(tabStr, False, "")
            If liveLink = True Then
                ' The same find-or-create rule as the check handler: reuse the folder's FB_Folder
                ' Family row if there is one, otherwise create it, then link it to the selected
                ' tab once.
                Dim g As String = doesFolderExitinDB(New DirectoryInfo(n.Path))
                Dim di = New DirectoryInfo(n.Path)
                If g = Nothing Then
                    Dim gid = Guid.NewGuid
                    Dim gStr = gid.ToString
                    Dim msql = "INSERT INTO [Family] ([FamilyID],[FamilyName],[FamilyPath]) VALUES('" & gStr & "', 'FB_Folder','" & removeQuotes(di.FullName) & "')"
                    Dim myCommand = New SQLiteCommand
                    myCommand.CommandText = msql
                    myCommand.CommandType = CommandType.Text
                    myCommand.Connection = sqlConnection1
                    myCommand.ExecuteNonQuery()
                    msql = "INSERT INTO [TabItems] ([TabID],[FamilyID],[Live]) VALUES('" & selectedTabID & "', '" & gStr & "','True')"
                    myCommand = New SQLiteCommand
                    myCommand.CommandText = msql
                    myCommand.CommandType = CommandType.Text
                    myCommand.Connection = sqlConnection1
                    myCommand.ExecuteNonQuery()
                Else
                    If checkIfFolderExistsInTabItems(selectedTabID, g) = False Then
                        Dim msql = "INSERT INTO [TabItems] ([TabID],[FamilyID],[Live]) VALUES('" & selectedTabID & "', '" & g & "','True')"
                        Dim myCommand = New SQLiteCommand
                        myCommand.CommandText = msql
                        myCommand.CommandType = CommandType.Text
                        myCommand.Connection = sqlConnection1
                        myCommand.ExecuteNonQuery()
                    End If
                End If

                ' Each non-backup .rfa file in the folder itself (not in its subfolders) that is
                ' not yet in the database is added; it is also data-mined when autoIndex is set.
                Dim fInfosInRoot As FileInfo() = di.GetFiles
                For Each fInfo As FileInfo In fInfosInRoot
                    If fInfo.Extension.ToLower = ".rfa" Then
                        If isFileABackup(fInfo.Name) = False Then
                            'file is a native RFA file
                            Dim fileID As String = doesfamilyExitinDB(fInfo, Nothing, Nothing, Nothing)
                            If fileID = Nothing Then
                                addFamRFADatatoDB(fInfo, True, True, fileID)
                                If autoIndex = True Then
                                    Call dataMineFamily(fInfo, fileID)
                                End If
                            End If
                        End If
                    End If
                Next
            Else
                ' Without a live link, each qualifying file goes through fileNodeChecked one by
                ' one, with Nothing for its first two arguments.
                Dim di = New DirectoryInfo(n.Path)
                Dim fInfosInRoot As FileInfo() = di.GetFiles
                For Each fInfo As FileInfo In fInfosInRoot
                    If fInfo.Extension.ToLower = ".rfa" Then
                        If isFileABackup(fInfo.Name) = False Then
                            fileNodeChecked(Nothing, Nothing, fInfo, True)
                        End If
                    End If
                Next
            End If

        End If
    End Sub
    ''' <summary>
    ''' Records a subfolder under the selected tab, and does nothing unless liveLink is True. With a
    ''' tree node the real folder path is stored under selectedSubFolderID as parent; with n Nothing
    ''' a named subfolder with no disk path is created at the root.
    ''' </summary>
    Private Sub folderNodeCheckedasSubFolder(n As FOVTreeNode, liveLink As Boolean, SubFldName As String)

        If liveLink = True Then
            If n IsNot Nothing Then
                ' Subfolders have their own table and lookup, separate from the Family rows that
                ' folderNodeChecked2 uses.
                Dim g As String = doesSubFolderExitinDB(New DirectoryInfo(n.Path))
                Dim di = New DirectoryInfo(n.Path)
                ' A row is inserted only when the path is not already recorded, but the file scan
                ' below runs either way.
                If g = Nothing Then
                    Dim gid = Guid.NewGuid
                    Dim gStr = gid.ToString
                    Dim msql = "INSERT INTO [SubFolders] ([SubFolderID],[TabID],[ParantID],[SubFolderPath],[SubFolderName],[Live]) VALUES('" & gStr & "','" & selectedTabID & "','" & selectedSubFolderID & "','" & removeQuotes(n.Path) & "','" & removeQuotes(SubFldName) & "','" & "True" & "')"
                    Dim myCommand = New SQLiteCommand
                    myCommand.CommandText = msql
                    myCommand.CommandType = CommandType.Text
                    myCommand.Connection = sqlConnection1
                    myCommand.ExecuteNonQuery()
                End If


                ' As in folderNodeChecked2, unknown non-backup .rfa files in the folder are added
                ' to the database, but no auto-indexing is done here.
                Dim fInfosInRoot As FileInfo() = di.GetFiles
                For Each fInfo As FileInfo In fInfosInRoot
                    If fInfo.Extension.ToLower = ".rfa" Then
                        If isFileABackup(fInfo.Name) = False Then
                            'file is a native RFA file
                            Dim fileID As String = doesfamilyExitinDB(fInfo, Nothing, Nothing, Nothing)
                            If fileID = Nothing Then
                                addFamRFADatatoDB(fInfo, True, True, fileID)
                            End If
                        End If
                    End If
                Next
            Else
                Dim gid = Guid.NewGuid
                Dim gStr = gid.ToString
                ' The fixed "root" parent and "NoPath" path mark a subfolder that has no folder on
                ' disk; there is no existence check, so each call inserts a new row.
                Dim msql = "INSERT INTO [SubFolders] ([SubFolderID],[TabID],[ParantID],[SubFolderPath],[SubFolderName],[Live]) VALUES('" & gStr & "','" & selectedTabID & "','" & "root" & "','" & "NoPath" & "','" & removeQuotes(SubFldName) & "','" & "True" & "')"
                Dim myCommand = New SQLiteCommand
                myCommand.CommandText = msql
                myCommand.CommandType = CommandType.Text
                myCommand.Connection = sqlConnection1
                myCommand.ExecuteNonQuery()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Returns True and sets famId when a Family row named 'FB_Folder' has exactly this path. The
    ''' inserts above store removeQuotes(FullName), so callers must pass the path in that same form
    ''' to get a match.
    ''' </summary>
    Private Function isLiveFolder(path As String, ByRef famId As String) As Boolean
        Try
            Dim msql = "SELECT FamilyID FROM Family WHERE FamilyPath = @FamilyPath AND FamilyName = 'FB_Folder'"
            Dim mycommand As New SQLiteCommand
            mycommand.CommandText = msql
            mycommand.CommandType = CommandType.Text
            mycommand.Connection = sqlConnection1
            ' This lookup binds the path as a parameter, so quotes in it need no removal.
            mycommand.Parameters.AddWithValue("@FamilyPath", path)
            Using reader = mycommand.ExecuteReader
                ' Only the first matching row is read; famId keeps its old value when nothing
                ' matches.
                If reader.Read = True Then
                    famId = reader.GetValue(0)
                    Return True
                Else
                    Return False
                End If
            End Using
        Catch ex As Exception
            ' Any database error is reported as "not live" rather than raised.
            Return False
        End Try
    End Function

    Private Sub TC_FileBrowser_AfterCollapse(sender As Object, e As AdvTreeNodeEventArgs)
        ' Dropping a folder's children on collapse means a later check finds no child nodes, so
        ' folderNodeChecked rebuilds the file list from disk.
        e.Node.Nodes.Clear()
    End Sub

    ''' <summary>
    ''' Marks the database as changed, creates a default-named user group with no import, then
    ''' refreshes the user-group selector.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Btn_AddUserGroup.Click
        isDBModified = True
        addUserGroup(Nothing, False, Nothing)
        rebuilduserGroupSelctor()
    End Sub

    ''' <summary>
    ''' Adds a user-group node and its UserGroups row, gives every user a membership row, and, when
    ''' importFromFB is set, reads groups and tabs from the text file at groupPath.
    ''' </summary>
    Private Sub addUserGroup(name As String, importFromFB As Boolean, groupPath As String)
        Try
            Dim currentRowsCount As Integer
            Dim myCommand As SQLiteCommand
            Dim msql As String
            Dim userCount As String
            Dim c1 As List(Of String)
            Dim grpID As String


            Dim newUserGrpNode As New Node
            c1 = New List(Of String)
            ' The node Tag is a three-item list: id, display name, and the kind "UserGroup"; the
            ' tooltip and text are read from it.
            c1.Add(Guid.NewGuid.ToString)
            If name Is Nothing Then
                c1.Add("New User Group")
            Else
                c1.Add(name)
            End If
            c1.Add("UserGroup")
            newUserGrpNode.Tag = c1
            newUserGrpNode.Tooltip = newUserGrpNode.Tag(0)
            newUserGrpNode.Text = newUserGrpNode.Tag(1)
            newUserGrpNode.ContextMenu = CMS_CollectionRMC

            Me.AdvTree2.Nodes.Add(newUserGrpNode)
            ' The node is added before the insert so that its index can serve as the order; with
            ' two groups already present the new one gets 2.
            currentRowsCount = Me.AdvTree2.Nodes.Count - 1

            msql = "INSERT INTO [UserGroups] ([UserGroupID],[UserGroupName],[UserGroupOrder],[ColMetricImp]) VALUES(@UserGroupID, @UserGroupName, @UserGroupOrder,'Both')"
            myCommand = New SQLiteCommand
            myCommand.CommandText = msql
            myCommand.CommandType = CommandType.Text
            myCommand.Connection = sqlConnection1
            myCommand.Parameters.AddWithValue("@UserGroupID", newUserGrpNode.Tag(0))
            myCommand.Parameters.AddWithValue("@UserGroupName", newUserGrpNode.Tag(1))
            myCommand.Parameters.AddWithValue("@UserGroupOrder", currentRowsCount)
            myCommand.ExecuteNonQuery()

            msql = "SELECT UserID FROM Users"
            myCommand = New SQLiteCommand
            myCommand.CommandText = msql
            myCommand.CommandType = CommandType.Text
            myCommand.Connection = sqlConnection1
            Using r = myCommand.ExecuteReader
                ' Membership rows get the node count as their order, one more than UserGroupOrder:
                ' with two earlier groups this is "3".
                userCount = Me.AdvTree2.Nodes.Count.ToString
                While r.Read = True
                    grpID = Guid.NewGuid.ToString
                    ' Users are read and memberships inserted on the same connection while the
                    ' reader is still open.
                    msql = "INSERT INTO [UserGroupItems] ([UserGroupItemsID],[UserID],[UserGroupID],[UserGroupOrder]) VALUES('" & grpID & "', '" & r.GetString(0) & "','" & newUserGrpNode.Tag(0) & "','" & userCount & "')"
                    myCommand = New SQLiteCommand
                    myCommand.CommandText = msql
                    myCommand.CommandType = CommandType.Text
                    myCommand.Connection = sqlConnection1
                    myCommand.ExecuteNonQuery()
                End While
            End Using

            ' Import format: each line of groupPath names a group file, and lines naming a missing
            ' file are skipped. Each group-file line is "tabsFile####groupName", and each
            ' tabs-file line is "title####path".
            If importFromFB Then
                Dim myStreamReader = New StreamReader(groupPath)
                Dim aLineGroup = myStreamReader.ReadLine
                Dim grpOrder As Integer

                While aLineGroup IsNot Nothing
                    If aLineGroup IsNot Nothing AndAlso aLineGroup <> "" AndAlso System.IO.File.Exists(aLineGroup) = True Then
                        Dim myStreamReader1 = New StreamReader(aLineGroup)
                        Dim aLine1 = myStreamReader1.ReadLine
                        grpOrder = 0

                        While aLine1 IsNot Nothing
                            ' Blank lines are skipped only in group files; every tabs-file line
                            ' must hold both fields.
                            If aLine1.Trim = "" Then
                                aLine1 = myStreamReader1.ReadLine
                                Continue While
                            End If
                            Dim str() As String = Split(aLine1, "####")
                            Dim tabs = str(0)
                            Dim groupName = str(1)
                            ' The name is stored in a field before ReportProgress so the
                            ' background worker's progress handler can read it; 1 marks a group
                            ' and 2 a tab.
                            processingGroupName = groupName
                            BKWker_ImportExistingFB.ReportProgress(1)
                            grpID = Guid.NewGuid.ToString
                            msql = "INSERT INTO [Groups] ([GroupID],[GroupName],[GroupPar],[GroupOrder],[GroupUser]) VALUES(@GroupID, @GroupName, @GroupPar, @GroupOrder, @GroupUser)"

                            myCommand = New SQLiteCommand
                            myCommand.CommandText = msql
                            myCommand.CommandType = CommandType.Text
                            myCommand.Connection = sqlConnection1
                            myCommand.Parameters.AddWithValue("@GroupID", grpID)
                            myCommand.Parameters.AddWithValue("@GroupName", groupName)
                            myCommand.Parameters.AddWithValue("@GroupPar", newUserGrpNode.Tag(0))
                            ' Group order counts from 0 within each group file, and both parent
                            ' and user are the new user group.
                            myCommand.Parameters.AddWithValue("@GroupOrder", grpOrder)
                            myCommand.Parameters.AddWithValue("@GroupUser", newUserGrpNode.Tag(0))
                            myCommand.ExecuteNonQuery()
                            ' The new group becomes the selected group before its tabs are added
                            ' through AddTab.
                            selectedGroupID = grpID

                            'read tabs and add to group
                            If System.IO.File.Exists(tabs) = True Then
                                Dim myStreamReader3 = New StreamReader(tabs)
                                Dim aLine3 = myStreamReader3.ReadLine
                                Dim tabOrder = 0

                                While aLine3 IsNot Nothing
                                    Dim str1() As String = Split(aLine3, "####")
                                    Dim tabTitle = str1(0)
                                    Dim tabPath = str1(1)
                                    ' Tabs are numbered from 0 in file order, and each tab's
                                    ' folder is then live-linked through addLiveLinkFlderImport.
                                    AddTab(tabTitle, True, tabOrder.ToString)
                                    processingTabName = tabTitle
                                    BKWker_ImportExistingFB.ReportProgress(2)
                                    Call addLiveLinkFlderImport(tabTitle, tabPath, newUserGrpNode.Tag(0), False, True)
                                    aLine3 = myStreamReader3.ReadLine
                                    tabOrder += 1
                                End While
                                myStreamReader3.Close()
                            End If
                            grpOrder += 1
                            aLine1 = myStreamReader1.ReadLine
                        End While
                        myStreamReader1.Close()

                    End If
                    aLineGroup = myStreamReader.ReadLine
                End While
                myStreamReader.Close()
            End If
        Catch ex As Exception
            ' Any failure, including a malformed line or a missing groupPath, ends the whole
            ' method with message boxes instead of an exception, so Button4_Click still rebuilds
            ' the selector afterwards.
            MsgBox(ex.Message.ToString + vbNewLine + ex.StackTrace.ToString)
            MsgBox(ex.StackTrace.ToString)
        End Try

    End Sub
End Class
