' Builds the dockable Revit pane page that hosts the family tabs, the group selector tree and the
' per-family context menu. SetupDockablePane registers the page with Revit and keeps the provider
' data in shared state, which DockSizeChanged later reads to size LayoutGrid. The group selector
' is filled from the SQLite connection in three stages: the user's group IDs, then each matching
' user group as a top node, then its Groups rows recursively. The context menu is rebuilt at each
' popup from the node selected in the current tab, and the item handlers read that same selected
' node again when clicked. Favourites go to the service from getNewService when a cached
' favourites file exists, and to the local Favourites table otherwise.
Imports Forms = System.Windows.Forms
Imports System.Drawing
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports System.Timers
Imports Microsoft.Win32
Imports System.Text
Imports DevComponents.WPF.Controls
Imports System.Windows.Threading
Imports QlmLicenseLib
Imports Autodesk.Revit.UI

Partial Public Class mainFrm
    Inherits System.Windows.Controls.Page
    Implements IDockablePaneProvider

    Public uiAppControlled As UIControlledApplication

    Dim fbIconSize As Integer = 85
    Dim pNodeShared As New AdvTreeNode
    Dim boFilterCUrrent As String = ""
    ''' <summary>
    ''' Win32 import that reports whether the window behind a handle is visible.
    ''' </summary>
    Declare Auto Function IsWindowVisible Lib "user32.dll" (ByVal hWnd As IntPtr) As Boolean
    Public uiApp As UIApplication
    Dim currentTab As String = "Default"
    Dim vCounterTimer As New DispatcherTimer
    Dim vsettingsTimer As New DispatcherTimer

    Dim CMS_Favorites As New System.Windows.Controls.ContextMenu
    Dim pNodeRMC As AdvTreeNode
    Dim treeSizedChanged As Integer = 200
    Dim tabWidth As Double
    ''' <summary>
    ''' Filled elsewhere; cms_Opening compares it with "Favourites" to choose between the add and
    ''' remove favourite items.
    ''' </summary>
    Dim selectedGroupID As String
    Dim selectedTabID As String
    ''' <summary>
    ''' Stays Nothing until a tab's family list is assigned.
    ''' </summary>
    Dim currentTabfamNodeLst As List(Of cl_Family) = Nothing

    Dim Tmr_FamdroppedWorkaround As New Forms.Timer
    Dim tmpFamCl As cl_Family

    Friend WithEvents MainPage As mainFrm
    Friend WithEvents LayoutGrid As System.Windows.Controls.Grid
    Friend WithEvents TopSelector As System.Windows.Forms.Integration.WindowsFormsHost
    Friend WithEvents TopSelectorCBTree As DevComponents.DotNetBar.Controls.ComboTree
    Friend WithEvents tabControl As DevComponents.WpfEditors.SuperTabControl
    Friend WithEvents betaTab As DevComponents.WpfEditors.SuperTabItem
    Friend WithEvents grid_Ver As System.Windows.Controls.Grid
    Friend WithEvents licTxBlk As System.Windows.Controls.TextBlock
    Friend WithEvents searchTab As DevComponents.WpfEditors.SuperTabItem
    Friend WithEvents favTab As DevComponents.WpfEditors.SuperTabItem
    Friend WithEvents SearchBar As System.Windows.Forms.Integration.WindowsFormsHost
    Friend WithEvents SearchTxtBxNew As DevComponents.DotNetBar.Controls.TokenEditor
    Friend WithEvents topOptionsBar As DevComponents.WPF.Controls.AdvToolBar
    Friend WithEvents btn_Settings As System.Windows.Controls.Button
    Friend WithEvents btn_Analytics As System.Windows.Controls.Button
    Friend WithEvents btn_About As System.Windows.Controls.Button
    Friend WithEvents btn_Request As System.Windows.Controls.Button
    Friend WithEvents btn_Help As System.Windows.Controls.Button
    Friend WithEvents btn_famName As System.Windows.Controls.Button
    Friend WithEvents btn_FamType As System.Windows.Controls.Button
    Friend WithEvents btn_FamCat As System.Windows.Controls.Button
    Friend WithEvents btn_FamParm As System.Windows.Controls.Button
    Friend WithEvents btn_FamTag As System.Windows.Controls.Button
    Friend WithEvents devExpress_Tokin As DevExpress.Xpf.Editors.ComboBoxEdit
    Friend WithEvents test As DevExpress.Xpf.Editors.TokenComboBoxStyleSettings
    Friend WithEvents tokenEditorBehavior As DevExpress.Xpf.Editors.TokenEditorBehavior


    ''' <summary>
    ''' Revit calls this when the pane is registered. The floating rectangle runs from (100,100) to
    ''' (600,800), so the pane first floats at 500 by 700 and is visible by default.
    ''' </summary>
    Sub SetupDockablePane(data As DockablePaneProviderData) Implements IDockablePaneProvider.SetupDockablePane

        data.FrameworkElement = Me
        data.InitialState = New DockablePaneState
        data.InitialState.DockPosition = DockPosition.Floating
        data.InitialState.SetFloatingRectangle(New Autodesk.Revit.DB.Rectangle(100, 100, 600, 800))
        data.VisibleByDefault = True
        ' Kept so that DockSizeChanged can read the hosting element's width and height later.
        sharedDataFramework = data


        ' Only the floating license mode subscribes to violation events. Other modes never reach
        ' OnFloatingLicenseViolationEvent.
        If isFloating = True Then

            AddHandler floatingLicenseObject.QlmFloatingLicenseViolationEvent, AddressOf OnFloatingLicenseViolationEvent
        End If
    End Sub
    ''' <summary>
    ''' Tells the user about the violation and then turns the license off locally. Automatic
    ''' registration and the validation timer are stopped, Registered is cleared so that the edit
    ''' and reload handlers do nothing, and bPalShown is saved as False.
    ''' </summary>
    Sub OnFloatingLicenseViolationEvent(sender As Object, e As QlmFloatingLicenseViolationEventArgs)


        Dim msg As String = "License violation detected. Status: " & System.Convert.ToString(e.ErrorMessage.ToString() & vbCrLf & e.Status.ToString()) & Environment.NewLine & Environment.NewLine & "Family Browser will now be disabled."
        MessageBox.Show(msg, "Family Browser Floating License Error.", MessageBoxButtons.OK, MessageBoxIcon.Error)

        ' The message has already been shown, so any failure while disabling the license is
        ' ignored rather than raised into the license library's event.
        Try
            floatingLicenseObject.EnableAutomaticRegistration = False
            floatingLicenseObject.ValidationTimerEnabled = False
            Registered = False
            My.Settings.bPalShown = False
            My.Settings.Save()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Resizes LayoutGrid to follow the pane. Revit 2019 uses the raw width and actual height, 2018
    ''' leaves the grid unchanged, and other versions divide by ScreenDPI. For example, a width of
    ''' 600 with ScreenDPI 1.5 gives 400. Failures go to TD_ErrorReport.
    ''' </summary>
    Private Sub DockSizeChanged(sender As Object, e As System.Windows.SizeChangedEventArgs)

        Try

            If revitVer = "2019" Then
                LayoutGrid.Width = sharedDataFramework.FrameworkElement.Width
                LayoutGrid.Height = sharedDataFramework.FrameworkElement.ActualHeight

            ElseIf revitVer = "2018" Then

            Else
                LayoutGrid.Width = sharedDataFramework.FrameworkElement.Width / ScreenDPI
                LayoutGrid.Height = sharedDataFramework.FrameworkElement.ActualHeight / ScreenDPI
            End If


        Catch ex As Exception

            TD_ErrorReport(ex)

        End Try

    End Sub
    ''' <summary>
    ''' After InitializeComponent the named controls exist, so tabControl can be published as
    ''' SharedTabCtrl for code outside this page.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        SharedTabCtrl = tabControl
    End Sub
    ''' <summary>
    ''' Maps a GDI font style to a WPF style. Only a value exactly equal to Italic gives Italic, so
    ''' a combined Bold Or Italic falls through to Normal. Weight is handled separately by
    ''' getFontWeight.
    ''' </summary>
    Private Function getFontStyle(exFS As Drawing.FontStyle) As Windows.FontStyle
        If exFS = Drawing.FontStyle.Italic Then
            Return Windows.FontStyles.Italic
        ElseIf exFS = Drawing.FontStyle.Regular Then
            Return Windows.FontStyles.Normal
        Else
            Return Windows.FontStyles.Normal
        End If
    End Function
    ''' <summary>
    ''' Only a value exactly equal to Bold gives a bold weight. A combined Bold Or Italic does not
    ''' match and returns Normal.
    ''' </summary>
    Private Function getFontWeight(exFS As Drawing.FontStyle) As Windows.FontWeight
        If exFS = Drawing.FontStyle.Bold Then
            Return Windows.FontWeights.Bold
        Else
            Return Windows.FontWeights.Normal
        End If
    End Function
    ''' <summary>
    ''' Fills the group selector for the Windows user. It looks up the user's database ID, collects
    ''' that user's group IDs, then walks every user group in global order and builds each one the
    ''' user belongs to. Any exception shows its stack trace and leaves the tree as far as it was
    ''' built.
    ''' </summary>
    Private Sub BuildGroupSelectorForUser()

        Logger("Building group selector", True, True)
        Try
            ' The tree cleared here is TopSelectorCBTree, while buildCT_GroupSlector adds its
            ' nodes to sharedTopCBbutton.
            TopSelectorCBTree.Nodes.Clear()

            Dim boUserID As String = ""
            Dim userEmail As String = ""
            ' If the user is not found, boUserID stays empty, and the group query below then runs
            ' with an empty ID.
            Dim boUserExists As Boolean = doesUserExistInDB(Environment.UserName, boUserID, userEmail)
            Logger("User Exists = " & boUserExists.ToString & " id = " & boUserID, True, True)

            Dim boCMD As String = "SELECT UserGroupID FROM UserGroupItems WHERE UserID = @UserID ORDER BY UserGroupOrder"
            Logger(boCMD, True, True)
            Dim userGroupID_cmd As New SQLite.SQLiteCommand()
            userGroupID_cmd.CommandText = boCMD
            userGroupID_cmd.CommandType = CommandType.Text
            userGroupID_cmd.Connection = sqlConnection1
            userGroupID_cmd.Parameters.AddWithValue("@UserID", boUserID)
            ' Each row holds one group ID in column 0. The reader is closed once the list is
            ' built, before the next query starts.
            Dim userGroupIDreader As SQLite.SQLiteDataReader = userGroupID_cmd.ExecuteReader()
            Dim allMyGroups As New List(Of String)
            While userGroupIDreader.Read
                allMyGroups.Add(userGroupIDreader.GetString(0))
            End While
            userGroupIDreader.Close()
            Logger("User has " & allMyGroups.Count.ToString & " Groups", True, True)

            ' The display order comes from UserGroups.UserGroupOrder across all groups, not from
            ' the order of the user's memberships.
            boCMD = "SELECT UserGroupID FROM UserGroups ORDER BY UserGroupOrder"

            Dim groupIDs_cmd As New SQLite.SQLiteCommand()
            groupIDs_cmd.CommandText = boCMD
            groupIDs_cmd.CommandType = CommandType.Text
            groupIDs_cmd.Connection = sqlConnection1
            Dim groupIDreader As SQLite.SQLiteDataReader = groupIDs_cmd.ExecuteReader()
            While groupIDreader.Read
                ' Each group row is compared with every membership. If an ID appears twice in
                ' allMyGroups, the group is built twice.
                For Each G In allMyGroups
                    If G = groupIDreader.GetString(0) Then
                        Logger("Group ID => " & G, True, True)
                        ' Runs further queries on the same connection while groupIDreader is still
                        ' open.
                        buildCT_GroupSlector(groupIDreader.GetString(0))
                    End If
                Next
            End While
            groupIDreader.Close()
        Catch ex As Exception
            MsgBox(ex.StackTrace.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Adds one top-level selector node for each UserGroups row that matches the ID. The node tag
    ''' is a list of [id, name, "UserGroup"], and the literal marks it as a top-level user group.
    ''' The tooltip shows the ID and the text shows the name.
    ''' </summary>
    Private Sub buildCT_GroupSlector(guid As String)
        Try
            Dim boCMD As String = "SELECT UserGroupID, UserGroupName, ColMetricImp FROM UserGroups WHERE UserGroupID = @GroupID ORDER BY UserGroupOrder"
            Dim cmd As New SQLite.SQLiteCommand()
            cmd.CommandText = boCMD
            cmd.CommandType = CommandType.Text
            cmd.Connection = sqlConnection1
            cmd.Parameters.AddWithValue("@GroupID", guid)
            Dim dr As SQLite.SQLiteDataReader = cmd.ExecuteReader()
            While dr.Read
                Dim boNode1 As New Node
                Dim nodeitems As New List(Of String)
                nodeitems.Add(dr.GetString(0)) 'index 0 replace with id
                nodeitems.Add(dr.GetString(1))
                nodeitems.Add("UserGroup")
                boNode1.Tag = nodeitems
                boNode1.Tooltip = (boNode1.Tag(0))
                boNode1.Text = (boNode1.Tag(1))
                boNode1.Name = dr.GetString(0)
                ' Top-level user groups cannot be selected. Only the Groups nodes beneath them can
                ' be picked.
                boNode1.Selectable = False
                Dim nodeStyle As New ElementStyle
                nodeStyle.Class = ""
                nodeStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
                nodeStyle.Name = "ElementStyle1"
                nodeStyle.TextColor = System.Drawing.SystemColors.ControlText
                nodeStyle.BackColor = System.Drawing.Color.Beige
                boNode1.Style = nodeStyle
                boNode1.Expanded = True
                sharedTopCBbutton.Nodes.Add(boNode1)
                Logger("Added Group to Selector => " & boNode1.Text, True, True)
                ' Fills the subtree while this reader is still open, so the nested queries share
                ' the connection with it.
                buildCT_GroupSlectorSubNodes(dr.GetString(0), boNode1)
            End While
            dr.Close()
        Catch ex As Exception
            MsgBox(ex.StackTrace.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Adds each Groups row whose GroupPar equals guid as a selectable child of pNode, then
    ''' recurses with that row's ID. The tree depth therefore follows the GroupPar chain in the
    ''' table. Each tag is a list of [id, name, parent id].
    ''' </summary>
    Private Sub buildCT_GroupSlectorSubNodes(guid As String, pNode As Node)
        Try
            'check if this node has children
            Dim boCMD As String = "SELECT GroupID,GroupName,GroupPar FROM Groups WHERE GroupPar = @GroupPar ORDER BY GroupOrder"
            Dim cmd As New SQLite.SQLiteCommand()
            cmd.CommandText = boCMD
            cmd.CommandType = CommandType.Text
            cmd.Connection = sqlConnection1
            cmd.Parameters.AddWithValue("@GroupPar", guid)
            Dim dr As SQLite.SQLiteDataReader = cmd.ExecuteReader()
            If dr.HasRows = True Then
                While dr.Read
                    Dim boNode1 As New Node
                    Dim nodeitems As New List(Of String)
                    nodeitems.Add(dr.GetString(0)) 'index 0 replace with id
                    nodeitems.Add(dr.GetString(1)) 'index 1 replace with name
                    nodeitems.Add(guid) 'index 2 parent id
                    boNode1.Tag = nodeitems
                    boNode1.Tooltip = (boNode1.Tag(0))
                    boNode1.Text = (boNode1.Tag(1))
                    boNode1.Name = dr.GetString(0)
                    boNode1.Selectable = True
                    boNode1.Expanded = True
                    pNode.Nodes.Add(boNode1)
                    buildCT_GroupSlectorSubNodes(dr.GetString(0), boNode1)
                End While
            End If
            ' Each level closes its own reader after all of its children and their subtrees have
            ' been added.
            dr.Close()
        Catch ex As Exception
            MsgBox(ex.StackTrace.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Returns an empty menu. Its items are created only when cms_Opening runs on each Popup.
    ''' </summary>
    Public Function AddContextMenu() As System.Windows.Forms.ContextMenu
        Dim cms As New System.Windows.Forms.ContextMenu
        AddHandler cms.Popup, AddressOf cms_Opening
        Return cms

    End Function

    ''' <summary>
    ''' Rebuilds the menu on every popup so that items do not pile up. The family comes from the
    ''' chain SelectedItem, then the WindowsFormsHost content, then the AdvTree child, then the
    ''' selected node's Tag. If any step fails, for example with no node selected, the exception is
    ''' swallowed and the menu can be left partly built or empty.
    ''' </summary>
    Public Sub cms_Opening(sender As Object, e As EventArgs)
        Try
            Dim boCMS As System.Windows.Forms.ContextMenu = sender
            boCMS.MenuItems.Clear()

            Dim currentsuperTabItem As DevComponents.WpfEditors.SuperTabItem = tabControl.SelectedItem
            Dim currentWFH As Windows.Forms.Integration.WindowsFormsHost = currentsuperTabItem.Content
            Dim boAdvTree As DevComponents.AdvTree.AdvTree = currentWFH.Child
            Dim nodeT1 As DevComponents.AdvTree.Node = boAdvTree.SelectedNode

            Dim currentFamily As cl_Family = nodeT1.Tag

            ' The Favourites tab offers removal, and every other tab offers adding.
            If selectedTabID = "Favourites" Then

                Dim cmsItem1 As New System.Windows.Forms.MenuItem
                cmsItem1.Text = "Remove Family From Favourites"
                AddHandler cmsItem1.Click, AddressOf cms_removeFamtoFav
                boCMS.MenuItems.Add(cmsItem1)
            Else
                Dim cmsItem As New System.Windows.Forms.MenuItem
                cmsItem.Text = "Add Family To Favourites"
                AddHandler cmsItem.Click, AddressOf cms_addFamtoFav
                boCMS.MenuItems.Add(cmsItem)
            End If


            ' add open Family For Editing option
            Dim cmsItemEditFamily As New System.Windows.Forms.MenuItem
            cmsItemEditFamily.Text = "Edit Family"
            AddHandler cmsItemEditFamily.Click, AddressOf cms_editFamily
            boCMS.MenuItems.Add(cmsItemEditFamily)

            Dim cmsItemRLFamily As New System.Windows.Forms.MenuItem
            cmsItemRLFamily.Text = "Reload Family"
            AddHandler cmsItemRLFamily.Click, AddressOf cms_reloadFamily
            boCMS.MenuItems.Add(cmsItemRLFamily)

            'Disable for system families. 
            If currentFamily.FamilyPathName.ToLower.EndsWith(".rvt") Then
                cmsItemRLFamily.Enabled = False
                cmsItemEditFamily.Enabled = False
            End If


            ' The user type is looked up again on every popup, here and again for Family Manager
            ' below.
            If getCurrentUserType(Environment.UserName) = "Admin" Then
                boCMS.MenuItems.Add("-")

                Dim addIconFromScreenSHot As New System.Windows.Forms.MenuItem
                addIconFromScreenSHot.Text = "Screen Grab Family Icon"
                AddHandler addIconFromScreenSHot.Click, AddressOf cms_captureIcon
                boCMS.MenuItems.Add(addIconFromScreenSHot)

                ' Refresh Family Icon and its trailing separator are added only for loadable
                ' families, not for .rvt paths.
                If Not currentFamily.FamilyPathName.ToLower.EndsWith(".rvt") Then

                    Dim refreshImage As New System.Windows.Forms.MenuItem
                    refreshImage.Text = "Refresh Family Icon"
                    AddHandler refreshImage.Click, AddressOf cms_RefreshcaptureIcon
                    boCMS.MenuItems.Add(refreshImage)
                    boCMS.MenuItems.Add("-")


                End If

            End If


            Dim cmsItemsubReq As New System.Windows.Forms.MenuItem
            cmsItemsubReq.Text = "Submit request"
            AddHandler cmsItemsubReq.Click, AddressOf cms_subMitRequest
            boCMS.MenuItems.Add(cmsItemsubReq)


            If getCurrentUserType(Environment.UserName) = "Admin" Then
                Dim cmsItemFamMgr As New System.Windows.Forms.MenuItem
                cmsItemFamMgr.Text = "Family Manager"
                AddHandler cmsItemFamMgr.Click, AddressOf cms_famManager
                boCMS.MenuItems.Add(cmsItemFamMgr)
            End If
            boCMS.MenuItems.Add("-")

            Dim cmsItemhelp As New System.Windows.Forms.MenuItem
            cmsItemhelp.Text = "Help"
            AddHandler cmsItemhelp.Click, AddressOf cms_HelpItem
            boCMS.MenuItems.Add(cmsItemhelp)

            Dim cmsItemFrm As New System.Windows.Forms.MenuItem
            cmsItemFrm.Text = "Support Forum"
            AddHandler cmsItemFrm.Click, AddressOf cms_ForumItem
            boCMS.MenuItems.Add(cmsItemFrm)

            Dim cmsItemSup As New System.Windows.Forms.MenuItem
            cmsItemSup.Text = "Submit a support ticket"
            AddHandler cmsItemSup.Click, AddressOf cms_SupportItem
            boCMS.MenuItems.Add(cmsItemSup)
            Dim bugItem As New System.Windows.Forms.MenuItem
            bugItem.Text = "Report a bug/Issue"
            AddHandler bugItem.Click, AddressOf cms_BugItem
            boCMS.MenuItems.Add(bugItem)
            Dim AboutItem As New System.Windows.Forms.MenuItem
            AboutItem.Text = "About"
            AddHandler AboutItem.Click, AddressOf cms_AboutItem
            boCMS.MenuItems.Add(AboutItem)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each of these four handlers passes a support web address to Process.Start, which opens it
    ''' with the system's default handler.
    ''' </summary>
    Public Sub cms_HelpItem(sender As Object, e As EventArgs)
        Process.Start("http://www.familybrowser-support.example/Family_Browser:User_Guide")
    End Sub
    Public Sub cms_ForumItem(sender As Object, e As EventArgs)
        Process.Start("http://www.familybrowser-support.example/fbr2Beta/index.php")
    End Sub
    Public Sub cms_SupportItem(sender As Object, e As EventArgs)
        Process.Start("http://www.familybrowser-support.example/help/")
    End Sub
    Public Sub cms_BugItem(sender As Object, e As EventArgs)
        Process.Start("http://www.familybrowser-support.example/FBr2BR")
    End Sub
    ''' <summary>
    ''' After the About dialog closes, the browser UI and tabs are rebuilt so they show any changes
    ''' made there. All errors are ignored.
    ''' </summary>
    Public Sub cms_AboutItem(sender As Object, e As EventArgs)
        Try

            runAbout()
            setBrowserUI()
            rebuildTabs()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Uses the same refresh sequence as About, but with no Try, so exceptions from the manager or
    ''' the rebuild reach the caller.
    ''' </summary>
    Public Sub cms_famManager(sender As Object, e As EventArgs)

        runFBManager()
        setBrowserUI()
        rebuildTabs()
    End Sub
    ''' <summary>
    ''' Runs only while Registered is True. It reads the selected family the same way cms_Opening
    ''' does, then opens its file and makes it the active Revit document.
    ''' </summary>
    Public Sub cms_editFamily(sender As Object, e As EventArgs)
        If Registered = True Then

            ' open the family file for editing and activate the family document
            Dim currentsuperTabItem As DevComponents.WpfEditors.SuperTabItem = tabControl.SelectedItem
            Dim currentWFH As Windows.Forms.Integration.WindowsFormsHost = currentsuperTabItem.Content
            Dim boAdvTree As DevComponents.AdvTree.AdvTree = currentWFH.Child
            Dim nodeT1 As DevComponents.AdvTree.Node = boAdvTree.SelectedNode


            Dim currentFamily As cl_Family = nodeT1.Tag
            uiApp.OpenAndActivateDocument(currentFamily.FamilyPathName)

        End If

    End Sub
    ''' <summary>
    ''' Reloading is not done directly from this menu handler. The family path is stored on handler
    ''' first, and then the external event is raised so the request is queued for Revit to run.
    ''' </summary>
    Public Sub cms_reloadFamily(sender As Object, e As EventArgs)
        If Registered = True Then

            Dim currentsuperTabItem As DevComponents.WpfEditors.SuperTabItem = tabControl.SelectedItem
            Dim currentWFH As Windows.Forms.Integration.WindowsFormsHost = currentsuperTabItem.Content
            Dim boAdvTree As DevComponents.AdvTree.AdvTree = currentWFH.Child
            Dim nodeT1 As DevComponents.AdvTree.Node = boAdvTree.SelectedNode


            Dim currentFamily As cl_Family = nodeT1.Tag
            handler.famPath = currentFamily.FamilyPathName
            ExEvent.Raise()


        End If

    End Sub
    ''' <summary>
    ''' Adds the selected family to favourites by one of two paths, chosen by whether the cached
    ''' favourites file exists for this Revit version. Failure on the service path shows a message
    ''' and returns before the success message.
    ''' </summary>
    Public Sub cms_addFamtoFav(sender As Object, e As EventArgs)
        Dim currentsuperTabItem As DevComponents.WpfEditors.SuperTabItem = tabControl.SelectedItem
        Dim currentWFH As Windows.Forms.Integration.WindowsFormsHost = currentsuperTabItem.Content
        Dim boAdvTree As DevComponents.AdvTree.AdvTree = currentWFH.Child
        Dim nodeT1 As DevComponents.AdvTree.Node = boAdvTree.SelectedNode


        Dim currentFamily As cl_Family = nodeT1.Tag

        If System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\favourites.xml") Then
            Dim fxmlo As XElement = Nothing
            Dim message As String = ""
            ' Sends the activation key with its dashes removed (for example, "AB-CD" becomes
            ' "ABCD"), the Revit version, the lowercased user name and the family GUID. On
            ' success, fxmlo holds the XML that replaces the cache file.
            Dim result As Boolean = getNewService().setFavourites(FBLicInfo.ActivationKey.Replace("-", ""), revitVer, Environment.UserName.ToLower, currentFamily.FamilyGUID, fxmlo, message)

            If result = True Then
                Logger("Sucessfully returned from getting favs", True, True)
                ' Overwrites the local cache with the service's reply, so later reads of the file
                ' include the new favourite.
                fxmlo.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer + "\cache\favourites.xml")
            Else
                Logger("Failed in getting favourites", True, True)
                Logger(message, True, True)
                MsgBox(currentFamily.FamilyName & " could not be added to your Favourites.")
                Return
            End If


        Else
            ' Without the cache file, the favourite is stored in the local Favourites table. Here
            ' the user name is not lowercased, unlike on the service path.
            Dim boCMD As String = ""
            boCMD = "INSERT INTO [Favourites] ([FamilyID],[UserName]) VALUES(@FamilyID,@UserName)"
            Dim cmd As New SQLite.SQLiteCommand()
            cmd.CommandText = boCMD
            cmd.CommandType = CommandType.Text
            cmd.Connection = sqlConnection1
            cmd.Parameters.AddWithValue("@FamilyID", currentFamily.FamilyGUID)
            cmd.Parameters.AddWithValue("@UserName", Environment.UserName)
            cmd.ExecuteNonQuery()

        End If
        ' Shown on both paths once the family has been stored.
        MsgBox(currentFamily.FamilyName & " has been added to your Favourites.")
    End Sub

End Class
