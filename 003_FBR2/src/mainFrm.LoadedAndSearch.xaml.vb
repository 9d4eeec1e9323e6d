' Builds and drives the family-browser page: a one-time Loaded handler sets up the page, lazy
' folder trees are read from SQLite, and the token search runs against the same database. Setup
' runs only while uiInitilized is False. It wires the search token editor, the quick-selector
' dropdown (sized from settings.ini), the tabs and the favourites menus, then records the DPI
' factor and window handle and calls setBrowserUI. The folder loaders read the SubFolders table
' through the shared sqlConnection1. Each folder node gets a placeholder child so it can be
' expanded before its children are loaded. Each search token gives a set of FamilyIDs from
' GetSeocndarySearch2, compareFamLsts keeps the IDs common to every token, and tabClick shows the
' result in searchTab.
#Region "Imports"
Imports System.Data.SQLite
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Resources
Imports System.Windows.Threading
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports System.Windows.Markup
Imports System.Diagnostics.Debug
Imports Microsoft.VisualBasic.FileIO
Imports System.Management
Imports DevComponents.WPF
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils.Drawing.Helpers
Imports DevComponents.WpfEditors
Imports System.Windows.Media
Imports System.Windows.Interop
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports DevExpress.Charts.Native
Imports DevExpress.XtraTreeMap

#End Region
Partial Public Class mainFrm
    Inherits Page

    ''' <summary>
    ''' Runs the whole setup inside one Try. uiInitilized is set to True only at the very end, so
    ''' any exception leaves it False and the next Loaded event repeats everything. That repeat is
    ''' why every handler below is removed before it is added: RemoveHandler does nothing when the
    ''' handler is not attached, so each event ends up with exactly one subscription however many
    ''' times setup runs.
    ''' </summary>
    Private Sub mainFrm_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If uiInitilized = False Then
            Try
                ' ShowAnalyticsButton is compared as a string. The Try here is separate from the
                ' main one, so a failure is only logged and the rest of the setup still runs.
                If cloudSettings.ShowAnalyticsButton = "False" Then
                    btn_Analytics.Visibility = Windows.Visibility.Collapsed
                End If
            Catch ex As Exception
                Logger("Crashed out of hiding button" & vbNewLine & ex.Message.ToString, True, True)
            End Try

            Try
                ' The interval and Tick handler are set here so the timer is ready before anything
                ' starts it; this method does not start it.
                Tmr_FamdroppedWorkaround.Interval = 10
                RemoveHandler Tmr_FamdroppedWorkaround.Tick, AddressOf Tmr_FamdroppedWorkaround_Tick
                AddHandler Tmr_FamdroppedWorkaround.Tick, AddressOf Tmr_FamdroppedWorkaround_Tick
                '2017.1.131.2335
                Try
                    ' TransformToDevice maps device-independent units to device pixels. M11 is the
                    ' horizontal scale, for example 1.25 on a 120 dpi screen (96 × 1.25). A
                    ' failure here is reported and ScreenDPI keeps its earlier value.
                    Dim aSourceCompositionTarget As HwndSource = CType(PresentationSource.FromVisual(Me), HwndSource)
                    Dim deviceMatrix As Matrix = aSourceCompositionTarget.CompositionTarget.TransformToDevice
                    Dim dpiWidthFactor As Double = deviceMatrix.M11
                    Dim dpiHeightFactor As Double = deviceMatrix.M22

                    ' Only the horizontal factor is kept. It is used again below to convert the
                    ' dock size for the 2015/2016 layout.
                    ScreenDPI = dpiWidthFactor
                Catch ex As Exception
                    TD_ErrorReport(ex)
                End Try


                '2017.1.131.2335
                'Search Bar setup
                SearchTxtBxNew.BackgroundStyle.Class = "DateTimeInputBackground"
                SearchTxtBxNew.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
                SearchTxtBxNew.Name = "TokenEditor3"
                ' Typing ";", "," or ":" ends the current token, and so does Enter (see
                ' EnterKeyValidatesToken below). Each finished token is a separate search term.
                SearchTxtBxNew.Separators.Add(";")
                SearchTxtBxNew.Separators.Add(",")
                SearchTxtBxNew.TabIndex = 0
                SearchTxtBxNew.DropDownButtonVisible = True
                SearchTxtBxNew.CausesValidation = True
                SearchTxtBxNew.RemoveTokenButtonVisible = True
                SearchTxtBxNew.Separators.Add(":")
                SearchTxtBxNew.Separators.Add(";")
                SearchTxtBxNew.Separators.Add(",")
                SearchTxtBxNew.RemoveTokenButtonVisible = True
                SearchTxtBxNew.EnterKeyValidatesToken = True
                SearchTxtBxNew.WatermarkText = "Search...  Followed by "","" or "";"""
                SearchTxtBxNew.WatermarkBehavior = DevComponents.DotNetBar.eWatermarkBehavior.HideNonEmpty
                'Search bar SelectedTokensChanged events here
                populateSearchTokensNew()
                ' ValidateToken and SelectedTokensChanged are what turn typing into searches:
                ' every change to the token set ends in searchHasChanged.
                RemoveHandler SearchTxtBxNew.ValidateToken, New DevComponents.DotNetBar.Controls.ValidateTokenEventHandler(AddressOf TokenEditor1_ValidateToken)
                RemoveHandler SearchTxtBxNew.SelectedTokensChanged, AddressOf TokenEditor1_SelectedTokensChanged
                AddHandler SearchTxtBxNew.ValidateToken, New DevComponents.DotNetBar.Controls.ValidateTokenEventHandler(AddressOf TokenEditor1_ValidateToken)
                AddHandler SearchTxtBxNew.SelectedTokensChanged, AddressOf TokenEditor1_SelectedTokensChanged
                SearchTxtBxNew.Focus()
                'Search bar closed

                'Setting up variables for pulldown
                '   if cb is drawn > set shared var > update pulldown (pass bool to say if firsttime)
                TopSelectorCBTree.UseHook = True
                ' Sets a floor of 300 on the dropdown height. A popupSize entry in settings.ini,
                ' read below, can still change it.
                If TopSelectorCBTree.DropDownHeight < 300 Then
                    TopSelectorCBTree.DropDownHeight = 300
                End If

                ' sharedTopCBbutton refers to the same control as TopSelectorCBTree, so handlers
                ' attached through either name land on that one control.
                sharedTopCBbutton = TopSelectorCBTree 'Not really passing it makes it easier to see this code
                RemoveHandler sharedTopCBbutton.SelectedIndexChanged, AddressOf quickSelectorChanged
                AddHandler sharedTopCBbutton.SelectedIndexChanged, AddressOf quickSelectorChanged
                rebuilduserGroupSelctor(TopSelectorCBTree, False)
                RemoveHandler sharedTopCBbutton.PopupOpen, AddressOf popUpOpening
                AddHandler sharedTopCBbutton.PopupOpen, AddressOf popUpOpening
                ' Every line that starts with "popupSize=" is applied in order, so the last one
                ' wins. For example, "popupSize=450,320" gives a width of 450 and a height of 320.
                ' A line without a comma, or with non-numeric parts, throws; the outer Catch then
                ' reports it and uiInitilized stays False.
                If IO.File.Exists(DLLrunningPath & "\settings.ini") Then
                    Using settingsFile As System.IO.StreamReader = New System.IO.StreamReader(DLLrunningPath & "\settings.ini")
                        While settingsFile.Peek <> -1
                            Dim txtLine As String = settingsFile.ReadLine
                            If txtLine.StartsWith("popupSize=") Then
                                txtLine = txtLine.Replace("popupSize=", "")
                                Dim values As String() = Split(txtLine, ",")
                                ' values holds strings, and VB converts them implicitly to the
                                ' numeric width and height.
                                TopSelectorCBTree.DropDownWidth = values(0)
                                TopSelectorCBTree.DropDownHeight = values(1)
                                sharedTopCBbutton.DropDownWidth = values(0)
                                sharedTopCBbutton.DropDownHeight = values(1)
                            End If
                        End While
                        settingsFile.Close()
                    End Using
                End If

                'Setting up variables for pulldown end

                'All other tabs
                RemoveHandler searchTab.PreviewMouseLeftButtonDown, AddressOf tabMousedown
                ' The search tab gets the same mouse-down handler as the other tabs.
                ' searchTabClosed runs when the user closes the tab.
                RemoveHandler searchTab.Closed, New RoutedEventHandler(AddressOf searchTabClosed)
                AddHandler searchTab.PreviewMouseLeftButtonDown, AddressOf tabMousedown
                AddHandler searchTab.Closed, New RoutedEventHandler(AddressOf searchTabClosed)
                ' The search tab stays hidden until searchHasChanged has results to show. It is
                ' hidden again when the token list becomes empty.
                searchTab.Visibility = Windows.Visibility.Collapsed
                'All other tabs end

                '2020.4.22.1015
                If My.Settings.sServerVersion = My.Settings.sInstaleldVersion Then
                    licTxBlk.Text = "You are running version:" & vbNewLine & sharedVars.FBLicInfo.LocalVerNo & vbNewLine & vbNewLine & "You are running the current version."
                Else
                    licTxBlk.Text = "You are running version:" & vbNewLine & sharedVars.FBLicInfo.LocalVerNo & vbNewLine & vbNewLine & "The current version is." & vbNewLine & sharedVars.FBLicInfo.ServerVerNo
                End If
                '2020.4.22.1015

                'Favorites tab setup
                Dim Fav_CMS_AddToItem As New MenuItem
                Fav_CMS_AddToItem.Name = "AddToFavouritesItem"
                Fav_CMS_AddToItem.Header = "Add to my Favourites"
                AddHandler Fav_CMS_AddToItem.Click, AddressOf CMS_AddToMyFav
                Fav_CMS_AddToItem.IsEnabled = True

                ' Deletes any earlier "AddToFavouritesItem" entry first, so a repeated setup does
                ' not leave duplicate menu entries. ToList takes a snapshot so that removing items
                ' does not disturb the enumeration.
                For Each oldItem As MenuItem In CMS_Favorites.Items.OfType(Of MenuItem)().Where(Function(m) m.Name = "AddToFavouritesItem").ToList()
                    CMS_Favorites.Items.Remove(oldItem)
                Next
                CMS_Favorites.Items.Add(Fav_CMS_AddToItem)

                RemoveHandler favTab.PreviewMouseLeftButtonDown, AddressOf tabMousedown
                AddHandler favTab.PreviewMouseLeftButtonDown, AddressOf tabMousedown
                Dim FavTabCMS As New MenuItem

                FavTabCMS.Name = "FavTabCMS"
                FavTabCMS.Header = "Clear Favourites"
                AddHandler FavTabCMS.Click, AddressOf myFavClear
                FavTabCMS.IsEnabled = True

                '2020.4.27.0515
                Dim cms As New ContextMenu
                ' A fresh ContextMenu replaces the tab's old one on each setup run, so it only
                ' ever holds the single Clear Favourites item.
                cms.Items.Add(FavTabCMS)
                ' AllowDrop must be True for the PreviewDrop handler below to receive drops on the
                ' favourites tab.
                favTab.AllowDrop = True
                favTab.ContextMenu = cms
                '2020.4.27.0515
                RemoveHandler favTab.PreviewDrop, AddressOf favTabDropped
                AddHandler favTab.PreviewDrop, AddressOf favTabDropped

                'end favourites   

                'dock size changed event
                RemoveHandler sharedVars.sharedDataFramework.FrameworkElement.SizeChanged, AddressOf DockSizeChanged
                ' DockSizeChanged follows resizes of the shared dock element, the same element
                ' whose size is used for the 2015/2016 layout below.
                AddHandler sharedVars.sharedDataFramework.FrameworkElement.SizeChanged, AddressOf DockSizeChanged
                'end dock

                '2016.6.23.0822
                Dim sysProcHwndSource As HwndSource = PresentationSource.FromVisual(Me)
                ' Stores the native window handle of the hosting window for later use elsewhere in
                ' the class.
                windowHwnd = sysProcHwndSource.Handle
                '2016.6.23.0822

                '2020.08.14.1415
                If getDefaultGlobalValue("Col4", False) = "False" Then
                    If tabControl.Items.Count > 3 Then
                        Dim selectedTab As DevComponents.WpfEditors.SuperTabItem = tabControl.Items(3)
                        tabControl.SelectedIndex = 3
                        tabClick(selectedTab, Nothing, 0)
                    Else
                        Dim selectedTab As DevComponents.WpfEditors.SuperTabItem = tabControl.Items(2)
                        tabControl.SelectedIndex = 2
                        tabClick(selectedTab, Nothing, 0)
                    End If

                End If
                '2020.08.14.1415
                If revitVer = "2019" Then
                    ' 2019 and every version other than 2018 anchor the grid to the top left; 2018
                    ' leaves the alignment as it is.
                    LayoutGrid.VerticalAlignment = VerticalAlignment.Top
                    LayoutGrid.HorizontalAlignment = HorizontalAlignment.Left
                Else
                    If revitVer = "2018" Then

                    Else
                        LayoutGrid.VerticalAlignment = VerticalAlignment.Top
                        LayoutGrid.HorizontalAlignment = HorizontalAlignment.Left
                    End If
                    ' For 2015 and 2016 the grid is also sized explicitly from the dock, divided
                    ' by the DPI factor. For example, a dock width of 500 at a factor of 1.25
                    ' gives 400.
                    If revitVer = "2016" Or revitVer = "2015" Then
                        LayoutGrid.Width = sharedDataFramework.FrameworkElement.Width / ScreenDPI
                        LayoutGrid.Height = sharedDataFramework.FrameworkElement.ActualHeight / ScreenDPI
                    End If
                End If

                ' setBrowserUI must run after the controls above are wired, because it fills the
                ' search tokens again and applies the per-user tab and icon settings.
                setBrowserUI()
                uiInitilized = True
            Catch ex As Exception
                ' Any failure above skips the rest of the setup and leaves uiInitilized False.
                TD_ErrorReport(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Lists the top-level folders of selectedTabID, whose ParantID is 'root'. Each gets an empty
    ''' child node so the tree shows an expander before its real children are added. A NULL in any
    ''' column makes GetString throw. The Catch then logs it and stops the listing, keeping the nodes
    ''' added so far.
    ''' </summary>
    Private Sub getSubFoldersforRootTab(tree As AdvTree)
        Try
            Dim sqlText As String = "SELECT SubFolderID, TabID, ParantID, SubFolderPath, SubFolderName, Live FROM SubFolders WHERE TabID = @TabID AND ParantID = 'root' ORDER BY SubFolderName"
            Dim sqlComm As New SQLiteCommand
            sqlComm.CommandText = sqlText
            sqlComm.CommandType = CommandType.Text
            sqlComm.Connection = sqlConnection1
            ' selectedTabID must be set before this call. The folders are limited to that tab and
            ' to its root level.
            sqlComm.Parameters.AddWithValue("@TabID", selectedTabID)
            Dim sqlFavs As String = ""
            Dim sflist As New List(Of cl_SubFolder)
            Using reader As SQLiteDataReader = sqlComm.ExecuteReader()
                If reader.HasRows Then
                    While reader.Read()
                        Dim subFtemp As New cl_SubFolder
                        subFtemp.Name = reader.GetString(4)
                        subFtemp.Path = reader.GetString(3)
                        subFtemp.SubFolderID = reader.GetString(0)
                        subFtemp.TabID = reader.GetString(1)
                        subFtemp.ParantID = reader.GetString(2)
                        subFtemp.Live = reader.GetString(5)
                        sflist.Add(subFtemp)
                    End While
                End If
            End Using
            sqlComm.Dispose()
            ' The rows are reordered by sortSubFolderNodeList after the SQL ORDER BY, so the final
            ' order is whatever that helper returns.
            sflist = sortSubFolderNodeList(sflist)

            For Each sf As cl_SubFolder In sflist
                Dim sfNode As DevComponents.AdvTree.Node = New DevComponents.AdvTree.Node(sf.Name)
                sfNode.Tag = sf
                sfNode.DragDropEnabled = False
                Dim tempImage As System.Drawing.Image = My.Resources.folder
                sfNode.Image = tempImage
                sfNode.Style = boldNodeStyle()
                ' This empty placeholder child makes the tree draw an expander before the real
                ' subfolders have been loaded.
                Dim tempNode1 As New DevComponents.AdvTree.Node
                sfNode.Nodes.Add(tempNode1)
                tree.Nodes.Add(sfNode)
                sfNode.Expanded = False
            Next
        Catch ex As Exception
            Logger(ex.Message.ToString & vbNewLine & ex.StackTrace.ToString, True, True)
        End Try

    End Sub
    ''' <summary>
    ''' Loads the direct children of an expanded folder node. The node's Tag must be a cl_SubFolder,
    ''' as set by either loader, because its SubFolderID is the parent key. The filter is on
    ''' ParantID alone, not TabID. Each child gets the same placeholder child, so the tree can be
    ''' opened one level at a time. A NULL column or a non-cl_SubFolder Tag is logged, and the
    ''' listing stops with the nodes added so far.
    ''' </summary>
    Private Sub getSubFoldersforSubFolder(pNode As DevComponents.AdvTree.Node)
        Try
            Dim ParantSf As cl_SubFolder = pNode.Tag
            Dim sqlText As String = "SELECT SubFolderID, TabID, ParantID, SubFolderPath, SubFolderName, Live FROM SubFolders WHERE ParantID = @ParantID ORDER BY SubFolderName"
            Dim sqlComm As New SQLiteCommand
            sqlComm.CommandText = sqlText
            sqlComm.CommandType = CommandType.Text
            sqlComm.Connection = sqlConnection1
            sqlComm.Parameters.AddWithValue("@ParantID", ParantSf.SubFolderID)
            Dim sqlFavs As String = ""
            Dim sflist As New List(Of cl_SubFolder)
            Using reader As SQLiteDataReader = sqlComm.ExecuteReader()
                If reader.HasRows Then
                    While reader.Read()
                        Dim subFtemp As New cl_SubFolder
                        subFtemp.Name = reader.GetString(4)
                        subFtemp.Path = reader.GetString(3)
                        subFtemp.SubFolderID = reader.GetString(0)
                        subFtemp.TabID = reader.GetString(1)
                        subFtemp.ParantID = reader.GetString(2)
                        subFtemp.Live = reader.GetString(5)
                        sflist.Add(subFtemp)
                    End While
                End If
            End Using
            sqlComm.Dispose()
            sflist = sortSubFolderNodeList(sflist)
            For Each sf As cl_SubFolder In sflist
                Dim sfNode As DevComponents.AdvTree.Node = New DevComponents.AdvTree.Node(sf.Name)
                sfNode.Tag = sf
                sfNode.DragDropEnabled = False
                Dim tempImage As System.Drawing.Image = My.Resources.folder
                sfNode.Image = tempImage
                sfNode.Style = boldNodeStyle()
                Dim tempNode1 As New DevComponents.AdvTree.Node
                sfNode.Nodes.Add(tempNode1)

                pNode.Nodes.Add(sfNode)
                sfNode.Expanded = False
            Next
        Catch ex As Exception
            Logger(ex.Message.ToString & vbNewLine & ex.StackTrace.ToString, True, True)
        End Try

    End Sub
    ''' <summary>
    ''' Builds a new style and font on every call, so each folder node gets its own instance: bold
    ''' black Arial at size 10.
    ''' </summary>
    Private Function boldNodeStyle() As DevComponents.DotNetBar.ElementStyle
        Dim boldNode As ElementStyle = New ElementStyle()
        boldNode.Class = ""
        boldNode.Name = "BoldNodeStyle"

        boldNode.TextColor = System.Drawing.Color.Black
        Dim tmpFontstyle As System.Drawing.FontStyle = System.Drawing.FontStyle.Bold
        Dim tmpFont As System.Drawing.Font = New System.Drawing.Font("Arial", 10, tmpFontstyle)
        boldNode.Font = tmpFont
        Return boldNode
    End Function

    ''' <summary>
    ''' Applies the per-user display settings: tab-strip side, icon size and the analytics button.
    ''' </summary>
    Private Sub setBrowserUI()
        Dim uidstr As String = ""
        Dim cUser As String = Environment.UserName
        Dim userExtraStr As String = ""
        ' uidstr and userExtraStr start empty and are passed to doesUserExistInDB. uidstr is then
        ' used as the key for the per-user lookups below.
        doesUserExistInDB(cUser, uidstr, userExtraStr)
        Logger("SeBrowserUI", True, True)
        '2015.9.25.1324
        If getDefaultUserValue("tabOrentation", uidstr) = "Left" Then
            tabControl.TabStripPlacement = Dock.Left
        Else
            tabControl.TabStripPlacement = Dock.Right
        End If
        Dim iconSizestr As String = ""
        iconSizestr = getDefaultUserValue("iconSize", uidstr)
        ' A non-numeric or empty iconSize leaves fbIconSize unchanged.
        If IsNumeric(iconSizestr) Then
            fbIconSize = CInt(iconSizestr)
        End If
        '2015.9.25.1324
        populateSearchTokensNew()
        tabControl.TabLayoutType = eSuperTabControlLayoutType.FixedWithNavigationBox
        ' Here only "True" shows the button; any other value hides it.
        If cloudSettings.ShowAnalyticsButton = "True" Then
            btn_Analytics.Visibility = Windows.Visibility.Visible
        Else
            btn_Analytics.Visibility = Windows.Visibility.Collapsed
        End If

    End Sub

    ''' <summary>
    ''' Returns True when at least one search-field setting is on. When none is on,
    ''' GetSeocndarySearch2 searches every field.
    ''' </summary>
    Private Function isFilterOn() As Boolean
        If My.Settings.bSearchFamName Then
            Return True
        End If
        If My.Settings.bSearchFamTypeName Then
            Return True
        End If
        If My.Settings.bSearchFamTypeName Then
            Return True
        End If
        If My.Settings.bSearchCat Then
            Return True
        End If
        If My.Settings.bSearchparm Then
            Return True
        End If

        If My.Settings.bSearchTags Then
            Return True
        End If
        '2019.8.11.1446
        Return False
        '2019.8.11.1446
    End Function
    ''' <summary>
    ''' Runs the token search from the editor's selected tokens. Each token finds a set of
    ''' FamilyIDs, and only IDs found for every token are kept (AND across tokens). The result opens
    ''' in the search tab. Exceptions are caught here without logging.
    ''' </summary>
    Public Sub searchHasChanged()
        Try
            Dim filterOn As Boolean = isFilterOn()
            Dim tmpSearchStrList As List(Of EditToken) = New List(Of EditToken)
            tmpSearchStrList = SearchTxtBxNew.SelectedTokens.ToList
            ' The de-duplicated copy is used only to decide whether there is anything to search.
            ' The search itself reads SelectedTokens directly.
            tmpSearchStrList = tmpSearchStrList.Distinct.ToList
            If tmpSearchStrList.Count > 0 Then
                Dim sWatch As New Stopwatch()
                sWatch.Start()
                If SearchTxtBxNew.SelectedTokens.Count > 1 Then
                    ' Only the first two tokens are compared, ignoring case. If they match, the
                    ' second is removed and this pass stops without searching.
                    If SearchTxtBxNew.SelectedTokens.Item(0).Value.ToLower = SearchTxtBxNew.SelectedTokens.Item(1).Value.ToLower Then
                        SearchTxtBxNew.SelectedTokens.RemoveAt(1)
                        Exit Sub
                    End If
                End If

                ' Makes the search tab visible and closable and tags it "Search" before tabClick
                ' fills it.
                searchTab.Visibility = Windows.Visibility.Visible

                searchTab.ToolTip = "Search Results"
                searchTab.CloseButtonVisibility = eTabCloseButtonVisibility.Visible
                searchTab.CloseButtonPosition = Dock.Right
                Dim searchTag As New List(Of String)

                searchTag.Add("Search")
                searchTab.Tag = searchTag

                SharedTabCtrl.SelectedIndex = 1

                Dim tmpSearchReturnLst As List(Of String) = New List(Of String)
                Dim index As Integer = 0
                Dim TempInputHoldLst As List(Of String) = New List(Of String)
                ' The first token sets the starting result list. Each later token can only shrink
                ' it.
                Dim curToken As EditToken = SearchTxtBxNew.SelectedTokens.Item(index)
                TempInputHoldLst.Add(curToken.Value)
                tmpSearchReturnLst = GetSeocndarySearch2(filterOn, curToken.Value)
                tmpSearchReturnLst = tmpSearchReturnLst.Distinct.ToList
                Dim x As Integer = 1
                If SearchTxtBxNew.SelectedTokens.Count > 1 Then
                    Do Until x >= SearchTxtBxNew.SelectedTokens.Count
                        TempInputHoldLst.Add(SearchTxtBxNew.SelectedTokens.Item(x).Value)

                        Dim tmpLst2 As List(Of String) = GetSeocndarySearch2(filterOn, SearchTxtBxNew.SelectedTokens.Item(x).Value)
                        ' For example, {A,B,C} from earlier tokens and {B,C,D} for this token
                        ' leave {B,C}. Once the list is empty, it stays empty for every later
                        ' token.
                        tmpSearchReturnLst = compareFamLsts(tmpSearchReturnLst, tmpLst2)
                        x += 1
                    Loop
                End If
                ' The header shows the final count, for example "Search (12)".
                searchTab.Header = "Search (" & tmpSearchReturnLst.Count.ToString & ")"
                tabClick(searchTab, tmpSearchReturnLst, 0)

                Dim searchElapsed As TimeSpan = sWatch.Elapsed
                sWatch.Stop()
                Dim searchWorker As New BackgroundWorker
                AddHandler searchWorker.DoWork, New DoWorkEventHandler(
                        Sub(sender2 As Object, e2 As DoWorkEventArgs)
                        End Sub)
                searchWorker.RunWorkerAsync()
            Else
                ' No tokens are left: hide the search tab, restore the watermark and switch the
                ' shared tab control to index 2.
                searchTab.Visibility = Windows.Visibility.Collapsed
                SearchTxtBxNew.WatermarkText = "Search...  Followed by "","" or "";"""
                SharedTabCtrl.SelectedIndex = 2
            End If

        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Runs the same AND search as searchHasChanged, but takes its tokens from
    ''' sharedVars.searchTokens instead of the token editor. It has no duplicate-pair check, and it
    ''' logs the first token and any exception.
    ''' </summary>
    Public Sub searchHasChanged_Devexpress()
        Try


            Dim filterOn As Boolean = isFilterOn()

            ' An empty sharedVars.searchTokens takes the Else branch, which hides the search tab
            ' just as the editor version does.
            If sharedVars.searchTokens.Count > 0 Then
                Dim sWatch As New Stopwatch()
                sWatch.Start()

                searchTab.Visibility = Windows.Visibility.Visible

                searchTab.ToolTip = "Search Results"
                searchTab.CloseButtonVisibility = eTabCloseButtonVisibility.Visible
                searchTab.CloseButtonPosition = Dock.Right
                Dim searchTag As New List(Of String)

                searchTag.Add("Search")
                searchTab.Tag = searchTag

                SharedTabCtrl.SelectedIndex = 1

                Dim tmpSearchReturnLst As List(Of String) = New List(Of String)
                Dim index As Integer = 0
                Dim TempInputHoldLst As List(Of String) = New List(Of String)
                TempInputHoldLst.Add(sharedVars.searchTokens.Item(index))
                Logger("Serching for => " & sharedVars.searchTokens.Item(index), True, True)
                tmpSearchReturnLst = GetSeocndarySearch2(filterOn, sharedVars.searchTokens.Item(index))
                tmpSearchReturnLst = tmpSearchReturnLst.Distinct.ToList
                Dim x As Integer = 1
                If sharedVars.searchTokens.Count > 1 Then
                    Do Until x >= sharedVars.searchTokens.Count
                        TempInputHoldLst.Add(sharedVars.searchTokens.Item(x))

                        Dim tmpLst2 As List(Of String) = GetSeocndarySearch2(filterOn, sharedVars.searchTokens.Item(x))
                        tmpSearchReturnLst = compareFamLsts(tmpSearchReturnLst, tmpLst2)
                        x += 1
                    Loop
                End If
                searchTab.Header = "Search (" & tmpSearchReturnLst.Count.ToString & ")"
                tabClick(searchTab, tmpSearchReturnLst, 0)

                Dim searchElapsed As TimeSpan = sWatch.Elapsed
                sWatch.Stop()
                Dim searchWorker As New BackgroundWorker
                AddHandler searchWorker.DoWork, New DoWorkEventHandler(
                        Sub(sender2 As Object, e2 As DoWorkEventArgs)
                        End Sub)
                searchWorker.RunWorkerAsync()
            Else
                searchTab.Visibility = Windows.Visibility.Collapsed
                SearchTxtBxNew.WatermarkText = "Search...  Followed by "","" or "";"""
                SharedTabCtrl.SelectedIndex = 2
            End If

        Catch ex As Exception
            Logger(ex.Message.ToString & vbNewLine & ex.StackTrace.ToString, True, True)
        End Try


    End Sub
    ''' <summary>
    ''' Keeps only the items of famList that also appear in secondaryFamLst and returns the same
    ''' list object, so the caller's list is changed in place.
    ''' </summary>
    Private Function compareFamLsts(famList As List(Of String), secondaryFamLst As List(Of String)) As List(Of String)
        ' Walks backwards so that RemoveAt only shifts items that have already been checked.
        For i = famList.Count - 1 To 0 Step -1
            If secondaryFamLst.Contains(famList.Item(i)) Then
                'keep
            Else
                famList.RemoveAt(i)
            End If
        Next
        '2015.7.20.1340
        Return famList
        '2015.7.20.1340
    End Function

    ''' <summary>
    ''' Returns the distinct FamilyIDs in which SearchStr appears as a substring ("%"+SearchStr+"%")
    ''' in any enabled field. With filterOn False every field is searched; otherwise only fields
    ''' whose setting is on. The rating and version lookups ignore these settings.
    ''' </summary>
    Private Function GetSeocndarySearch2(filterOn As Boolean, SearchStr As String) As List(Of String)
        Dim famTable As New List(Of String)
        Dim sQltext As String = ""
        Dim sqlComm2 As New SQLiteCommand
        If filterOn = False Or My.Settings.bSearchFamName = True Then
            sQltext = "SELECT FamilyID, FamilyName FROM Family WHERE FamilyName LIKE @SearchStr"
            sqlComm2.CommandText = sQltext
            sqlComm2.CommandType = CommandType.Text
            sqlComm2.Connection = sqlConnection1
            ' SQLite's LIKE ignores case for ASCII letters by default, so "door" also matches
            ' "Door".
            sqlComm2.Parameters.AddWithValue("@SearchStr", "%" & SearchStr & "%")
            Using reader As SQLiteDataReader = sqlComm2.ExecuteReader()
                If reader.HasRows Then
                    While reader.Read()
                        famTable.Add(reader.GetValue(0))
                    End While
                End If
            End Using
            sqlComm2.Dispose()
        End If

        ' Only the exact tokens "1*" to "5*" set a rating; any other token containing "*" skips
        ' the rating lookup. The SQL is built from a single digit chosen here, for example "4*"
        ' gives LIKE '%4%'.
        If SearchStr.Contains("*") Then
            Dim ratingstr As String = Nothing
            If SearchStr = "1*" Then
                ratingstr = "1"
            End If
            If SearchStr = "2*" Then
                ratingstr = "2"
            End If
            If SearchStr = "3*" Then
                ratingstr = "3"
            End If
            If SearchStr = "4*" Then
                ratingstr = "4"
            End If
            If SearchStr = "5*" Then
                ratingstr = "5"
            End If
            If ratingstr Is Nothing = False Then
                sQltext = "SELECT FamilyID FROM Rating WHERE Rating LIKE '%" & ratingstr & "%'"
                sqlComm2 = New SQLiteCommand
                sqlComm2.CommandText = sQltext
                sqlComm2.CommandType = CommandType.Text
                sqlComm2.Connection = sqlConnection1
                Using reader As SQLiteDataReader = sqlComm2.ExecuteReader()
                    If reader.HasRows Then
                        While reader.Read()
                            famTable.Add(reader.GetValue(0))
                        End While
                    End If
                End Using
                sqlComm2.Dispose()
            End If
        End If

        If filterOn = False Or My.Settings.bSearchCat = True Then
            sQltext = "SELECT FamilyID FROM Family WHERE FamilyCat LIKE @SearchStr"
            sqlComm2 = New SQLiteCommand
            sqlComm2.CommandText = sQltext
            sqlComm2.CommandType = CommandType.Text
            sqlComm2.Connection = sqlConnection1
            sqlComm2.Parameters.AddWithValue("@SearchStr", "%" & SearchStr & "%")
            Using reader As SQLiteDataReader = sqlComm2.ExecuteReader()
                If reader.HasRows Then
                    While reader.Read()
                        famTable.Add(reader.GetValue(0))
                    End While
                End If
            End Using
            sqlComm2.Dispose()
        End If
        ' The Version lookup has no setting check, so it runs on every call, even when filterOn is
        ' True.
        sQltext = "SELECT FamilyID FROM Family WHERE Version LIKE @SearchStr"
        sqlComm2 = New SQLiteCommand
        sqlComm2.CommandText = sQltext
        sqlComm2.CommandType = CommandType.Text
        sqlComm2.Connection = sqlConnection1
        sqlComm2.Parameters.AddWithValue("@SearchStr", "%" & SearchStr & "%")
        Using reader2 As SQLiteDataReader = sqlComm2.ExecuteReader()
            If reader2.HasRows Then
                While reader2.Read()
                    famTable.Add(reader2.GetValue(0))

                End While
            End If
        End Using
        sqlComm2.Dispose()
        ' Each type or parameter that matches adds its FamilyID. One family can be added many
        ' times; the Distinct at the end removes the repeats.
        If filterOn = False Or My.Settings.bSearchFamTypeName = True Then
            sQltext = "SELECT FamilyID, TypeName FROM FamilyTypes WHERE TypeName LIKE @SearchStr"
            sqlComm2 = New SQLiteCommand
            sqlComm2.CommandText = sQltext
            sqlComm2.CommandType = CommandType.Text
            sqlComm2.Connection = sqlConnection1
            sqlComm2.Parameters.AddWithValue("@SearchStr", "%" & SearchStr & "%")
            Using reader4 As SQLiteDataReader = sqlComm2.ExecuteReader()
                If reader4.HasRows Then
                    While reader4.Read()
                        famTable.Add(reader4.GetValue(0))
                    End While
                End If
            End Using
            sqlComm2.Dispose()
        End If
        If filterOn = False Or My.Settings.bSearchparm = True Then
            sQltext = "SELECT FamilyID, parmValue FROM Parameters WHERE parmValue LIKE @SearchStr"
            sqlComm2 = New SQLiteCommand
            sqlComm2.CommandText = sQltext
            sqlComm2.CommandType = CommandType.Text
            sqlComm2.Connection = sqlConnection1
            sqlComm2.Parameters.AddWithValue("@SearchStr", "%" & SearchStr & "%")
            Using reader3 As SQLiteDataReader = sqlComm2.ExecuteReader()
                If reader3.HasRows Then
                    While reader3.Read()
                        famTable.Add(reader3.GetValue(0))

                    End While
                End If
            End Using
            sqlComm2.Dispose()
        End If

        ' Tag matches count only when the tag's UserName is "Admin" or the current Windows user,
        ' so other users' private tags are ignored.
        If filterOn = False Or My.Settings.bSearchTags = True Then
            sQltext = "SELECT FamilyID, Tag, UserName FROM Tags WHERE Tag LIKE @SearchStr"
            sqlComm2 = New SQLiteCommand
            sqlComm2.CommandText = sQltext
            sqlComm2.CommandType = CommandType.Text
            sqlComm2.Connection = sqlConnection1
            sqlComm2.Parameters.AddWithValue("@SearchStr", "%" & SearchStr & "%")

            Using reader4 As SQLiteDataReader = sqlComm2.ExecuteReader()
                If reader4.HasRows Then
                    While reader4.Read()
                        If reader4.GetValue(2) = "Admin" Or reader4.GetValue(2) = Environment.UserName Then
                            famTable.Add(reader4.GetValue(0))
                        End If

                    End While
                End If
            End Using
            sqlComm2.Dispose()
        End If

        ' Removes duplicate IDs across all the lookups before the caller intersects the results of
        ' the tokens.
        famTable = famTable.Distinct.ToList
        Return famTable
    End Function

    ''' <summary>
    ''' Every add or remove of a token reruns the whole search from scratch over all tokens.
    ''' </summary>
    Private Sub TokenEditor1_SelectedTokensChanged(ByVal sender As Object, ByVal e As EventArgs)
        searchHasChanged()
    End Sub

End Class
