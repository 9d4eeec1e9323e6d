' Builds and refreshes the family-browser views for the selected tab. It reads tab and family rows
' from the SQLite database, marks which folder-view and tree nodes belong to the current tab, and
' writes tab membership back when a Revit system family or drafting view is checked or unchecked.
' A live folder is stored as a Family row named "FB_Folder" whose path is a directory, and
' getFamInfo expands that row into one entry for each non-backup .rfa file in the folder. Stored
' dates are compared with each file's last write time, and indexed families whose file has changed
' are flagged OutSync. Most queries run on sqlConnection1, and many filter by selectedTabID, so
' both must be ready before these members are called.
Imports LogicNP.FolderViewControl
Imports System.Data.SQLite
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.Exceptions


Partial Public Class FBManUC
    Inherits System.Windows.Forms.Form

#Region "Utilities related to SuperTabControl"
    ''' <summary>
    ''' Scales an image proportionally so that its width becomes w. For example, a 400x300 image
    ''' with w = 100 gives f = 0.25 and a 100x75 result. The source is first copied into a Bitmap
    ''' and that copy is disposed afterwards; the caller owns the returned bitmap and the original
    ''' image is left untouched.
    ''' </summary>
    Function bitmapScaleByWidth(ByVal img As System.Drawing.Image, ByVal w As Integer) As System.Drawing.Image

        Dim sBmp As System.Drawing.Bitmap
        Dim dBmp As System.Drawing.Bitmap
        Dim g As System.Drawing.Graphics
        Dim f As Single

        ' f must be a Single here: the division produces a fractional ratio, so integer division
        ' would collapse any downscale to zero.
        f = w / img.Width

        sBmp = New System.Drawing.Bitmap(img)

        dBmp = New System.Drawing.Bitmap(CInt(sBmp.Width * f), CInt(sBmp.Height * f))

        g = System.Drawing.Graphics.FromImage(dBmp)
        ' The destination rectangle is one pixel wider and taller than the bitmap, so the drawn
        ' image reaches past the right and bottom edges of dBmp.
        g.DrawImage(sBmp, 0, 0, dBmp.Width + 1, dBmp.Height + 1)
        g.Dispose()
        sBmp.Dispose()

        Return dBmp
    End Function

    ''' <summary>
    ''' Wraps the bytes in a MemoryStream and decodes a Bitmap from it. The stream is not disposed,
    ''' because a GDI+ Bitmap created from a stream needs that stream to stay open for as long as
    ''' the image is used.
    ''' </summary>
    Public Function ByteToImage(ByVal imageBytes As Byte()) As System.Drawing.Image
        Dim memStream As New MemoryStream(imageBytes, 0, imageBytes.Length)
        ' The stream is a fixed-size view over imageBytes, so this Write copies the same bytes
        ' over themselves and leaves the position at the end. The next line rewinds the position
        ' so decoding starts at byte 0.
        memStream.Write(imageBytes, 0, imageBytes.Length)
        memStream.Position = 0

        Dim img As System.Drawing.Image = New System.Drawing.Bitmap(memStream)
        Return img
    End Function

    ''' <summary>
    ''' Returns a new list with the same families ordered by FamilyName according to
    ''' AlphanumComparator. The names are sorted on their own, and then each family is matched back
    ''' to its sorted name, which costs one scan of the input per name.
    ''' </summary>
    Private Function sortFamNodeList(ByVal famNodeLst As List(Of cl_Family)) As List(Of cl_Family)

        Dim strList As New List(Of String)
        Dim sortedlst As New List(Of cl_Family)

        For Each famNode As cl_Family In famNodeLst

            strList.Add(famNode.FamilyName)

        Next

        Dim strArry As String() = strList.ToArray

        ' Only the name strings are sorted, so the comparator decides the final order. Families
        ' that share a name keep their input order relative to each other.
        Array.Sort(strArry, New AlphanumComparator)

        ' For a name that appears more than once, the first pass collects every family with that
        ' name and the Contains check makes later passes add nothing. For example, names B, A, A
        ' sort to A, A, B, giving both A families in input order and then B.
        For Each elem As String In strArry
            For Each famNode As cl_Family In famNodeLst
                If famNode.FamilyName = elem AndAlso Not sortedlst.Contains(famNode) Then
                    sortedlst.Add(famNode)
                End If
            Next
        Next


        Return sortedlst

    End Function

    ''' <summary>
    ''' Sets the check marks of the folder-view nodes to match the selected tab. Revit system-family
    ''' nodes are checked from TabItems, file nodes from famNodeLst paths, and live folders from
    ''' TabItems. Any other folder is checked only when all its .rfa children are already checked.
    ''' </summary>
    Private Sub checkFileBrowserCheckedStatus(ByVal famNodeLst As List(Of cl_Family))

        ' The flag is cleared while check states are set here, so the node-checked handler does
        ' not treat these programmatic changes as user edits. It is set back to True at the end.
        nodeCheckedHandlerOn = False

        ' All nodes start unchecked, and their text goes back to DisplayName, which removes any "
        ' - (Live Folder)" suffix added on an earlier pass.
        For Each resetNode As FOVTreeNode In FolderView1.Nodes
            resetNode.Checked = False
            resetNode.Text = resetNode.DisplayName
        Next

        For Each fnode As FOVTreeNode In FolderView1.Nodes
            If fnode.IsCustom Then
                Try
                    ' A system-family node sits three levels below its .rvt node. A node deeper or
                    ' shallower than that throws on a Nothing Parent, and the empty Catch leaves
                    ' that node unchecked.
                    If fnode.Parent.Parent.Parent.Path.ToLower.EndsWith(".rvt") Then
                        If sysFamExistinCurrentTab(fnode) Then

                            fnode.Checked = True

                        End If
                    ElseIf fnode.Parent.DisplayName = "Drafting Views" Then
                        ' Drafting-view nodes sit directly under a "Drafting Views" node, which
                        ' hangs from the .rvt node, so this path is one level shorter than the one
                        ' used for system families.
                        If fnode.Parent.Parent.Path.ToLower.EndsWith(".rvt") Then
                            If sysFamExistinCurrentTab(fnode) Then

                                fnode.Checked = True

                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            Else
                ' A file node that is already checked is skipped. That happens when a live-folder
                ' node earlier in this loop checked its .rfa children.
                If Not fnode.IsFolder Then
                    If fnode.Checked = False Then
                        ' When famNodeLst is Nothing, no file node can be in the tab, so the node
                        ' is simply left unchecked.
                        If Not famNodeLst Is Nothing Then
                            Dim finfoBrowser As New FileInfo(fnode.Path)
                            For Each famNodeDB As cl_Family In famNodeLst
                                ' Paths are matched by exact, case-sensitive string equality
                                ' against the FileInfo full name. A match also checks the parent
                                ' folder node.
                                If finfoBrowser.FullName = famNodeDB.FamilyPath Then
                                    fnode.Checked = True
                                    fnode.Parent.Checked = True
                                    Exit For
                                Else
                                    fnode.Checked = False
                                End If
                            Next
                        Else
                            fnode.Checked = False
                        End If
                    End If
                Else
                    Dim fguid As String = ""
                    ' isLiveFolder fills fguid with the folder's id. The folder is marked only
                    ' when selectedTabID has a TabItems row for that id.
                    If isLiveFolder(fnode.Path, fguid) Then

                        If checkIfFolderExistsInTabItems(selectedTabID, fguid) Then
                            fnode.Checked = True
                            ' The suffix is appended only once, even if this method runs several
                            ' times for the same node.
                            If Not fnode.Text.EndsWith(" - (Live Folder)") Then
                                fnode.Text = fnode.Text & " - (Live Folder)"
                            End If


                            If fnode.HasChildren Then
                                For Each subfNode As FOVTreeNode In fnode.GetChildNodes(False)
                                    If subfNode.Text.ToLower.EndsWith(".rfa") Then
                                        subfNode.Checked = True
                                    End If
                                Next
                            End If

                        End If
                    Else

                        If fnode.HasChildren Then
                            ' The state becomes True only after at least one .rfa child is seen
                            ' checked, and it drops back to False at the first unchecked one. A
                            ' folder with no .rfa children therefore stays unchecked.
                            Dim childFilesCheckedState As Boolean = False

                            For Each subfNode As FOVTreeNode In fnode.GetChildNodes(False)
                                If subfNode.Text.ToLower.EndsWith(".rfa") Then
                                    If subfNode.Checked = False Then
                                        childFilesCheckedState = False
                                        Exit For
                                    Else
                                        childFilesCheckedState = True

                                    End If
                                End If
                            Next

                            If childFilesCheckedState Then
                                fnode.Checked = True
                            End If

                        End If

                    End If
                End If


            End If
        Next
        ' The handler is switched back on only here. An exception escaping the loop above would
        ' leave node-checked events suppressed.
        nodeCheckedHandlerOn = True
    End Sub

    ''' <summary>
    ''' Does the same marking on a DevComponents tree, recursing through every level under node. A
    ''' node whose Tag is a FileInfo is a file; any other node is a folder whose Tag is looked up as
    ''' a live folder.
    ''' </summary>
    Private Sub checkFileBrowserCheckedStatusSubNodes(ByVal famNodeLst As List(Of cl_Family), ByVal node As DevComponents.AdvTree.Node)

        For Each subnode As DevComponents.AdvTree.Node In node.Nodes

            If TypeOf subnode.Tag Is FileInfo Then
                ' Files under a folder already marked " - (Live)" were set and disabled by that
                ' folder's pass, which runs before the recursion reaches them. They are skipped so
                ' famNodeLst cannot override that state.
                If subnode.Parent.Text.EndsWith(" - (Live)") Then
                    Continue For
                End If
                If famNodeLst Is Nothing Then
                    subnode.Checked = False
                Else
                    Dim finfoBrowser As FileInfo = subnode.Tag
                    For Each famNodeDB As cl_Family In famNodeLst
                        If finfoBrowser.FullName = famNodeDB.FamilyPath Then
                            subnode.Checked = True

                            Exit For
                        Else
                            subnode.Checked = False
                        End If
                    Next
                End If
            Else
                ' A folder that has no live-folder row in the database returns Nothing here and
                ' keeps its current text, style and check state.
                Dim folderGUIDLive As String = doesFolderExitinDB(subnode.Tag)
                If folderGUIDLive IsNot Nothing Then
                    If checkIfFolderExistsInTabItems(selectedTabID, folderGUIDLive) Then
                        ' The suffix is removed before it is added again, so repeated refreshes
                        ' leave exactly one " - (Live)".
                        subnode.Text = subnode.Text.Replace(" - (Live)", "")
                        subnode.Text = subnode.Text & " - (Live)"

                        Dim eStyle As New DevComponents.DotNetBar.ElementStyle
                        eStyle.TextColor = System.Drawing.Color.Green
                        subnode.Style = eStyle
                        subnode.Checked = True
                        ' The direct file children of a live folder are shown as live, checked and
                        ' disabled, because their membership follows the folder rather than
                        ' individual check marks. Cells(1) is the second column, so each file node
                        ' is assumed to have one.
                        If subnode.HasChildNodes Then
                            For Each snnode As DevComponents.AdvTree.Node In subnode.Nodes
                                If TypeOf snnode.Tag Is FileInfo Then
                                    snnode.Cells(1).Text = "File - (Live)"

                                    snnode.Checked = True
                                    snnode.Style = eStyle
                                    snnode.Enabled = False
                                End If
                            Next
                        End If
                    Else
                        ' A folder that is in the database but not in this tab loses its live
                        ' suffix and colour, and its direct file children are re-enabled and
                        ' unchecked.
                        subnode.Text = subnode.Text.Replace(" - (Live)", "")
                        Dim eStyle As New DevComponents.DotNetBar.ElementStyle
                        eStyle.TextColor = SystemColors.ControlText
                        subnode.Style = eStyle
                        subnode.Checked = False

                        If subnode.HasChildNodes Then
                            For Each snnode As DevComponents.AdvTree.Node In subnode.Nodes
                                If TypeOf snnode.Tag Is FileInfo Then
                                    snnode.Cells(1).Text = "File"

                                    snnode.Checked = False
                                    snnode.Style = eStyle
                                    snnode.Enabled = True
                                End If
                            Next
                        End If
                    End If
                End If

            End If
            ' The recursion runs after this node has been updated, which is what lets the
            ' live-parent check above see the new suffix.
            If subnode.HasChildNodes Then
                checkFileBrowserCheckedStatusSubNodes(famNodeLst, subnode)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Treats a name of the form "name.NNNN.ext" as a numbered backup copy. "Door.0001.rfa" splits
    ''' into Door, 0001 and rfa; the part before the extension is four characters long and numeric,
    ''' so it returns True. "Door.rfa" has two parts and returns False. "My.Door.rfa" gives "Door",
    ''' which is not numeric, so it also returns False.
    ''' </summary>
    Private Function isFileABackup(ByVal fi As String) As Boolean
        Dim f() As String = Split(fi, ".")
        If f.Count = 2 Then
            'This file has no corruption suffix after .rfa...
            Return False
        End If

        ' The second-to-last part is the text between the last two dots.
        Dim suffix As String = f(f.Count - 2)

        If suffix.Length = 4 Then
            Dim x = IsNumeric(suffix)
            If x Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Turns one FamilyID into browser entries. A live-folder row gives one entry for each .rfa
    ''' file in the folder, and any other row gives a single entry. While reading, indexed families
    ''' whose file date no longer matches the stored date are marked OutSync.
    ''' </summary>
    Private Function getFamInfo(ByVal guid As String) As List(Of cl_Family)

        Dim selectCommand As String = "SELECT FamilyName, FamilyPath, FamilyDate, Status, Version FamilyDate FROM Family WHERE FamilyID = @guid"

        Dim sqlCommand1 As New SQLiteCommand
        sqlCommand1.CommandText = selectCommand
        sqlCommand1.CommandType = CommandType.Text
        sqlCommand1.Connection = sqlConnection1
        sqlCommand1.Parameters.AddWithValue("@guid", guid)
        Dim reader2 As SQLiteDataReader
        reader2 = sqlCommand1.ExecuteReader()
        Dim sublstFamBrowser As New List(Of cl_Family)
        If reader2.HasRows Then
            While reader2.Read()

                ' The "FB_Folder" name marks a live-folder row, and in that case FamilyPath holds
                ' the folder's directory.
                If reader2.GetString(0) = "FB_Folder" Then
                    Dim famDir As String = reader2.GetString(1)

                    Dim xdir As New System.IO.DirectoryInfo(famDir)
                    If xdir.Exists Then
                        Try
                            ' GetFiles lists only the top level of the folder, so .rfa files in
                            ' subfolders are not included.
                            Dim files() As IO.FileInfo = xdir.GetFiles

                            For Each fi As FileInfo In files
                                If fi.Extension.ToLower = ".rfa" Then
                                    If isFileABackup(fi.Name) Then
                                        Continue For
                                    End If
                                    Dim fam As New cl_Family
                                    fam.FamilyName = fi.Name
                                    fam.FamilyPath = fi.FullName

                                    Dim dbDate As String = Nothing
                                    Dim status As String = Nothing
                                    Dim dbver As String = Nothing

                                    ' doesfamilyExitinDB returns the family id and fills dbDate,
                                    ' status and dbver through its ByRef arguments. A file it does
                                    ' not know is added to the database by addFamRFADatatoDB.
                                    fam.FamilyGUID = doesfamilyExitinDB(fi, dbDate, status, dbver)
                                    If fam.FamilyGUID = Nothing Then
                                        addFamRFADatatoDB(fi, True, True, fam.FamilyGUID)
                                    End If
                                    If Not dbver Is Nothing Then
                                        fam.FamilyVer = dbver
                                    Else
                                        fam.FamilyVer = ""
                                    End If
                                    fam.FamilyIsLive = True
                                    sublstFamBrowser.Add(fam)

                                    ' Dates are compared as strings, so the stored value must have
                                    ' been written in the same LastWriteTime.ToString format. Only
                                    ' families whose status is "Indexed" are downgraded.
                                    If fi.LastWriteTime.ToString <> dbDate Then
                                        If status = "Indexed" Then
                                            markIndexedFamInvalid(fam.FamilyGUID)
                                        End If
                                    End If


                                End If
                            Next
                        Catch ex As Exception
                            MsgBox(ex.Message.ToString & vbCrLf & ex.StackTrace.ToString)
                        End Try
                    Else
                        ' If the folder is missing, a warning is shown and the folder contributes
                        ' no entries. Other rows are still read.
                        MessageBox.Show("This tab includes a live folder which can not be found at the moment." & vbCrLf & vbCrLf & famDir & vbCrLf & vbCrLf & _
                                        "Try again later.", "Family Browser Warning", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    Dim fam As New cl_Family
                    fam.FamilyName = reader2.GetString(0)
                    fam.FamilyPath = reader2.GetString(1)
                    ' Column 4 is the Version column, which the query aliases as FamilyDate.
                    ' Reading it by position gets the version no matter what the alias is.
                    fam.FamilyVer = reader2.GetValue(4).ToString
                    fam.FamilyGUID = guid
                    fam.FamilyIsLive = False
                    sublstFamBrowser.Add(fam)

                    Dim finfoBrowser As New FileInfo(reader2.GetString(1))

                    ' A row with an empty stored date skips the sync check. For a file that no
                    ' longer exists, FileInfo reports a placeholder write time, so its date
                    ' differs from the stored one and an indexed family gets marked.
                    If reader2.GetValue(2).ToString <> "" Then
                        If finfoBrowser.LastWriteTime.ToString <> reader2.GetString(2) Then
                            If reader2.GetString(3) = "Indexed" Then
                                markIndexedFamInvalid(guid)
                            End If
                        End If
                    End If
                End If

            End While
        End If
        reader2.Close()
        sqlCommand1.Dispose()

        Return sublstFamBrowser
    End Function


    ''' <summary>
    ''' Sets one family's Status to 'OutSync'. The connection string is built from getDBLocation and
    ''' revitVer. Any error is swallowed, in which case the status stays as it was.
    ''' </summary>
    Private Sub markIndexedFamInvalid(ByVal FamGUID As String)

        Dim dbLcoation As String = getDBLocation()

        Dim sqliteConn As String = "Data Source=" & dbLcoation & "\FBDB" & revitVer & ".db"

        sqliteConn = sqliteConn.Replace("\\", "\\\\")

        Try
            Using sqlConnection1 As New SQLiteConnection(sqliteConn)
                sqlConnection1.Open()

                Using sqlComd As New SQLiteCommand
                    With sqlComd
                        ' The manager's own connection: the callers' readers hold the database
                        ' open on it, so a second connection finds it locked.
                        .Connection = Mod_Shared.sqlConnection1
                        .CommandType = CommandType.Text
                        .CommandText = "Update Family SET Status = 'OutSync' WHERE FamilyID = @FamGUID"
                        .Parameters.AddWithValue("@FamGUID", FamGUID)
                    End With

                    ' Only the update itself is guarded here. Failures while opening the
                    ' connection are caught by the outer Try.
                    Try

                        sqlComd.ExecuteNonQuery()
                    Catch ex As Exception
                    End Try

                End Using

            End Using

        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds the tabs of STC from the Tabs rows of one group, in TabOrder order. Each tab's Tag
    ''' is a three-item list: TabID, TabName and TabGrouPID. The tooltip shows the group id, and
    ''' clicks are routed to tabClickEvent.
    ''' </summary>
    Public Sub PopulateTabsFromSlectedGroup(ByVal groupID As String, ByVal sqlConnection1 As SQLiteConnection, ByVal STC As DevComponents.DotNetBar.SuperTabControl)
        ' Existing tabs are cleared first, so calling this again for another group does not append
        ' to the old tabs.
        STC.Tabs.Clear()
        Dim sqlCommand1 As New SQLiteCommand
        Dim selectCommand As String = "SELECT TabID,TabName,TabGrouPID FROM Tabs WHERE TabGrouPID = @groupID ORDER BY TabOrder"

        sqlCommand1.CommandText = selectCommand
        sqlCommand1.CommandType = CommandType.Text
        sqlCommand1.Connection = sqlConnection1
        sqlCommand1.Parameters.AddWithValue("@groupID", groupID)
        Dim reader As SQLiteDataReader
        reader = sqlCommand1.ExecuteReader()

        If reader.HasRows Then

            While reader.Read()


                ' Code that reads the tab's Tag relies on this index order: 0 is TabID, 1 is
                ' TabName and 2 is TabGrouPID.
                Dim taglst As New List(Of String)
                taglst.Add(reader.GetString(0))
                taglst.Add(reader.GetString(1))
                taglst.Add(reader.GetString(2))

                Dim tabText As String = reader.GetString(1)
                Dim tabv As DevComponents.DotNetBar.SuperTabItem
                tabv = STC.CreateTab(tabText)
                tabv.Tag = taglst
                AddHandler tabv.Click, AddressOf tabClickEvent
                tabv.Tooltip = reader.GetString(2)

            End While

        End If
        reader.Close()
    End Sub

    ''' <summary>
    ''' Renders a drafting view from templateDOc to a PNG image and returns it as a Bitmap. The
    ''' node's UserData must be a cl_sysFamily whose FamilyID holds the view's integer element id.
    ''' </summary>
    Private Function getDVImage(ByVal n As FOVTreeNode) As System.Drawing.Image

        ' The FBTemp folder is emptied, or created, on every call, so the export below is the only
        ' file in it.
        If Not System.IO.Directory.Exists(System.IO.Path.GetTempPath & "\FBTemp") Then
            System.IO.Directory.CreateDirectory(System.IO.Path.GetTempPath & "\FBTemp")
        Else
            System.IO.Directory.Delete(System.IO.Path.GetTempPath & "\FBTemp", True)
            System.IO.Directory.CreateDirectory(System.IO.Path.GetTempPath & "\FBTemp")
        End If

        Dim sysFam As cl_sysFamily = n.UserData
        Dim iopt As Autodesk.Revit.DB.ImageExportOptions
        Dim ve As Autodesk.Revit.DB.View

        ' The stored FamilyID is converted to a 32-bit integer to rebuild the Revit ElementId of
        ' the view.
        Dim vid As New ElementId(Convert.ToInt32(sysFam.FamilyID))

        ve = TryCast(templateDOc.GetElement(vid), Autodesk.Revit.DB.View)
        Dim ExportViewIDs As ICollection(Of ElementId) = New List(Of ElementId)
        ExportViewIDs.Add(vid)
        iopt = New Autodesk.Revit.DB.ImageExportOptions()
        iopt.ExportRange = Autodesk.Revit.DB.ExportRange.SetOfViews
        iopt.SetViewsAndSheets(ExportViewIDs)
        iopt.FilePath = System.IO.Path.GetTempPath & "\FBTemp" & "\TVTemp"
        iopt.ImageResolution = ImageResolution.DPI_150
        iopt.FitDirection = FitDirectionType.Horizontal
        ' The image is fitted horizontally to fbIconSize pixels, so the result has the same width
        ' as the browser icons.
        iopt.PixelSize = fbIconSize
        iopt.HLRandWFViewsFileType = ImageFileType.PNG
        templateDOc.ExportImage(iopt)

        Dim tempimageFileName As String = Nothing
        Dim di As New IO.DirectoryInfo(System.IO.Path.GetTempPath & "\FBTemp")
        Dim aryFi As IO.FileInfo() = di.GetFiles()
        Dim fi As IO.FileInfo
        ' The loop keeps the last file listed. Since the folder was emptied beforehand, that is
        ' the exported image, whatever name Revit gave it.
        For Each fi In aryFi

            tempimageFileName = fi.FullName

        Next

        Dim fs As System.IO.FileStream = New System.IO.FileStream(tempimageFileName, IO.FileMode.Open, IO.FileAccess.Read)
        Dim img As System.Drawing.Image
        ' The decoded image is copied into a new Bitmap, and then the source image and the stream
        ' are closed. This releases the file, so the next call can delete FBTemp.
        Dim srcImg As System.Drawing.Image = System.Drawing.Image.FromStream(fs)
        img = New System.Drawing.Bitmap(srcImg)
        srcImg.Dispose()
        fs.Close()
        Return img

    End Function

    ''' <summary>
    ''' Adds a Revit system family or drafting view to the selected tab when checked, and removes it
    ''' when unchecked. When checked, a Family row is created if none matches the node's path and
    ''' NonRFAID, and then a non-live TabItems link is added. Errors are reported in a message box.
    ''' </summary>
    Private Sub RevitSysFamChecked(ByVal n As FOVTreeNode, ByVal [checked] As Boolean)

        Try
            Dim nodeTg As cl_sysFamily = n.UserData
            Dim famExist As String
            If [checked] Then
                ' doesSysFamExistinDB also merges duplicate Family rows for the node and returns
                ' the single id that is kept.
                famExist = doesSysFamExistinDB(n)
                If famExist Is Nothing Then
                    Dim newFamID As Guid = Guid.NewGuid
                    Dim sqlString As String = "INSERT INTO [Family] ([FamilyID],[FamilyName],[FamilyPath],[FamilyCat],[Image],[NonRFAID]) VALUES(@FamilyID,@FamilyName,@FamilyPath,@FamilyCat,(@0),@NonRFAID)"
                    ' A drafting view's preview is rendered now, so the stored image matches the
                    ' current view.
                    If nodeTg.FamilyType = "DraftingView" Then
                        nodeTg.FamilyImage = getDVImage(n)
                    End If

                    Dim sqlCommand As New SQLiteCommand

                    Dim newParameter As New SQLiteParameter("@0", DbType.Binary)
                    ' The image is stored as JPEG bytes. If conversion fails, ConvertImage returns
                    ' Nothing after showing its own message.
                    newParameter.Value = ConvertImage(nodeTg.FamilyImage)
                    sqlCommand.Parameters.Add(newParameter)
                    sqlCommand.Parameters.AddWithValue("@FamilyID", newFamID.ToString)
                    sqlCommand.Parameters.AddWithValue("@FamilyName", n.Text)
                    sqlCommand.Parameters.AddWithValue("@FamilyPath", nodeTg.Path)
                    sqlCommand.Parameters.AddWithValue("@FamilyCat", nodeTg.FamilyCat)
                    sqlCommand.Parameters.AddWithValue("@NonRFAID", nodeTg.FamilyID)
                    sqlCommand.CommandText = sqlString
                    sqlCommand.CommandType = CommandType.Text
                    sqlCommand.Connection = sqlConnection1
                    sqlCommand.ExecuteNonQuery()

                    ' The Family insert and this link insert are separate statements. If this one
                    ' fails, the new Family row stays in the database without a tab link.
                    sqlString = "INSERT INTO [TabItems] ([TabID],[FamilyID],[Live]) VALUES(@TabID, @FamilyID,'False')"
                    sqlCommand = New SQLiteCommand
                    sqlCommand.CommandText = sqlString
                    sqlCommand.CommandType = CommandType.Text
                    sqlCommand.Connection = sqlConnection1
                    sqlCommand.Parameters.AddWithValue("@TabID", selectedTabID)
                    sqlCommand.Parameters.AddWithValue("@FamilyID", newFamID.ToString)
                    sqlCommand.ExecuteNonQuery()

                    ' The new id is kept on the node, so a later uncheck can delete this exact
                    ' link.
                    nodeTg.FamilyGUID = newFamID.ToString
                Else
                    ' An existing family is linked again only if the tab does not have it yet,
                    ' which avoids duplicate TabItems rows.
                    If doesSysFamExistinTab(n) = False Then  'meaning it does not exist...as sysFam exists but not exist in the tab
                        Dim sqlString As String = "INSERT INTO [TabItems] ([TabID],[FamilyID],[Live]) VALUES(@TabID, @FamilyID,'False')"
                        Dim sqlCommand As New SQLiteCommand
                        sqlCommand.CommandText = sqlString
                        sqlCommand.CommandType = CommandType.Text
                        sqlCommand.Connection = sqlConnection1
                        sqlCommand.Parameters.AddWithValue("@TabID", selectedTabID)
                        sqlCommand.Parameters.AddWithValue("@FamilyID", famExist)
                        sqlCommand.ExecuteNonQuery()
                    End If
                End If

            Else 'meaning it is being unchecked

                ' Unchecking removes only the link to the selected tab. The Family row stays in
                ' place for other tabs.
                Dim sqlString As String = "DELETE FROM [TabItems] WHERE TabID = @TabID AND FamilyID = @FamilyID"
                Dim sqlCommand As New SQLiteCommand
                sqlCommand.CommandText = sqlString
                sqlCommand.CommandType = CommandType.Text
                sqlCommand.Connection = sqlConnection1
                sqlCommand.Parameters.AddWithValue("@TabID", selectedTabID)
                sqlCommand.Parameters.AddWithValue("@FamilyID", nodeTg.FamilyGUID)
                sqlCommand.ExecuteNonQuery()


            End If
        Catch ex As Exception
            MsgBox(ex.Message.ToString & vbCrLf & vbCrLf & ex.StackTrace.ToString)
        End Try

    End Sub



    ''' <summary>
    ''' Inserts the given bytes as one binary parameter through its own connection rather than the
    ''' shared one. An insert error is shown in a message box, and the connection is closed
    ''' afterwards.
    ''' </summary>
    Private Sub SaveImage(ByVal imagen() As Byte)
        Dim connection As String = " Data Source = \Program Files\GPS___CAM\Data\DatosUsuarios.s3db "
        Dim conn As New SQLiteConnection(connection)
        Dim cmd As SQLiteCommand = conn.CreateCommand
        cmd.CommandText = String.Format("INSERT INTO Empleados (Foto) VALUES (@0);")
        Dim p1 As New SQLiteParameter("@0", DbType.Binary)
        p1.Value = imagen
        cmd.Parameters.Add(p1)
        conn.Open()
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        conn.Close()
    End Sub

    'Converts Image to Byte Array
    Public Function ConvertImage(ByVal myImage As System.Drawing.Image) As Byte()
        Try
            Dim myStream As System.IO.MemoryStream = New System.IO.MemoryStream()
            myImage.Save(myStream, System.Drawing.Imaging.ImageFormat.Jpeg) ' Or whatever format you want
            ' In VB the array bound is the last index, so Length - 1 gives exactly Length bytes.
            ' For example, a 2048-byte JPEG gives indices 0 to 2047.
            Dim ImageSize(CInt(myStream.Length - 1)) As Byte
            myStream.Position = 0
            myStream.Read(ImageSize, 0, CInt(myStream.Length))
            Return ImageSize

        Catch ex As Exception
            MsgBox(ex.Message.ToString & vbCrLf & ex.StackTrace.ToString)
            ' Callers receive Nothing after the message box, for example when myImage is Nothing.
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Returns True when the selected tab has a TabItems row for the node's FamilyGUID. The
    ''' parameter is untyped, so UserData is resolved at run time.
    ''' </summary>
    Private Function sysFamExistinCurrentTab(ByVal n) As Boolean

        Dim snode As cl_sysFamily = n.UserData
        Dim selectCommand As String = _
       "SELECT FamilyID FROM TabItems WHERE TabID = @TabID AND FamilyID = @FamilyID"

        Dim sqlCommand1 As New SQLiteCommand
        sqlCommand1.CommandText = selectCommand
        sqlCommand1.CommandType = CommandType.Text
        sqlCommand1.Connection = sqlConnection1
        sqlCommand1.Parameters.AddWithValue("@TabID", selectedTabID)
        sqlCommand1.Parameters.AddWithValue("@FamilyID", snode.FamilyGUID)
        Dim reader As SQLiteDataReader
        reader = sqlCommand1.ExecuteReader()

        ' Only the presence of a row matters, so no row is actually read.
        If reader.HasRows Then
            reader.Close()
            Return True
        End If
        reader.Close()


        Return False
    End Function

    ''' <summary>
    ''' Finds the Family id of a system family by its path and NonRFAID, or returns Nothing if there
    ''' is none. When several rows match, they are merged into the first one, and that id is
    ''' returned.
    ''' </summary>
    Private Function doesSysFamExistinDB(ByVal n As FOVTreeNode) As String

        Dim snode As cl_sysFamily = n.UserData

        Dim selectCommand As String = "SELECT FamilyID FROM Family WHERE FamilyPath = @FamilyPath AND NonRFAID = @NonRFAID"

        Dim sqlCommand1 As New SQLiteCommand

        sqlCommand1.CommandText = selectCommand
        sqlCommand1.CommandType = CommandType.Text
        sqlCommand1.Connection = sqlConnection1
        sqlCommand1.Parameters.AddWithValue("@FamilyPath", snode.Path)
        sqlCommand1.Parameters.AddWithValue("@NonRFAID", snode.FamilyID)

        Dim reader As SQLiteDataReader
        reader = sqlCommand1.ExecuteReader()
        Dim nameList As New List(Of String)

        If reader.HasRows Then
            While reader.Read()
                nameList.Add(reader.GetString(0))
            End While

            If nameList.Count = 1 Then
                Return nameList(0)
            Else
                ' The first row read is kept as the surviving id, and every other duplicate is
                ' folded into it.
                Dim cleanName As String = nameList(0)
                For Each dbName As String In nameList

                    ' The selected tab's links to each duplicate are moved to the kept id before
                    ' the duplicate is deleted. For example, with ids A and B, the link (tab, B)
                    ' becomes (tab, A) and then Family row B is removed. Only the selected tab's
                    ' links are moved.
                    Dim sqlQuery As String = "Update TabItems SET FamilyID = @CleanID WHERE TabID = @TabID AND FamilyID = @FamilyID"

                    Dim sqlComand As New SQLiteCommand
                    sqlComand.CommandText = sqlQuery
                    sqlComand.CommandType = CommandType.Text
                    sqlComand.Connection = sqlConnection1
                    sqlComand.Parameters.AddWithValue("@CleanID", cleanName)
                    sqlComand.Parameters.AddWithValue("@TabID", selectedTabID)
                    sqlComand.Parameters.AddWithValue("@FamilyID", dbName)
                    sqlComand.ExecuteNonQuery()
                    ' The kept id is skipped here. For that id, the update above only rewrote its
                    ' own links to the same value.
                    If dbName <> cleanName Then
                        Dim sqlString As String = "DELETE FROM [Family] WHERE FamilyID = @FamilyID"
                        Dim rsqlCommand As New SQLiteCommand
                        rsqlCommand.CommandText = sqlString
                        rsqlCommand.CommandType = CommandType.Text
                        rsqlCommand.Connection = sqlConnection1
                        rsqlCommand.Parameters.AddWithValue("@FamilyID", dbName)
                        rsqlCommand.ExecuteNonQuery()
                    End If
                Next
                Return cleanName

            End If
        Else
            Return Nothing
        End If


    End Function


#End Region

End Class
