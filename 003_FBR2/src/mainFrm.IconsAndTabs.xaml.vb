' Context-menu and tree handlers for a WPF page that shows Revit family libraries as tabs, each
' tab hosting a DevComponents AdvTree through a WindowsFormsHost. Most handlers first take the
' selected tab's tree and its selected node, whose Tag holds a cl_Family, and then act on that
' family: removing a favourite, capturing or rebuilding its preview image, opening a details
' dialog, or starting a Revit drag-and-drop. Image changes are written as binary data to the
' Family table twice: once through the page's open connection sqlConnection1, and once through a
' shared database file opened for that call from DBLoc and revitVer. rebuildTabs discards the
' family tabs and repopulates them from the selected group or from the user's first group.
' refreshFBPalette wraps rebuildTabs with the selection handler detached.
Imports Drawing = System.Drawing
Imports Diagnostics = System.Diagnostics
Imports System.Data.SQLite
Imports System.IO
Imports System.Windows.Media.Animation
Imports System.Xml
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevComponents.DotNetBar
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Media.Effects
Imports System.Runtime.InteropServices
Imports System.Text
Imports Autodesk.Revit.UI.Events
Imports System.Threading
Imports DevExpress
Imports Autodesk.Revit
Imports System.Data.SqlClient
Imports System.ServiceModel

Partial Public Class mainFrm
    Inherits System.Windows.Controls.Page

    ''' <summary>
    ''' Assumes the selected tab hosts an AdvTree with a selected node. There is no Try here, so a
    ''' missing node or Tag raises out of the handler and the tree is left unchanged.
    ''' </summary>
    Public Sub cms_removeFamtoFav(sender As Object, e As EventArgs)
        Dim item As DevComponents.WpfEditors.SuperTabItem = tabControl.SelectedItem
        Dim WinFormsHost As System.Windows.Forms.Integration.WindowsFormsHost = item.Content
        Dim adtree As DevComponents.AdvTree.AdvTree = DirectCast(WinFormsHost.Child, DevComponents.AdvTree.AdvTree)
        Dim selNode As DevComponents.AdvTree.Node = adtree.SelectedNode
        Dim clFam As cl_Family = selNode.Tag

        ' Whether favourites.xml exists in the per-version cache folder decides the mode. If it
        ' exists, favourites are kept by the web service and cached as XML; if not, they live in
        ' the local Favourites table.
        If File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\favourites.xml") = True Then
            Dim favResult As XElement = Nothing
            Dim favResultString As String = ""

            ' The service receives the activation key with its dashes removed and the user name in
            ' lower case. Its returned XElement is the new favourites list, written back through
            ' the out parameter favResult.
            Dim result As Boolean = getNewService.deleteFavourites(FBLicInfo.ActivationKey.Replace("-", ""), revitVer, System.Environment.UserName.ToLower, clFam.FamilyGUID, favResult, favResultString)

            If result = True Then
                Logger("Sucessfully returned from getting favs", True)
                ' The whole cache file is replaced by the service's reply, so the local copy
                ' matches whatever the service now holds.
                favResult.Save(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\favourites.xml")
            Else
                Logger("Failed in getting favourites", True)
                Logger(favResultString, True)
                Exit Sub
            End If
        Else
            Dim sqlStr As String = ""
            ' The row is matched on both family and user, so other users' favourites of the same
            ' family are kept. The user name here is not lowered, unlike in the service call.
            sqlStr = "DELETE FROM [Favourites] WHERE FamilyID = @FamilyID AND UserName = @UserName"
            Dim oCmd As New SQLiteCommand
            oCmd.CommandText = sqlStr
            oCmd.CommandType = CommandType.Text
            oCmd.Parameters.AddWithValue("@FamilyID", clFam.FamilyGUID)
            oCmd.Parameters.AddWithValue("@UserName", Environment.UserName)
            oCmd.Connection = sqlConnection1
            oCmd.ExecuteNonQuery()
        End If
        ' The node leaves the tree on every path that reaches here; a service call that returns
        ' False exits before this point.
        adtree.Nodes.Remove(selNode)
    End Sub

    ''' <summary>
    ''' Runs an external capture tool and waits for it. If the tool leaves fb_Capture.jpg in My
    ''' Documents, that image becomes the family's preview in both databases and on the tree node.
    ''' </summary>
    Public Sub cms_captureIcon(sender As Object, e As EventArgs)
        Logger("Screencapture Started", True)
        Dim item As DevComponents.WpfEditors.SuperTabItem = tabControl.SelectedItem
        Dim WinFormsHost As System.Windows.Forms.Integration.WindowsFormsHost = item.Content
        Dim adtree As DevComponents.AdvTree.AdvTree = DirectCast(WinFormsHost.Child, DevComponents.AdvTree.AdvTree)
        Dim selNode As DevComponents.AdvTree.Node = adtree.SelectedNode
        Dim clFam As cl_Family = selNode.Tag

        Try
            ' The tool is expected next to the running DLL. It runs without a shell or window, and
            ' WaitForExit blocks the handler until it ends.
            Dim psi As New ProcessStartInfo(DLLrunningPath & "\fb_Capture.exe")
            psi.UseShellExecute = False
            psi.CreateNoWindow = True

            Dim oProcess As New Diagnostics.Process
            oProcess.StartInfo = psi
            oProcess.Start()
            oProcess.WaitForExit()
            ' No file means the capture produced nothing, for example if the tool was closed. In
            ' that case only the finish message is logged.
            If File.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\fb_Capture.jpg") = True Then
                Logger("Screencapture Image Saved -> " & My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\fb_Capture.jpg", True)
                Dim fileInfo As New FileInfo(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\fb_Capture.jpg")
                updateFamilyImage(clFam.FamilyGUID, fileInfo, selNode)
                ' When readLocalImageFile is set, the capture is also copied to an Images folder
                ' beside the family file as FamilyName.jpg. Any failure in that copy is swallowed,
                ' so it never stops the handler.
                If readLocalImageFile = True Then
                    Try
                        Dim FamilyImagesFolderPath As String = System.IO.Path.GetDirectoryName(clFam.FamilyPathName)

                        If Not Directory.Exists(FamilyImagesFolderPath & "\Images") Then
                            System.IO.Directory.CreateDirectory(FamilyImagesFolderPath & "\Images")
                        End If

                        ' The overwrite flag True replaces an image left by an earlier capture of
                        ' the same family.
                        File.Copy(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\fb_Capture.jpg", FamilyImagesFolderPath & "\Images\" & clFam.FamilyName & ".jpg", True)
                    Catch ex As Exception

                    End Try

                End If

                ' Deleting the capture means the next run's File.Exists check sees only the new
                ' image, never a stale one.
                File.Delete(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\fb_Capture.jpg")
            End If

            Logger("Screencapture finished", True)

        Catch ex As Exception
            Logger("Screencapture failed" + vbNewLine & ex.Message.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the preview from the family file itself, then calls tabClick for the selected tab.
    ''' Every error here is logged rather than raised.
    ''' </summary>
    Public Sub cms_RefreshcaptureIcon(sender As Object, e As EventArgs)

        Try

            Dim item As DevComponents.WpfEditors.SuperTabItem = tabControl.SelectedItem
            Dim WinFormsHost As System.Windows.Forms.Integration.WindowsFormsHost = item.Content
            Dim adtree As DevComponents.AdvTree.AdvTree = DirectCast(WinFormsHost.Child, DevComponents.AdvTree.AdvTree)
            Dim selNode As DevComponents.AdvTree.Node = adtree.SelectedNode
            Dim clFam As cl_Family = selNode.Tag

            refreshIcons(New FileInfo(clFam.FamilyPathName), clFam.FamilyGUID)

            tabClick(item, Nothing)

        Catch ex As Exception
            Logger("Error in cms_RefreshcaptureIcon - >  " & ex.Message.ToString + vbNewLine + ex.StackTrace.ToString, True)
        End Try


    End Sub

    ''' <summary>
    ''' Builds a JPEG preview for a file and stores it in the Image column of the Family row with ID
    ''' famGUID, in the cache and in the shared database. For .rfa files the preview comes from the
    ''' file's own thumbnail; for other files it is a stock resource icon.
    ''' </summary>
    Private Sub refreshIcons(fi As IO.FileInfo, famGUID As String)
        Dim sqlConnection11 As SQLiteConnection = Nothing
        Try
            Dim updateCmd As New SQLiteCommand
            Dim m_image As Drawing.Image = Nothing
            ' The name is lowered first, so ".rfa" in any case takes the thumbnail
            ' path. Every other name falls through to a stock icon.
            If fi.FullName.ToLower.EndsWith(".rfa") = True Then
                ' FBTemp is always emptied, or created, before a thumbnail is written, so only
                ' this call's tmpjpg.jpg is in it.
                If Directory.Exists(Path.GetTempPath() & "\FBTemp") = False Then
                    Directory.CreateDirectory(Path.GetTempPath() & "\FBTemp")
                Else
                    System.IO.Directory.Delete(Path.GetTempPath() & "\FBTemp", True)
                    Directory.CreateDirectory(Path.GetTempPath() & "\FBTemp")
                End If

                ' Storage reads the file's embedded thumbnail. bitmapScale then resizes it before
                ' it is encoded.
                Dim rf As New Storage(fi.FullName)


                Dim rfimage As System.Drawing.Image = rf.ThumbnailImage.GetPreviewAsImage

                ''scale image
                rfimage = bitmapScale(rfimage)

                ' The image is saved through a JPEG encoder at quality 100 and then read back from
                ' disk. As a result, the bytes passed to ConvertImage come from the decoded JPEG.
                Dim enc As New JpegBitmapEncoder
                enc.Frames.Add(BitmapFrame.Create(ConvertBitmapToBitmapSource(rfimage)))

                enc.QualityLevel = 100
                Dim fs As New FileStream(Path.GetTempPath() & "\FBTemp\tmpjpg.jpg", FileMode.Create, FileAccess.ReadWrite)
                enc.Save(fs)
                fs.Close()

                Dim myfileStream As New System.IO.FileStream(Path.GetTempPath() & "\FBTemp\tmpjpg.jpg", System.IO.FileMode.Open, System.IO.FileAccess.Read)
                m_image = System.Drawing.Image.FromStream(myfileStream)
                Dim updateparameter As New SQLiteParameter("@0", DbType.Binary)
                updateparameter.Value = ConvertImage(m_image)
                updateCmd.Parameters.Add(updateparameter)
                myfileStream.Close()
            Else
                Dim m_origImage_2 As Drawing.Image
                ' Unlike the .rfa test, these extension checks are case-sensitive. A name such as
                ' X.PDF falls through to the mp4 icon.
                If fi.FullName.EndsWith(".docx") = True Then
                    m_origImage_2 = My.Resources.word
                ElseIf fi.FullName.EndsWith(".pdf") = True Then
                    m_origImage_2 = My.Resources.pdfIcon
                Else
                    m_origImage_2 = My.Resources.mp4
                End If

                m_origImage_2 = bitmapScale(m_origImage_2)

                Dim pdfenc As New JpegBitmapEncoder
                pdfenc.Frames.Add(BitmapFrame.Create(ConvertBitmapToBitmapSource(m_origImage_2)))
                pdfenc.QualityLevel = 100
                ' FBTemp is created here if no earlier .rfa refresh has already made it.
                Directory.CreateDirectory(Path.GetTempPath() & "\FBTemp")
                Dim pdffs As New FileStream(Path.GetTempPath() & "\FBTemp\tmpjpg.jpg", FileMode.Create, FileAccess.ReadWrite)
                pdfenc.Save(pdffs)
                pdffs.Close()

                Dim myfileStream As New System.IO.FileStream(Path.GetTempPath() & "\FBTemp\tmpjpg.jpg", System.IO.FileMode.Open, System.IO.FileAccess.Read)
                m_image = System.Drawing.Image.FromStream(myfileStream)
                Dim updateparameter As New SQLiteParameter("@0", DbType.Binary)
                updateparameter.Value = ConvertImage(m_image)
                updateCmd.Parameters.Add(updateparameter)
                myfileStream.Close()
            End If

            ''shared
            Dim sqlStr As String = "Data Source=" + DBLoc + "\FBDB" + revitVer + ".db"
            ' VB strings do not treat backslash as an escape. This replace only changes a run of
            ' two backslashes into four, and leaves single separators as they are.
            sqlStr = sqlStr.Replace("\\", "\\\\")
            sqlConnection11 = New SQLiteConnection(sqlStr)
            sqlConnection11.Open()
            ''cache
            Dim updatesqlStr As String = "Update Family Set Image = (@0) WHERE FamilyID = @FamilyID"
            ' The same command, with its image and ID parameters, runs twice. First it runs
            ' against the page-wide cache connection, then against the shared file.
            updateCmd.Parameters.AddWithValue("@FamilyID", famGUID)
            updateCmd.CommandText = updatesqlStr
            updateCmd.CommandType = CommandType.Text
            updateCmd.Connection = sqlConnection1
            updateCmd.ExecuteNonQuery()
            ''shared
            updateCmd.CommandText = updatesqlStr
            updateCmd.CommandType = CommandType.Text
            ' The shared connection is created and closed in this method. sqlConnection1 belongs
            ' to the page and is left open.
            updateCmd.Connection = sqlConnection11  'update tables
            updateCmd.ExecuteNonQuery()

            sqlConnection11.Close()
        Catch ex As Exception
            Logger(ex.Message.ToString & vbNewLine & ex.StackTrace.ToString, True)
            ' On failure, only the connection opened here is closed. Either write may already have
            ' taken effect.
            If sqlConnection11 IsNot Nothing Then sqlConnection11.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Stores the image file fi in the Image column of the Family row FAMguid, in the cache and in
    ''' the shared database, and shows it on node.
    ''' </summary>
    Private Sub updateFamilyImage(FAMguid As String, fi As IO.FileInfo, node As DevComponents.AdvTree.Node)
        Dim myconnection As SQLiteConnection = Nothing
        Dim myfileStream As System.IO.FileStream = Nothing
        Try
            Dim sqlStr As String = "Data Source=" + DBLoc + "\FBDB" + revitVer + ".db"
            Logger("Screencapture sql Str = " & sqlStr, True)
            ' As in refreshIcons, only doubled backslashes are widened. Single ones stay as they
            ' are.
            sqlStr = sqlStr.Replace("\\", "\\\\")
            myconnection = New SQLiteConnection(sqlStr)
            myconnection.Open()
            Logger("Screencapture connection Open", True)
            Dim strCmd As String = "Update Family SET Image = (@0) WHERE FamilyID = @FamilyID"
            Dim updateCmd As New SQLiteCommand
            Dim m_image As Drawing.Image = Nothing

            ' The file is opened and decoded separately for each database, and each stream is
            ' closed right after its bytes are taken.
            myfileStream = New System.IO.FileStream(fi.FullName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            m_image = System.Drawing.Image.FromStream(myfileStream)
            Dim updateparameter As New SQLiteParameter("@0", DbType.Binary)
            updateparameter.Value = ConvertImage(m_image)
            updateCmd.Parameters.Add(updateparameter)
            updateCmd.Parameters.AddWithValue("@FamilyID", FAMguid)

            ' The node gets a new Bitmap copy because an Image from FromStream needs its stream to
            ' stay open. The copy stays valid after the stream is closed just below.
            node.Image = New Drawing.Bitmap(m_image)

            myfileStream.Close()

            updateCmd.CommandText = strCmd
            updateCmd.CommandType = CommandType.Text
            updateCmd.Connection = sqlConnection1 'update tables
            updateCmd.ExecuteNonQuery()

            Logger("Screencapture saved to cache DB", True)

            ' A new command and parameters are built for the shared write, so nothing from the
            ' cache write carries over.
            updateCmd = New SQLiteCommand
            m_image = Nothing

            myfileStream = New System.IO.FileStream(fi.FullName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            m_image = System.Drawing.Image.FromStream(myfileStream)
            updateparameter = New SQLiteParameter("@0", DbType.Binary)
            updateparameter.Value = ConvertImage(m_image)
            updateCmd.Parameters.Add(updateparameter)
            updateCmd.Parameters.AddWithValue("@FamilyID", FAMguid)

            myfileStream.Close()

            updateCmd.CommandText = strCmd
            updateCmd.CommandType = CommandType.Text
            ' myconnection is owned by this method. It is closed after the write, or in the Catch
            ' if anything fails.
            updateCmd.Connection = myconnection 'update tables
            updateCmd.ExecuteNonQuery()

            Logger("Screencapture saved to shared DB", True)


            myconnection.Close()

        Catch ex As Exception
            Logger("Screencapture failed" + vbNewLine & ex.Message.ToString, True)
            ' Either write may already have happened, so a failure can leave the cache and the
            ' shared database holding different images.
            If myfileStream IsNot Nothing Then myfileStream.Close()
            If myconnection IsNot Nothing Then myconnection.Close()
        End Try

    End Sub


    ''' <summary>
    ''' Placeholder handler; it only shows a message box.
    ''' </summary>
    Public Sub cms_subMitRequest(sender As Object, e As EventArgs)
        MsgBox("Not avaiable yet!", MsgBoxStyle.OkOnly)
    End Sub


    ''' <summary>
    ''' Closes every family tab, keeps the Favourites, Start and Search tabs, and repopulates tabs
    ''' from a group. It then opens one tab chosen by the tab count and the Col4 global setting.
    ''' </summary>
    Public Sub rebuildTabs()
        Logger("Rebuilding Tabs", True)

        Try

            ''complete rebuild of Family Tabs
            Dim removeTabList As New List(Of DevComponents.WpfEditors.SuperTabItem)

            ' A Favourites tab is shown only when the user's ShowFavTab default is exactly "True".
            ' Any other value, including an empty one, collapses it.
            For Each tabitem As DevComponents.WpfEditors.SuperTabItem In tabControl.Items
                If tabitem.Header.ToString.StartsWith("Favourites") = True Then
                    Dim returnID As String = "", returnUserName As String = ""
                    doesUserExistInDB(Environment.UserName, returnID, returnUserName)
                    If getDefaultUserValue("ShowFavTab", returnID) <> "True" Then
                        tabitem.Visibility = Visibility.Collapsed
                    Else
                        tabitem.Visibility = Visibility.Visible
                    End If

                ElseIf tabitem.Header.ToString.StartsWith("Start Tab") = True Then
                    ' Hidden keeps the tab's layout space, while Collapsed, used for Favourites,
                    ' gives it up.
                    tabitem.Visibility = Visibility.Hidden
                ElseIf tabitem.Header.ToString.StartsWith("Search") = True Then
                    Continue For
                Else
                    ' The mouse handler is detached before the tab is closed, so a removed tab no
                    ' longer calls tabMousedown.
                    RemoveHandler tabitem.PreviewMouseLeftButtonDown, AddressOf tabMousedown
                    removeTabList.Add(tabitem)
                End If
            Next

            ' Tabs are removed after the loop because changing tabControl.Items while For Each
            ' walks it would throw.
            For Each rTab In removeTabList
                rTab.Close()
                DevComponents.WPF.Controls.ItemsControlExtensions.RemoveItem(tabControl, rTab)
            Next

            Dim selNode As DevComponents.AdvTree.Node = sharedTopCBbutton.AdvTree.SelectedNode


            ' With no group picked in the top combo, the user's own group is looked up instead.
            ' Every error in this branch is swallowed.
            If selNode Is Nothing Then
                Logger("Selected TopCMBX = Nothing", False)
                Dim groupID As String = ""

                Try
                    Dim currentUserGroupID As String = "", returnUserName As String = ""
                    ' doesUserExistInDB fills currentUserGroupID, and that value is used as the
                    ' UserID in the query below.
                    doesUserExistInDB(Environment.UserName, currentUserGroupID, returnUserName)

                    Dim getUserGroupedId As String = "SELECT UserGroupID From UserGroupItems WHERE UserID = @UserID"
                    Dim oCmd As New SQLiteCommand
                    oCmd.CommandText = getUserGroupedId
                    oCmd.CommandType = CommandType.Text
                    oCmd.Parameters.AddWithValue("@UserID", currentUserGroupID)
                    oCmd.Connection = sqlConnection1
                    Dim rdr As SQLiteDataReader = oCmd.ExecuteReader

                    If rdr.HasRows = True Then
                        ' Exit Do keeps only the first row, so a user in several groups gets
                        ' whichever group the reader returns first.
                        Do While rdr.Read
                            groupID = rdr.GetString(0)
                            Exit Do
                        Loop
                    End If
                    rdr.Close()

                    Logger("GroupID = " & groupID.ToString, True, False)

                    ' The group is saved to selectedGroupID and My.Settings, so it is also what
                    ' the settings hold for later runs.
                    If groupID <> "" Then
                        PopulateTabsFromSlectedGroup(groupID, sqlConnection1, tabControl)
                        selectedGroupID = groupID
                        My.Settings.sGroupSelected = groupID
                        My.Settings.Save()

                        Logger("rebuildTabs - > Tab Control number of Tabs = " & tabControl.Items.Count.ToString, True)
                        If tabControl.Items.Count > 2 Then
                            ' If Col4 is "False" and a fourth tab exists, it is opened. Otherwise this path
                            ' opens the first tab, while the selected-group path below opens the
                            ' third.
                            If getDefaultGlobalValue("Col4") = "False" AndAlso tabControl.Items.Count > 3 Then
                                Dim tabi As DevComponents.WpfEditors.SuperTabItem = tabControl.Items(3)
                                tabControl.SelectedIndex = 3
                                tabClick(tabi, Nothing)
                            Else
                                Dim tabi As DevComponents.WpfEditors.SuperTabItem = tabControl.Items(0)
                                tabControl.SelectedIndex = 0
                                tabClick(tabi, Nothing)
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try

            End If

            If selNode IsNot Nothing Then
                Logger("Selected TopCMBX = " & selNode.Text, True)
                ' Element 0 of the node's Tag is the group ID, used both for populating and for
                ' the saved setting.
                PopulateTabsFromSlectedGroup(selNode.Tag(0), sqlConnection1, tabControl)
                selectedGroupID = selNode.Tag(0)
                My.Settings.sGroupSelected = selectedGroupID
                My.Settings.Save()

                Try
                    ' With a selected group, Col4 "True" and 5 tabs, index 2 is opened. With Col4
                    ' "False", index 3 is opened, and any error from that is swallowed.
                    If tabControl.Items.Count > 2 Then
                        If getDefaultGlobalValue("Col4") = "False" Then
                            Dim tabi As DevComponents.WpfEditors.SuperTabItem = tabControl.Items(3)
                            tabControl.SelectedIndex = 3
                            tabClick(tabi, Nothing)
                        Else
                            Dim tabi As DevComponents.WpfEditors.SuperTabItem = tabControl.Items(2)
                            tabControl.SelectedIndex = 2
                            tabClick(tabi, Nothing)
                        End If

                    End If
                Catch ex As Exception

                End Try

            End If


            Logger("Finished Rebuilding Tabs.", True)

        Catch ex As Exception
            Logger("Error in rebuildTabs - >  " & ex.Message.ToString + vbNewLine + ex.StackTrace.ToString, True)

        End Try


    End Sub


    ''' <summary>
    ''' SelectionChanged is detached while tabs are removed and reselected, so the rebuild does not
    ''' run tabControl_SelectionChanged, and it is attached again afterwards.
    ''' </summary>
    Public Sub refreshFBPalette()
        RemoveHandler sharedVars.SharedTabCtrl.SelectionChanged, AddressOf tabControl_SelectionChanged
        rebuildTabs()
        AddHandler sharedVars.SharedTabCtrl.SelectionChanged, AddressOf tabControl_SelectionChanged
    End Sub

    Public Sub familyMouseNodeUp(sender As Object, e As DevComponents.AdvTree.TreeNodeMouseEventArgs)

        ' Only the middle button opens the details dialog. .rvt and .rfa are matched
        ' case-insensitively. Both dialogs are modal and share the panel's open connection.
        If e.Button = System.Windows.Forms.MouseButtons.Middle Then
            Dim node As DevComponents.AdvTree.Node = e.Node
            Dim clFam As cl_Family = node.Tag

            If clFam.FamilyPath.ToLower.EndsWith(".rfa") = True Or clFam.FamilyPath.ToLower.EndsWith(".rvt") = True Then
                Dim famGUID As String = clFam.FamilyGUID

                Dim mmbForm As New frm_mmbClick
                mmbForm.fi = New FileInfo(clFam.FamilyPath)
                mmbForm.familyGUID = famGUID
                mmbForm.pictureBoxImage = node.Image
                mmbForm.famPath = clFam.FamilyPath
                mmbForm.famName = clFam.FamilyName
                mmbForm.sqlConnection1 = sqlConnection1
                mmbForm.ShowDialog()

            Else
                Dim famGUID As String = clFam.FamilyGUID

                ' Files that are neither .rfa nor .rvt get the second dialog, filled with the same
                ' fields.
                Dim mmbForm As New frm_mmbClickNonRFA
                mmbForm.fi = New FileInfo(clFam.FamilyPath)
                mmbForm.familyGUID = famGUID
                mmbForm.pictureBoxImage = node.Image
                mmbForm.famPath = clFam.FamilyPath
                mmbForm.famName = clFam.FamilyName
                mmbForm.sqlConnection1 = sqlConnection1
                mmbForm.ShowDialog()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Starts a Revit drag-and-drop for the selected tree node, once registration and the computer
    ''' check pass.
    ''' </summary>
    Private Sub treeDragLeave(sender As Object, e As EventArgs)
        ' Stop then Start restarts the inactivity timer's countdown on each drag.
        inactiveTimer.Stop()
        inactiveTimer.Start()

        If Registered = True Then
            If isIllegalComputer = True Then
                Windows.MessageBox.Show(isIllegalComputerMsg, "License Error", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Error)

            Else

                Try

                    selectedTreeVar = sender
                    selectedNodeVar = selectedTreeVar.SelectedNode

                    ' Disabled nodes are refused with a message before any shared state is
                    ' changed.
                    If selectedNodeVar.Enabled = False Then
                        MsgBox("You are trying to Drag/Drop a System Family or Drafting View." & vbNewLine & vbNewLine & "This function is only avaliable in the Pro version of Family Browser.")
                        Exit Sub
                    End If

                    ' The node and its family are kept in the page fields selectedTreeVar,
                    ' selectedNodeVar and tmpFamCl as well as on the drop handler.
                    Dim clFam As cl_Family = selectedNodeVar.Tag
                    tmpFamCl = selectedNodeVar.Tag

                    Dim mydrophandler As New iDropEvent
                    ' For a Family node, FamilyHasMultipleTypes follows whether the node has
                    ' children. A FamilyType node always sets it to True. Any other object type
                    ' leaves the flag unchanged.
                    If clFam.ObjectType = "Family" Then
                        mydrophandler.tempFamily = clFam
                        mydrophandler.typeName = selectedNodeVar.Text
                        If selectedNodeVar.HasChildNodes = True Then
                            mydrophandler.tempFamily.FamilyHasMultipleTypes = True
                        Else
                            mydrophandler.tempFamily.FamilyHasMultipleTypes = False
                        End If

                        mydrophandler.sharedFamName = clFam.FamilyName


                    ElseIf clFam.ObjectType = "FamilyType" Then
                        mydrophandler.tempFamily = clFam
                        mydrophandler.typeName = selectedNodeVar.Text
                        mydrophandler.tempFamily.FamilyHasMultipleTypes = True
                        mydrophandler.sharedFamName = clFam.FamilyName

                    Else
                        mydrophandler.tempFamily = clFam
                        mydrophandler.typeName = selectedNodeVar.Text
                        mydrophandler.sharedFamName = clFam.FamilyName
                    End If

                    If Tmr_FamdroppedWorkaround.Enabled = True Then
                        Tmr_FamdroppedWorkaround.Stop()
                    End If

                    ' famDropped2014 is reset and Tmr_FamdroppedWorkaround restarted from zero
                    ' before each drag, so a timer still running from an earlier drag is not
                    ' carried over.
                    famDropped2014 = False
                    Tmr_FamdroppedWorkaround.Start()

                    ' Unless Ctrl is held, the active document's selection is cleared by giving it
                    ' an empty ElementId list.
                    If My.Computer.Keyboard.CtrlKeyDown = False Then
                        shareduiApp.ActiveUIDocument.Selection.GetElementIds().Clear()
                        shareduiApp.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId))
                        mydrophandler.ctrlKeyPressed = True
                    End If

                    ' DoDragDrop hands the node and the handler to Revit, and the handler's
                    ' Execute runs when the drop lands in Revit.
                    UIApplication.DoDragDrop(selectedNodeVar, mydrophandler)

                Catch ex As Exception
                    TD_ErrorReport(ex)
                End Try
            End If
        Else
            MsgBox("Sorry Family Browser is not registered.  You will need to register before you can Drag and Drop Families.")
        End If

    End Sub

    ''' <summary>
    ''' Cancels every drop onto the tree, so dragging never rearranges its nodes.
    ''' </summary>
    Private Sub treeDragDrop(sender As Object, e As DevComponents.AdvTree.TreeDragDropEventArgs)
        e.Cancel = True
    End Sub

End Class
