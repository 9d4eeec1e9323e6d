' Builds and maintains the family browser's tab contents. tabClick clears a tab, creates a new
' AdvTree, wires its expand, mouse, drop and cell-edit handlers, and fills it with family nodes
' read from the SQLite TabItems and Family tables, each with a thumbnail that has badges drawn
' onto it. When a subfolder node expands, beforeTreeNodeExpand rebuilds its children from a scan
' of the live directory plus the SubFolderItems table. treeDragDrop and treeCellEditComplete write
' moves and renames back through the shared sqlConnection1, while selectedTabID, cTree and
' currentTabfamNodeLst carry the current tab's state between these handlers.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar2
Imports System.Drawing.Drawing2D
Imports System.Data.SQLite

Partial Public Class FBManUC
    Inherits System.Windows.Forms.Form

#Region "Family Browser Tree Control"
    ''' <summary>
    ''' Attached to the tree's AfterExpand event in tabClick. It acts only on subfolder nodes and
    ''' rebuilds their children on every expansion: it clears them, lets getSubFoldersforSubFolder
    ''' add the child folders, and then appends family nodes. Those come from two sources merged
    ''' into one list: .rfa files found in the folder's live directory, and families linked to the
    ''' subfolder in SubFolderItems. The merged list is sorted, published as currentTabfamNodeLst
    ''' and turned into nodes in that order.
    ''' </summary>
    Private Sub beforeTreeNodeExpand(sender As Object, e As AdvTreeNodeEventArgs)

        Dim tnode As Node = e.Node
        ' Collects both live and stored families. It stays empty when the expanded node is not a
        ' subfolder, and that empty list still reaches checkFileBrowserCheckedStatus at the end.
        Dim familyNodeLst As New List(Of cl_Family)

        'Folder is expanding
        If TypeOf (tnode.Tag) Is cl_SubFolder Then

            'clear node children
            tnode.Nodes.Clear()
            'get all subfolder and folder items
            getSubFoldersforSubFolder(tnode)

            'read live folder contents
            Dim SFolder As cl_SubFolder = tnode.Tag

            'Create and scan live folder
            If SFolder.Live = "True" And SFolder.Path <> "NoPath" Then
                'create a Directoryinfo object
                Dim foldInfo As New DirectoryInfo(SFolder.Path)
                ' When the directory is missing, the user sees a modal error, but the expansion
                ' carries on and still lists the families stored in the database.
                If foldInfo.Exists Then
                    'Get the list of files in that directory
                    Dim filList As FileInfo() = foldInfo.GetFiles
                    ' GetFiles returns only the directory's top level, so .rfa files in nested
                    ' directories are not picked up here. The extension is lowercased, so ".RFA"
                    ' also matches.
                    For Each mfile As FileInfo In filList
                        'Does live rfa file exist in DB?
                        If mfile.Extension.ToLower = ".rfa" Then
                            ' Files that isFileABackup accepts are skipped. The GUID field comes
                            ' from doesfamilyExitinDB, called with the FileInfo and no other
                            ' arguments.
                            If isFileABackup(mfile.Name) = False Then
                                Dim familyGUID = doesfamilyExitinDB(mfile, Nothing, Nothing, Nothing)
                                'Create new family object
                                Dim fam As New cl_Family
                                fam.FamilyName = mfile.Name
                                fam.FamilyPath = mfile.FullName
                                fam.FamilyGUID = doesfamilyExitinDB(mfile, Nothing, Nothing, Nothing)
                                ' FamilyIsLive = True marks a folder-scan result. Later in this
                                ' method it disables dragging for the node and adds the lightning
                                ' overlay to its icon.
                                fam.FamilyIsLive = True
                                familyNodeLst.Add(fam)
                            End If
                        End If
                    Next
                Else
                    ' Folder cannot be opened or accessed. Show warning.
                    MessageBox.Show("This tab includes a live folder which can not be found at the moment." + vbCrLf + vbCrLf + SFolder.Path + vbCrLf + vbCrLf + "Try again later.", "Family Browser Warning", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If

            'Add along non live folder contents
            Dim command3 As String
            ' Second source: the families linked to this subfolder. Each FamilyID gets its own
            ' Family lookup while reader3 stays open on the same connection, so one query runs per
            ' linked family.
            command3 = "SELECT FamilyID FROM SubFolderItems WHERE SubfolderID = @SubFolderID"
            Dim cmd3 As System.Data.SQLite.SQLiteCommand
            cmd3 = New System.Data.SQLite.SQLiteCommand
            cmd3.CommandText = command3
            cmd3.CommandType = CommandType.Text
            cmd3.Connection = sqlConnection1
            cmd3.Parameters.AddWithValue("@SubFolderID", SFolder.SubFolderID)
            Dim reader3 As System.Data.SQLite.SQLiteDataReader = cmd3.ExecuteReader()
            If reader3.HasRows = True Then
                'Family IDs found in subfolder
                Do While reader3.Read
                    Dim command4 As String
                    command4 = "SELECT FamilyID, FamilyName, FamilyPath FROM Family WHERE FamilyID = @FamilyID"
                    Dim cmd4 As System.Data.SQLite.SQLiteCommand
                    cmd4 = New System.Data.SQLite.SQLiteCommand
                    cmd4.CommandText = command4
                    cmd4.CommandType = CommandType.Text
                    cmd4.Connection = sqlConnection1
                    ' GetString reads the ID column as text, so the FamilyID values must be stored
                    ' as strings.
                    cmd4.Parameters.AddWithValue("@FamilyID", reader3.GetString(0))
                    Dim reader4 As System.Data.SQLite.SQLiteDataReader = cmd4.ExecuteReader()
                    If reader4.HasRows = True Then
                        Do While reader4.Read
                            Dim ffam As New cl_Family
                            ffam.FamilyName = reader4.GetString(1)
                            ffam.FamilyPath = reader4.GetString(2)
                            ffam.FamilyGUID = reader4.GetString(0)
                            ffam.FamilyIsLive = False
                            familyNodeLst.Add(ffam)
                        Loop
                    End If
                    reader4.Close()
                    cmd4.Dispose()
                Loop
            End If
            reader3.Close()
            cmd3.Dispose()

            'sort family node list
            familyNodeLst = sortFamNodeList(familyNodeLst)
            ' The shared list is replaced by this subfolder's families, so after an expansion it
            ' reflects the most recently expanded folder rather than the whole tab.
            currentTabfamNodeLst = familyNodeLst

            For Each fam As cl_Family In familyNodeLst
                Dim famNode As New Node

                famNode.Text = fam.FamilyName
                famNode.Tag = fam.FamilyPath + "\" + fam.FamilyName
                famNode.Tag = fam
                famNode.Tooltip = fam.FamilyName
                ' Both branches apply the same rule: a family whose file no longer exists stays
                ' listed but is greyed out and cannot be interacted with.
                If fam.FamilyIsLive = True Then
                    'If file does not exist then disable node
                    If System.IO.File.Exists(fam.FamilyPath) = False Then
                        famNode.Enabled = False
                    End If
                Else
                    'If file does not exist then disable node
                    If System.IO.File.Exists(fam.FamilyPath) = False Then
                        famNode.Enabled = False
                    End If
                End If

                Dim imagePath As String
                ' The directory part is formed by removing the family name from the full path. For
                ' example, FamilyPath "C:\Lib\Door.rfa" with FamilyName "Door.rfa" gives "C:\Lib\"
                ' + "\Images\" + "Door.jpg". Replace removes every occurrence of the name, and the
                ' ".rfa" swap is case-sensitive.
                imagePath = fam.FamilyPath.Replace(fam.FamilyName, "") + "\Images\" + fam.FamilyName.Replace(".rfa", ".jpg")
                If System.IO.File.Exists(imagePath) Then
                    ' Image.FromStream needs its stream to stay open for the image's lifetime.
                    ' Copying into a new Bitmap first allows both the stream and the streamed
                    ' image to be released straight away.
                    Dim inStream As New IO.FileStream(imagePath, IO.FileMode.Open, IO.FileAccess.Read)
                    Dim streamImage As System.Drawing.Image = System.Drawing.Image.FromStream(inStream)
                    Dim JPGImage As System.Drawing.Image = New System.Drawing.Bitmap(streamImage)
                    streamImage.Dispose()
                    inStream.Close()

                    ' After scaling to fbIconSize width, badges are anchored 16 pixels above the
                    ' bottom edge. A scaled height of 64 gives posY = 48.
                    JPGImage = bitmapScaleByWidth(JPGImage, fbIconSize)
                    Dim posX As Integer = 0
                    Dim posY As Integer = JPGImage.Height - 16
                    Dim newFamIcon As New System.Drawing.Bitmap(JPGImage)
                    Dim FamIcongraphics As Graphics = Graphics.FromImage(newFamIcon)

                    Dim rftIcon As New System.Drawing.Bitmap(My.Resources.RFAIcon)
                    FamIcongraphics.DrawImage(rftIcon, posX, posY)

                    ' Live families get the lightning symbol at x = 16, to the right of the
                    ' 16-pixel RFA badge at x = 0.
                    If fam.FamilyIsLive = True Then
                        posX = 16
                        newFamIcon = New System.Drawing.Bitmap(newFamIcon)
                        FamIcongraphics = Graphics.FromImage(newFamIcon)
                        Dim LiveSymbol As New System.Drawing.Bitmap(My.Resources.power_lightning)
                        FamIcongraphics.DrawImage(LiveSymbol, posX, posY)
                    End If

                    famNode.Image = newFamIcon
                Else
                    ' Without a local jpg, the thumbnail comes from the Image blob in the Family
                    ' table, marked with the RVTIcon badge instead of RFAIcon. If no row matches,
                    ' the node is left without an image.
                    Dim command2 As String
                    command2 = "SELECT Image FROM Family WHERE FamilyID = @FamilyID"
                    Dim cmd2 As System.Data.SQLite.SQLiteCommand
                    cmd2 = New System.Data.SQLite.SQLiteCommand
                    cmd2.CommandText = command2
                    cmd2.CommandType = CommandType.Text
                    cmd2.Connection = sqlConnection1
                    cmd2.Parameters.AddWithValue("@FamilyID", fam.FamilyGUID)
                    Dim reader As IDataReader = cmd2.ExecuteReader()
                    While reader.Read()
                        'Get byte array from SQLite
                        Dim bytes() As Byte
                        ' The column value is cast straight to Byte(), so this path expects the
                        ' Image column to hold a blob.
                        bytes = reader(0)
                        'Convert Byte array to image icon
                        Dim newImageIcon As System.Drawing.Image
                        newImageIcon = ByteToImage(bytes)
                        newImageIcon = bitmapScaleByWidth(newImageIcon, fbIconSize)
                        Dim posX As Integer = 0
                        Dim posY As Integer = newImageIcon.Height - 16


                        Dim newFamIcon As New System.Drawing.Bitmap(newImageIcon)
                        Dim FamIcongraphics As Graphics = Graphics.FromImage(newFamIcon)

                        Dim rftIcon As New System.Drawing.Bitmap(My.Resources.RVTIcon)
                        FamIcongraphics.DrawImage(rftIcon, posX, posY)
                        famNode.Image = newFamIcon
                    End While
                    reader.Close()

                End If

                famNode.FullRowBackground = True
                ' Live nodes cannot be dragged, so treeDragDrop only ever moves families that are
                ' stored in the database.
                If fam.FamilyIsLive = True Then
                    famNode.DragDropEnabled = False
                End If

                famNode.Editable = False
                famNode.Visible = True
                ' All family nodes share one context menu instance, which has to work out its
                ' target from the selected node.
                famNode.ContextMenu = ContextMenuStrip2
                tnode.Nodes.Add(famNode)
            Next

        End If

        ' Runs on every expansion, passing whatever list was built, possibly an empty one.
        checkFileBrowserCheckedStatus(familyNodeLst)

    End Sub
    ''' <summary>
    ''' Attached to NodeMouseDown in tabClick, and reacts only to the middle button on family nodes.
    ''' It fills a frm_mmbClick dialog with the family's file, GUID, current icon, path, display
    ''' name, the shared BackgroundWorker1 and the open connection. After the dialog closes, it
    ''' rebuilds the selected tab so any changes show.
    ''' </summary>
    Public Sub familyMouseNodeUp(sender As Object, e As TreeNodeMouseEventArgs)
        If e.Button = MouseButtons.Middle Then
            Dim famNode As Node
            famNode = e.Node

            'Check it is a family
            If TypeOf (famNode.Tag) Is cl_Family Then
                'cast to class family
                Dim fam As cl_Family = famNode.Tag
                'Get family GUID
                Dim famGUID As String = doesfamilyExitinDB(New System.IO.FileInfo(fam.FamilyPath), Nothing, Nothing, Nothing)
                'launch mmb click form
                Dim frmNew As frm_mmbClick = New frm_mmbClick

                ' The GUID passed in is looked up again from the file path with doesfamilyExitinDB
                ' rather than taken from fam.FamilyGUID.
                frmNew.fi = New System.IO.FileInfo(fam.FamilyPath)
                frmNew.familyGUID = famGUID
                frmNew.pictureBoxImage = famNode.Image
                frmNew.famPath = fam.FamilyPath
                frmNew.famName = famNode.Text
                frmNew.bkwker = BackgroundWorker1
                frmNew.sqlConnection1 = sqlConnection1
                ' ShowDialog blocks, so the tab refresh below runs only once the dialog has been
                ' closed.
                frmNew.ShowDialog()
                tabClick(TC_FamilyBrwoser.SelectedTab, Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Attached to BeforeNodeDrop, so database writes happen before the tree moves anything, and
    ''' setting e.Cancel rejects the visual move. Drops inside the same parent are ignored. Every
    ''' selected node is processed, not just the one under the cursor. A drop on blank space moves
    ''' families to the tab root (unlinked from the subfolder, added to TabItems) and moves
    ''' subfolders to the root. A drop on a node only accepts a subfolder as the target.
    ''' </summary>
    Private Sub treeDragDrop(sender As Object, e As TreeDragDropEventArgs)

        Try

            If Not e.NewParentNode Is e.OldParentNode Then

                Dim newP As Node
                Dim oldP As Node

                Dim loopnode As Node


                oldP = e.OldParentNode
                newP = e.NewParentNode

                ' Works on cTree, which tabClick sets to the tree it last built, so it relies on
                ' that tree being the one that raised the event.
                For Each loopnode In cTree.SelectedNodes

                    'If node dragged to blank area
                    If newP Is Nothing Then
                        'If dragged node is a family
                        If TypeOf (loopnode.Tag) Is cl_Family Then

                            'Delete from subfolderitems
                            Dim fam As cl_Family
                            Dim Sfolder As cl_SubFolder

                            fam = loopnode.Tag
                            ' Expects the dragged family to sit under a subfolder node. The
                            ' parent's Tag supplies the SubFolderID whose link row is deleted.
                            Sfolder = loopnode.Parent.Tag

                            Dim command3 As String
                            command3 = "DELETE FROM [SubFolderItems] WHERE SubFolderID = @SubFolderID AND FamilyID = @FamilyID"
                            Dim cmd3 As System.Data.SQLite.SQLiteCommand
                            cmd3 = New System.Data.SQLite.SQLiteCommand
                            cmd3.CommandText = command3
                            cmd3.CommandType = CommandType.Text
                            cmd3.Connection = sqlConnection1
                            cmd3.Parameters.AddWithValue("@SubFolderID", Sfolder.SubFolderID)
                            cmd3.Parameters.AddWithValue("@FamilyID", fam.FamilyGUID)
                            cmd3.ExecuteNonQuery()

                            'Add to Tabitems
                            Dim command2 As String
                            ' The Live flag is stored as the text 'False', the same string form
                            ' that beforeTreeNodeExpand compares against "True".
                            command2 = "INSERT INTO [TabItems] ([TabID],[FamilyID],[Live]) VALUES(@TabID, @FamilyID,'False')"
                            Dim cmd2 As System.Data.SQLite.SQLiteCommand
                            cmd2 = New System.Data.SQLite.SQLiteCommand
                            cmd2.CommandText = command2
                            cmd2.CommandType = CommandType.Text
                            cmd2.Connection = sqlConnection1
                            cmd2.Parameters.AddWithValue("@TabID", selectedTabID)
                            cmd2.Parameters.AddWithValue("@FamilyID", fam.FamilyGUID)
                            cmd2.ExecuteNonQuery()

                        ElseIf TypeOf (loopnode.Tag) Is cl_SubFolder Then
                            'Get subfolder
                            Dim ffolder As cl_SubFolder = loopnode.Tag

                            Dim command As String
                            ' Top-level subfolders are marked by the literal ParantID 'root'; the
                            ' column is spelled as it appears in the schema.
                            command = "Update Subfolders SET ParantID = 'root' " +
                                "WHERE SubFolderID = @SubFolderID"
                            Dim cmd As System.Data.SQLite.SQLiteCommand
                            cmd = New System.Data.SQLite.SQLiteCommand
                            cmd.CommandText = command
                            cmd.CommandType = CommandType.Text
                            cmd.Connection = sqlConnection1
                            cmd.Parameters.AddWithValue("@SubFolderID", ffolder.SubFolderID)
                            cmd.ExecuteNonQuery()
                        End If

                    Else
                        'If node is family
                        If TypeOf (loopnode.Tag) Is cl_Family Then
                            ' Exit For stops handling the rest of the selection. Rows already
                            ' written for nodes earlier in the selection are kept, because no
                            ' transaction wraps the loop.
                            If Not TypeOf (e.NewParentNode.Tag) Is cl_SubFolder Then
                                MsgBox("Sorry you can not drop here")
                                e.Cancel = True
                                Exit For
                            End If
                            'Get family GUID and subfolder
                            Dim fam As cl_Family = loopnode.Tag
                            Dim Sfolder As cl_SubFolder = e.NewParentNode.Tag

                            'check if family exists in another subfolder
                            Dim command4 As String
                            ' This query filters only by FamilyID, so it finds the family in any
                            ' subfolder. In that case the UPDATE below moves every one of its
                            ' SubFolderItems rows to the target folder.
                            command4 = "SELECT SubFolderID FROM SubFolderItems WHERE FamilyID = @FamilyID"
                            Dim cmd4 As System.Data.SQLite.SQLiteCommand
                            cmd4 = New System.Data.SQLite.SQLiteCommand
                            cmd4.CommandText = command4
                            cmd4.CommandType = CommandType.Text
                            cmd4.Connection = sqlConnection1
                            cmd4.Parameters.AddWithValue("@FamilyID", fam.FamilyGUID)
                            Dim reader3 As System.Data.SQLite.SQLiteDataReader = cmd4.ExecuteReader()

                            If reader3.HasRows = True Then
                                'If exist update subfolder
                                Dim command3 As String
                                command3 = "Update SubfolderItems SET SubFolderID = @SubFolderID WHERE FamilyID = @FamilyID"
                                Dim cmd3 As System.Data.SQLite.SQLiteCommand
                                cmd3 = New System.Data.SQLite.SQLiteCommand
                                cmd3.CommandText = command3
                                cmd3.CommandType = CommandType.Text
                                cmd3.Connection = sqlConnection1
                                cmd3.Parameters.AddWithValue("@SubFolderID", Sfolder.SubFolderID)
                                cmd3.Parameters.AddWithValue("@FamilyID", fam.FamilyGUID)
                                cmd3.ExecuteNonQuery()
                            Else
                                'If does not exist add to subfolder
                                Dim command3 As String
                                ' Having no subfolder link means the family came from the tab
                                ' root. It gets a new link row, and its TabItems row for this tab
                                ' is removed so it is not listed twice.
                                command3 = "INSERT INTO [SubfolderItems] ([SubFolderID],[FamilyID],[Live]) VALUES(@SubFolderID, @FamilyID,'False')"
                                Dim cmd3 As System.Data.SQLite.SQLiteCommand
                                cmd3 = New System.Data.SQLite.SQLiteCommand
                                cmd3.CommandText = command3
                                cmd3.CommandType = CommandType.Text
                                cmd3.Connection = sqlConnection1
                                cmd3.Parameters.AddWithValue("@SubFolderID", Sfolder.SubFolderID)
                                cmd3.Parameters.AddWithValue("@FamilyID", fam.FamilyGUID)
                                cmd3.ExecuteNonQuery()


                                'Delete from Tabitems
                                Dim command2 As String
                                command2 = "DELETE FROM [TabItems] WHERE TabID = @TabID AND FamilyID = @FamilyID"
                                Dim cmd2 As System.Data.SQLite.SQLiteCommand
                                cmd2 = New System.Data.SQLite.SQLiteCommand
                                cmd2.CommandText = command2
                                cmd2.CommandType = CommandType.Text
                                cmd2.Connection = sqlConnection1
                                cmd2.Parameters.AddWithValue("@TabID", selectedTabID)
                                cmd2.Parameters.AddWithValue("@FamilyID", fam.FamilyGUID)
                                cmd2.ExecuteNonQuery()
                            End If


                        ElseIf TypeOf (loopnode.Tag) Is cl_SubFolder Then
                            'Get subfolder
                            Dim ffolder As cl_SubFolder = loopnode.Tag

                            ' A subfolder can only be dropped into another subfolder, which
                            ' becomes its new ParantID. A drop onto a family node cancels this
                            ' move but still lets the loop handle the remaining selected nodes.
                            If TypeOf (e.NewParentNode.Tag) Is cl_SubFolder Then
                                Dim nSubFolder As cl_SubFolder = e.NewParentNode.Tag
                                'move subfolder into the new parent subfolder
                                Dim command As String
                                command = "Update Subfolders SET ParantID = @ParentID " +
                                    "WHERE SubFolderID = @SubFolderID"
                                Dim cmd As System.Data.SQLite.SQLiteCommand
                                cmd = New System.Data.SQLite.SQLiteCommand
                                cmd.CommandText = command
                                cmd.CommandType = CommandType.Text
                                cmd.Connection = sqlConnection1
                                cmd.Parameters.AddWithValue("@ParentID", nSubFolder.SubFolderID)
                                cmd.Parameters.AddWithValue("@SubFolderID", ffolder.SubFolderID)
                                cmd.ExecuteNonQuery()
                            Else
                                MsgBox("Sorry you can not drop here")
                                e.Cancel = True
                            End If
                        End If

                    End If
                Next

            End If

        Catch ex As Exception
            ' Any database or cast failure shows the message with its stack trace and cancels the
            ' drop, so the tree keeps its old layout. Writes that already succeeded are not
            ' undone.
            MsgBox(ex.Message.ToString + vbCrLf + ex.StackTrace.ToString)
            e.Cancel = True
        End Try

    End Sub
    Private Sub cms_Click(e As EventHandler)

    End Sub
    ''' <summary>
    ''' Attached to AfterCellEditComplete. Only subfolder names are saved, because family nodes are
    ''' created non-editable and non-folder cells exit early. The new name is written to Subfolders
    ''' first, and then mirrored into the node's cl_SubFolder so later handlers see it.
    ''' </summary>
    Private Sub treeCellEditComplete(sender As Object, e As CellEditEventArgs)

        Dim loopParentNode As Node
        loopParentNode = e.Cell.Parent
        If Not TypeOf (loopParentNode.Tag) Is cl_SubFolder Then
            Exit Sub
        End If
        Dim Sfolder As cl_SubFolder
        Sfolder = loopParentNode.Tag

        Dim command As String
        command = "Update Subfolders SET SubFolderName = @SubFolderName " +
                                    "WHERE SubFolderID = @SubFolderID"
        Dim cmd As System.Data.SQLite.SQLiteCommand
        cmd = New System.Data.SQLite.SQLiteCommand
        cmd.CommandText = command
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1
        cmd.Parameters.AddWithValue("@SubFolderName", e.Cell.Text)
        cmd.Parameters.AddWithValue("@SubFolderID", Sfolder.SubFolderID)
        cmd.ExecuteNonQuery()
        Sfolder.Name = e.Cell.Text
        loopParentNode.Tag = Sfolder
    End Sub

#End Region

#Region "SuperTab Control"
    ''' <summary>
    ''' Rebuilds a tab from scratch. It records whether the tab had been built before, creates and
    ''' wires a new AdvTree, lists the root subfolders, and then adds a family node with a badged
    ''' thumbnail and optional type children for each family ID. The IDs come from TabItems, or from
    ''' searchLst when one is passed. For the "Search" tab, root subfolders are skipped.
    ''' </summary>
    Private Sub tabClick(tab As SuperTabItem, searchLst As List(Of String))
        Try
            Dim firstTime As Boolean = True
            ' A tab that already holds a tree has been built before. That flag stops the family
            ' count from being appended to the tab text a second time.
            If tab.AttachedControl.Controls.Count > 0 Then
                firstTime = False
            End If
            tab.AttachedControl.Controls.Clear()

            Try
                ' Tag is indexed late-bound. If that fails, the error is swallowed and
                ' selectedTabID keeps the value from the previously shown tab.
                selectedTabID = tab.Tag(0)
            Catch ex As Exception

            End Try

            Dim tree As New DevComponents.AdvTree.AdvTree
            ' Each new tree instance is given the license key before it is used.
            tree.LicenseKey = "YOUR-LICENSE-KEY"

            tree.BackgroundStyle.BorderColor = System.Drawing.Color.Black
            tree.BackgroundStyle.BorderWidth = 1
            tree.BackColor = System.Drawing.SystemColors.ControlLightLight
            tree.ForeColor = System.Drawing.SystemColors.ControlText
            tree.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.Triangle
            tree.ExpandButtonSize = New System.Drawing.Size(20, 20)
            tree.ExpandWidth = 20
            tree.Dock = System.Windows.Forms.DockStyle.Fill
            tree.Height = tree.Height - 200

            Dim NodeConnector1 As DevComponents.AdvTree.NodeConnector = New DevComponents.AdvTree.NodeConnector
            NodeConnector1.DashStyle = System.Drawing.Drawing2D.DashStyle.[Dot]
            NodeConnector1.LineColor = System.Drawing.Color.Black
            NodeConnector1.LineWidth = 1
            tree.NodesConnector = NodeConnector1
            tree.MultiSelect = True
            Dim nodeStyle As New DevComponents.DotNetBar.ElementStyle
            nodeStyle.Class = ""
            nodeStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            nodeStyle.Name = "ElementStyle1"
            nodeStyle.TextColor = System.Drawing.SystemColors.ControlText
            tree.NodeStyle = nodeStyle
            tree.SelectionBoxStyle = DevComponents.AdvTree.eSelectionStyle.HighlightCells

            ' Handlers are attached to this new instance. The previous tree was removed by
            ' Controls.Clear above, so each click starts with a single tree per tab.
            AddHandler tree.AfterExpand, AddressOf beforeTreeNodeExpand
            AddHandler tree.NodeMouseDown, AddressOf familyMouseNodeUp
            AddHandler tree.BeforeNodeDrop, AddressOf treeDragDrop
            AddHandler tree.AfterCellEditComplete, AddressOf treeCellEditComplete

            tree.CellEdit = True


            tab.AttachedControl.Controls.Add(tree)
            ' Shared with treeDragDrop, which reads the current selection from it.
            cTree = tree

            'List beolow folder for root
            If selectedTabID <> "Search" Then
                ' Root subfolders are added before any family nodes, so folders appear above
                ' families in the tree.
                getSubFoldersforRootTab(tree)
            End If

            'Update families
            Dim command As String = "SELECT FamilyID FROM TabItems WHERE TabID = @TabID"
            Dim cmd As System.Data.SQLite.SQLiteCommand
            cmd = New System.Data.SQLite.SQLiteCommand
            cmd.CommandText = command
            cmd.CommandType = CommandType.Text
            cmd.Connection = sqlConnection1
            cmd.Parameters.AddWithValue("@TabID", selectedTabID)
            Dim reader As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader()

            Dim tabID As String = ""
            ' The Search tab enters this branch even when TabItems has no rows for it, because its
            ' family IDs can come from searchLst.
            If reader.HasRows = True Or selectedTabID = "Search" Then

                Dim FamilyNodeLst As New List(Of cl_Family)

                'Read all FamilyTabItem IDs
                If searchLst Is Nothing Then
                    While (reader.Read())
                        Dim fams As List(Of cl_Family)
                        ' getFamInfo can return several families for one ID, and every one of them
                        ' is appended.
                        fams = getFamInfo(reader.GetString(0))
                        For Each fam As cl_Family In fams
                            FamilyNodeLst.Add(fam)
                        Next
                    End While
                Else
                    For Each fam As String In searchLst
                        Dim fams As List(Of cl_Family)
                        fams = getFamInfo(fam)
                        For Each lfam As cl_Family In fams
                            FamilyNodeLst.Add(lfam)
                        Next
                    Next
                End If

                ' The reader is closed only after both branches, so the searchLst path leaves it
                ' unread.
                reader.Close()

                'sort family node list
                FamilyNodeLst = sortFamNodeList(FamilyNodeLst)
                'remove duplicates
                FamilyNodeLst = FamilyNodeLst.Distinct.ToList
                ' Sorting happens before Distinct, which keeps the first occurrence of each
                ' family, so the sorted order is preserved. Duplicates are judged by cl_Family's
                ' own equality.
                currentTabfamNodeLst = FamilyNodeLst
                'change tab count
                If firstTime = True Then
                    ' For example, a tab titled "Doors" with 12 families becomes "Doors (12)" on
                    ' its first build and keeps that text on later clicks.
                    tab.Text = tab.Text + " (" + FamilyNodeLst.Count.ToString + ")"
                End If


                For Each fam As cl_Family In FamilyNodeLst

                    Dim famNode As New Node

                    famNode.Text = fam.FamilyName
                    famNode.Tag = fam
                    famNode.Tooltip = fam.FamilyPath
                    If fam.FamilyIsLive = True Then
                        'If file does not exist then disable node
                        If System.IO.File.Exists(fam.FamilyPath) = False Then
                            famNode.Enabled = False
                        End If
                    Else
                        'If file does not exist then disable node
                        If System.IO.File.Exists(fam.FamilyPath) = False Then
                            famNode.Enabled = False
                        End If
                    End If

                    ' An integer scale factor for badges. The Double quotient is rounded when
                    ' converted, so an fbIconSize of 170 gives 2 and 85 gives 1, while values
                    ' below 43 give 0.
                    Dim fbImgSize As Integer = fbIconSize / 85

                    command = "SELECT Image, Status FROM Family WHERE FamilyID = @FamilyID"
                    cmd = New System.Data.SQLite.SQLiteCommand
                    cmd.CommandText = command
                    cmd.CommandType = CommandType.Text
                    cmd.Connection = sqlConnection1
                    cmd.Parameters.AddWithValue("@FamilyID", fam.FamilyGUID)
                    Dim reader2 As IDataReader = cmd.ExecuteReader()
                    While reader2.Read()

                        'Get byte array from SQLite
                        Dim newImageIcon As System.Drawing.Image = Nothing
                        ' With readLocalImageFile set, a jpg in the Images folder beside the
                        ' family file takes priority, and that image is used at its own size
                        ' without scaling. The database blob is scaled to fbIconSize and used when
                        ' no such file exists.
                        If readLocalImageFile = True Then
                            If System.IO.File.Exists(Path.GetDirectoryName(fam.FamilyPath) + "\Images\" + Path.GetFileNameWithoutExtension(fam.FamilyName) + ".jpg") Then
                                newImageIcon = System.Drawing.Image.FromFile(Path.GetDirectoryName(fam.FamilyPath) + "\Images\" + Path.GetFileNameWithoutExtension(fam.FamilyName) + ".jpg")
                            Else
                                Dim bytes() As Byte
                                bytes = reader2(0)
                                'Convert Byte array to image icon

                                newImageIcon = ByteToImage(bytes)
                                newImageIcon = bitmapScaleByWidth(newImageIcon, fbIconSize)
                            End If
                        Else
                            Dim bytes() As Byte
                            bytes = reader2(0)
                            'Convert Byte array to image icon

                            newImageIcon = ByteToImage(bytes)
                            newImageIcon = bitmapScaleByWidth(newImageIcon, fbIconSize)
                        End If

                        Dim posX As Integer = 0
                        ' The badge row sits one scaled badge height above the bottom. With a
                        ' height of 170 and fbImgSize 2, posY = 170 - 32 = 138.
                        Dim posY As Integer = newImageIcon.Height - (16 * fbImgSize) 'PNG RFA icon is 16px

                        ' The copy lets newImageIcon be disposed at once, which also releases the
                        ' file lock that Image.FromFile holds.
                        Dim newFamIcon As New System.Drawing.Bitmap(newImageIcon)
                        newImageIcon.Dispose()
                        Dim FamIcongraphics As Graphics = Graphics.FromImage(newFamIcon)
                        Dim rftIcon As New System.Drawing.Bitmap(My.Resources.RFAIcon)
                        rftIcon.Dispose()
                        ' The badge variant is chosen by exact match on the FamilyVer text "2013"
                        ' to "2018". Any other value, including an empty one, gets the generic
                        ' RFAIcon.
                        If fam.FamilyVer = "2013" Then
                            rftIcon = New System.Drawing.Bitmap(My.Resources.RFAIcon13)
                        ElseIf fam.FamilyVer = "2014" Then
                            rftIcon = New System.Drawing.Bitmap(My.Resources.RFAIcon14)
                        ElseIf fam.FamilyVer = "2015" Then
                            rftIcon = New System.Drawing.Bitmap(My.Resources.RFAIcon15)
                        ElseIf fam.FamilyVer = "2016" Then
                            rftIcon = New System.Drawing.Bitmap(My.Resources.RFAIcon16)
                        ElseIf fam.FamilyVer = "2017" Then
                            rftIcon = New System.Drawing.Bitmap(My.Resources.RFAIcon17)
                        ElseIf fam.FamilyVer = "2018" Then
                            rftIcon = New System.Drawing.Bitmap(My.Resources.RFAIcon18)
                        Else
                            rftIcon = New System.Drawing.Bitmap(My.Resources.RFAIcon)

                        End If
                        ' Badges are scaled by the same integer factor as their offsets, so a
                        ' factor of 2 doubles both the badge size and its spacing.
                        rftIcon = bitmapScaleByWidth(rftIcon, rftIcon.Width * fbImgSize)
                        FamIcongraphics.DrawImage(rftIcon, posX, posY)

                        If fam.FamilyIsLive = True Then
                            ' For each extra overlay, the graphics object is released, the bitmap
                            ' is copied, and the old bitmap is disposed before a new graphics
                            ' object is opened. The lightning symbol goes one scaled badge width
                            ' to the right.
                            posX = 16 * fbImgSize
                            FamIcongraphics.Dispose()
                            Dim oldFamIcon As System.Drawing.Bitmap = newFamIcon
                            newFamIcon = New System.Drawing.Bitmap(oldFamIcon)
                            oldFamIcon.Dispose()
                            FamIcongraphics = Graphics.FromImage(newFamIcon)
                            Dim LiveSymbol As New System.Drawing.Bitmap(My.Resources.power_lightning)
                            LiveSymbol = bitmapScaleByWidth(LiveSymbol, LiveSymbol.Width * fbImgSize)
                            FamIcongraphics.DrawImage(LiveSymbol, posX, posY)
                        End If

                        ' A Status other than "Indexed" adds a sync symbol another 18 scaled
                        ' pixels to the right. With fbImgSize 2, that is x = 36 for a stored
                        ' family and x = 32 + 36 = 68 for a live one.
                        If reader2(1).ToString <> "Indexed" Then
                            posX = posX + (18 * fbImgSize)
                            FamIcongraphics.Dispose()
                            Dim oldFamIcon As System.Drawing.Bitmap = newFamIcon
                            newFamIcon = New System.Drawing.Bitmap(oldFamIcon)
                            oldFamIcon.Dispose()
                            FamIcongraphics = Graphics.FromImage(newFamIcon)
                            Dim issueSymbol As New System.Drawing.Bitmap(My.Resources._061_sync)
                            issueSymbol = bitmapScaleByWidth(issueSymbol, issueSymbol.Width * fbImgSize)
                            FamIcongraphics.DrawImage(issueSymbol, posX, posY)

                        End If

                        FamIcongraphics.Dispose()
                        ' If several Family rows match, each loop pass replaces the image, so the
                        ' last row's icon is the one shown.
                        famNode.Image = newFamIcon
                    End While
                    reader2.Close()

                    famNode.FullRowBackground = True

                    If fam.FamilyIsLive = True Then
                        famNode.DragDropEnabled = False
                    End If

                    famNode.Editable = False
                    famNode.Visible = True
                    famNode.ContextMenu = ContextMenuStrip2

                    'Get all types
                    command = "SELECT TypeName FROM FamilyTypes WHERE FamilyID = @FamilyID"
                    cmd = New System.Data.SQLite.SQLiteCommand
                    cmd.CommandText = command
                    cmd.CommandType = CommandType.Text
                    cmd.Connection = sqlConnection1
                    cmd.Parameters.AddWithValue("@FamilyID", fam.FamilyGUID)
                    ' The outer reader variable can be reused here because the TabItems reader was
                    ' closed above.
                    reader = cmd.ExecuteReader()
                    Dim typesCount As Integer = 0
                    If reader.HasRows = True Then
                        'add all types
                        While (reader.Read())
                            typesCount = typesCount + 1
                            Dim ntype As New Node
                            ntype.Text = reader.GetString(0)
                            famNode.Nodes.Add(ntype)
                        End While
                    End If
                    reader.Close()

                    ' Types appear as child nodes only when a family has at least two, so a family
                    ' with one type gets no expander.
                    If typesCount < 2 Then
                        famNode.Nodes.Clear()
                    End If
                    tree.Nodes.Add(famNode)
                Next
                ' Receives the same deduplicated list that was published as currentTabfamNodeLst.
                checkFileBrowserCheckedStatus(FamilyNodeLst)
            Else
                reader.Close()
                ' With no families at all, the shared list is cleared to Nothing rather than set
                ' to an empty list, and the checked-status update receives Nothing as well.
                currentTabfamNodeLst = Nothing
                checkFileBrowserCheckedStatus(Nothing)
            End If

        Catch ex As Exception
            ' Any exception ends the build with a log line, leaving whatever nodes were already
            ' added.
            Logger("tabClick -> " & ex.Message.ToString + vbCrLf + ex.StackTrace.ToString)
            Exit Sub
        End Try

    End Sub
#End Region

End Class
