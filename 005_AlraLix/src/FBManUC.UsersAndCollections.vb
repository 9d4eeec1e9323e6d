' Manages users and group membership for the form. It reads a user's directory groups over LDAP,
' copies Windows accounts into the SQLite Users table, fills the user tree and the user/group grid
' from that table, and inserts new groups. New users enter through addUsertoDB, and callers check
' doesUserExistInDB first so a name is not added twice. All database work goes through
' sqlConnection1, which must already be open, and several commands run while another reader on it
' is still open. Edits and drops in AdvTree2 set isDBModified, pass persistence to nodeUpdate, and
' then rebuild the group selector.
Imports System.Data.SQLite
Imports System.Management

Partial Public Class FBManUC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns "name : SID" entries for every group reachable from the user's memberOf, directly or
    ''' through nested groups, collected by RecursivelyGetGroups. If the bind or search throws, the
    ''' message goes to the console and the function returns Nothing, because the return value is
    ''' assigned only after the loop.
    ''' </summary>
    Public Function GetUserGroups(ByVal domainDN As String, ByVal sAMAccountName As String) As System.Collections.Generic.List(Of String)
        Dim sr As DirectoryServices.SearchResult
        Try

            Using de As New DirectoryServices.DirectoryEntry("LDAP://" & domainDN)

                Using ds As New DirectoryServices.DirectorySearcher(de)
                    ds.Filter = "(&(sAMAccountName=" & sAMAccountName & ")" & _
                                "(objectClass=User)" & _
                                "(objectCategory=Person))"
                    ' Only memberOf is loaded; it holds the distinguished names of the groups the
                    ' user belongs to directly.
                    ds.PropertiesToLoad.Add("memberOf")
                    ' The user lookup gets twenty-minute limits, but the recursion sets two-minute
                    ' limits on this same searcher, and those stay in effect afterwards.
                    ds.ClientTimeout = New TimeSpan(0, 20, 0)
                    ds.ServerTimeLimit = New TimeSpan(0, 20, 0)
                    sr = ds.FindOne()
                    If sr Is Nothing Then
                        Throw New ApplicationException("No user with username " & sAMAccountName & " could be found in the domain")
                    End If
                    Dim GroupNames As New System.Collections.Generic.List(Of String)
                    For Each collect In sr.Properties("memberOf")
                        ' Remove(0, 3) strips the leading "CN=", so "CN=Sales,OU=Groups,DC=corp"
                        ' becomes "Sales,OU=Groups,DC=corp". The checks below then cut at the
                        ' first ",CN" or ",OU", leaving "Sales". A DN whose next part is DC keeps
                        ' its suffix.
                        Dim gn As String = collect.ToString.Remove(0, 3)
                        ' Slashes are escaped because in an ADSI LDAP path a "/" separates the
                        ' server from the DN.
                        Dim grpDe As New DirectoryServices.DirectoryEntry("LDAP://" & collect.ToString.Replace("/", "\/"))
                        Try
                            ' RefreshCache loads the group's attributes so that objectSid can be
                            ' read. If the bind fails, the catch logs the path and skips only this
                            ' group, and the loop continues.
                            grpDe.RefreshCache()
                            Dim b() As Byte = grpDe.Properties("objectSid").Value
                            ' Converts the binary SID, read from offset 0, into its string form.
                            Dim SID As New System.Security.Principal.SecurityIdentifier(b, 0)
                            If gn.Contains(",CN") Then
                                gn = gn.Remove(gn.IndexOf(",CN"))
                            ElseIf gn.Contains(",OU") Then
                                gn = gn.Remove(gn.IndexOf(",OU"))
                            End If
                            ' The user search's searcher is reused, so the recursion overwrites
                            ' its Filter and timeouts.
                            RecursivelyGetGroups(ds, GroupNames, gn, SID.ToString())
                        Catch exp As Exception
                            Console.WriteLine("Error while binding to path : " & collect.ToString)
                            Console.WriteLine(exp.Message.ToString())
                        Finally
                            grpDe.Dispose()
                        End Try

                    Next

                    GetUserGroups = GroupNames
                End Using
            End Using
        Catch exp As Exception
            Console.WriteLine("Please check the distinguishedName of the domain if it is as per your domain or not?")
            Console.WriteLine(exp.Message.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Walks the group nesting depth-first. The "name : SID" key is added before descending, so a
    ''' group already in the list is never searched again; this ends cycles in nested membership.
    ''' The lookup matches the group by CN only, so FindOne returns the first group with that common
    ''' name under the searcher's root.
    ''' </summary>
    Public Sub RecursivelyGetGroups(ByVal dSearcher As DirectoryServices.DirectorySearcher, ByVal lGroups As System.Collections.Generic.List(Of String), ByVal sGrpName As String, ByVal SID As String)

        If Not lGroups.Contains(sGrpName & " : " & SID) Then
            lGroups.Add(sGrpName & " : " & SID)
            dSearcher.Filter = "(&(objectClass=group)(CN=" & sGrpName & "))".Replace("\", "\\")
            dSearcher.ClientTimeout = New TimeSpan(0, 2, 0)
            dSearcher.ServerTimeLimit = New TimeSpan(0, 2, 0)
            ' If no group matches, this branch ends without output or error.
            Dim sr As DirectoryServices.SearchResult = dSearcher.FindOne()
            If Not sr Is Nothing Then
                For Each collect In sr.Properties("memberOf")
                    Dim gn As String = collect.ToString.Remove(0, 3)
                    Dim grpDe As New DirectoryServices.DirectoryEntry("LDAP://" & collect.ToString.Replace("/", "\/"))
                    Try
                        ' There is no explicit RefreshCache here; reading Properties fills the
                        ' cache on first access, and a failed bind throws into the catch below.
                        Dim b() As Byte = grpDe.Properties("objectSid").Value
                        Dim grpSID As New System.Security.Principal.SecurityIdentifier(b, 0)
                        If gn.Contains(",CN") Then
                            gn = gn.Remove(gn.IndexOf(",CN"))
                        ElseIf gn.Contains(",OU") Then
                            gn = gn.Remove(gn.IndexOf(",OU"))
                        End If
                        ' The recursion goes as deep as the group nesting; the membership check
                        ' above is what stops repeats.
                        RecursivelyGetGroups(dSearcher, lGroups, gn, grpSID.ToString())
                    Catch exp As Exception
                        Console.WriteLine("Error while binding to path : " & collect.ToString)
                        Console.WriteLine(exp.Message.ToString())
                    Finally
                        grpDe.Dispose()
                    End Try
                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds each Win32_UserAccount of the current domain that is missing from Users, then reloads
    ''' CT_User from the table and selects a node. WMI errors are swallowed, so the tree is still
    ''' rebuilt from the rows the database already has.
    ''' </summary>
    Private Sub RefreshAllUsertoDB()
        Dim sDomain As String = Environment.UserDomainName.ToString
        Dim query As SelectQuery = _
            New SelectQuery("Win32_UserAccount", _
                "Domain='" + sDomain + "'")

        Try
            Dim Object_Searcher As ManagementObjectSearcher = _
                New ManagementObjectSearcher(query)

            For Each account As ManagementBaseObject In Object_Searcher.Get()
                ' The ByRef userID result is thrown away by passing a literal; only the yes/no
                ' answer matters here.
                If Not doesUserExistInDB(account("Name"), "") Then
                    addUsertoDB(account("Name"))
                End If
            Next
        Catch

        End Try

        ' The tree is cleared first so that the reload does not duplicate nodes.
        CT_User.Nodes.Clear()

        Dim sql As String = "SELECT UserID, UserName FROM Users ORDER BY  UserName"

        Dim command As New SQLiteCommand
        command.CommandText = sql
        command.CommandType = CommandType.Text
        command.Connection = sqlConnection1
        Dim objectReader As SQLiteDataReader = command.ExecuteReader
        If objectReader.HasRows Then
            While objectReader.Read

                Dim n As New DevComponents.AdvTree.Node
                ' Node text shows UserName (column 1) and Tag holds UserID (column 0); the
                ' selection below matches on these.
                n.Text = objectReader.GetString(1)
                n.Tag = objectReader.GetString(0)
                CT_User.AdvTree.Nodes.Add(n)
            End While
        End If
        objectReader.Close()

        ' Selection rule: when the prevSelUser setting is non-empty, match it against the UserID
        ' in Tag. Otherwise, match the node text against the logged-in Windows user name. The
        ' first hit wins.
        Dim setUserNode As Boolean = False
        For Each ctn As DevComponents.AdvTree.Node In CT_User.AdvTree.Nodes
            If My.Settings.prevSelUser <> "" Then
                If ctn.Tag = My.Settings.prevSelUser Then
                    CT_User.AdvTree.SelectedNode = ctn
                    setUserNode = True
                    Exit For
                End If
            Else
                If ctn.Text = Environment.UserName Then
                    CT_User.AdvTree.SelectedNode = ctn
                    setUserNode = True
                    Exit For
                End If
            End If
        Next

        If setUserNode = False Then
            ' If nothing matched, the first node is selected.
            CT_User.AdvTree.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Does the same reload and selection as RefreshAllUsertoDB but only makes sure the current
    ''' Windows user exists. Any exception is written with its stack trace to Logger instead of
    ''' propagating.
    ''' </summary>
    Private Sub LoguserIn()

        Try

            Logger("Started Logging User In")
            ' Adding the logged-in user first lets the name-based selection below find a node when
            ' no previous selection is stored.
            If Not doesUserExistInDB(Environment.UserName, "") Then
                Logger("User not in DB.  Going to add. " & Environment.UserName)
                addUsertoDB(Environment.UserName)
            End If

            CT_User.Nodes.Clear()

            Dim sql As String = "SELECT UserID, UserName FROM Users ORDER BY  UserName"

            Dim command As New SQLiteCommand
            command.CommandText = sql
            command.CommandType = CommandType.Text
            command.Connection = sqlConnection1
            Dim objectReader As SQLiteDataReader = command.ExecuteReader
            If objectReader.HasRows Then
                While objectReader.Read

                    Dim n As New DevComponents.AdvTree.Node
                    n.Text = objectReader.GetString(1)
                    n.Tag = objectReader.GetString(0)
                    CT_User.AdvTree.Nodes.Add(n)

                End While
            End If
            objectReader.Close()
            Logger("Users added to CT_User Tree")
            Dim setUserNode As Boolean = False
            For Each ctn As DevComponents.AdvTree.Node In CT_User.AdvTree.Nodes
                If My.Settings.prevSelUser <> "" Then
                    If ctn.Tag = My.Settings.prevSelUser Then
                        CT_User.AdvTree.SelectedNode = ctn
                        setUserNode = True
                        Exit For
                    End If
                Else
                    If ctn.Text = Environment.UserName Then
                        CT_User.AdvTree.SelectedNode = ctn
                        setUserNode = True
                        Exit For
                    End If
                End If
            Next

            If setUserNode = False Then
                CT_User.AdvTree.SelectedIndex = 0
            End If
            Logger("Finished Logging User In")
        Catch ex As Exception
            Logger(ex.Message.ToString & vbCrLf & ex.StackTrace.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Returns True if a user name equals the given name, ignoring case. userID gets the ID of
    ''' the last matching row.
    ''' </summary>
    Public Function doesUserExistInDB(ByVal name As String, ByRef userID As String) As Boolean

        ' UPPER on both sides makes the match ignore case. SQLite's built-in UPPER folds only
        ' ASCII letters, so names that differ only in non-ASCII case count as different.
        Dim sql As String = "SELECT UserName, UserID FROM Users WHERE UPPER(UserName) = UPPER(@UserName)"
        ' Every call logs the SQL text and the full connection string.
        Logger("Sql String -> " & sql & " SQl COnenctions String -> " & sqlConnection1.ConnectionString)
        Dim command As New SQLiteCommand
        command.CommandText = sql
        command.CommandType = CommandType.Text
        command.Connection = sqlConnection1
        ' The whole name must match, ignoring case.
        command.Parameters.AddWithValue("@UserName", name)
        ' Using closes the reader on both returns, so the caller can run its next command on the
        ' same connection.
        Using objectReader As SQLiteDataReader = command.ExecuteReader
            ' HasRows decides the result; when no row matches, userID keeps whatever value the
            ' caller passed in.
            If objectReader.HasRows Then

                While objectReader.Read
                    userID = objectReader.GetString(1)
                End While
                Return True
            Else
                Return False

            End If
        End Using

    End Function

    ''' <summary>
    ''' Inserts the user with a fresh GUID as UserID and UserType 'Admin'. It then writes one
    ''' UserGroupItems row with order '0' for each existing UserGroups row, so a new user starts as
    ''' a member of every user group. Errors appear in message boxes. If a link insert fails, the
    ''' user row and the links already written stay.
    ''' </summary>
    Private Sub addUsertoDB(ByVal name As String)

        Try

            Dim sql As String

            Dim x As Guid = System.Guid.NewGuid
            Dim UserID As String = x.ToString
            sql = "INSERT INTO [Users] ([UserID],[UserName],[UserType]) VALUES(@UserID, @UserName, 'Admin')"
            Dim command As New SQLiteCommand
            command.CommandText = sql
            command.CommandType = CommandType.Text
            command.Connection = sqlConnection1
            command.Parameters.AddWithValue("@UserID", UserID)
            command.Parameters.AddWithValue("@UserName", name)
            command.ExecuteNonQuery()
            Dim objectReader As SQLiteDataReader

            sql = "SELECT UserGroupID FROM UserGroups"

            command = New SQLiteCommand
            command.CommandText = sql
            command.CommandType = CommandType.Text
            command.Connection = sqlConnection1
            ' The link inserts below run on the same connection while this reader is still open.
            objectReader = command.ExecuteReader
            While objectReader.Read

                x = System.Guid.NewGuid
                Dim userGroupItemID As String = x.ToString

                sql = "INSERT INTO [UserGroupItems] ([UserGroupItemsID],[UserID],[UserGroupID],[UserGroupOrder]) VALUES(@UserGroupItemsID, @UserID, @UserGroupID, '0')"

                command = New SQLiteCommand
                command.CommandText = sql
                command.CommandType = CommandType.Text
                command.Connection = sqlConnection1
                command.Parameters.AddWithValue("@UserGroupItemsID", userGroupItemID)
                command.Parameters.AddWithValue("@UserID", UserID)
                ' Each link takes its group ID from the current reader row and has its own new
                ' GUID key.
                command.Parameters.AddWithValue("@UserGroupID", objectReader.GetString(0))
                command.ExecuteNonQuery()
            End While
            objectReader.Close()
        Catch ex As Exception
            MsgBox(ex.Message.ToString & vbCrLf & ex.StackTrace.ToString)
            MsgBox(ex.StackTrace.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds DataGridView1 as a user-by-group matrix. Column 0 is a UserType combo box, followed
    ''' by one check box column per UserGroups row in UserGroupOrder, with the group ID in Tag. Each
    ''' row is a user, with UserID in Tag and UserName in the header. A cell is checked when
    ''' UserGroupItems links that user to the column's group.
    ''' </summary>
    Private Sub LoadUserManagerControl()

        DataGridView1.Rows.Clear()
        DataGridView1.Columns.Clear()

        Dim uTypeCol As New DataGridViewComboBoxColumn

        uTypeCol.HeaderCell.Value = "User Type"
        uTypeCol.Items.Add("Admin")
        uTypeCol.Items.Add("User")
        DataGridView1.Columns.Add(uTypeCol)


        Dim sql As String = "SELECT userGroupID, UserGroupName FROM UserGroups ORDER BY UserGroupOrder"
        Dim command As New SQLiteCommand
        command.CommandText = sql
        command.CommandType = CommandType.Text
        command.Connection = sqlConnection1
        Dim objectReader As SQLiteDataReader = command.ExecuteReader
        If objectReader.HasRows Then
            While objectReader.Read
                Dim esCol As New DataGridViewCheckBoxColumn

                esCol.Tag = objectReader.GetString(0)
                esCol.HeaderCell.Value = objectReader.GetString(1)
                DataGridView1.Columns.Add(esCol)


            End While

        End If
        objectReader.Close()

        sql = "SELECT userID, UserName, UserType FROM Users ORDER BY UserName"
        command = New SQLiteCommand
        command.CommandText = sql
        command.CommandType = CommandType.Text
        command.Connection = sqlConnection1
        objectReader = command.ExecuteReader

        ' rowCount starts at -1 and goes up before each add, so it matches the index of the row
        ' just added; the grid was cleared above. The first user gets index 0.
        Dim rowCount As Integer = -1

        If objectReader.HasRows Then
            While objectReader.Read
                rowCount += 1

                Dim esRow As New DataGridViewRow
                esRow.Tag = objectReader.GetString(0)
                esRow.HeaderCell.Value = objectReader.GetString(1)

                Dim rowIndex As Integer = DataGridView1.Rows.Add(esRow)
                DataGridView1.Rows.Item(rowIndex).Cells.Item(0).Value = objectReader.GetString(2)

                ' This per-user reader opens while the user reader is still open, and it is closed
                ' before the next user is read.
                Dim tsql As String = "SELECT userID, UserGroupID FROM UserGroupItems WHERE UserID = @UserID"
                Dim tcommand As New SQLiteCommand
                tcommand.CommandText = tsql
                tcommand.CommandType = CommandType.Text
                tcommand.Connection = sqlConnection1
                tcommand.Parameters.AddWithValue("@UserID", esRow.Tag)
                Dim tobjectReader As SQLiteDataReader = tcommand.ExecuteReader
                Dim memberGroups As New List(Of String)
                If tobjectReader.HasRows Then
                    While tobjectReader.Read
                        memberGroups.Add(tobjectReader.GetString(1))
                    End While
                End If
                tobjectReader.Close()

                ' Walks every cell of the new row and tests each column's type, so the UserType
                ' combo column is passed over and only group columns are compared.
                For Each ces As System.Object In esRow.Cells

                    Try
                        If TypeOf (DataGridView1.Columns.Item(ces.ColumnIndex)) Is DataGridViewCheckBoxColumn Then

                            Dim dcbc As DataGridViewCheckBoxColumn = CType(DataGridView1.Columns.Item(ces.ColumnIndex), DataGridViewCheckBoxColumn)

                            For Each memGroup As String In memberGroups
                                ' A column's Tag holds its UserGroupID. On a match the cell is
                                ' checked and the scan of memberGroups stops for this column.
                                If memGroup = dcbc.Tag Then
                                    Try
                                        DataGridView1.Rows.Item(rowCount).Cells.Item(ces.ColumnIndex).Value = True
                                    Catch

                                    End Try
                                    Exit For
                                End If
                            Next
                        End If
                    Catch ex As Exception
                        MsgBox("caught")
                    End Try

                Next

            End While

        End If
        objectReader.Close()

    End Sub

    ''' <summary>
    ''' Follows Parent links up to the root node and stores element 0 of the root's Tag list in
    ''' SelectedUserGroup. Any exception is swallowed, which leaves SelectedUserGroup unchanged.
    ''' </summary>
    Private Sub getuserGroupNode(ByVal n As DevComponents.AdvTree.Node)

        Try

            If n.Parent Is Nothing = False Then
                getuserGroupNode(n.Parent)
            Else
                SelectedUserGroup = n.Tag.Item(0)
            End If
        Catch
        End Try



    End Sub

    ''' <summary>
    ''' Adds a "New Group" child under the selected AdvTree2 node. The node's Tag list is [new GUID,
    ''' name, parent ID], and its tooltip shows the GUID. The group is then saved in Groups with the
    ''' root's ID as GroupUser, and it gets a 'Default Tab' row in Tabs.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles BTN_AddGroup.Click
        ' The flag is set before the selection check, so a click with nothing selected also marks
        ' the database as modified.
        isDBModified = True
        If AdvTree2.SelectedNode Is Nothing = True Then
            MessageBox.Show("Please select a User Group or Group for the new group to become a child of.", "Family Browser", _
                                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Dim n As New DevComponents.AdvTree.Node

        Dim t As New List(Of String)
        t.Add(Guid.NewGuid.ToString)
        t.Add("New Group")
        t.Add(AdvTree2.SelectedNode.Tag.Item(0))
        n.Tag = t

        n.Tooltip = n.Tag.Item(0)
        n.Text = n.Tag.Item(1)

        AdvTree2.SelectedNode.Nodes.Add(n)
        Dim nodeIndex As Integer
        ' GroupOrder is the new node's position among its siblings under the chosen parent.
        nodeIndex = AdvTree2.SelectedNode.Nodes.Count - 1

        ' Must run before the insert so that SelectedUserGroup holds the root's ID for @GroupUser;
        ' a Nothing value is stored as an empty string.
        getuserGroupNode(AdvTree2.SelectedNode)
        ' nodeIndex is joined into the SQL as text. For example, a parent that already had 2
        ' children now has 3, so GroupOrder is 2.
        Dim sql As String = "INSERT INTO [Groups] ([GroupID],[GroupName],[GroupPar],[GroupOrder],[GroupUser]) VALUES(@GroupID, @GroupName, @GroupPar, " & _
                                                        nodeIndex.ToString & ", @GroupUser)"

        Dim command As New SQLiteCommand
        command.CommandText = sql
        command.CommandType = CommandType.Text
        command.Connection = sqlConnection1
        command.Parameters.AddWithValue("@GroupID", n.Tag.Item(0))
        command.Parameters.AddWithValue("@GroupName", removeQuotes(n.Tag.Item(1)))
        command.Parameters.AddWithValue("@GroupPar", AdvTree2.SelectedNode.Tag.Item(0))
        command.Parameters.AddWithValue("@GroupUser", If(SelectedUserGroup, ""))
        command.ExecuteNonQuery()

        Dim sql2 As String = "INSERT INTO [Tabs] ([TabID],[TabName],[TabGrouPID],[TabOrder]) VALUES(@TabID, 'Default Tab', @TabGroupID, 0)"

        Dim command2 As New SQLiteCommand
        command2.CommandText = sql2
        command2.CommandType = CommandType.Text
        command2.Connection = sqlConnection1
        command2.Parameters.AddWithValue("@TabID", System.Guid.NewGuid.ToString)
        command2.Parameters.AddWithValue("@TabGroupID", n.Tag.Item(0))
        command2.ExecuteNonQuery()


        ' The group selector is rebuilt and its first grandchild selected. Errors here are
        ' ignored, so the inserted rows stay even if the refresh fails.
        Try
            CT_GroupSelector.AdvTree.Nodes.Clear()
            BuildGroupSelectorForUser()
            Try
                CT_GroupSelector.SelectedNode = CT_GroupSelector.Nodes.Item(0).Nodes.Item(0)
            Catch

            End Try
            rebuilduserGroupSelctor()
        Catch

        End Try

    End Sub
    ''' <summary>
    ''' After an in-place edit, nodeUpdate saves the selected node with no new parent and False. On
    ''' error, AdvTree2 is cleared and reloaded through LoadEXGroups2Tree with sqlConnection1.
    ''' </summary>
    Private Sub AdvTree2_AfterCellEditComplete(sender As Object, e As DevComponents.AdvTree.CellEditEventArgs) Handles AdvTree2.AfterCellEditComplete
        Try
            isDBModified = True
            nodeUpdate(AdvTree2.SelectedNode, Nothing, False)
            rebuilduserGroupSelctor()
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
            AdvTree2.Nodes.Clear()
            LoadEXGroups2Tree(AdvTree2, Nothing, sqlConnection1, CMS_CollectionRMC)
        End Try
    End Sub
    Private Sub AdvTree2_AfterNodeDrop(sender As Object, e As DevComponents.AdvTree.TreeDragDropEventArgs) Handles AdvTree2.AfterNodeDrop
        isDBModified = True
        ' Tag element 2 marks the node kind. A "UserGroup" node may only be dropped at root level,
        ' where NewParentNode is Nothing. Any other target cancels the drop and reloads the tree;
        ' other drops are saved with their new parent and True.
        If e.Node.Tag.Item(2) = "UserGroup" AndAlso e.NewParentNode Is Nothing = False Then
            e.Cancel = True
            MsgBox("You can not place a User Group Here.")
            AdvTree2.Nodes.Clear()
            LoadEXGroups2Tree(AdvTree2, Nothing, sqlConnection1, CMS_CollectionRMC)
            Exit Sub
        End If
        nodeUpdate(e.Node, e.NewParentNode, True)
        rebuilduserGroupSelctor()

    End Sub


End Class
