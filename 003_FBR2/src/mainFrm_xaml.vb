' Code-behind for a WPF page shown in a Revit dockable pane, wiring toolbar buttons, tabs, the
' token search box and tree nodes to helpers defined elsewhere in the class. Each search-option
' button flips a persisted My.Settings flag, swaps its icon and reruns
' searchHasChanged_Devexpress, which also runs whenever the token list in searchTokens changes.
' The favourites tab reads family IDs from a per-user XML cache under roaming application data,
' falls back to a SQLite query on the shared sqlConnection1, and hands the list to tabClick. The
' settings and about buttons refresh in the same order: run the dialog, reapply the UI, rebuild
' tabs, reload alternate paths, then reset inactivity timers. Other buttons start external
' processes or open a page in the browser.
#Region "Imports"
Imports Autodesk.Revit.DB
Imports System.Reflection
Imports System.IO
Imports System.Windows.Forms
Imports System.Windows.Media
Imports System.Xml

Imports DevComponents.WpfEditors
Imports DevComponents.WPF.Controls

Imports DevExpress.Xpf.Editors
Imports System.Windows.Automation
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.Revit.UI

Imports Application = System.Windows.Application
Imports Window = System.Windows.Window
Imports System.Windows.Input
Imports System.Security.Permissions

#End Region

Partial Public Class mainFrm
    Inherits System.Windows.Controls.Page

#Region "Global Variables"


#End Region

    ''' <summary>
    ''' Maps a name spelled exactly like a ViewType member to that member; Select Case compares
    ''' strings case-sensitively here, so "floorplan" does not match FloorPlan and falls to Case
    ''' Else.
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
            Case Else

        End Select
    End Function

    Private Sub Tree_NewItemAdded(sender As Object, e As NewItemAddedEventArgs)
        Try

            Dim item = CType(e.NewItem, AdvTreeNode)

            ' Only nodes with a non-empty Tag get the double-click handler, so untagged nodes
            ' ignore double-clicks; the handler is attached once, when the tree reports the node
            ' as newly added.
            If item.Tag <> "" Then
                AddHandler item.MouseDoubleClick, AddressOf Nodemousedown
            End If

        Catch ex As Exception
            ' Errors such as a NewItem that is not an AdvTreeNode go to the shared error report
            ' instead of escaping the event.
            sharedVars.TD_ErrorReport(ex)
        End Try
    End Sub
    Private Sub Page_SizeChanged_1(sender As Object, e As SizeChangedEventArgs)

    End Sub
    ''' <summary>
    ''' Reads the shell open command registered for http under HKEY_CLASSES_ROOT, lower-cases it and
    ''' strips quotes. Example: "C:\Apps\Web\browser.exe" -- "%1" becomes c:\apps\web\browser.exe --
    ''' %1, which does not end in exe, so it is cut just after the last ".exe" to
    ''' c:\apps\web\browser.exe.
    ''' </summary>
    Private Function getDefaultBrowser() As String
        Dim browser = String.Empty
        Dim key As Microsoft.Win32.RegistryKey = Nothing
        Try
            key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("HTTP\shell\open\command", False)
            'trim off quotes
            browser = key.GetValue(Nothing).ToString().ToLower().Replace("""", String.Empty)
            If Not browser.EndsWith("exe") Then
                'get rid of everything after the ".exe"
                browser = browser.Substring(0, browser.LastIndexOf(".exe") + 4)
            End If
        Finally
            ' The key stays Nothing if OpenSubKey throws or finds no such key, so the check lets
            ' Finally close only a key that was actually opened, even when GetValue or the string
            ' handling throws.
            If key IsNot Nothing Then
                key.Close()
            End If
        End Try
        Return browser
    End Function
    Public Function ShowHelp(url As String) As Process
    End Function
    Private Sub getwindowHWD()
        ' Shows one blocking message box per open window of the WPF application, giving each
        ' window's Name.
        For Each item As Window In System.Windows.Application.Current.Windows
            MsgBox(item.Name)
        Next
    End Sub
    Private Sub betaTab_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles betaTab.PreviewMouseLeftButtonDown
    End Sub

    Private Sub betaTab_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles betaTab.SizeChanged
    End Sub

    Private Sub favTab_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs) Handles favTab.PreviewMouseDown
        ' Runs on every mouse press on the tab, so the favourites list is reloaded each time
        ' rather than kept from the last visit.
        favTab.Header = "Favourites"


        Dim favList As New List(Of String)

        ' The cache file sits in a cache folder keyed by revitVer, so each Revit version keeps its
        ' own favourites; the database is queried only when this file does not exist.
        If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\favourites" & ".xml") = True Then
            Dim docFavourites As New XmlDocument

            docFavourites.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\favourites" & ".xml")


            ' LastChild is taken as the root element, since an XML declaration, if present, comes
            ' first; the InnerText of each child element becomes one favourite entry.
            Dim favnode As XmlNode = docFavourites.LastChild
            For Each oNode As XmlElement In favnode.ChildNodes
                favList.Add(oNode.InnerText)
            Next
        Else
            'Go to the database
            Dim cmdstr As String = ""
            ' The @UserName parameter keeps the Windows user name out of the SQL text; only
            ' FamilyID values of rows for the current user are returned.
            cmdstr = "SELECT FamilyID " _
                & "FROM Favourites " _
                & "WHERE UserName = @UserName"

            Dim sqlCommand1 = New SQLite.SQLiteCommand()

            sqlCommand1.CommandText = cmdstr
            sqlCommand1.CommandType = CommandType.Text
            ' Reuses the class's shared connection, which ExecuteReader needs to be open already;
            ' nothing here opens or closes it.
            sqlCommand1.Connection = sqlConnection1
            sqlCommand1.Parameters.AddWithValue("@UserName", Environment.UserName)

            Dim sqlreader As SQLite.SQLiteDataReader = sqlCommand1.ExecuteReader

            If sqlreader.HasRows = True Then
                While sqlreader.Read

                    favList.Add(sqlreader.GetString(0))
                End While
            End If
            ' The reader is closed before the command is disposed, which frees the shared
            ' connection for the next command.
            sqlreader.Close()
            sqlCommand1.Dispose()
        End If

        ' Both branches produce the same list of family ID strings, passed to tabClick with 0 as
        ' its third argument.
        tabClick(favTab, favList, 0)

    End Sub

    Private Sub mainFrm_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged

    End Sub
    Private Sub btn_Settings_Click(sender As Object, e As RoutedEventArgs) Handles btn_Settings.Click
        runFBManager()
        setBrowserUI()
        ' The PopupOpen handler is detached while the selector tree is rebuilt and attached again
        ' afterwards, so popUpOpening stays subscribed exactly once across repeated clicks.
        RemoveHandler (CType(sharedVars.sharedTopCBbutton, DevComponents.DotNetBar.PopupItemControl)).PopupOpen, AddressOf popUpOpening

        rebuilduserGroupSelctor(TopSelectorCBTree, True)

        AddHandler (CType(sharedVars.sharedTopCBbutton, DevComponents.DotNetBar.PopupItemControl)).PopupOpen, AddressOf popUpOpening

        ' Writes isCacheOutOfDate to the log after the settings dialog has run.
        Logger(isCacheOutOfDate, True, True)

        rebuildTabs()

        'Read alternate paths
        readAltPathTableFromDB()

        resetInactiveTimers()
    End Sub

    Private Sub btn_Request_Click(sender As Object, e As RoutedEventArgs) Handles btn_Request.Click

        Dim dashPath = "C:\Program Files\PriraVia\Family Browser Dashboard\Dashboard.exe"


        Dim isdashAvailable As Boolean = File.Exists(dashPath)

        ' When the dashboard executable is not installed, a helper application is started instead
        ' with the argument string left in argstring by doesUserExistInDB, and the handler exits.
        If isdashAvailable = False Then

            'Need to start the apps.
            Dim argstring As String = ""

            doesUserExistInDB(Environment.UserName, "", argstring)

            Dim argument As String = argstring


            Dim addinpath As String = Reflection.Assembly.GetExecutingAssembly().Location()
            Dim workingFolder As String = System.IO.Path.GetDirectoryName(addinpath)

            Dim startInfo As New ProcessStartInfo("C:\Program Files\PriraVia\Family Browser r2\Apps\LanreVio.exe", argument)
            With startInfo
                ' CreateNoWindow only takes effect with UseShellExecute False; the child runs in
                ' the add-in assembly's own folder.
                .UseShellExecute = False
                .CreateNoWindow = True
                .WorkingDirectory = workingFolder
            End With

            Dim appProc As New Process
            appProc.StartInfo = startInfo

            appProc.Start()


            Exit Sub

        Else

            ' Stopping and starting again restarts the timer's interval from this moment.
            Tmr_DataMine.Stop()


            Tmr_DataMine.Start()

            'Open The Data Miner for this guy
            If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\dashboard") Then
                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\dashboard")
            End If

            If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\dashboard\xml") Then
                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\dashboard\xml")
            End If


            Dim argstring As String = ""

            doesUserExistInDB(Environment.UserName, "", argstring)


            Dim wdirloc As String = getDBLocation()
            ' Spaces in the database location are replaced with "|" so the path stays one
            ' space-separated argument; e.g. C:\Shared Data\fb.db becomes C:\Shared|Data\fb.db.
            Dim noSpaceloc = wdirloc.Replace(" ", "|")

            ' Argument order is database location, Revit version, then the user argument string,
            ' all separated by single spaces.
            Dim argument As String = noSpaceloc & " " & revitVer & " " & argstring

            Dim addinpath As String = Reflection.Assembly.GetExecutingAssembly().Location()
            Dim workingFolder As String = System.IO.Path.GetDirectoryName(addinpath)

            Dim startInfo As New ProcessStartInfo("C:\Program Files\PriraVia\Family Browser Dashboard\Dashboard.exe", argument)
            With startInfo
                .UseShellExecute = False
                .CreateNoWindow = True
                .WorkingDirectory = workingFolder
            End With

            Dim appProc As New Process
            appProc.StartInfo = startInfo

            appProc.Start()

            Try

                Dim textFiles As String() = System.IO.Directory.GetFiles((Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\dashboard"), "*.txt")

                Tmr_DataMine.Start()
                Logger("Past Everything", True, True)

            Catch ex As Exception
                Logger(ex.Message & vbNewLine & vbNewLine & ex.StackTrace.ToString, True, True)
            End Try

        End If

    End Sub

    Private Sub btn_Help_Click(sender As Object, e As RoutedEventArgs) Handles btn_Help.Click
        Dim helpLink As String = "http://www.priravia-support.com/Family_Browser:User_Guide"
        ' Passing a URL to Process.Start opens it through the shell, normally in the default
        ' browser.
        Process.Start(helpLink)
    End Sub



    Private Sub btn_About_Click(sender As Object, e As RoutedEventArgs) Handles btn_About.Click
        ' Same refresh sequence as the settings button, minus the user-group selector rebuild and
        ' cache logging.
        Logger("About Button Clicked", True, True)

        runAbout()
        setBrowserUI()

        rebuildTabs()

        'Read alternate paths
        readAltPathTableFromDB()

        resetInactiveTimers()
    End Sub
    Private Sub btn_famName_Click(sender As Object, e As RoutedEventArgs) Handles btn_famName.Click

        ' Toggles whether the search matches family names and saves it at once, so the choice
        ' survives restarting Revit.
        If My.Settings.bSearchFamName = False Then
            My.Settings.bSearchFamName = True

        Else
            My.Settings.bSearchFamName = False


        End If

        My.Settings.Save()

        Dim ImageSource As System.Windows.Media.ImageBrush = New ImageBrush

        ' The "Sel" icon variant marks the option as on; the image comes from a resource through
        ' BmpImageSource.
        If My.Settings.bSearchFamName = False Then
            ImageSource.ImageSource = BmpImageSource("FBR2.Fam32_32.png")

        Else
            ImageSource.ImageSource = BmpImageSource("FBR2.Fam32_32Sel.png")

        End If

        btn_famName.Background = ImageSource
        ' Content is cleared so only the image brush shows on the button.
        btn_famName.Content = ""

        ' Reruns the search so results match the new option straight away.
        searchHasChanged_Devexpress()
    End Sub

    Private Sub btn_FamType_Click(sender As Object, e As RoutedEventArgs) Handles btn_FamType.Click

        ' Same toggle, save, icon and re-search pattern as the family-name button, for family type
        ' names.
        If My.Settings.bSearchFamTypeName = False Then
            My.Settings.bSearchFamTypeName = True

        Else
            My.Settings.bSearchFamTypeName = False
        End If

        My.Settings.Save()

        Dim ImageSource As System.Windows.Media.ImageBrush = New ImageBrush

        If My.Settings.bSearchFamTypeName = False Then
            ImageSource.ImageSource = BmpImageSource("FBR2.famTypes.png")

        Else
            ImageSource.ImageSource = BmpImageSource("FBR2.famTypesSel.png")
        End If

        btn_FamType.Background = ImageSource
        btn_FamType.Content = ""

        searchHasChanged_Devexpress()
    End Sub

    Private Sub btn_FamCat_Click(sender As Object, e As RoutedEventArgs) Handles btn_FamCat.Click
        ' Same toggle pattern, for category matching.
        If My.Settings.bSearchCat = False Then
            My.Settings.bSearchCat = True

        Else
            My.Settings.bSearchCat = False
        End If

        My.Settings.Save()

        Dim ImageSource As System.Windows.Media.ImageBrush = New ImageBrush

        If My.Settings.bSearchCat = False Then
            ImageSource.ImageSource = BmpImageSource("FBR2.Cat.png")

        Else
            ImageSource.ImageSource = BmpImageSource("FBR2.CatSel.png")
        End If

        btn_FamCat.Background = ImageSource
        btn_FamCat.Content = ""

        searchHasChanged_Devexpress()
    End Sub

    Private Sub btn_FamParm_Click(sender As Object, e As RoutedEventArgs) Handles btn_FamParm.Click
        ' Same toggle pattern, for parameter matching.
        If My.Settings.bSearchparm = False Then
            My.Settings.bSearchparm = True

        Else
            My.Settings.bSearchparm = False
        End If

        My.Settings.Save()

        Dim ImageSource As System.Windows.Media.ImageBrush = New ImageBrush

        If My.Settings.bSearchparm = False Then
            ImageSource.ImageSource = BmpImageSource("FBR2.Parm.png")

        Else
            ImageSource.ImageSource = BmpImageSource("FBR2.ParmSel.png")
        End If

        btn_FamParm.Background = ImageSource
        btn_FamParm.Content = ""

        searchHasChanged_Devexpress()
    End Sub
    Private Sub btn_FamTag_Click(sender As Object, e As RoutedEventArgs) Handles btn_FamTag.Click
        ' Same toggle pattern, for tag matching.
        If My.Settings.bSearchTags = False Then
            My.Settings.bSearchTags = True

        Else
            My.Settings.bSearchTags = False
        End If

        My.Settings.Save()

        Dim ImageSource As System.Windows.Media.ImageBrush = New ImageBrush

        If My.Settings.bSearchTags = False Then
            ImageSource.ImageSource = BmpImageSource("FBR2.Tag.png")

        Else
            ImageSource.ImageSource = BmpImageSource("FBR2.TagSel.png")
        End If

        btn_FamTag.Background = ImageSource
        btn_FamTag.Content = ""

        searchHasChanged_Devexpress()
    End Sub


    Private Sub tabControl_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles tabControl.MouseDown
        ' Clicking the tabs hides the dockable pane only when isFloating is True and Registered is
        ' False.
        If isFloating = True Then
            If Not Registered Then
                Dim dockablePane As DockablePane = shareduiApp.GetDockablePane(docPaneID)

                dockablePane.Hide()

            End If
        End If


    End Sub
    Private Sub tabControl_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        Try
            ' e.Source is cast to SuperTabControl; a mismatch or an empty selection throws and is
            ' only logged.
            Dim tabSender As SuperTabControl = e.Source
            Dim tabItem As SuperTabItem = tabSender.SelectedItem
            ' A tab whose Content is still Nothing gets filled through tabClick with no list; tabs
            ' that already have content are left as they are.
            If tabItem.Content Is Nothing Then
                tabClick(tabItem, Nothing, 0)
            End If
        Catch ex As Exception
            Logger(ex.Message & vbNewLine & ex.StackTrace.ToString, True, True)
        End Try

    End Sub

    Private Sub tokenEditorBehavior_TokensChanged(sender As Object, e As TokensChangedEventArgs) Handles tokenEditorBehavior.TokensChanged
        Try
            ' Only index 0 of AddedTokens and RemovedTokens is used; removal deletes the first
            ' entry with equal text and stops, so duplicate tokens leave one at a time.
            If e.AddedTokens IsNot Nothing Then
                searchTokens.Add(e.AddedTokens(0).ToString)
            End If

            If e.RemovedTokens IsNot Nothing Then

                For i = 0 To searchTokens.Count - 1

                    If searchTokens(i).ToString = e.RemovedTokens(0).ToString Then
                        searchTokens.RemoveAt(i)
                        Logger("Removed => " & e.RemovedTokens(0).ToString, True, True)
                        Exit For
                    End If

                Next
            End If

        Catch ex As Exception
            Logger(ex.Message.ToString & vbNewLine & ex.StackTrace.ToString, True, True)


        End Try
        ' The full token list and a separator are logged, and the search reruns even when the
        ' update above threw.
        For Each item In searchTokens
            Logger(item, True, True)
        Next

        Logger("====================", True, True)
        searchHasChanged_Devexpress()
    End Sub

    Private Sub devExpress_Tokin_EditValueChanged(sender As Object, e As DevExpress.Xpf.Editors.EditValueChangedEventArgs) Handles devExpress_Tokin.EditValueChanged
        ' A Nothing value means the editor was emptied, so every token is cleared at once instead
        ' of one per TokensChanged event.
        If e.NewValue Is Nothing Then

            'Clear the tokens
            searchTokens.Clear()

            'Run a search
            searchHasChanged_Devexpress()

        End If
    End Sub
    Private Sub btn_Analytics_Click(sender As Object, e As RoutedEventArgs) Handles btn_Analytics.Click
        Dim backgroundWorker As New System.ComponentModel.BackgroundWorker
        ' The log-in record is written on a worker thread so the click does not wait for the
        ' service call.
        AddHandler backgroundWorker.DoWork, Sub() am()
        backgroundWorker.RunWorkerAsync()

        Dim Enc As New EncryptStr("ok")
        ' The payload joins the activation key without dashes, the user name and the floating flag
        ' with "|", e.g. ABCD-1234 gives ABCD1234|user|True, then encrypts it for the query
        ' string.
        Dim encstr = Enc.EncryptData(FBLicInfo.ActivationKey.Replace("-", "") & "|" & Environment.UserName & "|" & isFloating.ToString)

        Process.Start("https://analytics.priravia.net?id=" & encstr)


    End Sub

    ''' <summary>
    ''' The Analytics button's background step: records this user's log-in from Revit.
    ''' </summary>
    Sub am()
        writeLogInFromRevit()
    End Sub

    Sub writeLogInFromRevit()

        Dim loginOutput As String = ""

        ' logInFromRevit returns whether the write succeeded; loginOutput is logged on failure to
        ' explain why.
        Dim sucessfulLog = getNewService.logInFromRevit(storedActivationKey, Environment.UserName, loginOutput)

        If sucessfulLog = False Then
            Logger("Failed to write Login From Revit", True, True)
            Logger(loginOutput, True, True)

        Else
            Logger("Loggedin From Revit Write Sucessfull", True, True)
        End If

    End Sub

    Private Sub tabControl_Drop(sender As Object, e As System.Windows.DragEventArgs) Handles tabControl.Drop

    End Sub

    Private Sub LayoutGrid_DragEnter(sender As Object, e As System.Windows.DragEventArgs) Handles LayoutGrid.DragEnter

    End Sub

    Private Sub LayoutGrid_Drop(sender As Object, e As System.Windows.DragEventArgs) Handles LayoutGrid.Drop

    End Sub

End Class
