Imports System.IO
Imports Autodesk.Revit.ApplicationServices
Imports System.Reflection
Imports System.IO.File
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports System.Xml.Linq
Imports System.Data.SQLite
Imports Microsoft.Win32
Imports QlmLicenseLib
Imports System.Timers
Imports System.Xml
Imports System.ComponentModel


''' <summary>
''' Revit external application that sets up the Family Browser session. Revit calls OnStartup once
''' when the add-in loads and OnShutdown at exit. In between, the class reacts to application
''' initialisation, family loads, pane visibility and, for floating licences, to documents being
''' opened or created. It works through shared variables declared elsewhere, such as revitVer,
''' DBLoc, FBLicInfo, Registered and isFloating, so the call order inside OnStartup matters.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
Public Class ExtApp : Implements Autodesk.Revit.UI.IExternalApplication
    ''' <summary>
    ''' Hourly timer (3,600,000 ms = 60 × 60 × 1000) that reruns SharedCode.isIllegalComputerSub.
    ''' getLicInfo wires and enables it only on the single-user path where startup validation
    ''' succeeded.
    ''' </summary>
    Dim t As New System.Timers.Timer(3600000)
    ''' <summary>
    ''' Service endpoint used for the product-info query in OnStartup and for both GetLatestVersion
    ''' calls. The ActivateLicense calls pass their own literal address instead of this field.
    ''' </summary>
    Protected webServiceUrl As String = "https://quicklicensemanager.com/priravia/qlm/qlmservice.asmx"
    Private _RunningAlertId As Long = 0

    ''' <summary>
    ''' Runs after getLicInfo and getCloudSettings in OnStartup. The AltPaths table is created first
    ''' so that it exists before readAltPathTableFromDB runs at the end. openDBConnection comes
    ''' before LoguserIn and that read. getFavourites, which OnStartup calls next, queries through
    ''' sqlConnection1 after this method's openDBConnection call.
    ''' </summary>
    Private Sub cachestuffsub()

        createAltPathTableToDB()

        SharedCode.copyToCache()
        SharedCode.iniSettingsTable()
        openDBConnection(DBLoc)
        LoguserIn()

        SharedCode.readAltPathTableFromDB()

    End Sub
    Private Sub createAltPathTableToDB()

        Try
            ' IF NOT EXISTS makes the statement a no-op on every startup after the first, so
            ' running it each session leaves stored rows alone.
            Dim CreateT As String = "CREATE TABLE IF NOT EXISTS [AltPaths] ([Id] bigint NULL , [AltPathID] nchar(100) NOT NULL , [AltPathStr] nchar(100) NOT NULL, CONSTRAINT [sqlite_master_PK_AltPaths] PRIMARY KEY ([Id]))"
            Using cmdT2 As New SQLite.SQLiteCommand
                ' Opens a separate short-lived connection to the database file under DBLoc for
                ' this one statement. Both Using blocks dispose the command and connection before
                ' cachestuffsub opens the shared connection.
                Dim connStrT As String = "Data Source=" & DBLoc & "\FBDB" & revitVer & ".db"
                ' A backslash is not an escape character in VB string literals, so this turns each
                ' pair of backslashes in the path into four. A path with only single separators
                ' passes through unchanged.
                connStrT = connStrT.Replace("\\", "\\\\")
                Using cncT As New SQLiteConnection(connStrT)
                    cncT.Open()
                    cmdT2.Connection = cncT
                    cmdT2.CommandText = CreateT
                    cmdT2.ExecuteNonQuery()
                End Using
            End Using
            ' Logged after the CREATE statement succeeds, whether the table was new or already
            ' present.
            SharedCode.Logger("Read Table AltPaths Sucessfully.", True, True)

        Catch ex As Exception
            ' Failures are only logged. Startup continues, and cachestuffsub still goes on to read
            ' the table.
            SharedCode.Logger(ex.Message.ToString & vbNewLine & vbNewLine & ex.StackTrace.ToString, True, True)
        End Try



    End Sub

    ''' <summary>
    ''' Prepares the per-day journal file for this Revit session. It makes sure the Journals folder
    ''' exists, deletes older day files and appends a header with the Revit version and this
    ''' assembly's version. OnStartup calls it right after revitVer is set, because the header uses
    ''' that value.
    ''' </summary>
    Private Sub setupJournal()


        Dim journalDay As String
        If Not (IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\Journals")) Then
            IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\Journals")
        End If
        ' The retention cutoff is seven days back, counted by day of year. Example: on day 100 the
        ' cutoff is 93, so Journal_92.txt is deleted and Journal_93.txt is kept. In the first week
        ' of the year the cutoff is zero or negative, so no file is selected.
        Dim prevYearDay As Integer = DateTime.Today.DayOfYear - 7
        Dim di As New IO.DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\Journals")
        Dim lstFiles As New List(Of String)
        For Each fi As FileInfo In di.GetFiles
            ' .db files in the folder are skipped outright. Other files are kept unless their name
            ' reduces to a whole number.
            If fi.Extension = ".db" Then Continue For
            ' Name parsing: "Journal_45.txt" loses ".txt" and "Journal_" and leaves "45". A name
            ' such as "notes.txt" leaves "notes", fails TryParse and is left alone.
            journalDay = System.IO.Path.GetFileName(fi.FullName)
            journalDay = journalDay.Replace(".txt", "")
            journalDay = journalDay.Replace("Journal_", "")
            Dim i As Integer
            If Not Integer.TryParse(journalDay, i) Then Continue For
            If i < prevYearDay Then lstFiles.Add(fi.FullName)
        Next
        ' Files are collected first and deleted after the loop. The first delete that throws ends
        ' the loop inside the Try, and the remaining files stay until a later startup.
        Try
            For Each s In lstFiles
                File.Delete(s)
            Next
        Catch ex As Exception

        End Try

        ' The day number is not zero-padded and carries no year. A session on the same day of a
        ' later year therefore appends to that day's file if it still exists.
        journalFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\Journals\Journal_" & DateTime.Today.DayOfYear.ToString & ".txt"
        ' Append mode (True) keeps earlier entries when Revit is started more than once on the
        ' same day.
        Dim SW1 As New IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\Journals\Journal_" & DateTime.Today.DayOfYear.ToString & ".txt", True)
        SW1.WriteLine("Starting Revit " & revitVer)
        SW1.WriteLine("=================================")
        SW1.WriteLine("Famly Browser version Number => " & Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
        SW1.WriteLine("")
        SW1.WriteLine("")
        SW1.Close()
    End Sub

    ''' <summary>
    ''' Replaces the per-version database under the common Documents folder with the blank copy
    ''' shipped next to this assembly in DLLrunningPath. OnStartup calls it when the file at DBLoc
    ''' is missing or smaller than 30,000 bytes.
    ''' </summary>
    Private Sub rebuidDefaultDB()
        SharedCode.Logger("Rebuild Default DB.", True, True)
        If Not (IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\TORBEFEN R2\" & revitVer)) Then
            IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\TORBEFEN R2\" & revitVer)
        End If
        ' The old file is deleted before the copy, and the later Copy also passes overwrite:=True.
        If System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\TORBEFEN R2\" & revitVer & "\FBDB" & revitVer & ".db") Then
            System.IO.File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\TORBEFEN R2\" & revitVer & "\FBDB" & revitVer & ".db")
        End If
        SharedCode.Logger("Removed Corrupt DB.", True, True)
        ' After the delete this test is normally true. The copy needs the shipped FBDB file for
        ' this version in DLLrunningPath, and it throws if that file is absent; this method does
        ' not catch that exception.
        If Not (System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\TORBEFEN R2\" & revitVer & "\FBDB" & revitVer & ".db")) Then
            System.IO.File.Copy(DLLrunningPath & "\FBDB" & revitVer & ".db", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\TORBEFEN R2\" & revitVer & "\FBDB" & revitVer & ".db", overwrite:=True)
        End If
        ' The logged size comes from the file under DBLoc. It reflects the new copy only when
        ' DBLoc is this same common Documents folder.
        Dim myinfo As New FileInfo(DBLoc & "\FBDB" & revitVer & ".db")
        SharedCode.Logger("Copied Over New Blank DB.", True, True)
        SharedCode.Logger("DB Size = > " & myinfo.Length.ToString, True, True)

        SharedCode.Logger("Finished Rebuild Default DB", True, True)

    End Sub
    ''' <summary>
    ''' Fetches global settings from the web service and caches them as settings.xml in the
    ''' per-version cache folder. If the service returns nothing, it turns web features off for the
    ''' session and falls back to the cached file, or to "False" for each flag. It runs only while
    ''' WebServiceOnline is True, and after getLicInfo, whose FBLicInfo.ActivationKey it sends.
    ''' </summary>
    Private Sub getCloudSettings()


        If WebServiceOnline Then
            Try
                ' The cache folder is created here, so getFavourites can later save favourites.xml
                ' into it.
                If Not (IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache")) Then
                    IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache")
                End If
                Dim xmlData As XElement = Nothing
                Dim Mess As String = ""
                Dim gotSettings As Boolean = False
                ' The key is sent without dashes, e.g. "AB12-CD34" becomes "AB12CD34". The call
                ' fills Mess, xmlData and gotSettings through ByRef arguments.
                Dim settings = SharedCode.getNewService.getGlobalSettings(FBLicInfo.ActivationKey.Replace("-", ""), revitVer, "", Mess, xmlData, gotSettings)

                If gotSettings Then
                    ' Saving the raw reply keeps the last good settings for a later session in
                    ' which the service is unreachable.
                    xmlData.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\settings.xml")
                    cloudSettings.ByPassDBCopy = settings.ByPassDBCopy
                    cloudSettings.ByPassFileCheck = settings.ByPassFileCheck
                    cloudSettings.ShowAnalyticsButton = settings.ShowAnalyticsButton
                    SharedCode.Logger("Shoing Analytics Buttons Set to =>  " & cloudSettings.ShowAnalyticsButton, True, True)
                Else

                    ' Turning WebServiceOnline off here also makes getFavourites skip its service
                    ' call later in OnStartup.
                    WebServiceOnline = False
                    SessionRecordAnalytics = False
                    SharedCode.Logger("Webservice is not avaliable.  Turning off all webservices in this Revit session.", True, True)

                    If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\settings.xml") Then

                        Dim sCache As XElement = XElement.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\settings.xml")
                        ' Element names in the cached file are lower camel case, e.g.
                        ' byPassDBCopy. If an element is missing, Element returns Nothing and the
                        ' Value access throws into the Catch, leaving the remaining flags unset.
                        cloudSettings.ByPassDBCopy = sCache.Element("byPassDBCopy").Value.ToString
                        cloudSettings.ByPassFileCheck = sCache.Element("byPassFileCheck").Value.ToString
                        cloudSettings.ShowAnalyticsButton = sCache.Element("showAnalyticsButton").Value.ToString
                    Else

                        ' With no cache, every flag defaults to the string "False", the same
                        ' string form the cached values use.
                        cloudSettings.ByPassDBCopy = "False"
                        cloudSettings.ByPassFileCheck = "False"
                        cloudSettings.ShowAnalyticsButton = "False"
                    End If


                End If
            Catch ex As Exception
                ' Any failure, including an unreadable cache file, is logged and startup
                ' continues.
                SharedCode.Logger(ex.Message.ToString, True, True)
                SharedCode.Logger(ex.StackTrace.ToString, True, True)
            End Try

        End If

    End Sub
    ''' <summary>
    ''' Sends the user's favourites to the web service and caches the reply as favourites.xml. The
    ''' local Favourites table is read only when no cached favourites.xml exists yet. Once that file
    ''' exists, xmlData stays Nothing for the service call.
    ''' </summary>
    Private Sub getFavourites()

        If WebServiceOnline Then
            Try

                SharedCode.Logger("In getting favourites", True, True)
                Dim xmlData As XElement = Nothing
                If IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\favourites.xml") Then

                Else
                    ' The local lookup matches Environment.UserName exactly as given, while the
                    ' service call below passes it lower-cased.
                    Dim sSQL = "SELECT FamilyID FROM Favourites WHERE UserName = @UserName"
                    Dim SQLiteCmd As New SQLiteCommand
                    SQLiteCmd.CommandText = sSQL
                    SQLiteCmd.CommandType = CommandType.Text
                    ' Uses the shared connection opened by cachestuffsub through openDBConnection;
                    ' OnStartup calls this method after cachestuffsub.
                    SQLiteCmd.Connection = sqlConnection1
                    SQLiteCmd.Parameters.AddWithValue("@UserName", Environment.UserName)
                    Using myReader As SQLiteDataReader = SQLiteCmd.ExecuteReader

                        ' With no matching rows, xmlData stays Nothing and the service is still
                        ' called.
                        If myReader.HasRows Then
                            Dim settings As New XmlWriterSettings
                            settings.Indent = True

                            Dim mStream As New MemoryStream()
                            Using w As XmlWriter = XmlWriter.Create(mStream, settings)
                                w.WriteStartDocument()
                                w.WriteStartElement("Favourites")
                                ' Elements are numbered from 1 in reader order, e.g. two rows give
                                ' <favourite1> and <favourite2> under <Favourites>.
                                Dim favouriteNumber As Integer = 1
                                While myReader.Read
                                    w.WriteElementString("favourite" & favouriteNumber.ToString, myReader.GetString(0))
                                    favouriteNumber += 1
                                End While

                                w.WriteEndElement()
                                w.WriteEndDocument()
                            End Using
                            ' End Using disposes the writer, which flushes the whole document into
                            ' the stream. Rewinding to 0 lets XElement.Load read it from the
                            ' start.
                            mStream.Position = 0

                            xmlData = XElement.Load(mStream)
                        Else

                        End If
                    End Using

                End If

                Dim favData As XElement = Nothing
                Dim Mess As String = ""
                ' Returns True on success and fills favData and Mess through ByRef arguments.
                Dim fav = SharedCode.getNewService.getFavourites(FBLicInfo.ActivationKey.Replace("-", ""), revitVer, Environment.UserName.ToLower, xmlData, favData, Mess)


                If fav Then
                    SharedCode.Logger("Sucessfully returned from getting favs", True, True)
                    ' Overwrites any earlier cache. From then on, later sessions skip the local
                    ' table read.
                    favData.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\favourites.xml")
                Else
                    SharedCode.Logger("Failed in getting favourites", True, True)
                    SharedCode.Logger(Mess, True, True)

                End If
            Catch ex As Exception
                ' Exceptions are logged without changing WebServiceOnline, unlike a failed
                ' settings fetch.
                SharedCode.Logger("Failed in getting favourites", True, True)
                SharedCode.Logger(ex.Message.ToString, True, True)
                SharedCode.Logger(ex.StackTrace.ToString, True, True)
            End Try


        End If

    End Sub

    ''' <summary>
    ''' Called by Revit once when the add-in loads. revitVer must be set before the journal and
    ''' database paths are built. The database is checked, and rebuilt if needed, before its default
    ''' values are read. getLicInfo must fill FBLicInfo before getCloudSettings and getFavourites
    ''' send its key, and the pane title depends on the licence type it finds.
    ''' </summary>
    Public Function OnStartup(ByVal uiApp As UIControlledApplication) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalApplication.OnStartup

        'Assign AppEvents

        AddHandler uiApp.ControlledApplication.ApplicationInitialized, AddressOf ControlledApplication_ApplicationInitialized
        ' Get dll assembly path

        Dim thisAssemblyPath As String = Assembly.GetExecutingAssembly().Location

        ' Set dllrunning path
        DLLrunningPath = IO.Path.GetDirectoryName(thisAssemblyPath)

        ' This version string is appended to folder and database names throughout the class, e.g.
        ' FBDB<version>.db.
        revitVer = uiApp.ControlledApplication.VersionNumber

        setupJournal()
        SharedCode.Logger("Starting ini Family Browser", True, True)

        ' Product-level switch: when the product data is exactly "analyticsOnline=False",
        ' WebServiceOnline is turned off for the session. The SessionRecordAnalytics value set
        ' here is replaced by the Col8 check below. Exceptions are swallowed, and the flags keep
        ' their prior values.
        Try
            Dim lvT = New QLM.LicenseValidator
            Dim product As QlmProductInfo = CType(lvT.QlmLicenseObject.GetProductInfo(webServiceUrl, "Revit Family Browser", 7, 2, 0), QlmProductInfo)
            SharedCode.Logger(product.ProductData, True, True)
            If product.ProductData = "analyticsOnline=False" Then
                WebServiceOnline = False
                SessionRecordAnalytics = False
            End If

        Catch ex As Exception

        End Try


        DBLoc = getDBLocation()

        Dim myinfo As New FileInfo(DBLoc & "\FBDB" & revitVer & ".db")
        SharedCode.Logger("DBLocation = " & DBLoc, True, True)

        If File.Exists(myinfo.FullName) Then
            SharedCode.Logger("DB Size = > " & myinfo.Length.ToString, True, True)
            ' A file under 30,000 bytes is replaced, e.g. a 12,000-byte file is rebuilt while a
            ' 40,000-byte one is kept.
            If myinfo.Length < 30000 Then
                rebuidDefaultDB()

            End If
        Else
            SharedCode.Logger("Could Not find DB File.  Going To copy again.", True, True)
            rebuidDefaultDB()
        End If

        ' Col8 and Col9 are read only after the database check and any rebuild. Analytics stays on
        ' unless Col8 is exactly "False". Local image reading is on only when Col9 is exactly
        ' "True". An empty value therefore gives analytics on and local images off.
        If (SharedCode.getDefaultGlobalValue("Col8", True)) = "False" Then
            SessionRecordAnalytics = False
        Else
            SessionRecordAnalytics = True
        End If

        If (SharedCode.getDefaultGlobalValue("Col9", True)) = "True" Then
            readLocalImageFile = True
        Else
            readLocalImageFile = False
        End If

        ' getLicInfo also decides isFloating and Registered, which the pane title, the event
        ' wiring below and the document handlers rely on.
        getLicInfo()
        getCloudSettings()
        cachestuffsub()
        getFavourites()

        setupRibbon(uiApp)

        ' ExternalEvent.Create is called here in the API context. The handlers run later, when
        ' other code raises these events. The reload and part-atom events are created for every
        ' licence type, while the pane-closing event exists only on the floating path.
        handler = New ExtEvent_reloadFam
        ExEvent = ExternalEvent.Create(handler)
        AddHandler Tmr_DataMine.Tick, AddressOf SharedCode.Tmr_DataMine_Tick

        'setup thamnail ExtEvent
        handler3 = New ExtEvent_ExtractPartAtom
        extEvent3 = ExternalEvent.Create(handler3)

        ' dockFrm receives the controlled application now; the full UIApplication is assigned once
        ' ApplicationInitialized fires.
        dockFrm.uiAppControlled = uiApp

        ' Register the DockablePaneProvider derived class in runtime
        docPaneID = New DockablePaneId(New Guid(SharedGUID))
        ' The title suffix depends on the licence type. Floating types are tested before days
        ' left, so floating titles never show a countdown. Examples: "Pro Version" with DayLeft 5
        ' gives " - Subscription expires In 5 days"; "Trial Version" with DayLeft 20 gives " -
        ' Registered Trial"; "Pro Version" with 20 days gives no suffix.
        Dim sLimitedPart As String = ""
        If FBLicInfo.ActivationType = "Unregistered Version" Then
            sLimitedPart = " - Uregistered Trial"
        ElseIf FBLicInfo.ActivationType = "Trial Expired" Then
            sLimitedPart = " - Trial Expired"
        ElseIf FBLicInfo.ActivationType = "Standard Version - Floating" Then
            sLimitedPart = " - Floating License"
        ElseIf FBLicInfo.ActivationType = "Pro Version - Floating" Then
            sLimitedPart = " - Floating License"
        ElseIf FBLicInfo.DayLeft < 15 Then
            If FBLicInfo.ActivationType = "Trial Version" Then
                sLimitedPart = " - Trial expires In " & FBLicInfo.DayLeft & " days"
            Else
                sLimitedPart = " - Subscription expires In " & FBLicInfo.DayLeft & " days"

            End If

        ElseIf FBLicInfo.ActivationType = "Trial Version" Then
            sLimitedPart = " - Registered Trial"
        End If



        ' The pane is registered during OnStartup. Its title reads "Family Browser <version>.2"
        ' plus the suffix, and dockFrm supplies the pane's content.
        uiApp.RegisterDockablePane(docPaneID, "Family Browser " & revitVer & ".2" & sLimitedPart, dockFrm)

        ' Document handlers are wired only for floating licences. They hide the pane whenever no
        ' licence seat is held.
        If isFloating Then
            ' Assign event handlers for changes to Revit's state.
            AddHandler uiApp.ControlledApplication.DocumentOpened, AddressOf Application_DocumentOpened
            AddHandler uiApp.ControlledApplication.DocumentCreated, AddressOf Application_DocumentCreated


        End If

        Return Result.Succeeded

    End Function

    ''' <summary>
    ''' Runs once Revit has finished starting, when a full UIApplication can be built from the
    ''' sender. It stores that application for the pane and the other handlers, and subscribes to
    ''' family loads for every licence type. The visibility handler, which releases floating seats,
    ''' is attached only for floating licences.
    ''' </summary>
    Private Sub ControlledApplication_ApplicationInitialized(sender As Object, e As ApplicationInitializedEventArgs)

        Dim uiCon As Autodesk.Revit.ApplicationServices.Application = TryCast(sender, Autodesk.Revit.ApplicationServices.Application)

        ' The document and visibility handlers use shareduiApp to look up the dockable pane, so
        ' they depend on this assignment.
        shareduiApp = New Autodesk.Revit.UI.UIApplication(uiCon)
        dockFrm.uiApp = shareduiApp
        If isFloating Then
            AddHandler shareduiApp.DockableFrameVisibilityChanged, AddressOf Application_DockableDiaVizChanged
        End If


        AddHandler uiCon.FamilyLoadingIntoDocument, AddressOf familyLoaded
        SharedCode.Logger("Finished Initializing Revit.", True, True)


    End Sub
    ''' <summary>
    ''' Records a family load made outside the browser as an analytics activity through the web
    ''' service. Nothing is recorded when SessionRecordAnalytics is False or usingFB is True.
    ''' </summary>
    Public Sub familyLoaded(sender As Object, args As FamilyLoadingIntoDocumentEventArgs)

        If Not (SessionRecordAnalytics) Then ' Foget about knowing anything and return
            Return
        Else


            If usingFB = True Then

            Else


                Dim loadedFamily As New cl_Family
                ' The path is rebuilt from the event's folder and name, e.g. folder C:\Lib and
                ' name Door give C:\Lib\Door.rfa. No type is known at this point, so the type name
                ' is empty.
                loadedFamily.FamilyPathName = args.FamilyPath & "\" & args.FamilyName & ".rfa"
                loadedFamily.FamilyTypeName = ""
                ' Text values pass through SharedCode.removeQuotes before they are placed inside
                ' single-quoted SQL literals. @Date stays as a placeholder in the text sent to the
                ' service. ActivityType is fixed to "FB Not used".
                Dim activitySql As String = "INSERT INTO [Activity] ([ActivityID], [UserID], [ProjectName], [DateTime], [ActivityType], [FamilyID], [FamilyTypeID], [CompanyActKey], [revitVer], [FBVer], [cGroup], [cTab]) VALUES('" & Guid.NewGuid.ToString & "','" & SharedCode.removeQuotes(Environment.UserName) & "','" & SharedCode.removeQuotes(args.Document.PathName) & "',@Date,'FB Not used','" & SharedCode.removeQuotes(loadedFamily.FamilyPathName) & "','" & SharedCode.removeQuotes(loadedFamily.FamilyTypeName) & "','" & FBLicInfo.ActivationKey & "','" & revitVer & "','" & Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString & "','" & SharedCode.removeQuotes("") & "','" & SharedCode.removeQuotes("") & "')"
                Dim Mess As String = ""
                Dim activityWritten = SharedCode.getNewService.addFamilyInfo(activitySql, Mess)
                If Not activityWritten Then
                    SharedCode.Logger("Failed to write Family Insert Data", True, True)
                    SharedCode.Logger(Mess, True, True)
                    ' After one failed write, analytics are off for the rest of the session, so
                    ' later loads return at the first check.
                    SessionRecordAnalytics = False
                Else
                    SharedCode.Logger("Family Insert Data Write Sucessfull", True, True)
                End If
            End If
        End If
    End Sub

    Public Sub Application_DockableDiaFocChanged(sender As Object, args As Autodesk.Revit.UI.Events.DockableFrameFocusChangedEventArgs)
    End Sub
    ''' <summary>
    ''' Releases the floating licence seat when the Family Browser pane is hidden. It is attached
    ''' only when isFloating is True, and it does nothing when the pane is shown again.
    ''' </summary>
    Public Sub Application_DockableDiaVizChanged(sender As Object, args As Autodesk.Revit.UI.Events.DockableFrameVisibilityChangedEventArgs)
        ' Visibility changes of other panes are ignored.
        If docPaneID = args.PaneId Then
            Dim myDockPane As DockablePane = shareduiApp.GetDockablePane(docPaneID)
            If args.DockableFrameShown = False Then
                'Shut stuff down.
                SharedCode.Logger("Family Brwoser Hidden, releasing Floating License", True, True)
                Dim bob As String = ""
                ' The seat id MachineName-UserName must match the id that getLicInfo used to
                ' activate the seat.
                floatingLicenseObject.ReleaseFloatingLicense(Environment.MachineName & "-" & Environment.UserName, bob)
                floatingLicenseObject.EnableAutomaticRegistration = False
                floatingLicenseObject.ValidationTimerEnabled = False
                Registered = False
                ' Persisting bPalShown as False makes the next startup skip activating a seat,
                ' because getLicInfo activates only when it is True.
                My.Settings.bPalShown = False
                My.Settings.Save()

                ' Stopping the usage check keeps it from raising the closing event after the seat
                ' is gone.
                inactiveTimer.Stop()
                SharedCode.Logger("Sucessfully released Floating License", True, True)
                ' The status write runs on a BackgroundWorker, so this UI event handler returns
                ' without waiting for it.
                Dim bw As New BackgroundWorker
                AddHandler bw.DoWork, Sub(sender1, e) SharedCode.WriteFloatingLicStatus(False)
                bw.RunWorkerAsync()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Called by Revit at exit. It releases the floating seat if one is held, writes the released
    ''' status, disposes the reload event and logs a closing entry. Any exception is logged and
    ''' reported as Failed.
    ''' </summary>
    Public Function OnShutdown(ByVal uiApp As UIControlledApplication) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalApplication.OnShutdown

        Try
            Dim imgDirectory As String
            Dim thisAssemblyPath As String
            Dim assemblyFolder As String

            ' Get image directory
            imgDirectory = revitVer
            thisAssemblyPath = Assembly.GetExecutingAssembly().Location
            assemblyFolder = IO.Path.GetDirectoryName(thisAssemblyPath)
            ' Release FLoating Lic
            If isFloating Then

                ' The seat is released with the same MachineName-UserName id used to activate it.
                ' The status write here runs synchronously, unlike the one in the visibility
                ' handler.
                Dim releaseMsg As String = ""
                floatingLicenseObject.ReleaseFloatingLicense(Environment.MachineName & "-" & Environment.UserName, releaseMsg)
                SharedCode.WriteFloatingLicStatus(False)
            End If


            ExEvent.Dispose()

            SharedCode.Logger("Family Browser shut down Sucessfully.", True, True)
            ' Empty entries close off this session's block in the log.
            SharedCode.Logger("", True, False)
            SharedCode.Logger("", True, False)

            Return Result.Succeeded
        Catch ex As Exception
            SharedCode.Logger("Error on shutdown" & vbNewLine & ex.Message.ToString, True, True)
            Return Result.Failed
        End Try

    End Function
    ''' <summary>
    ''' Periodic check of floating licence usage, run by inactiveTimer's Elapsed event. When usage
    ''' is above percentUsedThreashold, it raises extEvent2 so that ExtEvent_ShutPalette runs in
    ''' Revit's API context. Otherwise it restarts the timer.
    ''' </summary>
    Private Sub inactiveTimer_elapsed(sender As Object, e As Timers.ElapsedEventArgs)

        ' Stopping the timer first keeps another Elapsed event from firing while validation is in
        ' progress.
        inactiveTimer.Stop()
        Dim NumFloatLics As Integer
        Dim ActFloatLics As Integer
        Try
            Dim FloatUsageMessage As String = ""
            floatingLicenseObject.ValidateLicense(NumFloatLics, ActFloatLics, FloatUsageMessage)
            SharedCode.Logger("Floating Lic Validate Result -> " & FloatUsageMessage & vbNewLine & "No of Licenses => " & NumFloatLics.ToString & vbNewLine & "Active Lcienses => " & ActFloatLics.ToString, True, True)
            ' Example: 9 of 10 seats active gives 90, which is not above a threshold of 90, so the
            ' timer restarts. 10 of 10 gives 100, and the pane-closing event is raised.
            Dim CalcPercentUsed As Double = (ActFloatLics / NumFloatLics) * 100
            SharedCode.Logger("Percentage used => " & CalcPercentUsed.ToString, True, True)
            If CalcPercentUsed > percentUsedThreashold Then
                SharedCode.Logger("Floating Lic usage above Threashold.  Closing down FB.", True, True)

                ' The timer is not restarted in this branch or after an exception, so checks stop
                ' until inactiveTimer is started again.
                extEvent2.Raise()

            Else
                inactiveTimer.Start()
            End If

        Catch ex As Exception
            SharedCode.Logger(ex.Message.ToString, True, True)
        End Try

    End Sub


    Private Sub AlertClicked(ByVal alertId As Long)




    End Sub
    ''' <summary>
    ''' Configures floating-licence auto-close. The check interval comes from default value Col5, in
    ''' minutes, and the usage threshold from Col6, in percent. It then creates the ExternalEvent
    ''' that closes the palette. getLicInfo calls it only on the floating path, during OnStartup.
    ''' </summary>
    Private Sub setupInactiveTimers()

        Dim TimerTime As String = SharedCode.getDefaultGlobalValue("Col5", True)
        Dim PercentUsedMax As String = SharedCode.getDefaultGlobalValue("Col6", True)
        SharedCode.Logger("Inactive Time => " & TimerTime.ToString & "  ,  Percent Used Threashold -> " & PercentUsedMax.ToString, True, True)

        ' Each call adds another Elapsed handler; getLicInfo calls this method once.
        AddHandler inactiveTimer.Elapsed, AddressOf inactiveTimer_elapsed
        inactiveTimer.Stop()
        If Not (TimerTime = "") Then
            ' Minutes are converted to milliseconds, e.g. "15" gives 15 × 60,000 = 900,000 ms. A
            ' non-numeric value makes CType throw, and this method does not catch that exception.
            inactiveTimer.Interval = CType(TimerTime, Double) * 60000
        Else
            ' An empty setting falls back to 1,800,000 ms, which is 30 minutes.
            inactiveTimer.Interval = 1800000
        End If
        inactiveTimer.Start()
        SharedCode.Logger("Inactive Time set to => " & inactiveTimer.Interval.ToString, True, True)

        If Not (PercentUsedMax = "") Then
            ' The string is converted implicitly to the threshold's type. An empty setting falls
            ' back to 90 percent.
            percentUsedThreashold = PercentUsedMax
        Else
            percentUsedThreashold = 90
        End If
        SharedCode.Logger("Floating Lic Used Threashold -> " & percentUsedThreashold, True, True)
        Try
            ' The event is created here during OnStartup, in the API context.
            ' inactiveTimer_elapsed raises it later from the timer's thread.
            handler2 = New ExtEvent_ShutPalette
            extEvent2 = ExternalEvent.Create(handler2)
        Catch ex As Exception
            SharedCode.Logger("Failed ExtApp 277 -> " & ex.Message.ToString & vbNewLine & ex.StackTrace.ToString, True, True)
        End Try


        SharedCode.Logger("Floating Lic AutoClose ExtEvent setup", True, True)


    End Sub

    ''' <summary>
    ''' Decides the licence state for the session. It fills FBLicInfo, Registered, isFloating and
    ''' storedActivationKey, and on some paths sharedLV. A non-empty FloatingXMLLocation default
    ''' value selects the floating path. Otherwise the single-user path validates, activates or
    ''' classifies the key, then records local and published version numbers and days left. Any
    ''' exception shows a message box.
    ''' </summary>
    Private Sub getLicInfo()

        Try
            'First check to see if Flaoting license is being used and is avaliable?
            FBLicInfo = New cl_LicInfo
            Dim QLMFloatingXMLLoc As String = SharedCode.getDefaultGlobalValue("FloatingXMLLocation", True)
            ' The floating path applies only when the setting is non-empty and the file exists. A
            ' setting that names a missing file marks the session unregistered.
            If QLMFloatingXMLLoc <> "" Then ' if Setting has been set to file path
                If File.Exists(QLMFloatingXMLLoc) Then ' if Flaoting reg is avaliable
                    'Setup Shutdown timers
                    isFloating = True
                    SharedCode.Logger("Floating License = True", True, True)
                    SharedCode.Logger("Floating Lic Path = " & QLMFloatingXMLLoc, True, True)
                    ' The timers and the closing event are set up before the licence manager
                    ' exists. The first Elapsed event fires only after the configured interval.
                    setupInactiveTimers()
                    Dim lv = New QLM.LicenseValidator

                    'Create a unique computer identifier so this computer can be identified later
                    floatingLicenseObject = New QlmFloatingLicenseMgr(Environment.MachineName & "-" & Environment.UserName, QLMFloatingXMLLoc, "", lv.QlmLicenseObject)
                    'Specify the number of retries for improved concurrency in the event of conflicts writing to the database
                    floatingLicenseObject.ConcurrentAccessRetries = 10
                    'Specify the timeout for nodes to be removed from the database. If the node is not updated at the timeout interval (in minutes) then it will be removed from the database
                    floatingLicenseObject.RemoveNodeTimeout = 10

                    'Initialize the database
                    Dim bRegistered As Boolean = False
                    Dim initresult As String = ""
                    Dim bRet As Boolean = floatingLicenseObject.InitializeDb(QLMFloatingXMLLoc, "", False, bRegistered, initresult)
                    SharedCode.Logger("IniDB = " & bRet.ToString & " LicRego => " & bRegistered.ToString & " IniDBRet =>" & initresult & "<-", True, True)


                    ' This MachineName-UserName id is the same one the class uses for every
                    ' activate and release call.
                    FBLicInfo.ComputerID = Environment.MachineName & "-" & Environment.UserName

                    'Validate the license
                    Dim NumFloatLics As Integer
                    Dim ActFloatLics As Integer
                    Dim FloatUsageMessage As String = ""
                    floatingLicenseObject.ValidateLicense(NumFloatLics, ActFloatLics, FloatUsageMessage)
                    SharedCode.Logger("Validate Lic = " & FloatUsageMessage & " No Lics => " & NumFloatLics.ToString & " ActLics = " & ActFloatLics.ToString, True, True)


                    'Check Features 
                    SharedCode.Logger("You have " & lv.QlmLicenseObject.DaysLeft.ToString & " days left of your subscription.", True, True)
                    ' Feature (0, 1) selects Standard; without it, a floating licence is treated
                    ' as Pro.
                    If lv.QlmLicenseObject.IsFeatureEnabledEx(0, 1) = True Then
                        SharedCode.Logger("Family Browser Standard - Floating", True, True)
                        FBLicInfo.ActivationType = "Standard Version - Floating"
                        FBLicInfo.IsItPro = False
                    Else
                        SharedCode.Logger("Family Browser Pro - Floating", True, True)
                        FBLicInfo.ActivationType = "Pro Version - Floating"
                        FBLicInfo.IsItPro = True
                    End If
                    storedActivationKey = floatingLicenseObject.GetActivationKey
                    SharedCode.Logger("Activation key => " & storedActivationKey, True, True)
                    Dim latestverno As String = String.Empty
                    Dim downloadurl As String = String.Empty
                    Dim releasedate As String = String.Empty
                    Dim localVer As New Version(Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
                    Dim serviceVer As Version = Nothing

                    Dim lvSt As String = Nothing
                    ' An empty reply falls back to the local version, so ServerVerNo then equals
                    ' LocalVerNo.
                    lvSt = lv.QlmLicenseObject.GetLatestVersion(webServiceUrl, 21, 1, 0, latestverno, downloadurl, releasedate)

                    If lvSt.Length > 0 Then
                        serviceVer = New Version(lvSt)
                    Else
                        serviceVer = localVer
                    End If
                    FBLicInfo.LocalVerNo = localVer.ToString
                    FBLicInfo.ServerVerNo = serviceVer.ToString
                    FBLicInfo.DayLeft = lv.QlmLicenseObject.DaysLeft.ToString
                    FBLicInfo.ActivationKey = floatingLicenseObject.GetActivationKey
                    FBLicInfo.ComputerKey = lv.ComputerKey
                    'Check if window is on Screen and Register Floating Lic accordingly
                    If My.Settings.bPalShown = True Then
                        Dim status As String = ""
                        Dim bob As QlmActivationStatus = floatingLicenseObject.ActivateFloatingLicense(Environment.MachineName & "-" & Environment.UserName, status)
                        SharedCode.Logger("Activating Floating Lic message = " & status & " : Days Left => " & lv.QlmLicenseObject.DaysLeft.ToString, True, True)
                        ' Activated and EvaluationIsValid both count as holding a seat. Automatic
                        ' registration and the validation timer are enabled only in that case.
                        If bob = QlmActivationStatus.Activated Or bob = QlmActivationStatus.EvaluationIsValid Then
                            SharedCode.Logger("Floating Lic Status = " & bob.ToString, True, True)
                            Registered = True
                            floatingLicenseObject.EnableAutomaticRegistration = True
                            floatingLicenseObject.ValidationTimerEnabled = True
                            My.Settings.bPalShown = True
                            My.Settings.Save()
                            Dim bw As New BackgroundWorker
                            ' The status is written on a BackgroundWorker, so startup does not
                            ' wait for it.
                            AddHandler bw.DoWork, Sub(sender1, e) SharedCode.WriteFloatingLicStatus(True)
                            bw.RunWorkerAsync()
                        Else
                            SharedCode.Logger("Floating Lic Status = " & bob.ToString, True, True)
                            floatingLicenseObject.EnableAutomaticRegistration = False
                            floatingLicenseObject.ValidationTimerEnabled = False
                            My.Settings.bPalShown = False
                            My.Settings.Save()
                            Registered = False
                        End If

                    Else
                        SharedCode.Logger("Flaoting Lic Not Connected as Palette is not vizable", True, True)
                        floatingLicenseObject.EnableAutomaticRegistration = False
                        floatingLicenseObject.ValidationTimerEnabled = False
                        My.Settings.bPalShown = False
                        My.Settings.Save()

                        Registered = False
                    End If
                    sharedLV = lv
                Else
                    SharedCode.Logger("Family Browser can not find the file -> " & QLMFloatingXMLLoc, True, True)
                    My.Settings.bPalShown = False
                    My.Settings.Save()
                    FBLicInfo.ActivationType = "Unregistered Version"
                    Registered = False
                End If
            Else
                ' Single-user path. A preset key from the default values, when present, is the one
                ' used for activation.
                Dim AppDefAK As String = SharedCode.getDefaultGlobalValue("ActivationKey", True)
                SharedCode.Logger("Single User Lic", True, True)
                SharedCode.Logger("Preset Activation Key = " & AppDefAK, True, True)
                Dim lv = New QLM.LicenseValidator
                ' The computer id joins the first CPU id and the Windows user name, e.g.
                ' "<cpu>-<user>". The same machine under another user therefore gives a different
                ' id.
                Dim strFirstProcessor As String = SharedCode.KCGetFirstCPU()
                Dim UN As String = Environment.UserName
                Dim comID As String = strFirstProcessor + "-" + UN
                FBLicInfo.ComputerID = comID
                Dim myver As String = Reflection.Assembly.GetExecutingAssembly.Location
                Dim assemblyFolder As String = IO.Path.GetDirectoryName(myver)

                Dim ret As String = ""

                ' ValidateLicenseAtStartup returns True when the stored licence validates. This
                ' branch handles the opposite case by activating either the preset key or the key
                ' held by the validator.
                If Not lv.ValidateLicenseAtStartup(comID, True, ret) Then ' Wierd - Invertion due to checing if happy
                    SharedCode.Logger("Validate at Startup =  " & ret, True, True)
                    SharedCode.Logger("Computer ID =  " & comID, True, True)
                    If Not AppDefAK = "" Then
                        lv.QlmLicenseObject.ActivateLicense("http://quicklicensemanager.com/priravia/qlm/qlmservice.asmx", AppDefAK, comID, Environment.MachineName, "5.0.00", String.Empty, ret)
                        SharedCode.Logger("Activate Lic = " & ret, True, True)

                        Dim Message As String = String.Empty
                        Dim li As ILicenseInfo = New LicenseInfo()
                        ' ParseResults fills li. The licence counts as registered only if
                        ' ValidateLicense accepts the activation and computer keys returned in li.
                        If (lv.QlmLicenseObject.ParseResults(ret, li, Message)) Then
                            SharedCode.Logger("Parse Results = " & Message, True, True)
                            FBLicInfo.ComputerKey = li.ComputerKey
                            Registered = lv.ValidateLicense(li.ActivationKey, li.ComputerKey, comID, True, ret)
                            SharedCode.Logger("Validate License = " & ret, True, True)
                            SharedCode.Logger("Registered = " & Registered.ToString, True, True)

                            If Registered Then

                                ' Classification order: feature (0, 2) means trial, then (0, 1)
                                ' means Standard, and anything else is Pro. The blocks below
                                ' repeat the same order.
                                If lv.QlmLicenseObject.IsFeatureEnabledEx(0, 2) = True Then
                                    FBLicInfo.ActivationType = "Trial Version"
                                    FBLicInfo.IsItPro = True
                                ElseIf lv.QlmLicenseObject.IsFeatureEnabledEx(0, 1) = True Then
                                    FBLicInfo.ActivationType = "Standard Version"
                                    FBLicInfo.IsItPro = False
                                Else
                                    FBLicInfo.ActivationType = "Pro Version"

                                    FBLicInfo.IsItPro = True
                                End If
                            End If
                        Else
                            SharedCode.Logger("Failed Parse Result = " & Message, True, True)
                        End If
                    Else ' No defailt Actkey in Registry. so lets get Actkey from Licvalidato(v)

                        SharedCode.Logger("Activation Key being Used = " & lv.ActivationKey, True, True)
                        If Not (lv.ActivationKey = "") Then
                            SharedCode.Logger("373 - lv.ActivationKey => " & lv.ActivationKey.ToString, True, True)

                            lv.QlmLicenseObject.ActivateLicense("http://quicklicensemanager.com/priravia/qlm/qlmservice.asmx", lv.ActivationKey, comID, Environment.MachineName, "5.0.00", String.Empty, ret)
                            SharedCode.Logger("375 - RetMsg => " & ret, True, True)
                            Dim Message As String = String.Empty
                            Dim li As ILicenseInfo = New LicenseInfo()
                            If (lv.QlmLicenseObject.ParseResults(ret, li, Message)) Then
                                SharedCode.Logger("379 - RetMsg => " & Message, True, True)
                                FBLicInfo.ComputerKey = li.ComputerKey
                                Registered = lv.ValidateLicense(li.ActivationKey, li.ComputerKey, comID, True, ret)
                                SharedCode.Logger("382 - Registered = " & Registered.ToString, True, True)
                                If Registered Then

                                    If lv.QlmLicenseObject.IsFeatureEnabledEx(0, 2) = True Then
                                        FBLicInfo.ActivationType = "Trial Version"
                                        FBLicInfo.IsItPro = True
                                    ElseIf lv.QlmLicenseObject.IsFeatureEnabledEx(0, 1) = True Then
                                        FBLicInfo.ActivationType = "Standard Version"
                                        FBLicInfo.IsItPro = False
                                    Else
                                        FBLicInfo.ActivationType = "Pro Version"

                                        FBLicInfo.IsItPro = True
                                    End If
                                Else
                                    ' A stored key that activates but then fails validation is
                                    ' labelled "Trial Expired".
                                    FBLicInfo.ActivationType = "Trial Expired"
                                    FBLicInfo.IsItPro = True
                                    Registered = False
                                End If

                            End If
                        Else
                            ' With no preset key and no stored key, the session is unregistered
                            ' and IsItPro is set to True.
                            FBLicInfo.ActivationType = "Unregistered Version"
                            FBLicInfo.IsItPro = True
                            Registered = False


                        End If
                    End If
                Else ' Reguar Path - Is Registered

                    SharedCode.Logger("Activation Key being Used = " & lv.ActivationKey, True, True)
                    ' This particular stored key is rejected. The validator's keys are deleted and
                    ' the session runs unregistered.
                    If lv.ActivationKey = "<BLOCKED_ACTIVATION_KEY>" Then
                        'Force no activation if this key is used
                        lv.DeleteKeys()
                        FBLicInfo.ActivationType = "Unregistered Version"
                        FBLicInfo.IsItPro = True
                        Registered = False
                    Else
                        If lv.QlmLicenseObject.IsFeatureEnabledEx(0, 2) = True Then
                            SharedCode.Logger("Activation Key being Used = Trial", True, True)
                            ' A trial installation that has a preset key is activated with that
                            ' key. Without one, it stays a registered trial.
                            If Not AppDefAK = "" Then
                                SharedCode.Logger("528 - lv.ActivationKey => " & lv.ActivationKey.ToString, True, True)
                                lv.QlmLicenseObject.ActivateLicense("http://quicklicensemanager.com/priravia/qlm/qlmservice.asmx", AppDefAK, comID, Environment.MachineName, "5.0.00", String.Empty, ret)
                                SharedCode.Logger("530 - RetMsg => " & ret, True, True)
                                Dim Message As String = String.Empty
                                Dim li As ILicenseInfo = New LicenseInfo()
                                If (lv.QlmLicenseObject.ParseResults(ret, li, Message)) Then
                                    SharedCode.Logger("534 - RetMsg => " & Message, True, True)
                                    FBLicInfo.ComputerKey = li.ComputerKey
                                    Registered = lv.ValidateLicense(li.ActivationKey, li.ComputerKey, comID, True, ret)
                                    SharedCode.Logger("537 - Registered = " & Registered.ToString, True, True)
                                    If Registered Then

                                        If lv.QlmLicenseObject.IsFeatureEnabledEx(0, 2) = True Then
                                            FBLicInfo.ActivationType = "Trial Version"
                                            FBLicInfo.IsItPro = True
                                        ElseIf lv.QlmLicenseObject.IsFeatureEnabledEx(0, 1) = True Then
                                            FBLicInfo.ActivationType = "Standard Version"
                                            FBLicInfo.IsItPro = False
                                        Else
                                            FBLicInfo.ActivationType = "Pro Version"

                                            FBLicInfo.IsItPro = True
                                        End If
                                    Else
                                        FBLicInfo.ActivationType = "Trial Expired"
                                        FBLicInfo.IsItPro = True
                                        Registered = False
                                    End If

                                End If
                            Else
                                FBLicInfo.ActivationType = "Trial Version"
                                FBLicInfo.IsItPro = True
                                Registered = True
                            End If

                        ElseIf lv.QlmLicenseObject.IsFeatureEnabledEx(0, 1) = True Then
                            FBLicInfo.ActivationType = "Standard Version"

                            FBLicInfo.IsItPro = False
                            Registered = True
                            ' The validator's key is written back to the database only when no
                            ' preset key exists. Inside this branch the inequality holds whenever
                            ' the stored key is non-empty.
                            If AppDefAK = "" Then

                                If AppDefAK <> lv.ActivationKey Then
                                    SharedCode.forceBackActkeyToDB(lv.ActivationKey)
                                    SharedCode.Logger("Refreshed Actkey ->" & lv.ActivationKey & " to DB", True, True)

                                End If

                            End If
                        Else
                            FBLicInfo.ActivationType = "Pro Version"

                            FBLicInfo.IsItPro = True
                            Registered = True
                            If AppDefAK = "" Then
                                SharedCode.forceBackActkeyToDB(lv.ActivationKey)
                                SharedCode.Logger("Refreshed Actkey ->" & lv.ActivationKey & " to DB", True, True)


                            End If
                        End If
                    End If
                    SharedCode.Logger("Activated", True, True)
                    sharedLV = lv

                    ' The illegal-computer check runs once now on its own thread, then hourly
                    ' through t. This happens only for a licence that validated at startup.
                    Dim th As New System.Threading.Thread(AddressOf SharedCode.isIllegalComputerSub)
                    th.Start()
                    t.AutoReset = True
                    AddHandler t.Elapsed, AddressOf timerIllegalComputer_Tick
                    t.Enabled = True

                End If
                ' Both single-user outcomes continue from here. storedActivationKey and FBLicInfo
                ' take the validator's current key.
                storedActivationKey = lv.ActivationKey
                FBLicInfo.ComputerKey = lv.ComputerKey

                Dim latestverno As String = String.Empty
                Dim downloadurl As String = String.Empty
                Dim releasedate As String = String.Empty
                Dim localVer As New Version(Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
                Dim serviceVer As Version = Nothing

                Dim lvSt As String = Nothing
                lvSt = lv.QlmLicenseObject.GetLatestVersion(webServiceUrl, 21, 1, 0, latestverno, downloadurl, releasedate)

                If lvSt.Length > 0 Then
                    serviceVer = New Version(lvSt)
                Else
                    serviceVer = localVer
                End If
                FBLicInfo.LocalVerNo = localVer.ToString
                FBLicInfo.ServerVerNo = serviceVer.ToString
                ' On this path DayLeft comes from EvaluationRemainingDays, while the floating path
                ' uses DaysLeft.
                FBLicInfo.DayLeft = lv.EvaluationRemainingDays.ToString
                FBLicInfo.ActivationKey = lv.ActivationKey
                ' IsItPro is recomputed from feature (0, 1) alone and replaces the value chosen
                ' above. For example, an "Unregistered Version" without that feature ends with
                ' IsItPro True.
                If Not lv.QlmLicenseObject.IsFeatureEnabledEx(0, 1) Then
                    FBLicInfo.IsItPro = True
                Else
                    FBLicInfo.IsItPro = False
                End If

                ' Trial licences turn analytics off for the session, overriding the Col8 value
                ' read in OnStartup.
                If lv.QlmLicenseObject.IsFeatureEnabledEx(0, 2) = True Then
                    SessionRecordAnalytics = False
                    FBLicInfo.IsItTrial = True
                Else
                    FBLicInfo.IsItTrial = False

                    Try

                        ' With fewer than 10 days left (e.g. 9), a non-trial licence is activated
                        ' again with the preset key. Failures are ignored so that startup
                        ' continues.
                        If lv.EvaluationRemainingDays < 10 Then
                            SharedCode.Logger("Less than 10 days left of subscription.  Going to try and activate", True, True)
                            SharedCode.Logger("885 - lv.ActivationKey => " & lv.ActivationKey.ToString, True, True)
                            lv.QlmLicenseObject.ActivateLicense("http://quicklicensemanager.com/priravia/qlm/qlmservice.asmx", AppDefAK, comID, Environment.MachineName, "5.0.00", String.Empty, ret)
                            SharedCode.Logger("888 - RetMsg => " & ret, True, True)
                        End If

                    Catch ex As Exception

                    End Try

                End If
            End If
        Catch ex As Exception
            ' Errors are shown in a message box rather than logged. The licence fields keep
            ' whatever was set before the failure.
            MsgBox(ex.Message.ToString & vbNewLine & ex.StackTrace.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Elapsed handler for t, which fires every hour with AutoReset on.
    ''' </summary>
    Private Sub timerIllegalComputer_Tick(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        SharedCode.isIllegalComputerSub()
    End Sub
    Public Function Application_DocumentClosing(ByVal sender As Object, ByVal args As DocumentClosingEventArgs)

        Return Autodesk.Revit.UI.Result.Succeeded


    End Function

    ''' <summary>
    ''' Attached only for floating licences. It hides the pane when no seat is held, so a newly
    ''' created document does not show the browser without a seat. FBpane keeps a reference to the
    ''' pane for other code.
    ''' </summary>
    Public Function Application_DocumentCreated(ByVal sender As Object, ByVal args As DocumentCreatedEventArgs)
        Dim myDockPane As DockablePane = shareduiApp.GetDockablePane(docPaneID)
        FBpane = myDockPane
        If Not (Registered) Then
            If myDockPane.IsShown Then
                myDockPane.Hide()
            End If
        End If

    End Function
    ''' <summary>
    ''' Applies the same rule as Application_DocumentCreated when a document is opened.
    ''' </summary>
    Public Function Application_DocumentOpened(ByVal sender As Object, ByVal args As DocumentOpenedEventArgs)
        Dim myDockPane As DockablePane = shareduiApp.GetDockablePane(docPaneID)
        FBpane = myDockPane
        If Not (Registered) Then
            If myDockPane.IsShown Then
                myDockPane.Hide()
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds one ribbon panel with a Show/Hide button that runs ExtCmd_FB from this assembly.
    ''' OnStartup calls it while ribbon items can still be created.
    ''' </summary>
    Private Sub setupRibbon(ByVal uiApp As UIControlledApplication)
        Dim thisAssemblyPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        Dim panel As RibbonPanel = uiApp.CreateRibbonPanel("Family Browser R2")
        ' The command class must be named by its full name in this assembly, including the FBR2
        ' root namespace.
        Dim buttonData As PushButtonData = New PushButtonData("Show/Hide", "Show/Hide", thisAssemblyPath, "FBR2.ExtCmd_FB")
        Dim FB As PushButton = TryCast(panel.AddItem(buttonData), PushButton)
        ' Resource names are the root namespace plus the file name, e.g. FBR2.FBIconPro.png, and
        ' must match the embedded resources exactly.
        FB.LargeImage = BmpImageSource("FBR2.FBIconPro.png")
        FB.Image = BmpImageSource("FBR2.FBIconSmall.png")
        FB.ToolTip = "Show Dockable Dialoge"
        FB.LongDescription = "Locate and find families and insert them into Revit in seconds."
        Dim helpWindow As New Autodesk.Revit.UI.ContextualHelp(Autodesk.Revit.UI.ContextualHelpType.Url, "http://www.priravia-support.com/Family_Browser:User_Guide")
        FB.SetContextualHelp(helpWindow)

    End Sub

    ''' <summary>
    ''' Loads an embedded PNG and returns its first frame as a WPF ImageSource for the ribbon icons.
    ''' GetManifestResourceStream returns Nothing for an unknown name, and the decoder then throws.
    ''' </summary>
    Private Function BmpImageSource(ByVal embeddedPath As String) As System.Windows.Media.ImageSource
        Dim stream = Me.GetType().Assembly.GetManifestResourceStream(embeddedPath)
        Dim decoder = New System.Windows.Media.Imaging.PngBitmapDecoder(stream, Windows.Media.Imaging.BitmapCreateOptions.PreservePixelFormat, Windows.Media.Imaging.BitmapCacheOption.[Default])
        Return decoder.Frames(0)

    End Function

End Class
