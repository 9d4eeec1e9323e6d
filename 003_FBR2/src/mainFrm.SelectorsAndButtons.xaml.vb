' Event handlers for a WPF page hosted in Revit. Sheet nodes in a tree are filled, on expansion,
' with the views placed on each sheet. Clicking a view node selects that view in the model, and
' when the click lands on the node's image it also opens or closes the view. The group selector
' combo tree is rebuilt and the chosen group is saved to My.Settings before the palette refreshes.
' Five search toggles each flip a saved flag, swap between a plain and a "Sel" image and rerun the
' search. The manager and about routines pass an ordered list of values to an external runner,
' then relocate the database, refresh its local cache copy and reopen the connection.
Imports System.Windows
Imports DevComponents.WPF.Controls
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports Forms = System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevComponents.DotNetBar
Imports FBR2.passBackInfo
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports System.ComponentModel
Imports System.IO

Partial Public Class mainFrm
    Inherits System.Windows.Controls.Page

#Region "Sound And Sheets Nodes"
    ''' <summary>
    ''' Runs each time a sheet node expands. The Tag holds the sheet's element id as a string, so
    ''' "12345" becomes ElementId(12345). The old children are cleared first, so repeated expansions
    ''' rebuild the list rather than duplicate it.
    ''' </summary>
    Public Sub SheetNodeExpanded(sender As Object, e As RoutedEventArgs)
        Dim asender As AdvTreeNode = sender

        asender.Items.Clear()
        Dim Eid As New ElementId(Convert.ToInt32(asender.Tag))

        Dim bsheet As ViewSheet = TryCast(uiApp.ActiveUIDocument.Document.GetElement(Eid), ViewSheet)
        ' GetAllPlacedViews returns the ids of views placed on the sheet. When it is empty the
        ' node is left with no children, but the sort below still runs.
        Dim sampleNames As ISet(Of ElementId) = bsheet.GetAllPlacedViews
        If sampleNames.Count > 0 Then
            For Each ES As ElementId In sampleNames
                Dim v As Autodesk.Revit.DB.View = TryCast(uiApp.ActiveUIDocument.Document.GetElement(ES), Autodesk.Revit.DB.View)

                Dim newNode As New DevComponents.WPF.Controls.AdvTreeNode
                newNode.Header = v.Name
                ' The view id is stored as a string so NodeSelected and openCloseViews can parse
                ' it back with Convert.ToInt32.
                newNode.Tag = v.Id.ToString
                newNode.ImageSource = getNodeImage(newNode)
                newNode.ContextMenu = CMS_Favorites
                newNode.IsExpanded = True
                newNode.AllowDrop = True
                newNode.FontSize = My.Settings.font_ViewNode.Size
                newNode.FontFamily = New System.Windows.Media.FontFamily(My.Settings.font_ViewNode.Name)
                newNode.FontStyle = getFontStyle(My.Settings.font_ViewNode.Style)
                newNode.FontWeight = getFontWeight(My.Settings.font_ViewNode.Style)
                ' The foreground is built from the saved ARGB colour, so a settings change applies
                ' only to nodes created after it.
                newNode.Foreground = New SolidColorBrush(System.Windows.Media.Color.FromArgb(My.Settings.color_ViewNode.A, My.Settings.color_ViewNode.R, My.Settings.color_ViewNode.G, My.Settings.color_ViewNode.B))

                ' Right-button preview records the node for the context menu, double-click goes to
                ' Nodemousedown, and left-button preview selects the view.
                AddHandler newNode.PreviewMouseRightButtonDown, AddressOf Me.NodeSelectedRMC
                AddHandler newNode.MouseDoubleClick, AddressOf Me.Nodemousedown
                AddHandler newNode.PreviewMouseLeftButtonDown, AddressOf Me.NodeSelected

                asender.Items.Add(newNode)
            Next

        End If
        ' Sorting by the Header property orders child views alphabetically by name, whatever order
        ' the sheet returned them in.
        asender.Items.SortDescriptions.Clear()
        asender.Items.SortDescriptions.Add(New System.ComponentModel.SortDescription("Header", System.ComponentModel.ListSortDirection.Ascending))

    End Sub

    ''' <summary>
    ''' pNodeRMC is set before the Try, so the clicked node is recorded even if parsing its Tag
    ''' fails.
    ''' </summary>
    Public Sub NodeSelected(sender As Object, e As MouseButtonEventArgs)

        pNodeRMC = sender
        Try
            Dim asender As AdvTreeNode = sender
            Dim Eid As New ElementId(Convert.ToInt32(asender.Tag))
            uiApp.ActiveUIDocument.Selection.GetElementIds.Clear()
            Dim selElem As New List(Of ElementId)
            selElem.Add(Eid)

            ' SetElementIds replaces the Revit selection with the single view id taken from the
            ' node's Tag.
            uiApp.ActiveUIDocument.Selection.SetElementIds(selElem)
            Dim TheImage As System.Windows.Controls.Image = Nothing
            ' OriginalSource is the innermost element clicked. Only a click on the node's icon
            ' image toggles the view; a click on the text just selects it.
            TheImage = TryCast(e.OriginalSource, System.Windows.Controls.Image)

            If Not TheImage Is Nothing Then
                openCloseViews(pNodeRMC)

            End If
        Catch ex As Exception
            TD_ErrorReport(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles a view. If the view is among the open UI views it is closed; otherwise it becomes
    ''' the active view, which opens it.
    ''' </summary>
    Private Sub openCloseViews(n As AdvTreeNode)
        Try

            ' Revit cannot be left with no open views. So when exactly one view is open and it is
            ' this node's view (for example, active id "345" and Tag "345"), the close is refused.
            If uiApp.ActiveUIDocument.GetOpenUIViews.Count = 1 Then

                ' This is a string comparison between the active view id's text and the Tag, which
                ' both hold the same integer text.
                If uiApp.ActiveUIDocument.ActiveView.Id.ToString = n.Tag Then
                    MsgBox("Can not close the only open view.")
                    Exit Sub
                End If

            End If

            Dim Eid As New ElementId(Convert.ToInt32(n.Tag))
            Dim v As Autodesk.Revit.DB.View = TryCast(uiApp.ActiveUIDocument.Document.GetElement(Eid), Autodesk.Revit.DB.View)

            Dim ols As IList(Of UIView) = uiApp.ActiveUIDocument.GetOpenUIViews
            Dim ov As UIView = Nothing
            Dim blnClose As Boolean = False
            For Each UIV As UIView In ols
                ' Only the first matching UIView is closed; blnClose then stops the view from
                ' being re-activated below.
                If UIV.ViewId = v.Id Then
                    blnClose = True
                    UIV.Close()
                    Exit For

                End If
            Next

            If Not blnClose Then
                uiApp.ActiveUIDocument.ActiveView = v
            End If
        Catch ex As Exception
            TD_ErrorReport(ex)
        End Try
    End Sub

    Public Sub NodeSelected2(sender As Object, e As Forms.MouseEventArgs)
        Dim asender As DevComponents.AdvTree.Node = sender
        Try


            ' A node with an empty Tag is ignored. Otherwise the node's left and right pixel
            ' bounds are shown.
            If Not asender.Tag = "" Then
                Dim rec As System.Drawing.Rectangle = asender.Bounds
                MsgBox(rec.Left.ToString + " : " + rec.Right.ToString)
            End If
        Catch ex As Exception
            TD_ErrorReport(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only records the right-clicked node, so the context menu's actions know which node they
    ''' apply to.
    ''' </summary>
    Public Sub NodeSelectedRMC(sender As Object, e As MouseButtonEventArgs)
        pNodeRMC = sender


    End Sub

#End Region

#Region "Shared Group Code (Selectors, Searchbar etc)"

#Region "Group Buttons (Selector, Search, Clear etc)"
    ''' <summary>
    ''' Stores the selected node's Text for the palette and its Name in settings. Name is the key
    ''' rebuilduserGroupSelctor uses to restore the selection.
    ''' </summary>
    Private Sub quickSelectorChanged(sender As System.Object, e As System.EventArgs)
        Try
            Dim qs As DevComponents.DotNetBar.Controls.ComboTree = sender


            Dim t As DevComponents.AdvTree.Node = qs.SelectedNode


            selectedGroupName = t.Text
            My.Settings.sGroupSelected = t.Name

            My.Settings.Save()

        Catch ex As Exception
        End Try

        ' This sits outside the Try, so the palette refreshes even when reading the selected node
        ' failed, for example when SelectedNode is Nothing.
        refreshFBPalette()


    End Sub
    Private Sub popUpOpening(sender As System.Object, e As System.EventArgs)
        ' The rebuild first restores the saved selection, and the next line then overrides it with
        ' the first child of the first root node. With no nodes, that override fails silently and
        ' the rebuilt selection stays.
        rebuilduserGroupSelctor(TopSelectorCBTree, False)
        Try
            TopSelectorCBTree.SelectedNode = TopSelectorCBTree.Nodes(0).Nodes(0)
        Catch ex As Exception
        End Try


    End Sub


    Public Sub topbarLocChanged(sender As Object, args As System.EventArgs)


    End Sub
    ''' <summary>
    ''' Clears and rebuilds the selector tree, then chooses a node. With fromFM, the first child of
    ''' the first root is chosen; otherwise the node whose Name matches the saved sGroupSelected is
    ''' chosen, falling back to that first child when no match is found.
    ''' </summary>
    Private Sub rebuilduserGroupSelctor(ct As DevComponents.DotNetBar.Controls.ComboTree, ByVal fromFM As Boolean)

        Try
            Dim lineStyle As New DevComponents.AdvTree.NodeConnector
            lineStyle.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            lineStyle.LineColor = System.Drawing.Color.Black
            lineStyle.LineWidth = 1
            ct.AdvTree.NodesConnector = lineStyle
            ct.AdvTree.Nodes.Clear()
            ' The backslash separator defines how node paths in this tree are joined.
            ct.AdvTree.PathSeparator = "\"

            ' This is called after the tree is cleared and before the selection code, which relies
            ' on nodes existing at Nodes(0).Nodes(0).
            BuildGroupSelectorForUser()


            My.Settings.Save()
            ct.SelectedIndex = 0
            ct.ButtonDropDown.Visible = True
            ct.AdvTree.ExpandAll()
            Logger("rebuildgroupsel started", True, True)
            ' Selection errors are logged in this inner Try, so a tree with no children still
            ' finishes the rebuild steps above.
            Try
                If fromFM Then
                    ct.SelectedNode = ct.Nodes(0).Nodes(0)
                Else


                    Dim sNode As DevComponents.AdvTree.Node = Nothing
                    sNode = ct.AdvTree.FindNodeByName(My.Settings.sGroupSelected)
                    If sNode Is Nothing Then
                        Logger("selected node = nothing. ", True, True)
                        ct.SelectedNode = ct.Nodes(0).Nodes(0)
                    Else
                        Logger("sel node = > " & sNode.Text, True, True)
                        ct.SelectedNode = sNode
                    End If
                End If
            Catch ex As Exception
                Logger(ex.Message.ToString + vbNewLine + ex.StackTrace.ToString, True, True)

            End Try

        Catch ex As Exception
            Logger(ex.StackTrace.ToString, True, True)

        End Try

    End Sub
#End Region

#End Region

#Region "Common Revit Functions"


    ''' <summary>
    ''' Sets the starting image of each of the five search toggle buttons from its saved flag. The
    ''' "Sel" variant shows that the flag is on.
    ''' </summary>
    Private Sub mainFrm_Initialized(sender As Object, e As System.EventArgs) Handles Me.Initialized

        Dim brush As New ImageBrush

        If Not My.Settings.bSearchFamName Then
            brush.ImageSource = BmpImageSource("FBR2.Fam32_32.png")
        Else
            brush.ImageSource = BmpImageSource("FBR2.Fam32_32Sel.png")
        End If
        ' Each button gets its own new ImageBrush, and its Content is cleared so only the image
        ' shows.
        btn_famName.Background = brush
        btn_famName.Content = ""

        brush = New ImageBrush
        If Not My.Settings.bSearchFamTypeName Then
            brush.ImageSource = BmpImageSource("FBR2.famTypes.png")
        Else
            brush.ImageSource = BmpImageSource("FBR2.famTypesSel.png")
        End If
        btn_FamType.Background = brush
        btn_FamType.Content = ""

        brush = New ImageBrush
        If Not My.Settings.bSearchCat Then
            brush.ImageSource = BmpImageSource("FBR2.Cat.png")
        Else
            brush.ImageSource = BmpImageSource("FBR2.CatSel.png")
        End If
        btn_FamCat.Background = brush
        btn_FamCat.Content = ""

        brush = New ImageBrush
        If Not My.Settings.bSearchparm Then
            brush.ImageSource = BmpImageSource("FBR2.Parm.png")
        Else
            brush.ImageSource = BmpImageSource("FBR2.ParmSel.png")
        End If
        btn_FamParm.Background = brush
        btn_FamParm.Content = ""

        brush = New ImageBrush
        If Not My.Settings.bSearchTags Then
            brush.ImageSource = BmpImageSource("FBR2.Tag.png")
        Else
            brush.ImageSource = BmpImageSource("FBR2.TagSel.png")
        End If
        btn_FamTag.Background = brush
        btn_FamTag.Content = ""


    End Sub


#End Region

#Region "Shared Group Code (Selectors, Searchbar etc)"
    ''' <summary>
    ''' Saves the filter state and reruns the search with it.
    ''' </summary>
    Private Sub FilterCheckBox_CheckedChanged(sender As Object, e As DevComponents.DotNetBar.CheckBoxChangeEventArgs)
        Dim cbox As DevComponents.DotNetBar.CheckBoxItem = sender
        My.Settings.bSearchFilterOn = cbox.Checked
        My.Settings.Save()
        searchHasChanged()
    End Sub

    ''' <summary>
    ''' This and the four handlers after it follow one pattern: flip the saved flag, swap to the
    ''' matching image, save settings, then call searchHasChanged so the search reruns with the new
    ''' flag.
    ''' </summary>
    Private Sub famNameBtn_Click(sender As Object, args As EventArgs)
        Dim btn As DevComponents.DotNetBar.ButtonItem = sender
        If Not My.Settings.bSearchFamName Then
            My.Settings.bSearchFamName = True
            btn.Image = My.Resources.Fam32_32Sel
        Else
            My.Settings.bSearchFamName = False
            btn.Image = My.Resources.Fam32_32
        End If
        My.Settings.Save()
        searchHasChanged()
    End Sub

    Private Sub famTypeNameBtn_Click(sender As Object, args As EventArgs)
        Dim btn As DevComponents.DotNetBar.ButtonItem = sender
        If Not My.Settings.bSearchFamTypeName Then
            My.Settings.bSearchFamTypeName = True
            btn.Image = My.Resources.famTypesSel
        Else
            My.Settings.bSearchFamTypeName = False
            btn.Image = My.Resources.famTypes
        End If
        My.Settings.Save()
        searchHasChanged()
    End Sub
    Private Sub famCatBtn_Click(sender As Object, args As EventArgs)
        Dim btn As DevComponents.DotNetBar.ButtonItem = sender
        If Not My.Settings.bSearchCat Then
            My.Settings.bSearchCat = True
            btn.Image = My.Resources.CatSel
        Else
            My.Settings.bSearchCat = False
            btn.Image = My.Resources.Cat
        End If
        My.Settings.Save()
        searchHasChanged()
    End Sub
    Private Sub famParBtn_Click(sender As Object, args As EventArgs)
        Dim btn As DevComponents.DotNetBar.ButtonItem = sender
        If Not My.Settings.bSearchparm Then
            My.Settings.bSearchparm = True
            btn.Image = My.Resources.ParmSel
        Else
            My.Settings.bSearchparm = False
            btn.Image = My.Resources.Parm
        End If
        My.Settings.Save()
        searchHasChanged()
    End Sub

    Private Sub famTagBtn_Click(sender As Object, args As EventArgs)
        Dim btn As DevComponents.DotNetBar.ButtonItem = sender
        If Not My.Settings.bSearchTags Then
            My.Settings.bSearchTags = True
            btn.Image = My.Resources.TagSel
        Else
            My.Settings.bSearchTags = False
            btn.Image = My.Resources.Tag
        End If
        My.Settings.Save()
        searchHasChanged()
    End Sub

    Private Sub helpBtn_Click(sender As Object, args As EventArgs)
        ' Opens the help page through the shell's default handler for the address.
        System.Diagnostics.Process.Start("http://www.help-portal.example/Family_Browser:Home")


    End Sub
    Private Sub requestsBtn_Click(sender As Object, e As EventArgs)


    End Sub

    Private Sub settingsBtn_Click(sender As Object, args As EventArgs)
        runFBManager()
    End Sub

    ''' <summary>
    ''' Opens the manager, but not while DBLoc points at the local cache folder. After that it
    ''' refreshes cloud settings, the database location, the cache copy and the connection.
    ''' </summary>
    Private Sub runFBManager()
        Logger("FB Manager Button Clicked", True, True)
        Try
            ' This is an exact string match against "<roaming AppData>\...\<revitVer>\cache". A
            ' path that differs only by case or a trailing backslash passes the check.
            If DBLoc = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" + revitVer + "\cache" Then

                MsgBox("You are running off a Cached copy of the network Database.  You need to connect to it before opening Family Manager.")

            Else




                ' The entries carry no names, so their order is the contract with
                ' AlraLix.runFromRevit. Keep this order, and keep it the same as in runAbout.
                Dim templist As New List(Of String)
                ' List indexes: 0 ActivationType, 1 DayLeft, 2 IsItPro, 3 LocalVerNo, 4
                ' ServerVerNo, 5 XMLPath, 6 ActivationKey. Then 7 user_Type, 8 isFloating, 9
                ' ComputerID, 10 Registered.
                templist.Add(FBLicInfo.ActivationType)
                templist.Add(FBLicInfo.DayLeft)

                templist.Add(FBLicInfo.IsItPro.ToString)
                templist.Add(FBLicInfo.LocalVerNo)
                templist.Add(FBLicInfo.ServerVerNo)

                templist.Add(FBLicInfo.XMLPath)
                templist.Add(FBLicInfo.ActivationKey)
                Dim isAdmin As String = ""
                Dim user_Type As String = ""
                ' When the user is not found, the runner is never called and the list stops at
                ' seven entries. The settings, location and cache steps still run.
                If doesUserExistInDB(Environment.UserName, isAdmin, user_Type) Then
                    templist.Add(user_Type)
                    templist.Add(isFloating.ToString)
                    templist.Add(FBLicInfo.ComputerID)
                    templist.Add(Registered.ToString)

                    Logger("User Type = " & user_Type, True, True)
                    If user_Type = "Admin" Then
                        ' Admins are let through only when the versioned database file, for
                        ' example FBDB2019.db, exists in DBLoc. They call the runner with False as
                        ' the third argument, while other users pass True.
                        If IO.File.Exists(DBLoc & "\FBDB" + revitVer + ".db") Then
                            Dim a As New AlraLix.runFromRevit
                            Dim pBackL As List(Of String) = a.run(uiApp, templist, False, revitVer)

                            ' Index 10 of the returned list is read. If the runner returns fewer
                            ' than eleven entries, the exception goes to the outer Catch, which
                            ' shows a message and skips the steps after it.
                            If pBackL(10) = "Unregistered" Then

                                Registered = False
                            End If
                        Else
                            MsgBox("Can't find Networked Database.  You need to conenct to it before opening Family Manager.")
                        End If

                    Else
                        Dim a As New AlraLix.runFromRevit
                        Dim pBackL As List(Of String) = a.run(uiApp, templist, True, revitVer)

                        If pBackL(10) = "Unregistered" Then

                            Registered = False
                        End If
                    End If


                End If
                'SAAS Updates - New R2 Styles.
                updateSettingsToCloud()




                'NEW SAAS - GET NEW DB Location
                DBLoc = getDBLocation()
                'copy Dblocation into cache
                If cloudSettings.ByPassDBCopy = "True" Then

                    ' When ByPassDBCopy is exactly "True", the cache is copied only if
                    ' isCacheOutOfDate says so. Any other value copies every time, overwriting the
                    ' cached file.
                    If isCacheOutOfDate() Then
                        IO.File.Copy(DBLoc & "\FBDB" + revitVer + ".db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" + revitVer + "\cache\FBDB" + revitVer + ".db", True)
                        Logger("refreshed Cache DB", True, True)
                    End If
                Else

                    IO.File.Copy(DBLoc & "\FBDB" + revitVer + ".db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" + revitVer + "\cache\FBDB" + revitVer + ".db", True)

                End If

                ' The connection is opened on the network location just obtained, not on the cache
                ' copy.
                openDBConnection(DBLoc)
                'test for readimage
                If getDefaultGlobalValue("Col9", True) = "True" Then

                    ' The Col9 global value must be exactly "True"; any other text turns reading
                    ' local image files off.
                    readLocalImageFile = True
                Else
                    readLocalImageFile = False
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message.ToString + vbNewLine + ex.StackTrace.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Same steps as runFBManager without the cache or user checks. It always calls the runner with
    ''' True, and it copies to the cache only when the database file exists at the new location.
    ''' </summary>
    Private Sub runAbout()
        Dim templist As New List(Of String)
        templist.Add(FBLicInfo.ActivationType)
        templist.Add(FBLicInfo.DayLeft)

        templist.Add(FBLicInfo.IsItPro.ToString)
        templist.Add(FBLicInfo.LocalVerNo)
        templist.Add(FBLicInfo.ServerVerNo)

        templist.Add(FBLicInfo.XMLPath)
        templist.Add(FBLicInfo.ActivationKey)
        Dim isAdmin As String = ""
        Dim user_Type As String = ""
        ' An unknown user gets an empty type, so every entry keeps its index as in runFBManager.
        doesUserExistInDB(Environment.UserName, isAdmin, user_Type)
        templist.Add(user_Type)

        templist.Add(isFloating.ToString)
        templist.Add(FBLicInfo.ComputerID)

        templist.Add(Registered.ToString)
        Dim a As New AlraLix.runFromRevit
        Dim pBackL As List(Of String) = a.run(uiApp, templist, True, revitVer)


        ' Index 10 of the returned list is read here too, so the runner must return at least
        ' eleven entries.
        If pBackL(10) = "Unregistered" Then

            Registered = False
        End If

        'SAAS Updates - New R2 Styles.
        updateSettingsToCloud()

        'NEW SAAS - GET NEW DB Location
        DBLoc = getDBLocation()
        'copy Dblocation into cache
        If IO.File.Exists(DBLoc & "\FBDB" + revitVer + ".db") Then
            IO.File.Copy(DBLoc & "\FBDB" + revitVer + ".db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" + revitVer + "\cache\FBDB" + revitVer + ".db", True)
        Else

        End If

        ' The connection is opened whether or not the cache copy above ran.
        openDBConnection(DBLoc)

        'test for readimage
        If getDefaultGlobalValue("Col9", True) = "True" Then

            readLocalImageFile = True
        Else
            readLocalImageFile = False
        End If

    End Sub
#End Region

#Region "Revit External Calls"
    ''' <summary>
    ''' Runs the database write on a BackgroundWorker so the UI thread is not blocked. No
    ''' RunWorkerCompleted handler is attached, so an exception in the write is held by the worker
    ''' and not shown.
    ''' </summary>
    Private Sub writeActivity(ByVal actID As String, ByVal docName As String, ByVal type As String)
        Dim bw As New BackgroundWorker
        AddHandler bw.DoWork, Sub()

                                  registerActivityInDB(actID, docName, type)

                              End Sub
        bw.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Records a placement as the other activity writers do, with the family last dropped.
    ''' </summary>
    Private Sub registerActivityInDB(ByVal actID As String, ByVal docName As String, ByVal type As String)
        ' If() with two arguments substitutes a new cl_Family when tmpFamCl is Nothing, so the
        ' worker always receives an object.
        worker_DoWork(If(tmpFamCl, New cl_Family), type, actID, docName)
    End Sub
#End Region

    ''' <summary>
    ''' Acts only once per drop: the flag is cleared and the timer stopped before any work, so an
    ''' exception below cannot make the tick repeat.
    ''' </summary>
    Private Sub Tmr_FamdroppedWorkaround_Tick(sender As Object, e As System.EventArgs)
        If famDropped2014 Then
            famDropped2014 = False
            Tmr_FamdroppedWorkaround.Stop()
            Try

                ' Each placement is logged under a fresh GUID, with the active document's path as
                ' the document name.
                Dim pGUID As String = Guid.NewGuid().ToString()
                Dim docName As String = shareduiApp.ActiveUIDocument.Document.PathName
                Dim type As String = "Family Place"
                writeActivity(pGUID, docName, type)

                ' The activity is queued before the placement prompt, so it is recorded even if
                ' the user cancels placement. Any exception from the prompt is caught and dropped.
                shareduiApp.ActiveUIDocument.PromptForFamilyInstancePlacement(fs)


            Catch ex As Exception

            End Try
        End If
    End Sub
End Class
