' Keeps a SQLite catalogue of family files in step with a folder tree, and runs a token-based
' family search on the same catalogue. Ticking a folder opens a link dialog and records the folder
' or its files against the selected tab. Unticking removes those TabItems links. Search tokens are
' matched across six tables, and the family IDs found fill a search tab kept at index 0. Every
' handler shares sqlConnection1, selectedTabID and isDBModified. Handlers that change what a tab
' shows end by calling tabClick on the selected tab so it redraws from the database.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Data.SQLite
Imports System.ComponentModel
Imports DevComponents.AdvTree
Imports Microsoft.Win32
Imports DevComponents.DotNetBar
Imports System.Data
Imports System.Drawing
Imports LogicNP.FolderViewControl
Imports DevComponents.DotNetBar.Controls


Partial Public Class FBManUC
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Folder View Code"
    ''' <summary>
    ''' Runs before a folder-tree node's check state changes, so setting e.Cancel keeps the old
    ''' state and the database untouched. It branches on node kind (folder or file) and on the
    ''' current state. Checking a folder links it, unchecking a folder unlinks it or its .rfa files
    ''' from selectedTabID, and a file can only be toggled if its folder is not live in this tab.
    ''' </summary>
    Private Sub FolderView1_BeforeCheck(ByVal sender As Object, _
        ByVal e As LogicNP.FolderViewControl.FolderViewCancelEventArgs) _
            Handles FolderView1.BeforeCheck
        ' Set before any validation, so the flag is raised even when the check is cancelled just
        ' below.
        isDBModified = True

        Dim tabItemCount As Integer = TC_FamilyBrwoser.Tabs.Count

        ' Every link is stored per tab, so with no tab there is no TabID to write against and the
        ' check is refused.
        If tabItemCount < 1 Then
            MsgBox("You need to add a Collection and a Group before you can do this.")
            e.Cancel = True
            Exit Sub
        End If

        ' When nodeCheckedHandlerOn is False, the check proceeds with no dialog, no database work
        ' and no refresh.
        If nodeCheckedHandlerOn Then
            If e.Node.IsFolder() Then
                ' Checked is still the old state here, so Not Checked means the user is ticking
                ' the folder.
                If Not e.Node.Checked Then
                    Dim frm_L As New frm_LiveLink
                    Dim retString1 As String = Nothing
                    Dim liveLink As Boolean
                    Dim isFolderLinked As Boolean

                    ' The dialog is shown for the folder's display text. liveLink, retString1 and
                    ' isFolderLinked are the choices read after it returns.
                    frm_L.options(e.Node.Text, liveLink, retString1, isFolderLinked)
                    ' A False closeBtnClick cancels the tick, so no link is written and the box
                    ' stays clear.
                    If frm_L.closeBtnClick = False Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    Logger("FolderView1_BeforeCheck -> Return String = Folder Link = " _
                                & isFolderLinked.ToString & " , Live Link = " & liveLink.ToString _
                                & " , String = " & retString1)
                    ' A folder-level link goes through folderNodeCheckedasSubFolder with True.
                    ' Otherwise folderNodeChecked2 receives the live-link choice. Both get the
                    ' string from the dialog.
                    If isFolderLinked Then
                        folderNodeCheckedasSubFolder(e.Node, True, retString1)
                    Else
                        folderNodeChecked2(e.Node, liveLink, retString1)
                    End If


                Else
                    ' The folder is being unticked. isLiveFolder reports whether the path is
                    ' stored as a live folder and fills folderGUID for it.
                    Dim folderGUID As String = Nothing
                    Dim fileLink As Boolean = isLiveFolder(e.Node.Path, folderGUID)


                    If fileLink Then
                        ' Only folders already linked in the current tab have anything to remove.
                        ' A live folder linked elsewhere is left alone.
                        If checkIfFolderExistsInTabItems(selectedTabID, folderGUID) Then

                            Dim itemGUID As String
                            ' The TabItems row is keyed by the ID found for this directory, which
                            ' is looked up separately from folderGUID.
                            itemGUID = doesFolderExitinDB(New IO.DirectoryInfo(e.Node.Path))

                            If itemGUID IsNot Nothing Then

                                Dim sqlQuery1 As String
                                sqlQuery1 = "DELETE FROM [TabItems] WHERE TabID = @tabID AND FamilyID = @familyID"

                                Dim sqlCmd As New SQLiteCommand
                                sqlCmd.CommandText = sqlQuery1
                                sqlCmd.CommandType = CommandType.Text
                                sqlCmd.Connection = sqlConnection1
                                sqlCmd.Parameters.AddWithValue("@tabID", selectedTabID)
                                sqlCmd.Parameters.AddWithValue("@familyID", itemGUID)
                                sqlCmd.ExecuteNonQuery()

                                ' The Family row for the folder is deleted only when
                                ' isFamilyStillReferenceed reports no remaining use. A folder
                                ' shared by another tab therefore keeps its record.
                                If Not isFamilyStillReferenceed(folderGUID, True, e.Node.Path) Then
                                    sqlQuery1 = "DELETE FROM [Family] WHERE FamilyID = @familyID"
                                    sqlCmd = New SQLiteCommand
                                    sqlCmd.CommandText = sqlQuery1
                                    sqlCmd.CommandType = CommandType.Text
                                    sqlCmd.Connection = sqlConnection1
                                    sqlCmd.Parameters.AddWithValue("@familyID", folderGUID)
                                    sqlCmd.ExecuteNonQuery()
                                End If

                            End If

                        End If

                    Else
                        ' A non-live folder was linked file by file. Each family file in it is
                        ' unlinked from this tab, while its Family row and metadata stay in the
                        ' catalogue.
                        Dim directoryinfo1 As New DirectoryInfo(e.Node.Path)
                        For Each filty As FileInfo In GetFilesByExtensions(directoryinfo1, ".rfa", ".RFA")

                            ' Both spellings of the extension are requested, so this lower-case
                            ' comparison lets a mixed-case name such as ".Rfa" through only if
                            ' GetFilesByExtensions returned it.
                            If filty.Extension.ToLower = ".rfa" Then
                                ' Files recognised by isFileABackup are skipped, so no links are
                                ' removed for them.
                                If Not isFileABackup(filty.Name) Then
                                    Dim itemGUID As String = Nothing
                                    ' The three Nothing arguments mean the lookup is by file
                                    ' alone. A Nothing result means the file was never catalogued,
                                    ' so there is nothing to delete.
                                    itemGUID = doesfamilyExitinDB(filty, Nothing, Nothing, Nothing)


                                    If itemGUID IsNot Nothing Then

                                        If checkIfFamilyExistsInTabItems(selectedTabID, itemGUID) Then


                                            Dim sqlQuery1 As String
                                            sqlQuery1 = "DELETE FROM [TabItems] WHERE TabID = @tabID AND FamilyID = @familyID"

                                            Dim sqlCmd As New SQLiteCommand
                                            sqlCmd.CommandText = sqlQuery1
                                            sqlCmd.CommandType = CommandType.Text
                                            sqlCmd.Connection = sqlConnection1
                                            sqlCmd.Parameters.AddWithValue("@tabID", selectedTabID)
                                            sqlCmd.Parameters.AddWithValue("@familyID", itemGUID)
                                            sqlCmd.ExecuteNonQuery()


                                        End If
                                    End If
                                End If
                            End If

                        Next

                    End If

                End If


                If My.Settings.autoIndex = True Then


                End If

            Else
                ' This is a file node. The great-grandparent path is tested so that items under a
                ' .rvt entry bypass the live-folder rule below.
                If Not e.Node.Parent.Parent.Parent.Path.ToLower.EndsWith(".rvt") Then
                    Dim folderGUID As String = Nothing
                    Dim liveLink As Boolean

                    ' The live state belongs to the parent folder, whose GUID is checked against
                    ' the tab.
                    liveLink = isLiveFolder(e.Node.Parent.Path, folderGUID)

                    If liveLink Then
                        ' While the parent folder is live-linked in this tab, its files follow the
                        ' folder. Toggling one file is refused with a message.
                        If checkIfFolderExistsInTabItems(selectedTabID, folderGUID) Then
                            e.Cancel = True
                            MsgBox("This is a live File.")
                            Exit Sub
                        Else
                            Logger("FolderView1_BeforeCheck -> live file, folder not linked in this tab")
                        End If
                    End If

                End If
            End If
            ' Reached for both folder and file nodes unless an earlier Exit Sub fired. It redraws
            ' the selected tab with a Nothing filter, so it shows its stored contents.
            tabClick(TC_FamilyBrwoser.SelectedTab, Nothing)
        End If

    End Sub

    Private Sub FolderView1_BeforeExpand(ByVal sender As Object, _
       ByVal e As LogicNP.FolderViewControl.FolderViewCancelEventArgs) _
           Handles FolderView1.BeforeExpand


    End Sub
    ''' <summary>
    ''' Only custom nodes are reordered by CompareNodes. Every other node gets SortMethods.None and
    ''' keeps the order the control gives it.
    ''' </summary>
    Private Sub FolderView1_BeforeNodeSort(ByVal sender As Object, _
          ByVal e As LogicNP.FolderViewControl.BeforeNodeSortEventArgs) _
           Handles FolderView1.BeforeNodeSort

        If (e.Node.IsCustom()) Then
            e.SortMethod = LogicNP.FolderViewControl.SortMethods.Custom
        Else
            e.SortMethod = LogicNP.FolderViewControl.SortMethods.None
        End If

    End Sub

    ''' <summary>
    ''' Compares display names with String.CompareTo, which is culture-aware: negative puts Node1
    ''' first, zero treats the names as equal, and positive puts Node2 first.
    ''' </summary>
    Private Sub FolderView1_CompareNodes(ByVal sender As Object, _
        ByVal e As LogicNP.FolderViewControl.CompareNodesEventArgs) _
            Handles FolderView1.CompareNodes

        e.Comparison = e.Node1.DisplayName.CompareTo(e.Node2.DisplayName)

    End Sub

    Private Sub FolderView1_Initialize(ByVal sender As Object, _
        ByVal e As LogicNP.FolderViewControl.InitializeEventArgs) _
            Handles FolderView1.Initialize

        ' Add a few icons to the FolderView control's Images collection.
        ' The indexes of the custom icons are saved.
        Me.noPreview = Me.FolderView1.AddCustomIcon(New Bitmap(My.Resources.noPreviewBMP))
        ' Each index returned here is kept in a field so other code can assign that icon to nodes
        ' later.
        Me.SchViewIcon = Me.FolderView1.AddCustomIcon(New Bitmap(My.Resources.SchViewIcon))
        Me.drftingViewIcon = Me.FolderView1.AddCustomIcon(New Bitmap(My.Resources.DFViewIcon))
        Me.sysFamIcon = Me.FolderView1.AddCustomIcon(New Bitmap(My.Resources.RFAIcon))
        ' Check boxes start hidden, so BeforeCheck can only fire once they are shown.
        FolderView1.ShowCheckBoxes = False

    End Sub

#End Region

    Private Sub SuperTabControl1_SelectedTabChanged(ByVal sender As Object, _
        ByVal e As SuperTabStripSelectedTabChangedEventArgs) _
            Handles SuperTabControl1.SelectedTabChanged


    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    ''' <summary>
    ''' Text that is not numeric is ignored, so partial input leaves the last size in place. CInt
    ''' rounds to even, so "12.5" gives 12 and "13.5" gives 14.
    ''' </summary>
    Private Sub txtBx_IconSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBx_IconSize.TextChanged
        If Not IsNumeric(txtBx_IconSize.Text) Then Exit Sub
        Me.fbIconSize = CInt(txtBx_IconSize.Text)
        ' The redraw uses the new fbIconSize. Any failure is swallowed, so the new size is still
        ' kept even if the tab does not redraw.
        Try
            tabClick(TC_FamilyBrwoser.SelectedTab, Nothing)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Clicking a column header sets every row of that column to one value, taken as the opposite
    ''' of row 0. At least one row must exist, because Rows(0) is read first.
    ''' </summary>
    Private Sub DataGridView1_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles DataGridView1.ColumnHeaderMouseClick
        isDBModified = True

        If (TypeOf DataGridView1.Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn) Then
            ' Row 0 decides for the whole column. For True, False, True, every row becomes False.
            ' An empty cell converts to False, so every row becomes True.
            Dim flipVal As Boolean = DataGridView1.Rows(0).Cells(e.ColumnIndex).Value
            If flipVal = True Then
                For Each row As DataGridViewRow In DataGridView1.Rows

                    row.Cells(e.ColumnIndex).Value = False

                Next
            Else
                For Each row As DataGridViewRow In DataGridView1.Rows

                    row.Cells(e.ColumnIndex).Value = True

                Next
            End If
        Else
            ' Text columns flip between "User" and "Admin". Any row-0 value other than "User",
            ' including empty, sets every row to "User". For rows Admin, User, Admin, every row
            ' becomes User.
            Dim val1 As String = DataGridView1.Rows(0).Cells(e.ColumnIndex).Value
            If val1 = "User" Then
                For Each row As DataGridViewRow In DataGridView1.Rows

                    row.Cells(e.ColumnIndex).Value = "Admin"

                Next
            Else
                For Each row As DataGridViewRow In DataGridView1.Rows

                    row.Cells(e.ColumnIndex).Value = "User"

                Next
            End If

        End If


    End Sub

    Private Sub MetricCollectionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MetricCollectionToolStripMenuItem.Click
        ' The selected node's Tag is expected to be a List(Of String) whose first entry is the
        ' UserGroupID. With no node selected, or a different Tag type, the next lines throw before
        ' any update.
        Dim node As Node = Me.AdvTree2.SelectedNode

        Dim resultsList As List(Of String) = node.Tag


        ' Marks the group's collection as Metric. The Imperial and Both handlers below run the
        ' same update with their own value.
        Dim sqlQuery As String = "Update UserGroups SET ColMetricImp = 'Metric' WHERE UserGroupID = @userGroupID"
        Dim sqlCmd As New SQLiteCommand
        sqlCmd.CommandText = sqlQuery
        sqlCmd.CommandType = CommandType.Text
        sqlCmd.Connection = sqlConnection1
        sqlCmd.Parameters.AddWithValue("@userGroupID", resultsList(0))
        sqlCmd.ExecuteNonQuery()



        ' The update has already been executed, so a failure while rebuilding is swallowed and the
        ' stored value stands. The rebuild clears the selector, refills it for the user, selects
        ' the first child of the first node, then calls rebuilduserGroupSelctor.
        Try
            Me.CT_GroupSelector.AdvTree.Nodes.Clear()
            BuildGroupSelectorForUser()
            Me.CT_GroupSelector.SelectedNode = Me.CT_GroupSelector.Nodes(0).Nodes(0)
            rebuilduserGroupSelctor()
        Catch ex As Exception

        End Try


    End Sub

    Private Sub ImperialCollectionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImperialCollectionToolStripMenuItem.Click


        ' Same steps as the Metric handler, writing 'Imperial'.
        Dim node As Node = Me.AdvTree2.SelectedNode

        Dim resultsList As List(Of String) = node.Tag


        ' The value is a fixed literal. Only the group ID comes from the node, as a parameter.
        Dim sqlQuery As String = "Update UserGroups SET ColMetricImp = 'Imperial' WHERE UserGroupID = @userGroupID"
        Dim sqlCmd As New SQLiteCommand
        sqlCmd.CommandText = sqlQuery
        sqlCmd.CommandType = CommandType.Text
        sqlCmd.Connection = sqlConnection1
        sqlCmd.Parameters.AddWithValue("@userGroupID", resultsList(0))
        sqlCmd.ExecuteNonQuery()



        Try
            Me.CT_GroupSelector.AdvTree.Nodes.Clear()
            BuildGroupSelectorForUser()
            Me.CT_GroupSelector.SelectedNode = Me.CT_GroupSelector.Nodes(0).Nodes(0)
            rebuilduserGroupSelctor()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub BothMetricImperialToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BothMetricImperialToolStripMenuItem.Click


        ' Same steps as the Metric handler, writing 'Both'.
        Dim node As Node = Me.AdvTree2.SelectedNode

        Dim resultsList As List(Of String) = node.Tag


        ' The third of the ColMetricImp values written by these menu items.
        Dim sqlQuery As String = "Update UserGroups SET ColMetricImp = 'Both' WHERE UserGroupID = @userGroupID"
        Dim sqlCmd As New SQLiteCommand
        sqlCmd.CommandText = sqlQuery
        sqlCmd.CommandType = CommandType.Text
        sqlCmd.Connection = sqlConnection1
        sqlCmd.Parameters.AddWithValue("@userGroupID", resultsList(0))
        sqlCmd.ExecuteNonQuery()




        Try
            Me.CT_GroupSelector.AdvTree.Nodes.Clear()
            BuildGroupSelectorForUser()
            Me.CT_GroupSelector.SelectedNode = Me.CT_GroupSelector.Nodes(0).Nodes(0)
            rebuilduserGroupSelctor()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A token typed for the first time is stored in SearchData under the current Windows user
    ''' name. It is then added to the editor's own token list. Tokens that are not new skip both
    ''' steps.
    ''' </summary>
    Private Sub TokenEditor1_ValidateToken(ByVal sender As Object, ByVal ea As DevComponents.DotNetBar.Controls.ValidateTokenEventArgs) Handles TokenEditor1.ValidateToken
        If ea.IsNewToken Then
            Dim sqlQuery As String = "INSERT INTO [SearchData] ([UserName],[SearchString]) VALUES(@userName, @searchString)"
            Dim sqlCmd As New SQLiteCommand
            sqlCmd.CommandText = sqlQuery
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Connection = sqlConnection1
            sqlCmd.Parameters.AddWithValue("@userName", System.Environment.UserName)
            sqlCmd.Parameters.AddWithValue("@searchString", ea.Token.Value)
            sqlCmd.ExecuteNonQuery()
            TokenEditor1.Tokens.Add(New EditToken(ea.Token.Value))
        End If
    End Sub

    ''' <summary>
    ''' Runs the search whenever the selected tokens change. The first token gathers candidate
    ''' family IDs from six tables. Each further token removes candidates that do not match it
    ''' anywhere. Tokens therefore combine with AND, and the tables searched for one token combine
    ''' with OR.
    ''' </summary>
    Private Sub TokenEditor1_SelectedTokensChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TokenEditor1.SelectedTokensChanged

        Dim foundSelection As New List(Of EditToken)
        foundSelection = TokenEditor1.SelectedTokens.ToList
        foundSelection = foundSelection.Distinct.ToList
        ' An empty selection goes to the Else branch, which removes the search tab.
        If foundSelection.Count > 0 Then
            If TokenEditor1.SelectedTokens.Count > 1 Then
                ' Only the first two tokens are compared, ignoring case. If they are equal, the
                ' second is dropped and this call returns without searching.
                If TokenEditor1.SelectedTokens(0).Value.ToLower = TokenEditor1.SelectedTokens(1).Value.ToLower Then
                    TokenEditor1.SelectedTokens.RemoveAt(1)
                    Exit Sub
                End If
            End If

            Dim tabName As String = "Search"
            Dim concurency As Boolean = False

            ' The search tab is recognised by "Search" as the first entry of its Tag list, so at
            ' most one such tab is created.
            For Each item As SuperTabItem In TC_FamilyBrwoser.Tabs
                If item.Tag(0) = "Search" Then
                    concurency = True
                    Exit For
                End If
            Next
            If Not concurency Then
                ' CreateTab with index 0 puts the search tab first. Later code reads and removes
                ' Tabs(0) on the basis that the search tab sits there.
                Dim newTabItem As SuperTabItem = TC_FamilyBrwoser.CreateTab(tabName, 0)
                Dim lstTag As New List(Of String)
                lstTag.Add("Search")
                newTabItem.Tag = lstTag
                TC_FamilyBrwoser.SelectedTabIndex = 0
            Else
                TC_FamilyBrwoser.SelectedTabIndex = 0
            End If

            ' Collects family IDs for the first selected token. An ID can be added by several
            ' queries, so duplicates are removed after the last one.
            Dim newlist As List(Of String) = New List(Of String)

            Dim itrNo = 0

            Dim token As EditToken = TokenEditor1.SelectedTokens.Item(itrNo)
            ' The token is passed as a parameter and wrapped in % on both sides, so this is a
            ' substring match. SQLite's LIKE ignores ASCII case by default. A % or _ typed in the
            ' token still acts as a wildcard.
            Dim searchString As String = "SELECT FamilyID, FamilyName FROM Family WHERE FamilyName LIKE '%' || @searchValue || '%'"
            Dim sqlCmd1 As New SQLiteCommand
            sqlCmd1.CommandText = searchString
            sqlCmd1.CommandType = CommandType.Text
            sqlCmd1.Connection = sqlConnection1
            sqlCmd1.Parameters.AddWithValue("@searchValue", token.Value)
            Dim sqlReader As SQLiteDataReader = sqlCmd1.ExecuteReader()
            If sqlReader.HasRows Then
                Do While sqlReader.Read()
                    ' Only column 0, the FamilyID, is kept, even where the query also selects the
                    ' matched text.
                    newlist.Add(sqlReader.GetValue(0))
                Loop
            End If

            ' Each reader is closed before the next command runs on the same connection.
            sqlReader.Close()
            searchString = "SELECT FamilyID FROM Family WHERE FamilyCat LIKE '%' || @searchValue || '%'"
            sqlCmd1 = New SQLiteCommand
            sqlCmd1.CommandText = searchString
            sqlCmd1.CommandType = CommandType.Text
            sqlCmd1.Connection = sqlConnection1
            sqlCmd1.Parameters.AddWithValue("@searchValue", token.Value)
            sqlReader = sqlCmd1.ExecuteReader()
            If sqlReader.HasRows Then
                Do While sqlReader.Read()
                    newlist.Add(sqlReader.GetValue(0))
                Loop
            End If

            sqlReader.Close()
            searchString = "SELECT FamilyID FROM Family WHERE Version LIKE '%' || @searchValue || '%'"
            sqlCmd1 = New SQLiteCommand
            sqlCmd1.CommandText = searchString
            sqlCmd1.CommandType = CommandType.Text
            sqlCmd1.Connection = sqlConnection1
            sqlCmd1.Parameters.AddWithValue("@searchValue", token.Value)
            sqlReader = sqlCmd1.ExecuteReader()
            If sqlReader.HasRows Then
                Do While sqlReader.Read()
                    newlist.Add(sqlReader.GetValue(0))
                Loop
            End If

            sqlReader.Close()
            searchString = "SELECT FamilyID, TypeName FROM FamilyTypes WHERE TypeName LIKE '%' || @searchValue || '%'"
            sqlCmd1 = New SQLiteCommand
            sqlCmd1.CommandText = searchString
            sqlCmd1.CommandType = CommandType.Text
            sqlCmd1.Connection = sqlConnection1
            sqlCmd1.Parameters.AddWithValue("@searchValue", token.Value)
            sqlReader = sqlCmd1.ExecuteReader()
            If sqlReader.HasRows Then
                Do While sqlReader.Read()
                    newlist.Add(sqlReader.GetValue(0))
                Loop
            End If

            sqlReader.Close()
            searchString = "SELECT FamilyID, parmValue FROM Parameters WHERE parmValue LIKE '%' || @searchValue || '%'"
            sqlCmd1 = New SQLiteCommand
            sqlCmd1.CommandText = searchString
            sqlCmd1.CommandType = CommandType.Text
            sqlCmd1.Connection = sqlConnection1
            sqlCmd1.Parameters.AddWithValue("@searchValue", token.Value)
            sqlReader = sqlCmd1.ExecuteReader()
            If sqlReader.HasRows Then
                Do While sqlReader.Read()
                    newlist.Add(sqlReader.GetValue(0))
                Loop
            End If

            sqlReader.Close()
            searchString = "SELECT FamilyID, Tag FROM Tags WHERE Tag LIKE '%' || @searchValue || '%'"
            sqlCmd1 = New SQLiteCommand
            sqlCmd1.CommandText = searchString
            sqlCmd1.CommandType = CommandType.Text
            sqlCmd1.Connection = sqlConnection1
            sqlCmd1.Parameters.AddWithValue("@searchValue", token.Value)
            sqlReader = sqlCmd1.ExecuteReader()
            If sqlReader.HasRows Then
                Do While sqlReader.Read()
                    newlist.Add(sqlReader.GetValue(0))
                Loop
            End If

            sqlReader.Close()
            ' For example, a family found by name and by tag appears twice here and once after
            ' Distinct.
            newlist = newlist.Distinct.ToList

            itrNo = 1

            If TokenEditor1.SelectedTokens.Count > 1 Then
                ' Each further token is applied as a filter over the remaining list.
                Do While itrNo < TokenEditor1.SelectedTokens.Count

                    ' The loop walks backwards so that RemoveAt(i) only shifts entries that have
                    ' already been visited.
                    For i As Integer = newlist.Count - 1 To 0 Step -1

                        ' For tokens "door" and "metric", a family named with "door" stays only if
                        ' "metric" also appears in one of its tables.
                        If getSecondarySearch(newlist(i), TokenEditor1.SelectedTokens.Item(itrNo).Value) = False Then
                            newlist.RemoveAt(i)
                        End If

                    Next
                    itrNo += 1

                Loop
            End If

            ' Tabs(0) is the search tab created or found above.
            Me.TC_FamilyBrwoser.Tabs(0).Text = tabName

            ' The selected tab is drawn from the filtered list of family IDs. An empty list still
            ' goes through as the search result.
            tabClick(TC_FamilyBrwoser.SelectedTab, newlist)
        Else
            ' Once the last token is deselected, Tabs(0) is removed, on the basis that the search
            ' tab is first whenever one is found.
            For Each item As SuperTabItem In TC_FamilyBrwoser.Tabs
                If item.Tag(0) = "Search" Then
                    TC_FamilyBrwoser.Tabs.RemoveAt(0)
                    Exit For
                End If
            Next
            Me.TokenEditor1.WatermarkText = "Search..."
        End If

    End Sub
    ''' <summary>
    ''' Removes the first entry equal to guid, after showing its index in a message box. newlist
    ''' refers to the same list object as reducedFamList, so the caller's list is changed as well as
    ''' returned. If there is no match, the list comes back unchanged.
    ''' </summary>
    Private Function removeguidFromLst(ByVal guid As String, ByVal reducedFamList As List(Of String)) As List(Of String)

        Dim newlist As List(Of String) = reducedFamList
        Dim idx As Integer = 0
        Dim errorCatch As Boolean = False

        ' idx counts entries up to the match. Exit For leaves it at the matching index, because
        ' the increment is skipped.
        For Each jtem In reducedFamList

            If guid = jtem Then
                MsgBox("Going to remove items at index: " & idx.ToString)
                errorCatch = True
                Exit For
            End If

            idx += 1
        Next
        If errorCatch Then
            newlist.RemoveAt(idx)
        End If

        Return newlist

    End Function
    ''' <summary>
    ''' Returns True at the first table that matches the given family. As in the first token's
    ''' search, Version is checked as well.
    ''' </summary>
    Private Function getSecondarySearch(ByVal famGUID As String, ByVal searchSTR As String) As Boolean
        ' Each query is limited to one family by @familyID. The function returns at the first
        ' table with a row, so the later queries run only while nothing has matched. The order is
        ' name, then category or version, then type name, then parameter value, then tag.
        Dim sqlQuery As String = "SELECT FamilyID, FamilyName FROM Family WHERE FamilyName LIKE '%' || @searchValue || '%' AND FamilyID = @familyID"
        Dim sqlCmd1 As New SQLiteCommand
        sqlCmd1.CommandText = sqlQuery
        sqlCmd1.CommandType = CommandType.Text
        sqlCmd1.Connection = sqlConnection1
        sqlCmd1.Parameters.AddWithValue("@searchValue", searchSTR)
        sqlCmd1.Parameters.AddWithValue("@familyID", famGUID)
        Dim sqlReader As SQLiteDataReader = sqlCmd1.ExecuteReader()
        If readerHasRows(sqlReader) Then
            Return True
        Else
            sqlQuery = "SELECT FamilyID FROM Family WHERE (FamilyCat LIKE '%' || @searchValue || '%' OR Version LIKE '%' || @searchValue || '%') AND FamilyID = @familyID"
            sqlCmd1 = New SQLiteCommand
            sqlCmd1.CommandText = sqlQuery
            sqlCmd1.CommandType = CommandType.Text
            sqlCmd1.Connection = sqlConnection1
            sqlCmd1.Parameters.AddWithValue("@searchValue", searchSTR)
            sqlCmd1.Parameters.AddWithValue("@familyID", famGUID)
            sqlReader = sqlCmd1.ExecuteReader()
            If readerHasRows(sqlReader) Then
                Return True
            Else
                sqlQuery = "SELECT FamilyID, TypeName FROM FamilyTypes WHERE TypeName LIKE '%' || @searchValue || '%' AND FamilyID = @familyID"
                sqlCmd1 = New SQLiteCommand
                sqlCmd1.CommandText = sqlQuery
                sqlCmd1.CommandType = CommandType.Text
                sqlCmd1.Connection = sqlConnection1
                sqlCmd1.Parameters.AddWithValue("@searchValue", searchSTR)
                sqlCmd1.Parameters.AddWithValue("@familyID", famGUID)
                sqlReader = sqlCmd1.ExecuteReader()
                If readerHasRows(sqlReader) Then
                    Return True
                Else

                    sqlQuery = "SELECT FamilyID, parmValue FROM Parameters WHERE parmValue LIKE '%' || @searchValue || '%' AND FamilyID = @familyID"
                    sqlCmd1 = New SQLiteCommand
                    sqlCmd1.CommandText = sqlQuery
                    sqlCmd1.CommandType = CommandType.Text
                    sqlCmd1.Connection = sqlConnection1
                    sqlCmd1.Parameters.AddWithValue("@searchValue", searchSTR)
                    sqlCmd1.Parameters.AddWithValue("@familyID", famGUID)
                    sqlReader = sqlCmd1.ExecuteReader()
                    If readerHasRows(sqlReader) Then
                        Return True
                    Else
                        sqlQuery = "SELECT FamilyID, Tag FROM Tags WHERE Tag LIKE '%' || @searchValue || '%' AND FamilyID = @familyID"
                        sqlCmd1 = New SQLiteCommand
                        sqlCmd1.CommandText = sqlQuery
                        sqlCmd1.CommandType = CommandType.Text
                        sqlCmd1.Connection = sqlConnection1
                        sqlCmd1.Parameters.AddWithValue("@searchValue", searchSTR)
                        sqlCmd1.Parameters.AddWithValue("@familyID", famGUID)
                        sqlReader = sqlCmd1.ExecuteReader()
                        If readerHasRows(sqlReader) Then
                            Return True
                        Else
                            Return False
                        End If
                    End If

                End If
            End If
        End If


    End Function

    ''' <summary>
    ''' Reads HasRows and closes the reader before returning, so each step of getSecondarySearch
    ''' releases its reader before the next command starts.
    ''' </summary>
    Private Function readerHasRows(ByVal reader As SQLiteDataReader) As Boolean
        Dim found As Boolean = reader.HasRows
        reader.Close()
        Return found
    End Function

    ''' <summary>
    ''' Shows a message listing the FamilyPath of every family ID in famList, with their count. It
    ''' takes any enumerable, since items are read with CStr. An ID with more than one row adds
    ''' every path, and an unknown ID adds none.
    ''' </summary>
    Private Sub reportFamNamesTmp(ByVal famList As Object)
        Dim strValues As New List(Of String)
        For Each item In famList
            Dim FamGuid As String = CStr(item)
            Dim sqlQuery As String = "SELECT FamilyPath FROM Family WHERE FamilyID = @familyID"
            Dim sqlCmd As New SQLiteCommand
            sqlCmd.CommandText = sqlQuery
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Connection = sqlConnection1
            sqlCmd.Parameters.AddWithValue("@familyID", FamGuid)
            Dim sqlReader As SQLiteDataReader = sqlCmd.ExecuteReader()
            If sqlReader.HasRows Then
                Do While sqlReader.Read()
                    strValues.Add(sqlReader.GetValue(0))
                Loop
            End If
        Next
        Dim outString As String = ""
        For Each item In strValues
            ' Every path is followed by a line break, so the message lists one family per line.
            outString = outString & item & vbNewLine
        Next
        MsgBox("Found these Families: Count -> " & strValues.Count.ToString & vbNewLine & vbNewLine & outString)
    End Sub

    Private Sub TextBoxDBLoc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDBLoc.TextChanged

    End Sub

End Class
