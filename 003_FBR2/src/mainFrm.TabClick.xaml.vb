' Builds the node tree shown inside a tab when it is clicked, and handles clicks on nodes in that
' tree. tabClick works out the tab's ID and reuses or creates a WindowsFormsHost that holds an
' AdvTree. It gathers cl_Family records from the tab's TabItems rows or from a supplied search ID
' list. Each record becomes a node with a composited icon and, for families, child type nodes. The
' result is written to shared state: sharedVars.selectedTabName, selectedTabID, My.Settings and
' currentTabfamNodeLst. Every query goes through sharedVars.sqlConnection1, which has to be open
' before these methods run; doesfamilyExitinDB maps a file path back to its Family row.
Imports System.Windows.Input
Imports System.Windows
Imports DevComponents.AdvTree
Imports System.IO
Imports System.Data.SQLite
Imports System.Drawing


Partial Public Class mainFrm
    Inherits System.Windows.Controls.Page


    ''' <summary>
    ''' When searchLst is Nothing, the families come from the TabItems rows of the selected tab.
    ''' Otherwise they come from searchLst, taken as a list of family IDs and capped by the
    ''' LimitSearchResults global value.
    ''' </summary>
    Private Sub tabClick(tab As DevComponents.WpfEditors.SuperTabItem, searchLst As List(Of String), Optional ByRef treewidth As Double = 0)
        SharedCode.Logger("In tab Click on Tab => " + tab.Header, True, True)
        Try
            ' Tag is read as an indexed pair, with item 0 as the tab ID and item 1 as the display
            ' name. If Tag cannot be indexed, the catch falls back to the header, and any "Search
            ' (n)" header is reduced to plain "Search".
            sharedVars.selectedTabName = tab.Tag(1)
        Catch ex As Exception
            If tab.Header.ToString().StartsWith("Search (") Then
                sharedVars.selectedTabName = "Search"
            Else
                sharedVars.selectedTabName = tab.Header
            End If
        End Try
        ' Any exception from here on is reported. Building stops at the failing family, and nodes
        ' already added stay in the tree.
        Try
            ' Stopping and then starting the inactivity timer restarts its countdown from zero, so
            ' each tab click counts as activity.
            sharedVars.inactiveTimer.Stop()
            sharedVars.inactiveTimer.Start()
            Dim wfh As New System.Windows.Forms.Integration.WindowsFormsHost
            Dim adv As New DevComponents.AdvTree.AdvTree
            Dim isNewTab As Boolean = True
            ' A tab that already has content reuses its host and tree and only clears the nodes.
            ' The mouse, drag and expand handlers and the context menu are attached only when the
            ' tree is first created, so a tab clicked again does not run them twice.
            If tab.HasContent Then
                isNewTab = False
                wfh = tab.Content
                adv = wfh.Child
                adv.Nodes.Clear()
            Else
                tab.Content = wfh
                wfh.Child = adv
                AddHandler adv.NodeMouseDown, AddressOf familyMouseNodeUp
                AddHandler adv.DragLeave, AddressOf treeDragLeave
                AddHandler adv.BeforeNodeDrop, AddressOf treeDragDrop
                AddHandler adv.AfterExpand, AddressOf beforeTreeNodeExpand
                adv.ContextMenu = AddContextMenu()
            End If
            Try
                ' The same Tag-or-Header fallback as above, here for the ID. The ID is saved to
                ' settings at once, so the last selected tab persists even if building the tree
                ' fails further down.
                selectedTabID = tab.Tag(0)
            Catch ex As Exception
                selectedTabID = tab.Header
            End Try
            My.Settings.sTabSelected = selectedTabID
            My.Settings.Save()
            adv.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
            adv.BackgroundStyle.BorderColor = Color.Black
            adv.BackgroundStyle.BorderWidth = 1
            adv.BackColor = System.Drawing.SystemColors.ControlLightLight
            adv.ForeColor = System.Drawing.SystemColors.ControlText
            adv.ExpandButtonType = eExpandButtonType.Triangle
            adv.ExpandButtonSize = New System.Drawing.Size(20, 20)
            adv.ExpandWidth = 20
            Dim nodeConnector1 As DevComponents.AdvTree.NodeConnector = New DevComponents.AdvTree.NodeConnector()
            nodeConnector1.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            nodeConnector1.LineColor = System.Drawing.Color.Black
            nodeConnector1.LineWidth = 1
            adv.NodesConnector = nodeConnector1
            Dim elementStyle1 As DevComponents.DotNetBar.ElementStyle = New DevComponents.DotNetBar.ElementStyle()
            elementStyle1.Class = ""
            elementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
            elementStyle1.Name = "ElementStyle1"
            elementStyle1.TextColor = System.Drawing.SystemColors.ControlText
            adv.NodeStyle = elementStyle1
            adv.SelectionBoxStyle = eSelectionStyle.FullRowSelect
            ' Only the Search tab skips the subfolder nodes, so its tree holds just the matched
            ' families.
            If selectedTabID <> "Search" Then
                getSubFoldersforRootTab(adv)
            End If
            Dim sqlt As String = "SELECT " + selectStrBuilder("FamilyID", "TabItems") + " WHERE TabID = @TabID"
            Dim comm2 As New SQLiteCommand
            comm2.CommandText = sqlt
            comm2.CommandType = CommandType.Text
            comm2.Connection = sharedVars.sqlConnection1
            comm2.Parameters.AddWithValue("@TabID", selectedTabID)
            Dim reader As SQLiteDataReader = comm2.ExecuteReader()
            Dim famBackColor As String = ""
            ' Search and Favourites tabs go on building even with no TabItems rows, because their
            ' families can come from searchLst or from getFamInfo. Any other tab with no rows
            ' leaves an empty tree.
            If reader.HasRows Or selectedTabID = "Search" Or selectedTabID.StartsWith("Favourites") Then
                Dim tabFamilyNodeList As New List(Of cl_Family)
                Dim bypass As String = sharedVars.cloudSettings.ByPassFileCheck
                SharedCode.Logger("BypassFileCheck = " + bypass.ToString, True, True)
                If searchLst Is Nothing Then
                    While reader.Read
                        ' getFamInfo can return several cl_Family records for one ID, and all of
                        ' them are kept.
                        Dim currentfamNodeLst As List(Of cl_Family) = getFamInfo(reader.GetString(0), bypass)
                        For Each fam As cl_Family In currentfamNodeLst
                            tabFamilyNodeList.Add(fam)
                        Next
                    End While
                Else
                    SharedCode.Logger("In Search ->  " + searchLst.Count.ToString, True, True)
                    Dim searchResultCount As Integer = 0
                    ' The counter counts families, not IDs, and it is only checked before each ID.
                    ' For example, with a limit of 2, if the first ID returns 3 families, all 3
                    ' are added and the loop exits at the second ID. The total can therefore go
                    ' past the limit.
                    Dim limitsearchResultCount As Integer = CInt(SharedCode.getDefaultGlobalValue("LimitSearchResults", False))
                    For Each famId As String In searchLst
                        If searchResultCount < limitsearchResultCount Then
                            Dim currentfamNodeLst As List(Of cl_Family) = getFamInfo(famId, bypass)
                            For Each fam As cl_Family In currentfamNodeLst
                                tabFamilyNodeList.Add(fam)
                                searchResultCount = searchResultCount + 1
                            Next
                        Else
                            Exit For
                        End If
                    Next
                End If
                ' Sorting comes before Distinct. Distinct keeps the first occurrence of each item
                ' in order, so the sorted order survives. Duplicates are judged by cl_Family's own
                ' equality.
                tabFamilyNodeList = SharedCode.sortFamNodeList(tabFamilyNodeList)
                tabFamilyNodeList = tabFamilyNodeList.Distinct.ToList()
                ' This list becomes the shared record of what the tab shows. It is set to Nothing
                ' instead when the tab has nothing to build.
                currentTabfamNodeLst = tabFamilyNodeList
                ' The count is only appended when the tab is first built. Otherwise each re-click
                ' would add another suffix. For example, a "Doors" tab with 12 families becomes
                ' "Doors (12)".
                If isNewTab = True Then
                    If SharedCode.getDefaultGlobalValue("ShowFamCount", False) = "True" Then
                        tab.Header += " (" + tabFamilyNodeList.Count.ToString + ")"
                    End If
                End If
                For Each fam As cl_Family In tabFamilyNodeList
                    Dim node As New DevComponents.AdvTree.Node
                    ' Only the exact ".rfa" and ".RFA" spellings are removed from the displayed
                    ' name.
                    Dim famName As String = fam.FamilyName.Replace(".rfa", "")
                    famName = famName.Replace(".RFA", "")
                    node.Text = famName
                    node.Tag = fam
                    node.Tooltip = fam.FamilyPath + " : " + fam.ObjectType
                    ' The three icon switches are read again for every family. Only the first
                    ' Settings row is used, which is what Exit While ensures. A string value of
                    ' "True" turns an overlay on.
                    sqlt = "SELECT ShowRevitVerIcon, ShowLiveIcon, ShowRefreshIcon FROM Settings"
                    comm2 = New SQLiteCommand
                    comm2.CommandText = sqlt
                    comm2.CommandType = CommandType.Text
                    comm2.Connection = sharedVars.sqlConnection1
                    reader = comm2.ExecuteReader()
                    Dim revverstr1 As String = ""
                    Dim liveStr As String = ""
                    Dim refreshStr As String = ""
                    If reader.HasRows Then
                        While reader.Read
                            revverstr1 = reader.GetString(0)
                            liveStr = reader.GetString(1)
                            refreshStr = reader.GetString(2)
                            Exit While
                        End While
                    End If
                    reader.Close()
                    comm2.Dispose()
                    Dim img As System.Drawing.Image = Nothing
                    ' A local preview is a .jpg with the family's file name, kept in an Images
                    ' folder beside the family file. When readLocalImageFile is off, the same
                    ' lookup runs only if the bypass setting reads "true", in any letter case.
                    If sharedVars.readLocalImageFile = True Then
                        If (fam.FamilyPathName.ToLower.EndsWith(".rfa")) Then
                            Dim fdirName As String = System.IO.Path.GetDirectoryName(fam.FamilyPathName)
                            Dim fileName As String = System.IO.Path.GetFileName(fam.FamilyPathName).Replace(".rfa", ".jpg")
                            If System.IO.File.Exists(fdirName + "\Images\" + fileName) Then
                                img = System.Drawing.Image.FromFile(fdirName + "\Images\" + fileName)
                            End If
                        End If
                    Else
                        If bypass.ToLower = "true" Then
                            If (fam.FamilyPathName.ToLower.EndsWith(".rfa")) Then
                                Dim fdirName As String = System.IO.Path.GetDirectoryName(fam.FamilyPathName)
                                Dim fileName As String = System.IO.Path.GetFileName(fam.FamilyPathName).Replace(".rfa", ".jpg")
                                If System.IO.File.Exists(fdirName + "\Images\" + fileName) Then
                                    img = System.Drawing.Image.FromFile(fdirName + "\Images\" + fileName)
                                End If
                            End If
                        End If
                    End If
                    Dim XOffSet As Integer
                    Dim countOfOffSets As Integer = 1
                    Dim biconheight As Integer
                    Dim isIndexed As String = ""
                    sqlt = "SELECT Image, Status FROM Family WHERE FamilyID = @FamilyID"
                    comm2 = New SQLiteCommand
                    comm2.CommandText = sqlt
                    comm2.CommandType = CommandType.Text
                    comm2.Connection = sharedVars.sqlConnection1
                    comm2.Parameters.AddWithValue("@FamilyID", fam.FamilyGUID)
                    Dim reader2 As IDataReader = comm2.ExecuteReader()
                    ' The stored Image blob is used only when no local .jpg was found. Status is
                    ' read in either case, and when several rows match, the last row's Status
                    ' wins.
                    While reader2.Read
                        If img Is Nothing Then
                            Dim imgb() As Byte = reader2.Item(0)
                            img = SharedCode.ByteToImage(imgb)
                        End If
                        isIndexed = reader2.Item(1).ToString
                    End While
                    reader2.Close()
                    comm2.Dispose()
                    ' If neither a local file nor a Family row gave an image, img is still Nothing
                    ' here. The next lines then throw into the outer catch, which reports it.
                    Dim unscaledImg As System.Drawing.Image = img
                    ' Icons are resized to width fbIconSize. Every overlay below is positioned
                    ' relative to this scaled image.
                    img = SharedCode.bitmapScaleByWidth(img, fbIconSize)
                    ' Releases the picture's file, when it came from one.
                    unscaledImg.Dispose()
                    XOffSet = 0
                    ' countOfOffSets is fixed at 1, so overlays sit 16 px above the bottom edge.
                    ' For example, a scaled image 64 px tall puts them at y = 48.
                    biconheight = img.Height - (16 * countOfOffSets)
                    ' Overlays are drawn onto a new bitmap copy rather than onto img. Only .rfa
                    ' files get overlays at all.
                    Dim newImg As New Bitmap(img)
                    If (fam.FamilyPathName.ToLower.EndsWith(".rfa")) Then
                        Dim g As Graphics = Graphics.FromImage(newImg)
                        If revverstr1 = "True" Then
                            Dim rfaIcon1 As New Bitmap(My.Resources.RFAIcon)
                            ' FamilyVer values from "2013" to "2018" select the matching version
                            ' icon resource. Any other value, including an empty one, falls back
                            ' to the plain RFAIcon.
                            If fam.FamilyVer = "2013" Then
                                rfaIcon1 = New Bitmap(My.Resources.RFAIcon13)
                            ElseIf fam.FamilyVer = "2014" Then
                                rfaIcon1 = New Bitmap(My.Resources.RFAIcon14)
                            ElseIf fam.FamilyVer = "2015" Then
                                rfaIcon1 = New Bitmap(My.Resources.RFAIcon15)
                            ElseIf fam.FamilyVer = "2016" Then
                                rfaIcon1 = New Bitmap(My.Resources.RFAIcon16)
                            ElseIf fam.FamilyVer = "2017" Then
                                rfaIcon1 = New Bitmap(My.Resources.RFAIcon17)
                            ElseIf fam.FamilyVer = "2018" Then
                                rfaIcon1 = New Bitmap(My.Resources.RFAIcon18)
                            Else
                                rfaIcon1 = New Bitmap(My.Resources.RFAIcon)
                            End If
                            ' Scaling to its own width times countOfOffSets (which is 1) leaves
                            ' the icon at its resource size.
                            rfaIcon1 = SharedCode.bitmapScaleByWidth(rfaIcon1, rfaIcon1.Width * countOfOffSets)
                            g.DrawImage(rfaIcon1, XOffSet, biconheight)
                            rfaIcon1.Dispose()
                        End If
                        g.Dispose()
                        If liveStr = "True" Then
                            If fam.FamilyIsLive = True Then
                                ' The live icon always sits at x = 16, to the right of the version
                                ' icon at x = 0, whether or not the version icon was drawn.
                                XOffSet = 16 * countOfOffSets
                                ' newImg is copied again before each overlay. The new Graphics
                                ' then draws on the copy that keeps all earlier overlays.
                                newImg = New Bitmap(newImg)
                                Dim g1 As Graphics = Graphics.FromImage(newImg)
                                Dim liconbit As New Bitmap(My.Resources.power_lightning)
                                liconbit = SharedCode.bitmapScaleByWidth(liconbit, liconbit.Width * countOfOffSets)
                                g1.DrawImage(liconbit, XOffSet, biconheight)
                                g1.Dispose()
                                liconbit.Dispose()
                            End If
                        End If
                        If refreshStr = "True" Then
                            ' The sync overlay marks families whose Family.Status is anything
                            ' other than "Indexed", including families with no Family row at all.
                            If isIndexed <> "Indexed" Then
                                ' The offset adds to whatever the live step left. With the live
                                ' icon drawn, the sync icon lands at x = 34; without it, at x =
                                ' 18.
                                XOffSet = XOffSet + 18 * countOfOffSets
                                newImg = New Bitmap(newImg)
                                Dim g1 As Graphics = Graphics.FromImage(newImg)
                                Dim refreshIcon1 As New Bitmap(My.Resources._061_sync)
                                refreshIcon1 = SharedCode.bitmapScaleByWidth(refreshIcon1, refreshIcon1.Width * countOfOffSets)
                                g1.DrawImage(refreshIcon1, XOffSet, biconheight)
                                g1.Dispose()
                                refreshIcon1.Dispose()
                            End If
                        End If
                    End If
                    node.Image = newImg
                    ' Only records of ObjectType "Family" get child type nodes. An existing
                    ' catalog CSV takes priority over the FamilyTypes rows queried here.
                    If fam.ObjectType = "Family" Then
                        sqlt = "SELECT TypeName, TypeID FROM FamilyTypes WHERE FamilyID = @FamilyID ORDER BY TypeName"
                        comm2 = New SQLiteCommand
                        comm2.CommandText = sqlt
                        comm2.CommandType = CommandType.Text
                        comm2.Connection = sharedVars.sqlConnection1
                        comm2.Parameters.AddWithValue("@FamilyID", fam.FamilyGUID)
                        reader = comm2.ExecuteReader()
                        Dim famTypeCount As Integer = 0
                        Dim famTypeLst As New List(Of cl_FamTypes)
                        ' The catalog's first line is skipped as a header. The first
                        ' comma-separated field of each later line becomes a type name, with
                        ' doubled quotes removed by removeDoubleDoubleQuotesinTypeName.
                        If IO.File.Exists(fam.FamilyCatalogPathName) Then
                            Try
                                If IO.File.Exists(fam.FamilyCatalogPathName) Then
                                    Dim famTypesCsv As StreamReader = New StreamReader(fam.FamilyCatalogPathName)
                                    Dim csvline As Integer = 0
                                    Do While famTypesCsv.Peek <> -1
                                        Dim strline As String = famTypesCsv.ReadLine
                                        If csvline = 0 Then
                                            csvline = csvline + 1
                                        Else
                                            Dim strlinear() As String = Split(strline, ",")
                                            famTypeCount = famTypeCount + 1
                                            Dim typenode As New DevComponents.AdvTree.Node
                                            With typenode
                                                .Text = SharedCode.removeDoubleDoubleQuotesinTypeName(strlinear(0))
                                            End With
                                            With fam
                                                ' Every type node's Tag is the same cl_Family object
                                                ' as the parent node's Tag. Changing ObjectType here
                                                ' therefore also changes what the parent node
                                                ' carries.
                                                .FamilyHasMultipleTypes = True
                                                .ObjectType = "FamilyType"
                                            End With
                                            typenode.Tag = fam
                                            node.Nodes.Add(typenode)
                                        End If
                                    Loop
                                    famTypesCsv.Close()

                                End If
                            Catch ex As Exception
                            End Try
                        Else
                            If reader.HasRows Then
                                While reader.Read
                                    famTypeCount = famTypeCount + 1
                                    Dim famtypenode As New cl_FamTypes()
                                    With famtypenode
                                        .Name = reader.GetString(0)
                                        .FamTypeGUID = reader.GetString(1)
                                        .FamHasMultiTypes = True
                                        .ObjectType = "FamilyType"
                                    End With
                                    famTypeLst.Add(famtypenode)
                                End While
                                ' sortFamTypeLst sets the final order, whatever the ORDER BY in
                                ' the query returned.
                                famTypeLst = SharedCode.sortFamTypeLst(famTypeLst)
                                For Each ftype As cl_FamTypes In famTypeLst
                                    Dim ftypeNode As New DevComponents.AdvTree.Node
                                    With ftypeNode
                                        .Text = ftype.Name
                                    End With
                                    With fam
                                        ' Since every child shares one fam object, after this loop
                                        ' its FamilyTypeGUID is that of the last type in the
                                        ' sorted list, whichever type node is read.
                                        .FamilyTypeGUID = ftype.FamTypeGUID
                                        .FamilyHasMultipleTypes = True
                                        .ObjectType = "FamilyType"
                                    End With
                                    ftypeNode.Tag = fam
                                    node.Nodes().Add(ftypeNode)
                                Next
                            Else
                                Try
                                    If IO.File.Exists(fam.FamilyCatalogPathName) Then
                                        Dim famTypesCsv As StreamReader = New StreamReader(fam.FamilyCatalogPathName)
                                        Dim csvline As Integer = 0
                                        Do While famTypesCsv.Peek <> -1
                                            Dim strline As String = famTypesCsv.ReadLine
                                            If csvline = 0 Then
                                                csvline = csvline + 1
                                            Else
                                                Dim strlinear() As String = Split(strline, ",")
                                                famTypeCount = famTypeCount + 1
                                                Dim typenode As New DevComponents.AdvTree.Node
                                                With typenode
                                                    ' Unlike the first catalog branch, this one uses the
                                                    ' raw first field without removing doubled quotes.
                                                    .Text = strlinear(0)
                                                End With
                                                With fam
                                                    .FamilyHasMultipleTypes = True
                                                    .ObjectType = "FamilyType"
                                                End With
                                                typenode.Tag = fam
                                                node.Nodes.Add(typenode)
                                            End If
                                        Loop
                                        famTypesCsv.Close()

                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                        reader.Close()
                        comm2.Dispose()
                        ' A family with fewer than two types is shown as a leaf with no children.
                        ' For example, a catalog with one data row gives a count of 1, so its
                        ' child node is removed.
                        If famTypeCount < 2 Then
                            node.Nodes.Clear()
                        End If
                    Else
                        ' Non-family items are shown but disabled unless the license is Pro.
                        If sharedVars.FBLicInfo.IsItPro = False Then
                            node.Enabled = False
                        End If
                        If fam.ObjectType = "Other" Then
                            ' The handler is only attached to "Other" items, so a double-click
                            ' opens just those files.
                            AddHandler node.NodeDoubleClick, AddressOf otherNodeDblClick
                        End If
                    End If
                    adv.Nodes.Add(node)
                Next
            Else
                ' With no rows for an ordinary tab, nothing is added. The tree keeps the cleared
                ' or new state it had above.
                currentTabfamNodeLst = Nothing
            End If
        Catch ex As Exception
            TD_ErrorReport(ex)
        End Try
    End Sub

    Private Function getIconImage() As System.Drawing.Image
    End Function
    Private Sub otherNodeDblClick(sender As Object, e As EventArgs)
        ' The sender is the node itself. Its Tag holds the cl_Family that tabClick stored for it.
        Dim node As DevComponents.AdvTree.Node = sender
        Dim fam As cl_Family = node.Tag
        ' Process.Start with a file path opens the file in the program associated with its
        ' extension.
        System.Diagnostics.Process.Start(fam.FamilyPathName)
    End Sub
    Private Sub testNodeExpanded(sender As Object, e As RoutedEventArgs)
        ' This handler works on the WPF AdvTreeNode, not on the tree built in tabClick. It adds
        ' one child per TypeName row of the family in its Tag, and shows the child count in
        ' message boxes.
        Dim node As DevComponents.WPF.Controls.AdvTreeNode = sender
        MsgBox(node.Items.Count.ToString)
        Dim fam As cl_Family = node.Tag
        Dim sqlt As String = "SELECT TypeName FROM FamilyTypes WHERE FamilyID = @FamilyID"
        Dim comm2 As New SQLiteCommand
        comm2.CommandText = sqlt
        comm2.CommandType = CommandType.Text
        comm2.Connection = sharedVars.sqlConnection1
        comm2.Parameters.AddWithValue("@FamilyID", fam.FamilyGUID)
        Dim reader As SQLiteDataReader = comm2.ExecuteReader()
        Dim famTypeCount As Integer = 0
        If reader.HasRows Then
            While reader.Read
                famTypeCount = famTypeCount + 1
                Dim famtypenode As New DevComponents.WPF.Controls.AdvTreeNode
                With famtypenode
                    .Header = reader.GetString(0)
                End With
                node.Items.Add(famtypenode)
            End While
        End If
        MsgBox("pause")
    End Sub

    Private Sub famNodeDraggedStarted(sender As Object, e As System.Windows.DragEventArgs)

        MsgBox("Drag Started")
    End Sub


    Private Sub mmbNodeClick(sender As Object, e As MouseButtonEventArgs)
        ' A middle-button press opens a detail dialog for the file path held in the node's Tag. It
        ' then returns, so the left-button toggle below never runs for the same event.
        If e.MiddleButton = MouseButtonState.Pressed Then
            Try
                Dim fi As DevComponents.WPF.Controls.AdvTreeNode
                fi = sender
                Dim newFi As New System.IO.FileInfo(((fi.Tag)))
                Dim fiDate As String = Nothing
                Dim status As String = Nothing
                ' fiDate and status are filled by reference but not used here. famGUID is Nothing
                ' when the path has no Family row.
                Dim famGUID As String = doesfamilyExitinDB(newFi, fiDate, status)
                MsgBox(fi.Tag.ToString)
                ' The ".rfa" test is case-sensitive, while the ".rvt" test lowercases first. Any
                ' other file type gets the non-RFA dialog.
                If fi.Tag.ToString.EndsWith(".rfa") Or fi.Tag.ToString.ToLower.EndsWith(".rvt") Then
                    Dim f0 As New frm_mmbClick
                    With f0
                        .fi = New FileInfo(fi.Tag)
                        .familyGUID = famGUID
                        .pictureBoxImage = SharedCode.BitmapFromSource(fi.ImageSource)
                        .famPath = fi.Tag
                        .famName = fi.Header
                        .sqlConnection1 = sharedVars.sqlConnection1
                    End With
                    f0.ShowDialog()
                Else
                    Dim f0 As New frm_mmbClickNonRFA
                    With f0
                        .fi = New FileInfo(fi.Tag)
                        .familyGUID = famGUID
                        .pictureBoxImage = SharedCode.BitmapFromSource(fi.ImageSource)
                        .famPath = fi.Tag
                        .famName = fi.Header
                        .sqlConnection1 = sharedVars.sqlConnection1
                    End With
                    f0.ShowDialog()
                End If
                Return
            Catch ex As Exception
                ' Any failure while building either dialog is shown to the user as a message with
                ' its stack trace, and is not rethrown.
                MsgBox(ex.Message.ToString + vbNewLine + ex.StackTrace.ToString)
            End Try
        End If
        ' A left-button press toggles the node between expanded and collapsed.
        If e.LeftButton = MouseButtonState.Pressed Then
            Dim fi As DevComponents.WPF.Controls.AdvTreeNode
            fi = sender
            If fi.IsExpanded Then
                fi.IsExpanded = False
            Else
                fi.IsExpanded = True
            End If
        End If
    End Sub
    Private Function isFileABackup(ByVal fi As String) As Boolean
        ' The name counts as a backup when the part just before the last dot is four characters
        ' that IsNumeric accepts. For example, "door.0001.rfa" splits into three parts, and "0001"
        ' passes, so it returns True. "door.rfa" has two parts and returns False. "door.v2.rfa"
        ' fails the length test and returns False.
        Dim splitname() As String = Split(fi, ".")
        If splitname.Count = 2 Then
            Return False
        Else
            Dim possibleDate As String = splitname(splitname.Count - 2)
            If possibleDate.Length = 4 Then
                Dim isNum As Boolean = IsNumeric(possibleDate)
                If isNum Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If
    End Function

    Private Function doesfamilyExitinDB(ByVal fi As FileInfo, ByRef famDate As String, ByRef status As String) As String
        ' Each alternate library root found in the path is swapped for rootLibPath, and the whole
        ' path is lowercased. Replace swaps every occurrence of the alternate root text. Each
        ' later alternate path is tested against the already rewritten path.
        If sharedVars.altLibPaths.Count > 0 Then
            For Each altLibPath As String In sharedVars.altLibPaths
                If fi.FullName.ToLower.StartsWith(altLibPath.ToLower) Then
                    SharedCode.Logger("Found family Using Alt Path - > " + fi.FullName, True, True)
                    Dim newFamilyFolderName As String = fi.FullName.ToLower.Replace(altLibPath.ToLower, sharedVars.rootLibPath.ToLower)
                    SharedCode.Logger("Found family Using Alt Path - > " + fi.FullName + "Going to use new name -> " + newFamilyFolderName, True, True)
                    fi = New FileInfo(newFamilyFolderName)
                End If
            Next
        End If
        ' The UPPER comparison makes the lookup ignore letter case. Because this is LIKE, any % or
        ' _ in the path acts as a wildcard.
        Dim sqlt1 As String = "SELECT FamilyID, FamilyDate, Status FROM Family WHERE UPPER(FamilyPath) LIKE UPPER(@FamilyPath)"
        Try
            Dim comm2 As New SQLiteCommand
            comm2.CommandText = sqlt1
            comm2.CommandType = CommandType.Text
            comm2.Connection = sharedVars.sqlConnection1
            comm2.Parameters.AddWithValue("@FamilyPath", fi.FullName)
            Dim reader As SQLiteDataReader = comm2.ExecuteReader()
            If reader.HasRows Then
                While reader.Read
                    ' A null or unreadable Status or FamilyDate comes back as an empty string
                    ' instead of failing the lookup.
                    Try
                        status = reader.GetString(2)
                    Catch ex As Exception
                        status = ""
                    End Try
                    Try
                        famDate = reader.GetString(1)
                    Catch ex As Exception
                        famDate = ""
                    End Try
                    ' Only the first matching row's FamilyID is returned.
                    Return reader.GetString(0)
                End While
            Else
                Return Nothing
            End If
        Catch ex As Exception
        End Try
        ' This return is reached when the query throws. In that case famDate and status keep
        ' whatever values the caller passed in.
        Return Nothing
    End Function



End Class
