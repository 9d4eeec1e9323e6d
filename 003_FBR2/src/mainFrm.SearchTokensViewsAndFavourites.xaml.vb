' Backs the main page's family search, view-filter combo, favourites and view tabs inside Revit.
' It reads and writes SQLite through sharedVars.sqlConnection1 and queries the active Revit
' document. A family search runs one parameterised LIKE query per enabled field and stops at the
' first one that returns a row for the family ID. The top selector combo is rebuilt from fixed
' roots plus the document's phases and view templates. Revit command events start vCounterTimer,
' whose tick updates the open-view count and walks every tab's tree to mark open, active and
' dependent views.
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Data.SQLite
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar.Controls
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI


Partial Public Class mainFrm
    Inherits System.Windows.Controls.Page

    ''' <summary>
    ''' Runs one parameterised query per ID in famList and collects every FamilyPath row it returns.
    ''' An ID with no row adds nothing, so the reported count can be lower than famList's length,
    ''' and repeated IDs give repeated paths.
    ''' </summary>
    Private Sub reportFamNamesTmp(famList)
        Dim gathFamList As New List(Of String)

        Dim famFinalList As String = ""
        For Each fam As String In famList
            Dim SQL As String = "SELECT FamilyPath FROM Family WHERE FamilyID = @famID"
            Dim cmd As New SQLiteCommand()
            cmd.CommandText = SQL
            cmd.CommandType = Data.CommandType.Text
            cmd.Connection = sharedVars.sqlConnection1
            cmd.Parameters.AddWithValue("@famID", fam)

            Dim reader As SQLiteDataReader
            reader = cmd.ExecuteReader

            If reader.HasRows = True Then
                While reader.Read
                    gathFamList.Add(reader.GetValue(0))

                End While
            End If
            reader.Close()
            cmd.Dispose()
        Next

        ' Each path ends with CRLF, so the text ends with a line break. For example, paths P1 and
        ' P2 give "P1" CRLF "P2" CRLF.
        For Each ss As String In gathFamList
            famFinalList &= ss & vbCrLf
        Next

        ' With two paths found, the box shows "Count -> 2", a blank line, then both paths.
        MsgBox("Found these Families: Count -> " & gathFamList.Count.ToString & vbCrLf & vbCrLf & famFinalList)
    End Sub
    ''' <summary>
    ''' FinalList refers to the same list object as reducedFamList, so the caller's list is changed
    ''' in place and also returned. Only the first match is removed: {"a","b","a"} with guid "a"
    ''' removes index 0 and leaves {"b","a"}.
    ''' </summary>
    Private Function removeguidFromLst(guid As String, reducedFamList As List(Of String)) As List(Of String)
        Dim FinalList As List(Of String) = reducedFamList
        Dim thisindex As Integer = 0
        Dim myNote As Boolean = False
        For Each item As String In reducedFamList
            If guid = item Then
                MsgBox("Going to remove items at index: " & thisindex.ToString)
                myNote = True
                Exit For
            End If
            thisindex = thisindex + 1
        Next
        ' The removal waits until the loop has exited, because changing a List(Of T) while For
        ' Each is enumerating it throws.
        If myNote Then
            FinalList.RemoveAt(thisindex)
        End If
        Return FinalList
    End Function
    ''' <summary>
    ''' Checks, in a fixed order, whether the family's name, category, type names, parameter values
    ''' or tags contain searchSTR. It returns True at the first query that has a row. With
    ''' isFilterOn False every check runs; with it True, only the checks whose My.Settings flag is
    ''' set.
    ''' </summary>
    Private Function getSecondarySearch(famGUID As String, searchSTR As String, isFilterOn As Boolean) As Boolean
        Dim SQL As String = Nothing
        Dim cmd As New SQLiteCommand()

        Dim reader As SQLiteDataReader
        If Not isFilterOn Or My.Settings.bSearchFamName Then
            'make a famName Search
            SQL = "SELECT FamilyID, FamilyName FROM Family WHERE FamilyName LIKE @search AND FamilyID = @famID"
            cmd.CommandText = SQL
            cmd.CommandType = Data.CommandType.Text
            cmd.Connection = sharedVars.sqlConnection1
            ' The pattern gives a "contains" match, so "door" matches "Single Door" (SQLite LIKE
            ' ignores case for ASCII). A % or _ inside searchSTR is not escaped and acts as a
            ' wildcard.
            cmd.Parameters.AddWithValue("@search", "%" & searchSTR & "%")
            cmd.Parameters.AddWithValue("@famID", famGUID)

            reader = cmd.ExecuteReader

            ' Only the existence of a row matters; the selected columns are never read. The reader
            ' and command are released before returning on both paths.
            If reader.HasRows = True Then

                reader.Close()
                cmd.Dispose()
                Return True
            End If
            reader.Close()
            cmd.Dispose()
        End If

        If Not isFilterOn Or My.Settings.bSearchCat Then
            'make a famCat Search

            SQL = "SELECT FamilyID FROM Family WHERE FamilyCat LIKE @search AND FamilyID = @famID"
            ' A new command is built for each check because the previous one has already been
            ' disposed.
            cmd = New SQLiteCommand()
            cmd.CommandText = SQL
            cmd.CommandType = Data.CommandType.Text
            cmd.Connection = sharedVars.sqlConnection1
            cmd.Parameters.AddWithValue("@search", "%" & searchSTR & "%")
            cmd.Parameters.AddWithValue("@famID", famGUID)
            reader = cmd.ExecuteReader

            If reader.HasRows = True Then

                reader.Close()
                cmd.Dispose()
                Return True
            End If
            reader.Close()
            cmd.Dispose()
        End If

        If Not isFilterOn Or My.Settings.bSearchFamTypeName Then
            'make a famTypName Search

            SQL = "SELECT FamilyID, TypeName FROM FamilyTypes WHERE TypeName LIKE @search AND FamilyID = @famID"
            cmd = New SQLiteCommand()
            cmd.CommandText = SQL
            cmd.CommandType = Data.CommandType.Text
            cmd.Connection = sharedVars.sqlConnection1
            cmd.Parameters.AddWithValue("@search", "%" & searchSTR & "%")
            cmd.Parameters.AddWithValue("@famID", famGUID)
            reader = cmd.ExecuteReader

            If reader.HasRows = True Then

                reader.Close()
                cmd.Dispose()
                Return True
            End If
            reader.Close()
            cmd.Dispose()
        End If

        If Not isFilterOn Or My.Settings.bSearchparm Then
            'make a parms Search

            SQL = "SELECT FamilyID, parmValue FROM Parameters WHERE parmValue LIKE @search AND FamilyID = @famID"
            cmd = New SQLiteCommand()
            cmd.CommandText = SQL
            cmd.CommandType = Data.CommandType.Text
            cmd.Connection = sharedVars.sqlConnection1
            cmd.Parameters.AddWithValue("@search", "%" & searchSTR & "%")
            cmd.Parameters.AddWithValue("@famID", famGUID)
            reader = cmd.ExecuteReader

            If reader.HasRows = True Then

                reader.Close()
                cmd.Dispose()
                Return True
            End If
            reader.Close()
            cmd.Dispose()
        End If

        ' The tag check is the last one, so tags are tested only when every earlier enabled check
        ' found nothing.
        If Not isFilterOn Or My.Settings.bSearchTags Then

            SQL = "SELECT FamilyID, Tag FROM Tags WHERE Tag LIKE @search AND FamilyID = @famID"
            cmd = New SQLiteCommand()
            cmd.CommandText = SQL
            cmd.CommandType = Data.CommandType.Text
            cmd.Connection = sharedVars.sqlConnection1
            cmd.Parameters.AddWithValue("@search", "%" & searchSTR & "%")
            cmd.Parameters.AddWithValue("@famID", famGUID)
            reader = cmd.ExecuteReader

            If reader.HasRows = True Then

                reader.Close()
                cmd.Dispose()
                Return True
            End If
            reader.Close()
            cmd.Dispose()
        End If

        ' Reached when no enabled check found a row, or when the filter is on and every flag is
        ' off.
        Return False
    End Function

#Region "<< Search SXS Code >>"
    Private Sub TokenEditor1_ValidateToken(sender As Object, ea As ValidateTokenEventArgs)

    End Sub

    ''' <summary>
    ''' Adds this Windows user's distinct saved search strings, sorted, as tokens. Existing tokens
    ''' are kept, unlike populateSearchTokensNew, which clears them first.
    ''' </summary>
    Private Sub populateSearchTokens()
        Dim SQL As String = "SELECT DISTINCT SearchString FROM SearchData WHERE UserName = @userName ORDER BY SearchString"
        Dim cmd As New SQLiteCommand()
        cmd.CommandText = SQL
        cmd.CommandType = CommandType.Text
        cmd.Connection = sharedVars.sqlConnection1
        cmd.Parameters.AddWithValue("@userName", Environment.UserName)

        Dim reader As SQLiteDataReader
        reader = cmd.ExecuteReader

        If reader.HasRows = True Then
            While reader.Read
                SearchTxtBxNew.Tokens.Add(New EditToken(reader.GetValue(0)))
            End While
        End If
        reader.Close()
        cmd.Dispose()
    End Sub

    Private Sub populateSearchTokensNew()
        Dim SQL As String = "SELECT DISTINCT SearchString FROM SearchData WHERE UserName = @userName ORDER BY SearchString"
        Dim cmd As New SQLiteCommand()
        cmd.CommandText = SQL
        cmd.CommandType = CommandType.Text
        cmd.Connection = sharedVars.sqlConnection1
        cmd.Parameters.AddWithValue("@userName", Environment.UserName)

        Dim reader As SQLiteDataReader
        reader = cmd.ExecuteReader

        ' The clear runs after the query has executed, so a user with no saved searches ends up
        ' with an empty token list.
        SearchTxtBxNew.Tokens.Clear()
        If reader.HasRows = True Then
            While reader.Read
                SearchTxtBxNew.Tokens.Add(New EditToken(reader.GetValue(0)))
            End While
        End If
        reader.Close()
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Lets the Revit command go ahead and only starts vCounterTimer. The open-view refresh is done
    ''' later, in viewCounterTick, not inside this handler.
    ''' </summary>
    Public Function OnCommandCloseHiddenWindows(sender As Object, args As Autodesk.Revit.UI.Events.BeforeExecutedEventArgs)
        Try
            args.Cancel = False
            vCounterTimer.Start()

        Catch ex As Exception
            sharedVars.TD_ErrorReport(ex)
        End Try
    End Function

    Private Sub buildtopSelectorCombo()
        Dim ACtree As DevComponents.AdvTree.AdvTree = Nothing
        ' If reading the shared combo's tree throws, the ComboTree hosted in TopSelector becomes
        ' the shared combo. quickSelectorChanged is attached only on that path, so a rebuild does
        ' not attach it again.
        Try
            ACtree = sharedVars.sharedTopCBbutton.AdvTree
        Catch ex As Exception
            Dim scbC As ComboTree = TopSelector.Child
            sharedVars.sharedTopCBbutton = scbC
            ACtree = sharedVars.sharedTopCBbutton.AdvTree

            AddHandler sharedVars.sharedTopCBbutton.SelectedIndexChanged, AddressOf quickSelectorChanged
        End Try

        ACtree.ExpandButtonType = eExpandButtonType.Rectangle
        Try
            ' Clearing first stops a rebuild from stacking a second copy of every root. A failure
            ' here is reported, but building still continues.
            ACtree.Nodes.Clear()
        Catch ex As Exception
            sharedVars.TD_ErrorReport(ex)
        End Try

        ' The roots' Tag is "True" for "Show All" and "False" for the category roots. Every leaf
        ' added below gets "True".
        Dim node1 As New Node()
        node1.Name = "Show All Root"
        node1.Text = "Show All"
        node1.Tag = "True"
        node1.DragDropEnabled = False
        node1.Editable = False
        node1.Visible = True
        sharedVars.sharedTopCBbutton.Nodes.Add(node1)

        Dim nodeDIS As New Node()
        nodeDIS.Name = "Discipline Root"
        nodeDIS.Text = "Discipline"
        nodeDIS.Tag = "False"
        nodeDIS.DragDropEnabled = False
        nodeDIS.Editable = False
        nodeDIS.Visible = True
        sharedVars.sharedTopCBbutton.Nodes.Add(nodeDIS)

        Dim phaseROOT As New Node()
        phaseROOT.Name = "Phase Root"
        phaseROOT.Text = "Phase"
        phaseROOT.Tag = "False"
        phaseROOT.DragDropEnabled = False
        phaseROOT.Editable = False
        phaseROOT.Visible = True
        sharedVars.sharedTopCBbutton.Nodes.Add(phaseROOT)

        Dim nodeViewsSheets As New Node()
        nodeViewsSheets.Name = "Sheet Root"
        nodeViewsSheets.Text = "Views on Sheets"
        nodeViewsSheets.Tag = "False"
        nodeViewsSheets.DragDropEnabled = False
        nodeViewsSheets.Editable = False
        nodeViewsSheets.Visible = True
        sharedVars.sharedTopCBbutton.Nodes.Add(nodeViewsSheets)

        Dim nodeTemplates As New Node()
        nodeTemplates.Name = "Template Root"
        nodeTemplates.Text = "Templates"
        nodeTemplates.Tag = "False"
        nodeTemplates.DragDropEnabled = False
        nodeTemplates.Editable = False
        nodeTemplates.Visible = True
        sharedVars.sharedTopCBbutton.Nodes.Add(nodeTemplates)


        PB_DisSubNode(nodeTemplates, "No Template Assigned", False)
        PB_DisSubNode(nodeTemplates, "Plans", False)
        PB_DisSubNode(nodeTemplates, "Elevations / Sections", False)
        PB_DisSubNode(nodeTemplates, "3D Views", False)

        ' The lookup finds the template groups just added, by Name. PB_DisSubNode sets Name to the
        ' label text, and this lookup relies on that.
        Dim planSubNode As Node = ACtree.FindNodeByName("Plans")
        PB_addTemplateSubNodes(planSubNode, "plan")

        Dim elevSubNode As Node = ACtree.FindNodeByName("Elevations / Sections")
        PB_addTemplateSubNodes(elevSubNode, "elevations")

        Dim d3SubNode As Node = ACtree.FindNodeByName("3D Views")
        PB_addTemplateSubNodes(d3SubNode, "3d")

        PB_DisSubNode(nodeDIS, "Architectural", False)
        PB_DisSubNode(nodeDIS, "Structural", False)
        PB_DisSubNode(nodeDIS, "Mechanical", False)
        PB_DisSubNode(nodeDIS, "Electrical", False)
        PB_DisSubNode(nodeDIS, "Plumbing", False)
        PB_DisSubNode(nodeDIS, "Coordination", False)

        PB_DisSubNode(nodeViewsSheets, "Views Placed on Sheets", False)
        PB_DisSubNode(nodeViewsSheets, "Views NOT Placed on Sheets", False)

        ' PB_getPhaseNames returns Nothing when the document has no phases. The For Each then
        ' throws, and the empty Catch leaves the Phase root with no children.
        Try
            For Each ph As String In CType(PB_getPhaseNames(), String())
                PB_DisSubNode(phaseROOT, ph, False)
            Next

        Catch ex As Exception
        End Try


        ' Selects index 0 and collapses the tree so that only the roots show when the combo opens.
        sharedVars.sharedTopCBbutton.SelectedIndex = 0
        sharedVars.sharedTopCBbutton.ButtonDropDown.Visible = True
        sharedVars.sharedTopCBbutton.Dock = System.Windows.Forms.DockStyle.Fill
        sharedVars.sharedTopCBbutton.AdvTree.CollapseAll()
    End Sub
    ''' <summary>
    ''' Grows the array by one element per phase with ReDim Preserve, in collector order. The result
    ''' is Nothing rather than an empty array when no phases exist.
    ''' </summary>
    Private Function PB_getPhaseNames()
        Dim phasesLst() As String = Nothing
        Dim c As Integer = 0
        Dim mcollector = New FilteredElementCollector(uiApp.ActiveUIDocument.Document)
        mcollector.OfClass(GetType(Phase))
        For Each phs As Phase In mcollector
            ReDim Preserve phasesLst(c)
            phasesLst(c) = phs.Name
            c += 1
        Next
        Return phasesLst
    End Function

    ''' <summary>
    ''' Adds one leaf whose Name and Text both equal name, with Tag "True".
    ''' </summary>
    Private Sub PB_DisSubNode(node As Node, name As String, CMS As Boolean)
        Dim sNode As New Node()
        sNode.Name = name
        sNode.Text = name
        sNode.Tag = "True"
        sNode.DragDropEnabled = False
        sNode.Editable = False
        sNode.Visible = True
        node.Nodes.Add(sNode)
    End Sub

    ''' <summary>
    ''' The type key chooses the view class: "plan" gives ViewPlan, "elevations" gives ViewSection
    ''' and "3d" gives View3D. Only views flagged as templates become leaves under n, labelled with
    ''' the view name.
    ''' </summary>
    Private Sub PB_addTemplateSubNodes(n As Node, type As String)
        Dim fecV = New FilteredElementCollector(uiApp.ActiveUIDocument.Document)
        If type = "plan" Then
            fecV.OfClass(GetType(ViewPlan))
        ElseIf type = "elevations" Then
            fecV.OfClass(GetType(ViewSection))
        ElseIf type = "3d" Then
            fecV.OfClass(GetType(View3D))
        End If

        For Each v As View In fecV
            If v.IsTemplate Then
                Dim sNode As New Node()
                sNode.Name = v.Name
                sNode.Text = v.Name
                sNode.Tag = "True"
                sNode.DragDropEnabled = False
                sNode.Editable = False
                sNode.Visible = True
                n.Nodes.Add(sNode)
            End If
        Next


    End Sub
#End Region
#Region "<< CMS METHODS >>"

    Private Sub myFavClear(sender As Object, e As EventArgs)
        With favTab
            Try
                ' The tab tag and tree are emptied before the stored favourites are touched, so the
                ' panel is cleared even if that step fails.
                .Tag = ""
                Dim WinFormsHost As System.Windows.Forms.Integration.WindowsFormsHost = .Content
                Dim ui As DevComponents.AdvTree.AdvTree = DirectCast(WinFormsHost.Child, DevComponents.AdvTree.AdvTree)
                ui.Nodes.Clear()
                'now also delete this user's favourites from the store the favourites tab reads.
                If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\favourites.xml") Then

                    'load favXML
                    Dim favDoc As New XmlDocument
                    favDoc.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\favourites.xml")
                    Dim favResult As XElement = Nothing
                    Dim favResultString As String = ""
                    ' Each child of the last top-level node holds one family ID, removed through the
                    ' service as cms_removeFamtoFav does; the returned list replaces the cache file.
                    For Each n As XmlNode In favDoc.LastChild.ChildNodes
                        ' Each call passes the activation key without dashes, the version and the
                        ' lower-cased user name. When it returns True, the returned XElement
                        ' overwrites the cache file. The loop walks favDoc, which is already in
                        ' memory, so overwriting the file does not change what is iterated.
                        If getNewService.deleteFavourites(FBLicInfo.ActivationKey.Replace("-", ""), revitVer, Environment.UserName.ToLower, n.InnerText, favResult, favResultString) Then
                            favResult.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\favourites.xml")
                        End If
                    Next
                Else
                    ' Without a cache file, this user's favourites are removed from the local
                    ' SQLite Favourites table instead.
                    Dim oCmd As New SQLiteCommand("DELETE FROM [Favourites] WHERE UserName = @UserName", sqlConnection1)
                    oCmd.Parameters.AddWithValue("@UserName", Environment.UserName)
                    oCmd.ExecuteNonQuery()
                End If
            Catch ex As Exception
                sharedVars.TD_ErrorReport(ex)
            End Try
        End With
    End Sub

    Private Sub CMS_AddToMyFav(sender As Object, e As EventArgs)
        MsgBox("here")
        ' Shows the right-clicked node's tag and the project's view count. Any error here is
        ' reported, and the schema step below still runs because it sits outside the Try.
        Try

            Dim n As DevComponents.WPF.Controls.AdvTreeNode = pNodeRMC

            MsgBox(n.Tag.ToString)

            Dim FEC = New FilteredElementCollector(uiApp.ActiveUIDocument.Document)
            FEC.OfClass(GetType(View))
            MsgBox(FEC.Count.ToString & " Views in Project")
        Catch ex As Exception
            sharedVars.TD_ErrorReport(ex)
        End Try

        Dim schemaGuid1 As New Guid("0f003a81-4b7f-42cf-a49b-26985a4cef07")
        ' Schema.Lookup returns null when no schema with this GUID is registered in the session.
        ' The result is passed on as it is.
        Dim pbiSchema As Autodesk.Revit.DB.ExtensibleStorage.Schema = Autodesk.Revit.DB.ExtensibleStorage.Schema.Lookup(schemaGuid1)

        dataStore.getDataFromPI("c:\temp\mivetro_tabData.xml", uiApp.ActiveUIDocument.Document, pbiSchema)

    End Sub
#End Region
    Private Sub viewCounterTick(ByVal sender As Object, ByVal e As EventArgs)
        ' Stopping first makes one Start produce one refresh. The button then shows how many UI
        ' views are open before the tree nodes are restyled.
        vCounterTimer.Stop()
        sharedVars.sharedopenViewbutton.Text = uiApp.ActiveUIDocument.GetOpenUIViews.Count.ToString
        formatViewNodes()
    End Sub


    Public Sub openViewbtnTxtChanged(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Reads the open views and the active view ID once. It then visits every tab except "Start
    ''' Tab" that has content, treating that content as a WPF AdvTree. Only the descendants of each
    ''' top-level node are styled, because the walker iterates child items.
    ''' </summary>
    Private Sub formatViewNodes()
        'Determine if the ViewNodes need a Radio button updated ---- 
        'get a the list of open views from Revit
        Dim lst As List(Of UIView) = uiApp.ActiveUIDocument.GetOpenUIViews()

        'get the id of the active view
        Dim activeViewID As String = uiApp.ActiveUIDocument.ActiveView.Id.ToString

        For Each UI_Tab As DevComponents.WpfEditors.SuperTabItem In sharedVars.SharedTabCtrl.Items
            If UI_Tab.Header <> "Start Tab" Then
                If UI_Tab.HasContent Then
                    Dim ui As DevComponents.WPF.Controls.AdvTree = UI_Tab.Content
                    Dim trCnode As DevComponents.WPF.Controls.AdvTreeNode = Nothing
                    For Each tCnode As DevComponents.WPF.Controls.AdvTreeNode In ui.Items
                        trCnode = tCnode
                        seachCNodesForImageSource(trCnode, lst, activeViewID)
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' A child with a Tag is treated as a view: the Tag's text is an integer element ID. The radio
    ''' image is checked if any open UI view has that ID and unchecked otherwise.
    ''' </summary>
    Private Sub seachCNodesForImageSource(n As DevComponents.WPF.Controls.AdvTreeNode, lst As List(Of UIView), activeViewID As String)
        For Each cNode As DevComponents.WPF.Controls.AdvTreeNode In n.Items
            Dim myMatch As Boolean
            'does this UI Tree node match an OverView and assign ImageSource accordingly
            If cNode.Tag IsNot Nothing Then
                myMatch = False
                Dim TreeNodeElementID As New ElementId(Convert.ToInt32(cNode.Tag))
                ' nodeEltView is Nothing when the element is not a View. The parameter read below
                ' then throws inside its Try and the italic step is skipped.
                Dim nodeEltView = TryCast(uiApp.ActiveUIDocument.Document.GetElement(TreeNodeElementID), Autodesk.Revit.DB.View)

                ' For tag "312" and open views 200 and 312, the first pass sets unchecked, the
                ' second sets checked and marks the match, and later views are ignored.
                For Each uIView As UIView In lst
                    If Not myMatch Then
                        If uIView.ViewId.ToString = cNode.Tag.ToString Then
                            cNode.ImageSource = BmpImageSource("FBR2.ui_radio_button.png")
                            myMatch = True
                        Else
                            cNode.ImageSource = BmpImageSource("FBR2.ui_radio_button_uncheck.png")
                        End If
                    End If
                Next
                ' This covers an empty open-view list, where the loop never runs.
                If Not myMatch Then cNode.ImageSource = BmpImageSource("FBR2.ui_radio_button_uncheck.png")

                'Set bold and Italic if Needed
                Try
                    ' A non-empty VIEW_DEPENDENCY value makes the node italic. Nothing here resets
                    ' italic, so the style stays once it is set.
                    If Not (nodeEltView.Parameter(BuiltInParameter.VIEW_DEPENDENCY).AsString = "") Then
                        cNode.FontStyle = System.Windows.FontStyles.Italic
                    End If
                Catch ex As Exception
                End Try
                ' Only the node whose tag equals the active view's ID is bold; on each pass every
                ' other tagged node is reset to normal weight.
                If cNode.Tag.ToString = activeViewID Then
                    cNode.FontWeight = System.Windows.FontWeights.Bold
                Else
                    cNode.FontWeight = System.Windows.FontWeights.Normal
                End If


            End If
            ' The walk recurses into children whether or not this node had a tag, so untagged
            ' grouping nodes are still traversed.
            If cNode.HasItems Then
                seachCNodesForImageSource(cNode, lst, activeViewID)
            End If
        Next
    End Sub

    Public Sub ViewActivateing(sender As Object, args As Autodesk.Revit.UI.Events.ViewActivatingEventArgs)
        Try
            ' Compares document paths to detect a switch between documents. Two unsaved documents
            ' both have an empty PathName, so switching between them does not change the tab.
            If args.NewActiveView.Document.PathName <> args.CurrentActiveView.Document.PathName Then
                If sharedVars.SharedTabCtrl.SelectedIndex = 0 Then
                    'go to the first tab
                    sharedVars.SharedTabCtrl.SelectedIndex = 1
                End If
            End If
        Catch ex As Exception
            sharedVars.TD_ErrorReport(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the window-enumeration callback shape, where True continues and False stops. Windows
    ''' with no title are skipped. The first window titled exactly "Project Browser" shows its title
    ''' and stops the enumeration.
    ''' </summary>
    Public Function EnumWindowsProc(hwnd As Integer, lParam As Integer) As Boolean
        ' Titles are read into a buffer whose size is passed as sb.Capacity.
        Dim sb As New StringBuilder(256)
        Dim res As Integer = User32.GetWindowText(hwnd, sb, sb.Capacity)
        Dim strTitle As String = sb.ToString

        If strTitle.Length = 0 Then Return True

        If strTitle = "Project Browser" Then
            MsgBox(strTitle)
        Else
            Return True
        End If
        Return False
    End Function

    Sub addcustomTab(tabName As String, tabTag As String)
        ' The new tab takes the given header and tag and is appended after the existing tabs.
        Dim newSTabItem As New DevComponents.WpfEditors.SuperTabItem With {.Header = tabName, .Tag = tabTag}

        Dim h As New System.Windows.Input.MouseButtonEventHandler(AddressOf tabMousedown)
        ' PreviewMouseLeftButtonDown tunnels, so tabMousedown runs before the tab itself handles
        ' the click.
        AddHandler newSTabItem.PreviewMouseLeftButtonDown, h

        sharedVars.SharedTabCtrl.Items.Add(newSTabItem)

    End Sub

    Private Sub favTabDropped(sender As Object, e As System.Windows.DragEventArgs)

    End Sub
    Private Sub tabMousedown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
    End Sub
    Private Sub OVTabClosed(sender As Object, e As System.Windows.RoutedEventArgs)
        ' The closed tab comes from OriginalSource and is removed from tabControl through the
        ' library's RemoveItem extension.
        Dim closedTab As DevComponents.WpfEditors.SuperTabItem = e.OriginalSource
        DevComponents.WPF.Controls.ItemsControlExtensions.RemoveItem(tabControl, closedTab)
        Return
    End Sub
    Private Sub searchTabClosed()
        ' Closing the search tab empties the search box text.
        SearchTxtBxNew.Text = ""
    End Sub

End Class
