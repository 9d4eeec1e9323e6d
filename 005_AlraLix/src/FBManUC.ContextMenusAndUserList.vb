' Handles the family browser's context-menu commands and the user-manager buttons of the FBManUC
' form. Family and subfolder removals read the selected nodes of the AdvTree in the current tab
' panel and delete link rows with parameterised SQLite commands on Mod_Shared.sqlConnection1. Each
' of these commands ends by calling tabClick on the selected tab to rebuild the view. Subfolder
' removal first fills the shared subNodesToRemove list recursively and only then deletes any row.
' User removal clears a user's rows across several tables, and user addition offers domain
' accounts from WMI that are not yet in the database.
Imports System.Data.SQLite
Imports System.IO
Imports System.Management
Imports DevComponents.AdvTree

Partial Public Class FBManUC
    Inherits System.Windows.Forms.Form

#Region "Variables"


#End Region
#Region " CheckBox handilng code "
    ''' <summary>
    ''' Each selected node's Tag is treated as a cl_Family. Live families are moved aside on disk,
    ''' while other families have at most a link row removed from the database, so their files stay
    ''' where they are.
    ''' </summary>
    Private Sub RemoveSelectedFamiliesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS_RemoveSelectedFamiliesToolStripMenuItem.Click
        ' The tree is taken to be the first control of the selected tab panel; the other tree
        ' commands here use the same lookup.
        Dim aTree As AdvTree = TC_FamilyBrwoser.SelectedPanel.Controls(0)
        For Each node As Node In aTree.SelectedNodes
            Dim family As cl_Family
            family = CType(node.Tag, cl_Family)

            ' Delete LiveFamily and keep a backup after revit reloads

            If family.FamilyIsLive Then
                ' The file is moved only when TD_DeleteLiveFamily returns True for the tmp folder
                ' beside the family file; otherwise the live family is left as it is.
                If TD_DeleteLiveFamily(Path.GetDirectoryName(family.FamilyPath) & "\tmp") Then
                    If Directory.Exists(Path.GetDirectoryName(family.FamilyPath) & "\tmp") = False Then
                        Directory.CreateDirectory(Path.GetDirectoryName(family.FamilyPath) & "\tmp")
                    End If
                    ' The file keeps the name FamilyName inside tmp; File.Move throws if a file of
                    ' that name is already there.
                    IO.File.Move(family.FamilyPath, Path.GetDirectoryName(family.FamilyPath) & "\tmp\" & family.FamilyName)
                End If
            Else

                ' Paths ending in .rvt skip the database lookup and delete by the FamilyGUID
                ' stored on the node; every other path goes through isFileABackup and
                ' doesfamilyExitinDB first.
                If family.FamilyPath.ToLower.EndsWith(".rvt") = True Then 'if the file isnt a revit family the file properties wont mathc the revit file so skip

                    ' A family whose parent node is a subfolder is unlinked from that subfolder
                    ' only; a top-level family, or one under a parent that is not a subfolder, is
                    ' unlinked from the tab given by selectedTabID.
                    If node.Parent IsNot Nothing Then
                        If TypeOf node.Parent.Tag Is cl_SubFolder Then
                            Dim subnode As cl_SubFolder = CType(node.Parent.Tag, cl_SubFolder)
                            'Delete from subfolderitems
                            Dim sql As String = "DELETE FROM [SubFolderItems] WHERE SubfolderID = @SubFolderID AND FamilyID = @FamilyID"
                            Dim cmd1 As New SQLiteCommand
                            cmd1.CommandText = sql
                            cmd1.CommandType = CommandType.Text
                            cmd1.Connection = Mod_Shared.sqlConnection1
                            cmd1.Parameters.AddWithValue("@SubFolderID", subnode.SubFolderID)
                            cmd1.Parameters.AddWithValue("@FamilyID", family.FamilyGUID)
                            cmd1.ExecuteNonQuery()
                        Else
                            'remove from tabItems
                            Dim sql As String = "DELETE FROM [TabItems] WHERE TabID = @TabID AND FamilyID = @FamilyID"
                            Dim cmd1 As New SQLiteCommand
                            cmd1.CommandText = sql
                            cmd1.CommandType = CommandType.Text
                            cmd1.Connection = Mod_Shared.sqlConnection1
                            cmd1.Parameters.AddWithValue("@TabID", selectedTabID)
                            cmd1.Parameters.AddWithValue("@FamilyID", family.FamilyGUID)
                            cmd1.ExecuteNonQuery()
                        End If
                    Else
                        'remove from tabItems
                        Dim sql As String = "DELETE FROM [TabItems] WHERE TabID = @TabID AND FamilyID = @FamilyID"
                        Dim cmd1 As New SQLiteCommand
                        cmd1.CommandText = sql
                        cmd1.CommandType = CommandType.Text
                        cmd1.Connection = Mod_Shared.sqlConnection1
                        cmd1.Parameters.AddWithValue("@TabID", selectedTabID)
                        cmd1.Parameters.AddWithValue("@FamilyID", family.FamilyGUID)
                        cmd1.ExecuteNonQuery()
                    End If

                Else
                    Dim fInfo As New FileInfo(family.FamilyPath)
                    ' Files that isFileABackup flags are skipped entirely.
                    If isFileABackup(fInfo.Name) = False Then
                        Dim familyGUID As String = Nothing

                        ' doesfamilyExitinDB is called with only the file info, and the GUID it
                        ' returns is the one the tab deletion below binds.
                        familyGUID = doesfamilyExitinDB(fInfo, Nothing, Nothing, Nothing)
                        If Not familyGUID Is Nothing Then ' Family is only removed if family is in DB.


                            If node.Parent IsNot Nothing Then
                                If TypeOf node.Parent.Tag Is cl_SubFolder Then
                                    Dim subnode As cl_SubFolder = CType(node.Parent.Tag, cl_SubFolder)
                                    'Delete from subfolderitems
                                    Dim sql As String = "DELETE FROM [SubFolderItems] WHERE SubfolderID = @SubFolderID AND FamilyID = @FamilyID"
                                    Dim cmd1 As New SQLiteCommand
                                    cmd1.CommandText = sql
                                    cmd1.CommandType = CommandType.Text
                                    cmd1.Connection = Mod_Shared.sqlConnection1
                                    cmd1.Parameters.AddWithValue("@SubFolderID", subnode.SubFolderID)
                                    cmd1.Parameters.AddWithValue("@FamilyID", family.FamilyGUID)
                                    cmd1.ExecuteNonQuery()
                                End If
                            Else
                                'remove from tabItems
                                If checkIfFamilyExistsInTabItems(selectedTabID, familyGUID) Then
                                    ' The delete runs only after checkIfFamilyExistsInTabItems
                                    ' confirms that the tab and family pair is present in
                                    ' TabItems.
                                    Dim sql As String = "DELETE FROM [TabItems] WHERE TabID = @TabID AND FamilyID = @FamilyID"
                                    Dim cmd1 As New SQLiteCommand
                                    cmd1.CommandText = sql
                                    cmd1.CommandType = CommandType.Text
                                    cmd1.Connection = Mod_Shared.sqlConnection1
                                    cmd1.Parameters.AddWithValue("@TabID", selectedTabID)
                                    cmd1.Parameters.AddWithValue("@FamilyID", familyGUID)
                                    cmd1.ExecuteNonQuery()
                                End If

                            End If
                        End If
                    End If


                End If
            End If
        Next
        ' Rebuilding the tab from the database after the loop is what makes the removed links
        ' disappear from the tree; it runs once, however many nodes were selected.
        tabClick(Me.TC_FamilyBrwoser.SelectedTab, Nothing)
    End Sub

    ''' <summary>
    ''' This handler only puts each selected node into in-place label editing; it writes nothing to
    ''' the database itself.
    ''' </summary>
    Private Sub RenameSubFolderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS_RenameSubFolder.Click
        Dim aTree As AdvTree = TC_FamilyBrwoser.SelectedPanel.Controls(0)

        For Each n As Node In aTree.SelectedNodes
            n.BeginEdit()
        Next
    End Sub

    Private Sub RemoveSubFolderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS_RemoveSubFolder.Click

        Dim aTree As AdvTree = TC_FamilyBrwoser.SelectedPanel.Controls(0)

        ' The list is rebuilt on every call so that IDs from an earlier removal are not deleted
        ' again; searchForSubfoldersinDB appends to this same field.
        subNodesToRemove = New List(Of String)

        For Each N As Node In aTree.SelectedNodes
            Dim subfolder As cl_SubFolder = CType(N.Tag, cl_SubFolder)
            ' The selected folder's ID goes in first, followed by all its descendants, so the
            ' whole subtree ends up in the list. Selecting both a folder and its child adds the
            ' child twice, and the second DELETE then matches no row.
            subNodesToRemove.Add(subfolder.SubFolderID)
            searchForSubfoldersinDB(subfolder.SubFolderID)
        Next

        ' Only SubFolders rows are deleted here, one statement for each collected ID.
        For Each subnode As String In subNodesToRemove

            Dim sql As String = "DELETE FROM [SubFolders] WHERE SubFolderID = @SubFolderID"
            Dim cmd1 As New SQLiteCommand
            cmd1.CommandText = sql
            cmd1.CommandType = CommandType.Text
            cmd1.Connection = Mod_Shared.sqlConnection1
            cmd1.Parameters.AddWithValue("@SubFolderID", subnode)
            cmd1.ExecuteNonQuery()
        Next
        tabClick(Me.TC_FamilyBrwoser.SelectedTab, Nothing)
    End Sub

    ''' <summary>
    ''' Walks the SubFolders parent links depth-first. For each child whose ParantID equals the
    ''' given ID, it appends the child's ID to subNodesToRemove and searches that child's own
    ''' children before reading the next sibling. For example, if A has child B and B has child C, a
    ''' call for A adds B and then C.
    ''' </summary>
    Private Sub searchForSubfoldersinDB(ByVal SubFolderID As String)
        Dim sql As String
        sql = "SELECT SubFolderID FROM SubFolders WHERE ParantID = @ParentID"
        Dim cmd2 As New SQLiteCommand
        cmd2.CommandText = sql
        cmd2.CommandType = CommandType.Text
        cmd2.Connection = Mod_Shared.sqlConnection1
        cmd2.Parameters.AddWithValue("@ParentID", SubFolderID)
        ' The reader stays open while the recursive call opens another reader on the same
        ' connection, so each level holds its reader until all its children have been visited.
        Dim sqlReader As SQLiteDataReader = cmd2.ExecuteReader
        If sqlReader.HasRows Then
            While sqlReader.Read
                subNodesToRemove.Add(sqlReader.GetValue(0))
                searchForSubfoldersinDB(sqlReader.GetValue(0))
            End While
        End If
        sqlReader.Close()
        cmd2.Dispose()
    End Sub

    ''' <summary>
    ''' Enables menu items according to the kind of the tree's selected node. A subfolder node gets
    ''' the rename and remove-subfolder items, and any other node gets the family items. Only the
    ''' node in cTree.SelectedNode is checked, not every selected node.
    ''' </summary>
    Private Sub ContextMenuStrip2_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip2.Opening
        Try
            ' If cTree has no selected node, reading its Tag throws; the empty Catch swallows
            ' that, and the items keep the states set when the menu last opened.
            Dim selNode As Node = cTree.SelectedNode

            If TypeOf selNode.Tag Is cl_SubFolder Then
                ToolStripMenuItem2.Enabled = False
                CMS_RemoveSelectedFamiliesToolStripMenuItem.Enabled = False
                ToolStripMenuItem3.Enabled = True
                ToolStripMenuItem4.Enabled = True
                CMS_RenameSubFolder.Enabled = True
                CMS_RemoveSubFolder.Enabled = True
            Else
                ToolStripMenuItem3.Enabled = True
                ToolStripMenuItem2.Enabled = True
                CMS_RemoveSelectedFamiliesToolStripMenuItem.Enabled = True
                ToolStripMenuItem4.Enabled = True
                CMS_RenameSubFolder.Enabled = False
                CMS_RemoveSubFolder.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " User Interface Change Events "

    ''' <summary>
    ''' Runs fb_Capture.exe from DLLrunningPath and waits for it to exit; the image it leaves as
    ''' fb_Capture.jpg in My Documents becomes the selected family's image.
    ''' </summary>
    Private Sub ScreenCaptureFamilyIconToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ScreenCaptureFamilyIconToolStripMenuItem.Click
        Logger("Screencapture Started")
        Dim aTree As AdvTree = TC_FamilyBrwoser.SelectedPanel.Controls(0)
        Dim selNode As Node = aTree.SelectedNode
        ' The node and its Tag are read before the Try, so an exception here leaves the handler
        ' without being logged.
        Dim selFamily As cl_Family = CType(selNode.Tag, cl_Family)
        Try
            Dim psi As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo(DLLrunningPath & "\fb_Capture.exe")
            psi.UseShellExecute = False
            psi.CreateNoWindow = True
            Dim p As System.Diagnostics.Process = New System.Diagnostics.Process()
            p.StartInfo = psi
            p.Start()
            ' WaitForExit blocks the UI thread until the capture tool closes, so the file check
            ' below sees the finished image.
            p.WaitForExit()
            If File.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\fb_Capture.jpg") Then
                Logger("Screencapture Image Saved -> " & My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\fb_Capture.jpg")
                Dim fInfo As New FileInfo(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\fb_Capture.jpg")
                updateFamilyImage(selFamily.FamilyGUID, fInfo)
                ' Deleting the image after storing it means the next capture's File.Exists check
                ' sees only a new file; if the tool writes no file, no image is updated.
                File.Delete(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\fb_Capture.jpg")
            End If
            Logger("Screencapture finished")
        Catch ex As Exception
            Logger("Screencapture failed" & vbNewLine & ex.Message.ToString)
        End Try

        ' The tab is rebuilt even when the capture failed or produced no file.
        tabClick(Me.TC_FamilyBrwoser.SelectedTab, Nothing)
    End Sub

    ''' <summary>
    ''' Each selected row's Tag holds a UserID. The user name is read first because four tables are
    ''' keyed by UserName, and it must be fetched before the Users row is deleted.
    ''' </summary>
    Private Sub Btn_RemoveSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_RemoveSel.Click

        Dim NCollection As DataGridViewSelectedRowCollection
        NCollection = DataGridView1.SelectedRows

        If DataGridView1.SelectedRows.Count > 0 Then
            For Each dRow As DataGridViewRow In NCollection
                Dim userName As String = ""
                Try

                    Dim sql As String
                    sql = "SELECT UserName FROM Users WHERE UserID = @UserID"
                    Dim cmd2 As New SQLiteCommand
                    cmd2.CommandText = sql
                    cmd2.CommandType = CommandType.Text
                    cmd2.Connection = Mod_Shared.sqlConnection1
                    cmd2.Parameters.AddWithValue("@UserID", dRow.Tag.ToString)
                    Dim sqlReader As SQLiteDataReader = cmd2.ExecuteReader
                    If sqlReader.HasRows Then
                        While sqlReader.Read
                            userName = sqlReader.GetString(0)
                        End While
                    End If
                    sqlReader.Close()
                    cmd2.Dispose()
                    'remove from users
                    removeUserInfo("DELETE FROM [Users] WHERE UserID = @value", dRow.Tag.ToString)
                    ' Each delete runs on its own, so if one throws, the remaining deletes for
                    ' that user are not run and the Catch below shows the message.
                    removeUserInfo("DELETE FROM [Activity] WHERE UserID = @value", dRow.Tag.ToString)
                    removeUserInfo("DELETE FROM [Favourites] WHERE UserName = @value", userName)
                    removeUserInfo("DELETE FROM [Rating] WHERE UserName = @value", userName)
                    removeUserInfo("DELETE FROM [SearchData] WHERE UserName = @value", userName)
                    removeUserInfo("DELETE FROM [Tags] WHERE UserName = @value", userName)
                    removeUserInfo("DELETE FROM [UserGroupItems] WHERE UserID = @value", dRow.Tag.ToString)
                    removeUserInfo("DELETE FROM [userSettings] WHERE UserID = @value", dRow.Tag.ToString)

                    ' The row is hidden rather than removed from the grid, and it is hidden even
                    ' after a failed delete.
                    dRow.Visible = False
                Catch ex As Exception
                    dRow.Visible = False
                    MsgBox(ex.Message.ToString)
                End Try

            Next


        Else
            MsgBox("No users Selected")
        End If

    End Sub

    Private Sub removeUserInfo(ByVal str As String, ByVal value As String)
        Dim cmd As New SQLiteCommand
        cmd.CommandText = str
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1
        cmd.Parameters.AddWithValue("@value", value)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' The modal dialog receives the candidate list and the shared connection, and the user list is
    ''' reloaded only after the dialog closes.
    ''' </summary>
    Private Sub Btn_AddSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AddSel.Click
        Dim sList As List(Of String) = getEnvironmentName()

        Dim frmCustomUsers As New frm_EnvironUsers() With {.userLst = sList, .sqlConnection1 = Mod_Shared.sqlConnection1}
        frmCustomUsers.ShowDialog()
        LoadUserManagerControl()
    End Sub

    ''' <summary>
    ''' Queries WMI for Win32_UserAccount entries in the current user's domain and keeps only the
    ''' names that doesUserExistInDB reports as absent. Any error ends the loop and returns the
    ''' names gathered so far, which may be none.
    ''' </summary>
    Private Function getEnvironmentName() As List(Of String)
        Dim recipientList As String = System.Environment.UserDomainName.ToString
        Dim sList As New List(Of String)
        Try
            ' The domain name is placed into the WQL condition between single quotes.
            Dim query As New SelectQuery("Win32_UserAccount", "Domain='" & recipientList & "'")


            Dim search As New ManagementObjectSearcher(query)
            Dim info As ManagementBaseObject


            For Each info In search.Get
                If Not doesUserExistInDB(CStr(info("Name")), "") Then sList.Add(info("Name"))
            Next
        Catch ex As Exception

        End Try
        Return sList
    End Function
#End Region

End Class
