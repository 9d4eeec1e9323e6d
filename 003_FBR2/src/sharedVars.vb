' Holds session-wide state for the add-in as module-level properties: Revit UI handles, external
' events, DevComponents controls, timers, license objects and the shared SQLite connection.
' searchBuilder turns a "*"-separated filter string into a lazy query over Revit views.
' writeblankTabData and writeTabXML save custom tab definitions to an XML file in the temp folder.
' Startup database work runs in order: getDBLocation prepares and returns the database folder,
' openDBConnection opens sqlConnection1 on the roaming cache copy, and LoguserIn finds or creates
' the Windows user. New user records go both to the database under DBLoc and to that cache copy.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports DevComponents.DotNetBar
Imports System.Data.SQLite
Imports System.IO
Imports DevComponents.AdvTree
Imports System.Windows.Forms
Imports System.Xml
Imports System.Windows.Media
Imports System.Timers

''' <summary>
''' A module used for sharing variables between different classes
''' </summary>
Module sharedVars

    ''' <summary>
    ''' Module members are initialised once, when the module is first used. Each object created here
    ''' with New (timers, lists, the settings object, dockFrm) is therefore a single instance shared
    ''' by the whole Revit session.
    ''' </summary>
    Public Property Tmr_DataMine As New System.Windows.Forms.Timer
    Public Property fbDocablePane As DockablePane
    ''' <summary>
    ''' The interval is in milliseconds: 30 * 60000 = 1,800,000 ms, or 30 minutes. A
    ''' System.Timers.Timer starts disabled and raises Elapsed on a thread-pool thread, not on the
    ''' Revit UI thread.
    ''' </summary>
    Public Property inactiveTimer As New System.Timers.Timer(30 * 60000)
    ''' <summary>
    ''' Kept as a string, so any comparison with a numeric percentage needs a conversion first.
    ''' </summary>
    Public Property percentUsedThreashold As String = "90"
    Public Property searchTokens As New List(Of String)
    Public Property journalFile As String
    Public Property selectedTabName As String
    Public Property selectedGroupName As String
    Public Property altLibPaths As New List(Of String)
    Public Property rootLibPath As String = ""
    ''' <summary>
    ''' getDBLocation copies the bundled database from DLLrunningPath &amp; "\FBDB" &amp; revitVer
    ''' &amp; ".db", so this must be set before that method runs.
    ''' </summary>
    Public Property DLLrunningPath As String = ""
    Public Property storedActivationKey As String = ""
    Public Property sharedDataFramework As DockablePaneProviderData
    Public Property sharedLV As QLM.LicenseValidator
    Public Property AnalyticsSent As Boolean = False
    Public Property WebServiceOnline As Boolean = True
    Public Property SessionRecordAnalytics As Boolean = True
    Public Property readLocalImageFile As Boolean = False
    Public Property isIllegalComputer As Boolean = False
    Public Property isIllegalComputerMsg As String = ""
    Public Property floatingLicSessionID As String = ""
    Public Property isFloating As Boolean = False
    Public Property famDropped2014 As Boolean = False
    Public Property usingFB As Boolean = False
    Public Property clickedOnDialogX As Boolean = True
    Public Property FBpane As DockablePane
    Public Property fs As FamilySymbol
    Public Property floatingLicenseObject As QlmLicenseLib.QlmFloatingLicenseMgr
    Public Property cloudSettings As New cl_CloudSettings
    ''' <summary>
    ''' Built into every per-version folder and file name. With "2017", the database file is
    ''' FBDB2017.db and the location file is dbloc2017.txt.
    ''' </summary>
    Public Property revitVer As String = "2017"
    ''' <summary>
    ''' A folder, not a file. removeUserInfo, addUsertoDB and CheckUserSettings each append "\FBDB"
    ''' &amp; revitVer &amp; ".db" to it to reach the main database.
    ''' </summary>
    Public Property DBLoc As String
    Public Property cmdData As ExternalCommandData
    ''' <summary>
    ''' The one long-lived connection, opened by openDBConnection on the roaming cache copy.
    ''' doesUserExistInDB, CheckUserSettings, removeUserInfo and addUsertoDB all use it and expect
    ''' it to be open.
    ''' </summary>
    Public Property sqlConnection1 As SQLiteConnection
    Public Property docPaneID As DockablePaneId
    Public Property SharedGUID As String = "{52970efd-fde3-43b0-984b-c1180f22206b}"
    Public Property SharedCurrentTabName As String = "Default"

    ''' <summary>
    ''' Maps a view type name to the Revit ViewType member of the same name, matching exactly and
    ''' case-sensitively; the "vt" filters in searchBuilder use it. A string that hits no Case falls
    ''' off the end and returns the enum's zero value, which then matches whichever views carry that
    ''' value.
    ''' </summary>
    Private Function getViewType(s As String) As ViewType
        Select Case s
            Case "AreaPlan"
                Return ViewType.AreaPlan
            Case "CeilingPlan"
                Return ViewType.CeilingPlan
            Case "ColumnSchedule"
                Return ViewType.ColumnSchedule
            Case "CostReport"
                Return ViewType.CostReport
            Case "Detail"
                Return ViewType.Detail
            Case "DraftingView"
                Return ViewType.DraftingView
            Case "DrawingSheet"
                Return ViewType.DrawingSheet
            Case "Elevation"
                Return ViewType.Elevation
            Case "EngineeringPlan"
                Return ViewType.EngineeringPlan
            Case "FloorPlan"
                Return ViewType.FloorPlan
            Case "Internal"
                Return ViewType.Internal
            Case "Legend"
                Return ViewType.Legend
            Case "LoadsReport"
                Return ViewType.LoadsReport
            Case "PanelSchedule"
                Return ViewType.PanelSchedule
            ' The spelling follows the Revit enum member, so a filter must use this exact text.
            Case "PresureLossReport"
                Return ViewType.PresureLossReport
            Case "ProjectBrowser"
                Return ViewType.ProjectBrowser
            Case "Rendering"
                Return ViewType.Rendering
            Case "Report"
                Return ViewType.Report
            Case "Schedule"
                Return ViewType.Schedule
            Case "Section"
                Return ViewType.Section
            Case "SystemBrowser"
                Return ViewType.SystemBrowser
            Case "ThreeD"
                Return ViewType.ThreeD
            Case "Undefined"
                Return ViewType.Undefined
            Case "Walkthrough"
                Return ViewType.Walkthrough
        End Select
    End Function

    ''' <summary>
    ''' Nothing is cached: each read builds a new converter and a new ImageSource from the embedded
    ''' radio-button resource, so repeated reads give distinct objects.
    ''' </summary>
    Public ReadOnly Property imageSourceForImageControl() As ImageSource
        Get
            Dim imgSrcConv As New ImageSourceConverter
            Return DirectCast(imgSrcConv.ConvertFrom(My.Resources.ui_radio_button_uncheck), ImageSource)
        End Get
    End Property

    Public Property updaterId As Autodesk.Revit.DB.UpdaterId

    ''' <summary>
    ''' The backing field is public as well as the property, so a write through either one is seen
    ''' by both; the same holds for vFBLicInfo, vSharedBol and vSharedSearchTxt below.
    ''' </summary>
    Public vRegistered As Boolean = False
    Public Property Registered As Boolean
        Get
            Return vRegistered
        End Get
        Set(value As Boolean)
            vRegistered = value
        End Set
    End Property

    Public vFBLicInfo As cl_LicInfo
    Public Property FBLicInfo As cl_LicInfo
        Get
            Return vFBLicInfo
        End Get
        Set(value As cl_LicInfo)
            vFBLicInfo = value
        End Set
    End Property

    Public Property selectedNodeVar As DevComponents.AdvTree.Node = Nothing
    Public Property selectedTreeVar As DevComponents.AdvTree.AdvTree
    ''' <summary>
    ''' ExternalEvent objects let modeless UI code ask Revit to run a handler later, when Revit
    ''' calls that handler's Execute in a valid API context.
    ''' </summary>
    Public Property handler As ExtEvent_reloadFam
    Public Property extEvent As ExternalEvent
    Public Property handler2 As ExtEvent_ShutPalette
    Public Property extEvent2 As ExternalEvent
    Public Property handler3 As ExtEvent_ExtractPartAtom
    Public Property extEvent3 As ExternalEvent
    ''' <summary>
    ''' Assigning Nothing to an IntPtr gives IntPtr.Zero.
    ''' </summary>
    Public Property windowHwnd As IntPtr = Nothing
    ''' <summary>
    ''' Created during module initialisation, so touching any member of this module also constructs
    ''' this form.
    ''' </summary>
    Public Property dockFrm As New mainFrm
    Public Property killProcess As System.Diagnostics.Process = Nothing
    Public Property ExEvent As ExternalEvent

    Public vSharedBol As Boolean = False
    Public Property SharedBol As Boolean
        Get
            Return vSharedBol
        End Get
        Set(value As Boolean)
            vSharedBol = value
        End Set
    End Property

    Public Property PBShown As Boolean = False
    Public Property CloseHiddenWindowsIni As Boolean = False

    Public vSharedSearchTxt As DevComponents.DotNetBar.Controls.MaskedTextBoxAdv
    Public Property SharedSearchTxt As DevComponents.DotNetBar.Controls.MaskedTextBoxAdv
        Get
            Return vSharedSearchTxt
        End Get
        Set(value As DevComponents.DotNetBar.Controls.MaskedTextBoxAdv)
            vSharedSearchTxt = value
        End Set
    End Property

    Public Property SharedTabCtrl As DevComponents.WpfEditors.SuperTabControl
    Public Property shareduiApp As UIApplication
    Public Property AdvSearch As Boolean = False
    Public Property WebPageIni As Boolean = False
    Public Property uiInitilized As Boolean = False
    Public Property sharedTopCBbutton As DevComponents.DotNetBar.Controls.ComboTree
    Public Property ScreenDPI As Double
    Public Property buttonImageSize As Double
    Public Property sharedopenViewbutton As DevComponents.DotNetBar.ButtonItem
    Public Property NodeChangedFromUpdater As Boolean = False

    ''' <summary>
    ''' Builds a lazy LINQ query from a filter such as "vt=FloorPlan*Or*vn=Level 1". Items are
    ''' separated by "*" and each is either key=value or an operator: "vn" matches the view name
    ''' ignoring case, and "vt" matches the view type via getViewType. Nothing is evaluated until
    ''' the caller enumerates the result. Every element of col is cast to View, so col must hold
    ''' only views.
    ''' </summary>
    Public Function searchBuilder(col As IEnumerable(Of Element), filterStr As String, doc As Document) As IEnumerable(Of Element)
        ' currentBoolOperator stays "" until the first operator, so the first condition filters
        ' the whole collection. prevElems gathers the union of earlier Or branches, and prevQuery
        ' is the latest branch, which a following And narrows.
        Dim currentBoolOperator As String = ""
        Dim elems As IEnumerable(Of Element)
        Dim prevElems As IEnumerable(Of Element)
        Dim prevQuery As IEnumerable(Of Element)
        ' An empty filter gives one empty item, and that item is read as an operator.
        Dim tokens() As String = Split(filterStr, "*")
        For Each t As String In tokens
            Dim tokSplit() As String = Split(t, "=")
            ' Only items with exactly one "=" are conditions. An item with no "=" or with two or
            ' more goes to the operator branch below. Keys other than "vn" and "vt" are ignored.
            If tokSplit.Count = 2 Then
                If currentBoolOperator = "" Then
                    Select Case tokSplit(0)
                        Case "vn"
                            ' Both sides are lowercased before comparing, so "Level 1" matches a
                            ' view named "level 1".
                            elems = From el As Autodesk.Revit.DB.View In col Where el.Name.ToLower = tokSplit(1).ToLower Select el
                            prevQuery = elems
                        Case "vt"
                            elems = From el As Autodesk.Revit.DB.View In col Where el.ViewType = getViewType(tokSplit(1)) Select el
                            prevQuery = elems
                    End Select
                Else
                    ' Or closes the current branch: its query joins prevElems, and the new
                    ' condition starts again from the whole col, unioned with all earlier
                    ' branches. Trace "vt=FloorPlan*Or*vn=Level 1": the first item sets prevQuery
                    ' to floor plans, "Or" sets the operator, and the third item moves the floor
                    ' plans into prevElems and yields views named "level 1" together with the
                    ' floor plans.
                    If currentBoolOperator = "Or" Then
                        If prevElems IsNot Nothing Then
                            prevElems = prevElems.Union(prevQuery)
                        Else
                            prevElems = prevQuery
                        End If
                        ' Cleared so that the new branch's query replaces it just below. A
                        ' following And then narrows only this branch, not the accumulated union.
                        prevQuery = Nothing
                        Select Case tokSplit(0)
                            Case "vn"
                                elems = From el As Autodesk.Revit.DB.View In col Where el.Name.ToLower = tokSplit(1).ToLower Select el
                                prevQuery = elems
                                elems = elems.Union(prevElems)
                            Case "vt"
                                elems = From el As Autodesk.Revit.DB.View In col Where el.ViewType = getViewType(tokSplit(1)) Select el
                                prevQuery = elems
                                elems = elems.Union(prevElems)
                        End Select
                    Else
                        ' And narrows the latest branch, not the full union: the condition runs
                        ' over prevQuery, and earlier Or branches are added back afterwards.
                        ' "vt=FloorPlan*And*vn=Level 1" gives only floor plans named "level 1".
                        ' "vn=a*Or*vn=b*And*vn=c" gives the views named a, plus those named b that
                        ' are also named c.
                        Select Case tokSplit(0)
                            Case "vn"
                                elems = From el As Autodesk.Revit.DB.View In prevQuery Where el.Name.ToLower = tokSplit(1).ToLower Select el
                                prevQuery = elems
                                If prevElems IsNot Nothing Then
                                    elems = elems.Union(prevElems)
                                End If
                            Case "vt"
                                elems = From el As Autodesk.Revit.DB.View In prevQuery Where el.ViewType = getViewType(tokSplit(1)) Select el
                                prevQuery = elems
                                If prevElems IsNot Nothing Then
                                    elems = elems.Union(prevElems)
                                End If
                        End Select
                    End If
                End If
            Else
                ' Only the exact text "And" selects And. Any other non-condition item, including
                ' "AND", "or" or an empty item, selects Or. The operator stays in force until the
                ' next operator item.
                If tokSplit(0) = "And" Then
                    currentBoolOperator = "And"
                Else
                    currentBoolOperator = "Or"
                End If
            End If
        Next
        ' Returns Nothing when no "vn" or "vt" item was seen. Otherwise it returns the unevaluated
        ' query, which runs each time the caller enumerates it.
        Return elems
    End Function

    ''' <summary>
    ''' Gets the font colour with a natural number passed to it.
    ''' 1 = TopLevelTreeview
    ''' 2 = 1st Child to TLTV
    ''' 3 = 2nd Child to TLTV
    ''' 4 = 3rd Child to TLTV
    ''' 5 = 4th Child to TLTV
    ''' 6 = View node
    ''' 7 = View node that is not on sheets
    ''' </summary>
    Function getFontColFromInt(i As Integer) As System.Drawing.Color
        ' Any value outside 1 to 7 matches no Case and returns the default Color, Color.Empty. The
        ' colours are read from My.Settings on each call.
        Select Case i
            Case 1
                Return My.Settings.color_TopLevelNode
            Case 2
                Return My.Settings.color_Leve1lNode
            Case 3
                Return My.Settings.color_Leve2lNode
            Case 4
                Return My.Settings.color_Leve3lNode
            Case 5
                Return My.Settings.color_Leve4lNode
            Case 6
                Return My.Settings.color_ViewNode
            Case 7
                Return My.Settings.color_ViewNotOnSheetsNode
        End Select
    End Function

    ''' <summary>
    ''' Overwrites the tab data file in the temp folder with an empty skeleton: root holding Tabs,
    ''' which has an empty AllUsers element, and Schedules. writeTabXML needs this file to exist and
    ''' relies on the root/Tabs/AllUsers path it creates.
    ''' </summary>
    Public Sub writeblankTabData()
        Dim xtNew As New XmlDocument
        xtNew.LoadXml("<?xml version='1.0' ?><root></root>")

        Dim tabNode As XmlNode = xtNew.CreateNode(XmlNodeType.Element, "Tabs", "Tabs", "")
        xtNew.DocumentElement.AppendChild(tabNode)

        Dim scheduleNode As XmlNode = xtNew.CreateNode(XmlNodeType.Element, "Schedules", "Schedules", "")
        xtNew.DocumentElement.AppendChild(scheduleNode)

        Dim userNode As XmlNode = xtNew.CreateNode(XmlNodeType.Element, "AllUsers", "AllUsers", "")
        tabNode.AppendChild(userNode)

        ' writeTabXML uses the same path. Path.GetTempPath already ends in a separator, and
        ' Windows accepts the doubled backslash.
        xtNew.Save(Path.GetTempPath() & "\mivetro_tabData.xml")

    End Sub

    ''' <summary>
    ''' Saves every custom tab's Name, Filter and User (Tag(0), Tag(1), Tag(2)) to the temp tab
    ''' file. Shared tabs go under root/Tabs/AllUsers and the rest under an element named after the
    ''' Revit user name, encoded as an element name. Elements belonging to other users are kept. If
    ''' the file does not exist, the Load below throws and the error report runs, so
    ''' writeblankTabData must have created the file first.
    ''' </summary>
    Public Sub writeTabXML()
        ' Any exception is caught and passed to TD_ErrorReport, such as a missing file or a Tag
        ' with fewer than three entries. The file then keeps whatever the last completed Save
        ' wrote, which may be the cleared version from the first pass.
        Try
            ' A user name may hold characters an element name can't (a space, an "@"); they are encoded.
            Dim userElementName As String = XmlConvert.EncodeLocalName(shareduiApp.Application.Username)
            Dim spr As DevComponents.WpfEditors.SuperTabControl = SharedTabCtrl
            Dim alltabItemsAllUsers As New List(Of DevComponents.WpfEditors.SuperTabItem)
            Dim alltabItemsUserSpec As New List(Of DevComponents.WpfEditors.SuperTabItem)

            'Sort the tabs into 3 groups
            For Each stb As DevComponents.WpfEditors.SuperTabItem In spr.Items
                ' The five built-in tabs are never saved. Every other tab is sorted by Tag(2):
                ' "AllUsers" goes to the shared list, and any other value, whichever user it
                ' names, is written under the current user's element.
                If stb.Header <> "Default" And _
                    stb.Header <> "Search" And _
                    stb.Header <> "Favourites" And _
                    stb.Header <> "OpenViews" And _
                    stb.Header <> "Start Tab" Then
                    If stb.Tag(2) = "AllUsers" Then
                        alltabItemsAllUsers.Add(stb)
                    Else
                        alltabItemsUserSpec.Add(stb)
                    End If
                End If
            Next
            'kill the old data about tabs created by this user.
            If File.Exists(Path.GetTempPath() & "\mivetro_tabData.xml") Then
                ' First pass: empty the shared AllUsers element and this user's element so the
                ' second pass can rebuild them from the current tabs. Elements of other users are
                ' left untouched. RemoveAll also drops any attributes on the emptied element.
                Dim xtOld As New XmlDocument
                xtOld.Load(Path.GetTempPath() & "\mivetro_tabData.xml")
                ' Only the first matching AllUsers element is cleared.
                Dim oldTabs2 As XmlNodeList = xtOld.SelectNodes("root/Tabs/AllUsers")
                Dim oldTabs3 As XmlNode = Nothing
                For Each xNd As XmlNode In oldTabs2
                    If xNd.Name = "AllUsers" Then
                        oldTabs3 = xNd
                        Exit For
                    End If
                Next


                If oldTabs3 IsNot Nothing Then
                    oldTabs3.RemoveAll()
                End If

                Dim oldTabs As XmlNodeList = xtOld.SelectNodes("root/Tabs/" & userElementName)
                oldTabs3 = Nothing
                For Each xNd As XmlNode In oldTabs
                    If xNd.Name = userElementName Then
                        oldTabs3 = xNd
                        Exit For
                    End If
                Next

                If oldTabs3 IsNot Nothing Then
                    oldTabs3.RemoveAll()
                Else  'Means the user node hasn't been created so we'll create it.
                    Dim newxmlNodeUserName = xtOld.CreateNode(XmlNodeType.Element, userElementName, userElementName, "")
                    Dim tabsNodes As XmlNodeList = xtOld.SelectNodes("root/Tabs")
                    For Each tabsNd As XmlNode In tabsNodes
                        If tabsNd.Name = "Tabs" Then
                            tabsNd.AppendChild(newxmlNodeUserName)
                        End If
                    Next
                End If
                ' The cleared document is saved and then reloaded below, so the second pass starts
                ' from the file as it now stands.
                xtOld.Save(Path.GetTempPath() & "\mivetro_tabData.xml")

            End If
            Dim xt As New XmlDocument

            xt.Load(Path.GetTempPath() & "\mivetro_tabData.xml")
            ' Unlike the first pass, this loop keeps the last matching element. If the file has no
            ' root/Tabs/AllUsers, oldTabsAllUsers stays Nothing and the first AppendChild throws
            ' into the Catch.
            Dim oldTabsAllUsersNode As XmlNodeList = xt.SelectNodes("root/Tabs/AllUsers")
            Dim oldTabsAllUsers As XmlNode = Nothing
            For Each xNd As XmlNode In oldTabsAllUsersNode
                If xNd.Name = "AllUsers" Then oldTabsAllUsers = xNd
            Next


            'now add the tabs for "all users".
            For Each stb As DevComponents.WpfEditors.SuperTabItem In alltabItemsAllUsers
                Dim nodeP As XmlNode
                Dim xAttributeX As XmlAttribute
                nodeP = xt.CreateNode(XmlNodeType.Element, "TabInfo", "TabInfo", "")

                xAttributeX = xt.CreateAttribute("Name")
                xAttributeX.Value = stb.Tag(0)
                nodeP.Attributes.Append(xAttributeX)
                oldTabsAllUsers.AppendChild(nodeP)

                xAttributeX = xt.CreateAttribute("Filter")
                xAttributeX.Value = stb.Tag(1)
                nodeP.Attributes.Append(xAttributeX)
                oldTabsAllUsers.AppendChild(nodeP)

                xAttributeX = xt.CreateAttribute("User")
                xAttributeX.Value = stb.Tag(2)
                nodeP.Attributes.Append(xAttributeX)
                oldTabsAllUsers.AppendChild(nodeP)
            Next

            '' Now To go and add the user Specific tabs.
            oldTabsAllUsersNode = xt.SelectNodes("root/Tabs/" & userElementName)
            For Each xNd As XmlNode In oldTabsAllUsersNode
                If xNd.Name = userElementName Then oldTabsAllUsers = xNd
            Next

            For Each stb As DevComponents.WpfEditors.SuperTabItem In alltabItemsUserSpec
                Dim nodeP As XmlNode
                Dim xAttributeX As XmlAttribute
                nodeP = xt.CreateNode(XmlNodeType.Element, "TabInfo", "TabInfo", "")

                xAttributeX = xt.CreateAttribute("Name")
                xAttributeX.Value = stb.Tag(0)
                nodeP.Attributes.Append(xAttributeX)
                oldTabsAllUsers.AppendChild(nodeP)

                xAttributeX = xt.CreateAttribute("Filter")
                xAttributeX.Value = stb.Tag(1)
                nodeP.Attributes.Append(xAttributeX)
                oldTabsAllUsers.AppendChild(nodeP)


                xAttributeX = xt.CreateAttribute("User")
                xAttributeX.Value = stb.Tag(2)
                nodeP.Attributes.Append(xAttributeX)
                oldTabsAllUsers.AppendChild(nodeP)

            Next

            ' Writes the rebuilt document over the file saved by the first pass.
            xt.Save(Path.GetTempPath() & "\mivetro_tabData.xml")
        Catch ex As Exception
            TD_ErrorReport(ex)
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Appends to error.txt in a per-user application data folder: the local time of day, a
    ''' separator, the running assembly version, the exception message and the stack trace. It then
    ''' opens that file with the shell's default program. The writer appends, so entries accumulate
    ''' across errors. The folder must already exist, otherwise the StreamWriter constructor throws
    ''' inside this handler; getDBLocation creates it as the parent of the per-version folder.
    ''' </summary>
    Public Sub TD_ErrorReport(ex As Exception)
        Dim createdVer As Boolean = False

        ' A Revit TaskDialog is set up as a warning with a single OK button and cancellation
        ' disabled.
        Dim tDialog As New TaskDialog("Family Browser Error?")

        tDialog.Id = "TD_ID"
        tDialog.CommonButtons = TaskDialogCommonButtons.Ok

        tDialog.AllowCancellation = False
        tDialog.MainIcon = TaskDialogIcon.TaskDialogIconWarning
        tDialog.MainInstruction = "Error:"
        tDialog.MainContent = "Family Browser has had an unexpected error.  A log file has been created at " &
                                Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _
                                "\ZenmeRix2015\error.txt.  Email it to support@priravia.com for support."

        Dim errFile As New System.IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\error.txt", True)
        ' Each entry starts with the time of day and a line of equals signs, so appended entries
        ' can be told apart.
        errFile.WriteLine(My.Computer.Clock.LocalTime.TimeOfDay.ToString)
        errFile.WriteLine("==============================================")
        errFile.WriteLine()

        errFile.WriteLine(System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
        errFile.WriteLine()

        errFile.WriteLine(ex.Message.ToString)
        errFile.WriteLine()

        errFile.WriteLine(ex.StackTrace.ToString)
        errFile.WriteLine()

        errFile.WriteLine()

        errFile.Close()

        Process.Start(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\error.txt")

    End Sub

    ''' <summary>
    ''' Returns the folder, not the file, that holds FBDB&lt;revitVer&gt;.db, creating folders and
    ''' copying the bundled database from DLLrunningPath when needed. A location file,
    ''' dbloc&lt;revitVer&gt;.txt in a CommonApplicationData folder, records which database folder
    ''' to use. There are three cases: the marker folder is missing, the folder exists without a
    ''' location file, or the location file is present.
    ''' </summary>
    Public Function getDBLocation() As String

        ' Both per-version folders are created up front. The roaming one under ApplicationData is
        ' the parent of the cache folder used by openDBConnection. The one under CommonDocuments
        ' is the default database folder.
        If Not IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer) Then
            IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer)
        End If
        If Not IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\TORBEFEN R2\" & revitVer) Then
            IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\TORBEFEN R2\" & revitVer)
        End If

        ' First run on this machine: create the marker folder, write a location file pointing at
        ' the CommonDocuments folder, and copy the bundled database there, overwriting any
        ' existing copy. A failure to write the location file is ignored, but a failed copy
        ' propagates to the caller.
        If Not IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2") Then
            IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2")

            Try
                Dim locFile As New System.IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt", False)
                locFile.WriteLine(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\TORBEFEN R2\" & revitVer)
                locFile.Close()
            Catch ex As Exception
                'hide error
            End Try


            System.IO.File.Copy(DLLrunningPath & "\FBDB" & revitVer & ".db", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\TORBEFEN R2\" & revitVer & "\FBDB" & revitVer & ".db", True)
            Return Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\TORBEFEN R2\" & revitVer
        Else
            ' The marker folder exists but this version has no location file. A location file
            ' pointing at the default CommonDocuments folder is written, and the bundled database
            ' is copied there only if it is missing; overwrite False keeps an existing database.
            If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt") Then

                Try
                    If Not IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\PriraVia\Family Browser R2") Then
                        IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\PriraVia\Family Browser R2")
                    End If
                    Dim file2 As New System.IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt", False)
                    file2.WriteLine(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\TORBEFEN R2\" & revitVer)
                    file2.Close()
                Catch ex As Exception

                End Try

                ''incase last time DB copy fails becasue the user hasn't opened for the first time, we'll do this:
                If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\TORBEFEN R2\" & revitVer & "\FBDB" & revitVer & ".db") Then
                    System.IO.File.Copy(DLLrunningPath & "\FBDB" & revitVer & ".db", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\TORBEFEN R2\" & revitVer & "\FBDB" & revitVer & ".db", False)

                End If

                Return Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\TORBEFEN R2\" & revitVer
            End If
            ' The location file is present, and its first line names the database folder to use,
            ' which may be any folder.
            SharedCode.Logger(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt -> Exists", True, True)
            Dim file_base As New System.IO.StreamReader(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt")
            Dim cntStr As String = file_base.ReadLine
            file_base.Close()

            ' Only the lower-case token "%userprofile%" is expanded. For example,
            ' "%userprofile%\FB" becomes the profile folder followed by "\FB". Other environment
            ' variables and other casings are left as written.
            If cntStr.Contains("%userprofile%") Then
                SharedCode.Logger("%userprofile% found in connection String", True, True)
                cntStr = cntStr.Replace("%userprofile%", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile))
            End If

            SharedCode.Logger("DB Location from file -> " & cntStr & "\FBDB" & revitVer & ".db", True, True)
            ' If the named folder exists but lacks the database, the bundled copy is placed there
            ' with overwrite on. If the folder itself is gone, the roaming cache folder is
            ' returned instead, and a leftover SQLite rollback journal beside the cached database
            ' is deleted before use. A failed delete is only logged.
            If Not File.Exists(cntStr & "\FBDB" & revitVer & ".db") Then
                SharedCode.Logger("DB File can't be found.", True, True)
                If IO.Directory.Exists(cntStr) Then
                    ''The old DB has been overwritten by something. Most liekley a non dev manually coping over an old copy.
                    System.IO.File.Copy(DLLrunningPath & "\FBDB" & revitVer & ".db", cntStr & "\FBDB" & revitVer & ".db", True)
                Else
                    SharedCode.Logger("Going to use cached copy.", True, True)
                    cntStr = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache"
                    Try
                        If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\FBDB" & revitVer & ".db-journal") Then
                            SharedCode.Logger("DB journal file exists.  Going to try and remove.", True, True)
                            File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\FBDB" & revitVer & ".db-journal")
                            SharedCode.Logger("Sucessfully deleted DB Journal File", True, True)
                        End If
                    Catch ex As Exception
                        SharedCode.Logger("Failed deleting DB Journal File", True, True)
                    End Try
                End If
            End If

            SharedCode.Logger("Returning -> " & cntStr, True, True)
            ' The folder path has no trailing separator, and callers append "\FBDB" & revitVer &
            ' ".db".
            Return cntStr
        End If
    End Function

    ''' <summary>
    ''' Closes any earlier sqlConnection1 and opens a new one on the cached database in the roaming
    ''' per-version cache folder. Errors are only logged. After a failure, sqlConnection1 is either
    ''' the old closed connection or a new unopened one, and later queries in LoguserIn will throw.
    ''' </summary>
    Sub openDBConnection(path As String)

        SharedCode.Logger("Opening DB Main DB OCnenction", True, True)
        Try

            If Not sqlConnection1 Is Nothing Then
                sqlConnection1.Close()
            End If
            Dim dbConString As String = "Data Source=" & _
                                        Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _
                                        "\TORBEFEN R2\" & revitVer & "\cache\FBDB" & revitVer & ".db"

            ' VB strings have no escape sequences, so this replaces each pair of backslashes with
            ' four. A path built from single separators passes unchanged; the same applies to the
            ' other connection strings in this module.
            dbConString = dbConString.Replace("\\", "\\\\")

            SharedCode.Logger("Constring => " & dbConString, True, True)
            sqlConnection1 = New SQLiteConnection(dbConString)
            sqlConnection1.Open()
            SharedCode.Logger("Opening DB Main DB Conenction Sucessfull", True, True)

        Catch ex As Exception
            SharedCode.Logger("Opening DB Main DB Conenction Failed" & vbCrLf & vbCrLf & ex.Message.ToString & vbCrLf & vbCrLf & ex.StackTrace.ToString, True, True)
        End Try
    End Sub

    ''' <summary>
    ''' Identifies the user by the Windows login name, not by the Revit user name. sqlConnection1
    ''' must be open and DBLoc set first, because the lookup reads the cache copy and a new user is
    ''' written to the database under DBLoc. userID must start empty so that doesUserExistInDB keeps
    ''' the first matching row. After either branch, userID holds the ID passed to
    ''' CheckUserSettings.
    ''' </summary>
    Sub LoguserIn()
        ''Check The DB For UUID based on their log in name, if they don't exist make tnew uuid and add to db.
        Dim userID As String = ""
        SharedCode.Logger("Trying To log user In -> " & Environment.UserName, True, True)
        Dim userName As String = Environment.UserName
        Dim userAdmin As String = ""
        If Not doesUserExistInDB(userName, userID, userAdmin) Then
            SharedCode.Logger(Environment.UserName & " Not found In DB - >  Adding user.", True, True)

            addUsertoDB(Environment.UserName, userID)

            SharedCode.Logger("User Added", True, True)
        Else
            SharedCode.Logger(Environment.UserName & " was found In DB.", True, True)
        End If
        CheckUserSettings(userID)

    End Sub


    ''' <summary>
    ''' Makes sure this user has a userSettings row and that the table has the prevSelGroup column.
    ''' The row is looked up on sqlConnection1. A missing row is inserted there with defaults (tabs
    ''' on the right, default colours and icon size, favourites tab shown), and then again into the
    ''' separate FBDBCacheData.db in the cache folder.
    ''' </summary>
    Private Sub CheckUserSettings(userID As String)
        'load all users and log them in
        Dim fndItem As String = "Select tabOrentation, TabSelColour, txtColour, iconSize FROM userSettings WHERE  UserID = @userID"

        '' Use the users Revit Username as the session file name.
        Dim cmds As New SQLiteCommand
        cmds.CommandText = fndItem
        cmds.CommandType = CommandType.Text
        cmds.Connection = sqlConnection1
        cmds.Parameters.AddWithValue("@userID", userID)
        Dim reader = cmds.ExecuteReader()
        Dim settingsFound As Boolean = reader.HasRows
        reader.Close()
        ' The first insert is outside any Try, so its failure propagates out of LoguserIn. The
        ' second insert, into FBDBCacheData.db, only logs its errors.
        If Not settingsFound Then
            ''Add user settings for this user.
            Dim _insertstartstr As String = "INSERT INTO [userSettings] ([userID],[tabOrentation],[TabSelColour],[txtColour],[iconSize],[ShowFavTab]) VALUES(@userID,'Right', 'default','default','default','True')"
            cmds = New SQLiteCommand
            cmds.CommandText = _insertstartstr
            cmds.CommandType = CommandType.Text
            cmds.Connection = sqlConnection1
            cmds.Parameters.AddWithValue("@userID", userID)
            cmds.ExecuteNonQuery()
            Try
                cmds = New SQLiteCommand
                cmds.CommandText = _insertstartstr
                cmds.CommandType = CommandType.Text
                cmds.Parameters.AddWithValue("@userID", userID)

                ''adding this in due to reports that DB can't be found.
                Dim cacheDBConStr As String = "Data Source=" & _
                                        Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _
                                        "\TORBEFEN R2\" & revitVer & "\cache\FBDBCacheData.db"

                cacheDBConStr = cacheDBConStr.Replace("\\", "\\\\")
                Dim cacheDBCon As New SQLiteConnection(cacheDBConStr)
                cacheDBCon.Open()

                cmds.Connection = cacheDBCon
                cmds.ExecuteNonQuery()
                cacheDBCon.Close()
            Catch ex As Exception
                SharedCode.Logger(ex.Message.ToString, True, True)
            End Try
        End If

        Dim cmds2 As New SQLiteCommand("PRAGMA table_info(userSettings)")
        Dim tables As New DataTable
        cmds2.Connection = sqlConnection1

        Dim dA2 As SQLiteDataAdapter = Nothing
        Dim tlist As New List(Of String)
        Try
            dA2 = New SQLiteDataAdapter(cmds2)
            dA2.Fill(tables)
            For i As Integer = 0 To tables.Rows.Count - 1
                tlist.Add(tables.Rows(i).Item("name").ToString)
            Next
            tables.Dispose()
            ' A count of exactly seven columns is taken as the layout without prevSelGroup. The
            ' column is added to the database under DBLoc first, outside the inner Try. If that
            ' fails, for example because the column already exists there, the outer Catch logs it
            ' and the cache copy is not changed. Once the column is added, the count is eight and
            ' this block no longer runs.
            If tlist.Count = 7 Then

                Dim fndItem2 As String

                fndItem2 = "ALTER TABLE userSettings ADD COLUMN prevSelGroup nchar(100)"

                Dim dbConString As String = "Data Source=" & DBLoc & "\FBDB" & revitVer & ".db"
                dbConString = dbConString.Replace("\\", "\\\\")
                Dim RemConnr As New SQLiteConnection(dbConString)

                cmds = New SQLiteCommand
                cmds.CommandText = fndItem2
                cmds.CommandType = CommandType.Text
                cmds.Connection = RemConnr
                RemConnr.Open()
                cmds.ExecuteNonQuery()
                RemConnr.Close()

                Try
                    cmds = New SQLiteCommand
                    cmds.CommandText = "ALTER TABLE userSettings ADD COLUMN prevSelGroup nchar(100)"
                    cmds.CommandType = CommandType.Text
                    dbConString = "Data Source=" &
                                                            Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) &
                                                             "\TORBEFEN R2\" & revitVer & "\cache\FBDB" & revitVer & ".db"
                    dbConString = dbConString.Replace("\\", "\\\\")
                    Dim cacheFBDBCon As New SQLiteConnection(dbConString)
                    cmds.Connection = cacheFBDBCon
                    cacheFBDBCon.Open()
                    cmds.ExecuteNonQuery()
                    cacheFBDBCon.Close()

                    ' The saved group from My.Settings seeds the new column for this user in the
                    ' cache copy only. Appending "" turns a Nothing setting into an empty string.
                    fndItem2 = "Update userSettings Set prevSelGroup = @prevSelGroup WHERE userID = @userID"
                    cmds = New SQLiteCommand
                    cmds.CommandText = fndItem2
                    cmds.CommandType = CommandType.Text
                    cmds.Parameters.AddWithValue("@prevSelGroup", My.Settings.sGroupSelected & "")
                    cmds.Parameters.AddWithValue("@userID", userID)
                    cmds.Connection = cacheFBDBCon
                    cacheFBDBCon.Open()
                    cmds.ExecuteNonQuery()
                    cacheFBDBCon.Close()

                Catch ex As Exception
                    SharedCode.Logger("1 -> " & ex.Message.ToString, True, True)
                End Try
            End If
        Catch ex As Exception
            SharedCode.Logger("2 -> " & ex.Message.ToString, True, True)
        End Try

    End Sub

    Private Sub removeUserInfo(str As String, idValue As String)

        ''Need to remove from main DB and the cache one.
        SharedCode.Logger("remivng Duplicate User Info -> " & str & " (" & idValue & ")", True, True)
        Dim dbConString As String = "Data Source=" & DBLoc & "\FBDB" & revitVer & ".db"
        dbConString = dbConString.Replace("\\", "\\\\")
        Dim RemConnr As New SQLiteConnection(dbConString)
        RemConnr.Open()

        Dim cmds As New SQLiteCommand
        cmds.CommandText = str
        cmds.CommandType = CommandType.Text
        cmds.Connection = RemConnr
        cmds.Parameters.AddWithValue("@id", idValue)
        cmds.ExecuteNonQuery()
        RemConnr.Close()

        cmds = New SQLiteCommand
        cmds.CommandText = str
        cmds.CommandType = CommandType.Text
        cmds.Connection = sqlConnection1
        cmds.Parameters.AddWithValue("@id", idValue)
        cmds.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Matches user names ignoring case, with UPPER on both sides. The first row fills userID,
    ''' userAdmin and the kept name, but only while userID is "", so callers must pass userID empty.
    ''' Every later row is a duplicate and is purged from both databases. Example: rows ("abc", A)
    ''' and ("ABC", B) keep A. B's ID-keyed rows are deleted, and because "ABC" &lt;&gt; "abc" under
    ''' binary comparison, so are the name-keyed rows for "ABC". Returns True when any row matched.
    ''' </summary>
    Function doesUserExistInDB(name As String, ByRef userID As String, ByRef userAdmin As String) As Boolean

        Dim fndItem As String = "SELECT UserName, UserID, UserType FROM Users WHERE UPPER(UserName) = UPPER(@name)"

        Dim cmds As New SQLiteCommand
        cmds.CommandText = fndItem
        cmds.CommandType = CommandType.Text
        cmds.Connection = sqlConnection1
        cmds.Parameters.AddWithValue("@name", name.ToUpper)
        Dim reader = cmds.ExecuteReader()
        Dim lst As New List(Of String)
        Dim keptName As String = Nothing
        ' The log records the query text and the connection string, not the name being searched.
        SharedCode.Logger("User => " & fndItem & vbCrLf & sqlConnection1.ConnectionString, True, True)
        If reader.HasRows Then
            While reader.Read
                If userID = "" Then
                    userID = reader.GetString(1)
                    userAdmin = reader.GetString(2)
                    keptName = reader.GetString(0)
                Else

                    ' Tables keyed by user ID are purged with column 1 (UserID), and the others
                    ' with column 0 (UserName) when it differs from the kept row's name.
                    removeUserInfo("DELETE FROM [Users] WHERE UserID = @id", reader.GetString(1))
                    removeUserInfo("DELETE FROM [Activity] WHERE UserID = @id", reader.GetString(1))
                    ' A duplicate with exactly the kept name keeps its name-keyed rows, since
                    ' those rows also belong to the kept user.
                    If reader.GetString(0) <> keptName Then
                        removeUserInfo("DELETE FROM [Favourites] WHERE UserName = @id", reader.GetString(0))
                        removeUserInfo("DELETE FROM [Rating] WHERE UserName = @id", reader.GetString(0))
                        removeUserInfo("DELETE FROM [SearchData] WHERE UserName = @id", reader.GetString(0))
                        removeUserInfo("DELETE FROM [Tags] WHERE UserName = @id", reader.GetString(0))
                    End If
                    removeUserInfo("DELETE FROM [UserGroupItems] WHERE UserID = @id", reader.GetString(1))
                    removeUserInfo("DELETE FROM [userSettings] WHERE UserID = @id", reader.GetString(1))
                End If
            End While
            reader.Close()

            Return True
        Else
            reader.Close()
            Return False
        End If

    End Function


    ''' <summary>
    ''' Creates a user with a new GUID and the user type taken from the DefaultNewUserType global
    ''' value. userIDRet is set before any insert, so the caller continues with this ID even if the
    ''' inserts fail. The Users row goes first to the database under DBLoc and then to the cached
    ''' FBDB file, which is the same file sqlConnection1 opens.
    ''' </summary>
    Private Sub addUsertoDB(name As String, ByRef userIDRet As String)

        Dim newGuid As String = System.Guid.NewGuid.ToString()
        userIDRet = newGuid

        'insert new user
        ''Need to add to main DB, not the cache one.
        Dim defVal As String = SharedCode.getDefaultGlobalValue("DefaultNewUserType", True)

        ' Errors in the main insert or in the group loop end the method through the outer Catch,
        ' which only logs. The cache insert has its own Catch, so a cache failure does not stop
        ' the group memberships.
        Try
            Dim _insertstartstr As String
            _insertstartstr = "INSERT INTO [Users] ([UserID],[UserName],[UserType]) " & _
                              "VALUES(@UserID, @UserName, @UserType)"

            Dim cmds As New SQLiteCommand
            cmds.CommandText = _insertstartstr
            cmds.CommandType = CommandType.Text
            cmds.Parameters.AddWithValue("@UserID", newGuid)
            cmds.Parameters.AddWithValue("@UserName", name)
            cmds.Parameters.AddWithValue("@UserType", defVal)
            Dim dbConString As String = "Data Source=" & DBLoc & "\FBDB" & revitVer & ".db"
            dbConString = dbConString.Replace("\\", "\\\\")
            Dim RemConnr As New SQLiteConnection(dbConString)
            RemConnr.Open()

            cmds.Connection = RemConnr
            cmds.ExecuteNonQuery()
            SharedCode.Logger(_insertstartstr & " inserted into SQl Conn -> " & RemConnr.ConnectionString, True, True)

            RemConnr.Close()
            Try
                userIDRet = newGuid

                _insertstartstr = "INSERT INTO [Users] ([UserID],[UserName],[UserType]) " & _
                      "VALUES(@UserID, @UserName, @UserType)"

                cmds = New SQLiteCommand
                cmds.CommandText = _insertstartstr
                cmds.CommandType = CommandType.Text
                cmds.Parameters.AddWithValue("@UserID", newGuid)
                cmds.Parameters.AddWithValue("@UserName", name)
                cmds.Parameters.AddWithValue("@UserType", defVal)
                ''adding this in due to reports that DB can't be found.
                Dim cacheDBConStr As String = "Data Source=" & _
                                        Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _
                                        "\TORBEFEN R2\" & revitVer & "\cache\FBDB" & revitVer & ".db"

                cacheDBConStr = cacheDBConStr.Replace("\\", "\\\\")
                Dim cacheDBCon As New SQLiteConnection(cacheDBConStr)
                cacheDBCon.Open()

                cmds.Connection = cacheDBCon
                cmds.ExecuteNonQuery()
                cacheDBCon.Close()

            Catch ex As Exception
                SharedCode.Logger("Line 1379 -> " & ex.Message.ToString, True, True)
                SharedCode.Logger("Line 1380 -> " & _insertstartstr, True, True)
            End Try

            ' Groups are read from the cache copy through sqlConnection1, and the new user joins
            ' each one with order '0'. Each membership row goes to the main database on a fresh
            ' connection and then to the cache copy through sqlConnection1.
            _insertstartstr = "SELECT UserGroupID FROM UserGroups"
            cmds = New SQLiteCommand
            cmds.CommandText = _insertstartstr
            cmds.CommandType = CommandType.Text
            cmds.Connection = sqlConnection1
            Dim reader = cmds.ExecuteReader()

            While reader.Read()
                Dim dbConString2 As String = "Data Source=" & DBLoc & "\FBDB" & revitVer & ".db"
                dbConString2 = dbConString2.Replace("\\", "\\\\")
                Dim RemConnr2 As New SQLiteConnection(dbConString2)
                ' The same membership GUID is used for both inserts, so the row's ID matches
                ' across the two databases.
                Dim newGuid2 As String = System.Guid.NewGuid.ToString
                Dim groupID As String = reader.GetString(0)
                _insertstartstr = "INSERT INTO [UserGroupItems] ([UserGroupItemsID],[UserID],[UserGroupID],[UserGroupOrder]) " & _
                    "VALUES(@UserGroupItemsID, @UserID, @UserGroupID,'0')"

                SharedCode.Logger("Adding user to all groups=> " & _insertstartstr & " (" & newGuid2 & ", " & newGuid & ", " & groupID & ")", True, True)
                cmds = New SQLiteCommand
                cmds.CommandText = _insertstartstr
                cmds.CommandType = CommandType.Text
                cmds.Parameters.AddWithValue("@UserGroupItemsID", newGuid2)
                cmds.Parameters.AddWithValue("@UserID", newGuid)
                cmds.Parameters.AddWithValue("@UserGroupID", groupID)
                cmds.Connection = RemConnr2
                RemConnr2.Open()
                cmds.ExecuteNonQuery()
                RemConnr2.Close()
                SharedCode.Logger("Finshed adding user to Main DB -> " & RemConnr2.ConnectionString, True, True)

                ' Errors from the cache insert are ignored, so the remaining groups are still
                ' processed.
                Try   ''Will throw an SQL error when called after the first time.
                    cmds = New SQLiteCommand
                    cmds.CommandText = _insertstartstr
                    cmds.CommandType = CommandType.Text
                    cmds.Parameters.AddWithValue("@UserGroupItemsID", newGuid2)
                    cmds.Parameters.AddWithValue("@UserID", newGuid)
                    cmds.Parameters.AddWithValue("@UserGroupID", groupID)
                    cmds.Connection = sqlConnection1
                    cmds.ExecuteNonQuery()
                    SharedCode.Logger("Finshed adding user to Cache DB -> " & sqlConnection1.ConnectionString, True, True)
                Catch ex As Exception

                End Try

            End While
            reader.Close()

        Catch ex As Exception
            SharedCode.Logger("Line 1431 -> " & ex.Message.ToString, True, True)
            SharedCode.Logger("Line 1432 -> " & ex.StackTrace.ToString, True, True)
        End Try

    End Sub

End Module
