Imports System.ServiceModel
Imports System.Management

''' <summary>
''' Holds shared helpers: a dashboard file poller, timer and threshold setup from the Settings
''' table, analytics writes to a SOAP service, licence checks, the local SQLite cache,
''' settings-table upgrades, and image and list utilities. The members work through sharedVars, so
''' what they return depends on the connection, paths and flags that module holds at the time of the
''' call.
''' </summary>
Module SharedCode

    ''' <summary>
    ''' Win32 GDI call that ConvertBitmapToBitmapSource uses to free the HBITMAP handle created by
    ''' Bitmap.GetHbitmap; its Boolean result is ignored there.
    ''' </summary>
    Private Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As IntPtr) As Boolean

    ''' <summary>
    ''' Encodes the image as JPEG into memory and returns the bytes. On any error it shows a message
    ''' box with the message and stack trace and returns Nothing, so callers must check for Nothing.
    ''' </summary>
    Function ConvertImage(ByVal myImage As Image) As Byte()
        Try
            Dim myStream As IO.MemoryStream = New IO.MemoryStream
            myImage.Save(myStream, System.Drawing.Imaging.ImageFormat.Jpeg)
            ' VB array bounds are inclusive, so Length - 1 gives exactly Length elements: a
            ' 5120-byte stream yields indexes 0 to 5119.
            Dim myBytes(myStream.Length - 1) As Byte
            ' Save leaves Position at the end of the stream, so it must be rewound or Read would
            ' copy no bytes.
            myStream.Position = 0
            myStream.Read(myBytes, 0, myStream.Length)
            Return myBytes
        Catch ex As Exception
            MsgBox(ex.Message.ToString + vbNewLine + ex.StackTrace.ToString)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Timer handler that polls the per-version dashboard folder under roaming AppData for .txt
    ''' request files. It handles only tmpDir(0) on each tick, and GetFiles does not promise any
    ''' order. A handled file triggers sharedVars.extEvent3.
    ''' </summary>
    Public Sub Tmr_DataMine_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim tmpDir() As String = System.IO.Directory.GetFiles((Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\dashboard"), "*.txt")

        If tmpDir.Count > 0 Then
            ' The timer is stopped before any file work and this handler never restarts it, so
            ' each file found halts polling until Start is called again.
            sharedVars.Tmr_DataMine.Stop()

            ' A file whose name begins with Complete is deleted and ends the tick with the timer
            ' still stopped; no event is raised for it.
            If System.IO.Path.GetFileNameWithoutExtension(tmpDir(0)).StartsWith("Complete") Then
                System.IO.File.Delete(tmpDir(0))
                Exit Sub
            End If

            ' Reads the first two lines. The second line holds a family file path, which is handed
            ' to handler3.famPath and also names the copy below.
            Dim srm As System.IO.StreamReader = New System.IO.StreamReader(tmpDir(0))
            Dim str As String = srm.ReadLine
            Dim str2 As String = srm.ReadLine
            srm.Close()
            sharedVars.handler3.famPath = str2

            ' The request file is kept under the mined subfolder and renamed after the family
            ' file: a second line of C:\Lib\Door.rfa gives mined\Door.txt. Overwrite is True, so a
            ' repeated family replaces its earlier record. File.Copy does not create folders, so
            ' mined must already exist.
            System.IO.File.Copy(tmpDir(0), (Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\dashboard" & "\mined\" & System.IO.Path.GetFileNameWithoutExtension(str2) & ".txt"), True)
            System.IO.File.Delete(tmpDir(0))

            ' famPath is set before Raise, so the handler sees the new path when the event runs.
            sharedVars.extEvent3.Raise()
        End If

    End Sub

    ''' <summary>
    ''' Re-reads the inactivity time (Col5, in minutes) and the used-licence threshold (Col6) from
    ''' Settings through the shared connection. It then restarts inactiveTimer with the new interval
    ''' and stores the threshold. An empty value, which getDefaultGlobalValue also returns on any
    ''' error, falls back to 30 minutes and 90.
    ''' </summary>
    Public Sub resetInactiveTimers()

        Dim globalInactvivityVal As String = getDefaultGlobalValue("Col5", False)
        Dim globalUsedFloatThreasholdVal As String = getDefaultGlobalValue("Col6", False)
        SharedCode.Logger("Inactive Time => " & globalInactvivityVal.ToString & "  ,  Percent Used Threashold -> " & globalUsedFloatThreasholdVal.ToString, True, True)
        ' Stopping before the Interval change and starting after it makes the countdown begin
        ' afresh with the new interval.
        sharedVars.inactiveTimer.Stop()

        If Not globalInactvivityVal = "" Then
            ' Minutes are converted to milliseconds: a stored 15 gives 15 * 60000 = 900000. CDbl
            ' requires numeric text.
            sharedVars.inactiveTimer.Interval = CDbl(globalInactvivityVal) * 60000
        Else
            ' The default of 30 minutes is 1800000 ms.
            sharedVars.inactiveTimer.Interval = (60000 * 30)
        End If
        sharedVars.inactiveTimer.Start()

        SharedCode.Logger("Inactive Time set to => " & sharedVars.inactiveTimer.Interval.ToString, True, True)

        If Not globalUsedFloatThreasholdVal = "" Then
            ' The text read from Settings is assigned as it stands; the default below is 90.
            sharedVars.percentUsedThreashold = globalUsedFloatThreasholdVal
        Else

            sharedVars.percentUsedThreashold = 90
        End If
        Logger("Floating Lic Used Threashold -> " & sharedVars.percentUsedThreashold, True, True)

    End Sub

    ''' <summary>
    ''' Escapes text for an SQL string literal by doubling each single quote: it's becomes it''s.
    ''' Nothing is removed, and double quotes are left alone.
    ''' </summary>
    Public Function removeQuotes(s As String) As String

        s = s.Replace("'", "''")
        Return s

    End Function

    ''' <summary>
    ''' Builds a new SOAP client over an HTTPS binding on every call. Each caller uses it for one
    ''' request, so no client or channel state is shared between calls.
    ''' </summary>
    Public Function getNewService() As Svr.AnalyticsSoapClient

        'Request from the service
        Dim binding As Channels.Binding = New System.ServiceModel.BasicHttpsBinding
        Dim epa As New EndpointAddress("https://analytics.example/websvr/Analytics.asmx?wsdl")
        Dim service = New Svr.AnalyticsSoapClient(binding, epa)

        Return service

    End Function

    ''' <summary>
    ''' Reports floating-licence usage to the analytics service under a session ID: the maximum and
    ''' available counts from ValidateLicense. Does nothing while SessionRecordAnalytics is False.
    ''' </summary>
    Public Sub WriteFloatingLicStatus(ByVal newSession As Boolean)


        If sharedVars.SessionRecordAnalytics = True Then

            Try

                Logger("About to start Flaoting analytics Write", True, True)

                ' A new session gets a fresh GUID. Later calls with newSession False reuse the ID
                ' stored in sharedVars, so status rows of one session share an ID.
                If newSession = True Then
                    sharedVars.floatingLicSessionID = Guid.NewGuid.ToString
                End If

                Dim Max As Integer
                Dim Avail As Integer
                Dim message As String = ""
                ' Max and Avail start at 0 and are meant to be filled by ValidateLicense; whatever
                ' they hold after this call is what gets sent.
                sharedVars.floatingLicenseObject.ValidateLicense(Max, Avail, message)
                Dim errm As String = ""
                ' Strips dashes from the stored activation key and writes the result back to
                ' sharedVars, so every later user of storedActivationKey sees it without dashes:
                ' AB-CD-EF becomes ABCDEF.
                sharedVars.storedActivationKey = sharedVars.storedActivationKey.Replace("-", "")
                Dim errmsg As String = ""
                Dim addFamerror = getNewService().FloatingLicenseInfo(Environment.UserName, newSession, sharedVars.floatingLicSessionID, sharedVars.storedActivationKey, Max, Avail, errmsg)

                ' A failure reported by the service turns off analytics for the rest of the
                ' session, which also silences worker_DoWork and worker_DoWork_Search. An
                ' exception only logs and leaves the flag on.
                If addFamerror = False Then
                    Logger("Failed to write Floating Analytics", True, True)
                    Logger(errmsg, True, True)
                    sharedVars.SessionRecordAnalytics = False
                Else
                    Logger("Floating Analytics Write Sucessfull", True, True)
                End If

            Catch ex As Exception

                Logger("Write Floating Failed", True, True)
                Logger(ex.Message.ToString + vbNewLine + vbNewLine + ex.StackTrace.ToString, True, True)

            End Try

        End If

    End Sub


    ''' <summary>
    ''' Collapses each pair of double-quote characters into one, so the text Door ""A"" becomes Door
    ''' "A".
    ''' </summary>
    Public Function removeDoubleDoubleQuotesinTypeName(ByVal name As String) As String

        Dim newString = name.Replace("""""", """")
        Return newString

    End Function

    ''' <summary>
    ''' Records one family activity row by sending a complete INSERT statement to the service's
    ''' addFamilyInfo, and only while SessionRecordAnalytics is True. Text fields that may hold user
    ''' data go through removeQuotes. actID, famType, the activation key, the revit version and the
    ''' assembly version are inserted as they are.
    ''' </summary>
    Public Function worker_DoWork(ByVal tmpFamCl As cl_Family, ByVal famType As String, ByVal actID As String, ByVal docName As String) As Boolean
        If sharedVars.SessionRecordAnalytics = True Then

            ' Dashes are removed from the activity ID, so a 36-character GUID string becomes 32
            ' hex characters.
            actID = actID.Replace("-", "")
            ' @Date stays in the text as a named placeholder, and no value for it is passed from
            ' here. FBVer is the executing assembly's four-part version string, such as 1.0.0.0.
            Dim mSQL As String = "INSERT INTO [Activity] ([ActivityID],[UserID],[ProjectName],[Date],[ActivityType],[FamilyID],[FamilyTypeID],[CompanyActKey],[RevitVer],[FBVer],[cGroup],[cTab]) VALUES('" & actID & "','" & removeQuotes(Environment.UserName) & "','" & removeQuotes(docName) & "',@Date,'" & famType & "','" & removeQuotes(tmpFamCl.FamilyPathName) & "','" & removeQuotes(tmpFamCl.FamilyTypeName) & "','" & sharedVars.FBLicInfo.ActivationKey & "','" & sharedVars.revitVer & "','" & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString() & "','" & removeQuotes(sharedVars.selectedGroupName) & "','" & removeQuotes(sharedVars.selectedTabName) & "')"
            Dim errm As String = ""
            Dim addFamerror = SharedCode.getNewService().addFamilyInfo(mSQL, errm)
            If addFamerror = False Then
                Logger("Failed to write Family Insert Data", True, True)
                Logger(errm, True, True)
                ' A failure reported by the service disables all further analytics writes for the
                ' session.
                sharedVars.SessionRecordAnalytics = False
            Else
                Logger("Family Insert Data Write Sucessfull", True, True)
            End If
        End If
    End Function

    ''' <summary>
    ''' Records one search through the service's addSearchInfo: the terms joined with |, the result
    ''' count and the elapsed time. Runs only while SessionRecordAnalytics is True.
    ''' </summary>
    Public Function worker_DoWork_Search(ByVal searchStr As List(Of String), ByVal searchRes As Integer, ByVal searchTime As TimeSpan) As Boolean

        If sharedVars.SessionRecordAnalytics = True Then
            Dim searchString As String = ""
            For Each itm In searchStr
                searchString = searchString & itm & "|"
            Next
            ' Drops the trailing separator, so terms door and single give door|single| and then
            ' door|single. This needs at least one term: with an empty list Substring receives a
            ' length of -1 and throws.
            searchString = searchString.Substring(0, searchString.Length - 1)
            ' Each search gets its own GUID, kept with its dashes, unlike the activation key in
            ' the same row.
            Dim searchID As String = Guid.NewGuid.ToString
            Dim errm As String = ""

            ' @SearchRes, @Date, @SearchTime and @searchTimeStr remain placeholders in the text.
            ' The result count and the TimeSpan text, for example 00:00:01.2500000, travel as
            ' separate arguments to addSearchInfo.
            Dim mSQL As String = "INSERT INTO [searchActivity] ([CompanyID],[SearchID],[SearchStr],[SearchResNo],[UserName],[SearchDate],[SearchTime],[RevitVer],[FBVer],[searchTimeStr]) VALUES('" & sharedVars.FBLicInfo.ActivationKey.Replace("-", "") & "','" & searchID & "','" & removeQuotes(searchString) & "',@SearchRes,'" & removeQuotes(Environment.UserName) & "',@Date,@SearchTime,'" & sharedVars.revitVer & "','" & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString() & "',@searchTimeStr)"
            Dim sTime As TimeSpan = New TimeSpan

            Dim addFamerror = SharedCode.getNewService().addSearchInfo(mSQL, searchRes, searchTime.ToString, errm)

            If addFamerror = False Then
                Logger("Failed to write Search Data", True, True)
                Logger(errm, True, True)
                sharedVars.SessionRecordAnalytics = False
            Else
                Logger("Search Data Write Sucessfull", True, True)
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads settings.ini beside the running DLL and returns whether the requested switch is set to
    ''' True. str must include the trailing =, as in bypassFileCheck=. Only bypassFileCheck and
    ''' bypassDBCopy2Local are recognised, so any other str returns False.
    ''' </summary>
    Public Function checkSettingsINI(ByVal str As String) As Boolean

        Dim foundStrBool As Boolean

        If System.IO.File.Exists(sharedVars.DLLrunningPath & "\" & "settings.ini") Then
            Dim startupReader As IO.StreamReader = New System.IO.StreamReader(sharedVars.DLLrunningPath & "\" & "settings.ini")
            ' Scans up to the first line carrying the requested key and stops there, so later
            ' lines with the same key are ignored.
            While startupReader.Peek <> -1
                Dim startupSTR As String = startupReader.ReadLine()
                If startupSTR.StartsWith("bypassFileCheck=") Then
                    ' For the line bypassFileCheck=True, Split gives bypassFileCheck and True, and
                    ' re-appending = lets the key be compared with str. The value check is
                    ' case-sensitive, so true or TRUE counts as False.
                    Dim strStartupStr() As String = Split(startupSTR, "=")
                    If strStartupStr(0) & "=" = str Then

                        If strStartupStr(1) = "True" Then
                            foundStrBool = True
                            Exit While
                        Else
                            foundStrBool = False
                            Exit While
                        End If

                    End If
                ElseIf startupSTR.StartsWith("bypassDBCopy2Local=") Then
                    Dim strStartupStr() As String = Split(startupSTR, "=")
                    If strStartupStr(0) & "=" = str Then

                        If strStartupStr(1) = "True" Then
                            foundStrBool = True
                            Exit While
                        Else
                            foundStrBool = False
                            Exit While
                        End If

                    End If
                End If
            End While


        Else
            ' A missing settings.ini means no bypass.
            foundStrBool = False

        End If

        Return foundStrBool

    End Function

    ''' <summary>
    ''' Pushes the locally cached settings.xml to the service and copies three of its flags into
    ''' cloudSettings. When the service is offline or the file is missing, all three flags are set
    ''' to the text False, which copyToCache then reads.
    ''' </summary>
    Public Sub updateSettingsToCloud()

        If sharedVars.WebServiceOnline = True Then

            If System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\settings.xml") Then
                'read the xml file

                Dim doc As System.Xml.Linq.XElement = System.Xml.Linq.XElement.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\settings.xml")
                ' Values are kept as text; copyToCache compares ByPassDBCopy against the exact
                ' strings True and False.
                sharedVars.cloudSettings.ByPassDBCopy = doc.Element("byPassDBCopy").Value.ToString
                sharedVars.cloudSettings.ByPassFileCheck = doc.Element("byPassFileCheck").Value.ToString
                sharedVars.cloudSettings.ShowAnalyticsButton = doc.Element("showAnalyticsButton").Value.ToString

                'update the table
                Dim errm As String = ""
                ' The whole XML element goes to setGlobalSettings along with the dash-free
                ' activation key and the revit version. A failed push is only logged, and the
                ' flags read above stay set.
                Dim setGlobalSettings = SharedCode.getNewService().setGlobalSettings(sharedVars.FBLicInfo.ActivationKey.Replace("-", ""), sharedVars.revitVer, "", doc, errm)
                If setGlobalSettings = True Then
                    Logger("Pushed Settings to cloud => Sucess", True, True)
                Else
                    Logger("Pushed Settings to cloud => Failed", True, True)
                    Logger(errm, True, True)
                End If

            Else
                sharedVars.cloudSettings.ByPassDBCopy = "False"
                sharedVars.cloudSettings.ByPassFileCheck = "False"
                sharedVars.cloudSettings.ShowAnalyticsButton = "False"
            End If
        Else

            sharedVars.cloudSettings.ByPassDBCopy = "False"
            sharedVars.cloudSettings.ByPassFileCheck = "False"
            sharedVars.cloudSettings.ShowAnalyticsButton = "False"

        End If
    End Sub
    ''' <summary>
    ''' Appends one entry to sharedVars.journalFile, but only if that file already exists; this
    ''' method never creates it. Each call opens and closes its writer, so an entry is on disk when
    ''' the call returns. Every exception is swallowed, so logging cannot interrupt the caller.
    ''' </summary>
    Public Sub Logger(ByVal str As String, ByVal newline As Boolean, Optional ByVal dateShown As Boolean = True)

        Try

            If System.IO.File.Exists(sharedVars.journalFile) Then

                Dim txtString As System.IO.StreamWriter = New System.IO.StreamWriter(sharedVars.journalFile, True)

                ' With newline False the entry is left open for the next call to finish.
                ' getDefaultGlobalValue logs its query this way and then appends the return value
                ' with dateShown False, which gives one journal line.
                If newline = True Then
                    If dateShown = True Then
                        ' The timestamp is the current culture's short date and long time,
                        ' followed by -> and the message.
                        txtString.WriteLine(Date.Now.ToShortDateString & " " & Date.Now.ToLongTimeString & " -> " & str)
                    Else
                        txtString.WriteLine(str)
                    End If

                Else
                    If dateShown = True Then
                        txtString.Write(Date.Now.ToShortDateString & " " & Date.Now.ToLongTimeString & " -> " & str)
                    Else
                        txtString.Write(str)
                    End If
                End If

                txtString.Close()

            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Loads the alternative library paths from AltPaths into sharedVars.altLibPaths. It then sets
    ''' sharedVars.rootLibPath to the folder shared by every indexed family path. Uses the shared
    ''' connection, which must be open. Any failure, including an empty Family table, is logged and
    ''' leaves rootLibPath as it was.
    ''' </summary>
    Public Sub readAltPathTableFromDB()

        Try

            Dim mSQL As String = "SELECT AltPathStr FROM AltPaths"

            ' Set the command object
            Dim sqlCommand1 As New SQLite.SQLiteCommand
            ' Set the SQL string
            sqlCommand1.CommandText = mSQL
            ' Say that the SQL string is a text query
            sqlCommand1.CommandType = CommandType.Text
            ' Attach the connection for the command object
            sqlCommand1.Connection = sharedVars.sqlConnection1
            ' Execute the command
            Dim sqlReader1 As SQLite.SQLiteDataReader = sqlCommand1.ExecuteReader()

            ' The list is cleared only when rows exist, so an empty AltPaths table leaves earlier
            ' entries in place.
            If sqlReader1.HasRows Then
                sharedVars.altLibPaths.Clear()
                Do While sqlReader1.Read()

                    sharedVars.altLibPaths.Add(sqlReader1.GetValue(0).ToString)


                Loop
            End If
            sqlReader1.Close()

            Logger("Read Table AltPaths Sucessfully. " & sharedVars.altLibPaths.Count.ToString & " Paths added.", True, True)

            mSQL = "SELECT DISTINCT FamilyPath FROM Family"

            ' Set the command object
            sqlCommand1 = New SQLite.SQLiteCommand
            ' Set the SQL string
            sqlCommand1.CommandText = mSQL
            ' Say that the SQL string is a text query
            sqlCommand1.CommandType = CommandType.Text
            ' Attach the connection for the command object
            sqlCommand1.Connection = sharedVars.sqlConnection1
            ' Execute the command
            sqlReader1 = sqlCommand1.ExecuteReader()

            Dim sPaths As New List(Of String)
            If sqlReader1.HasRows = True Then
                Do While sqlReader1.Read()
                    ' Paths are lowercased so the prefix test below ignores case. One fixed
                    ' documentation-file path is left out of the prefix search.
                    If sqlReader1.GetValue(0).tolower <> "c:\program files\vendor\family browser r2\docs\setting up family browser.pdf" Then
                        sPaths.Add(sqlReader1.GetValue(0).tolower)
                    End If
                Loop
            End If
            sqlReader1.Close()

            ' Tries prefix lengths from the shortest path's length minus one down to zero and
            ' keeps those that every path starts with; First then picks the longest. For
            ' c:\lib\doors\a.rfa and c:\lib\desks\b.rfa the shortest length is 18, so lengths 17
            ' to 0 are tried and the first match is c:\lib\d. Length 0 always matches, so the
            ' result is never empty once sPaths has items; with no items, Min throws.
            Dim listOfLktsPaths = From len In Enumerable.Reverse(Enumerable.Range(0, sPaths.Min(Function(s) s.Length)))
               Let possibleMatch = sPaths.First.Substring(0, len)
               Where sPaths.All(Function(e) e.StartsWith(possibleMatch))
               Select possibleMatch

            ' GetDirectoryName trims a partial last segment, so c:\lib\d gives c:\lib. A prefix
            ' ending in a separator, such as c:\lib\, also gives c:\lib.
            Dim path As String = System.IO.Path.GetDirectoryName(listOfLktsPaths.First)
            sharedVars.rootLibPath = path
            Logger("Root Library Path = " & sharedVars.rootLibPath, True, True)
            For Each itm In sharedVars.altLibPaths

                Logger("Alt Library Paths = " & itm, True, True)

            Next

        Catch ex As Exception

            Logger("Failed Reading Alt Paths -> " & ex.Message.ToString & vbNewLine & vbNewLine & ex.StackTrace.ToString, True, True)

        End Try

    End Sub

    ''' <summary>
    ''' For registered copies, builds a computer ID from the first CPU ID and the Windows user name
    ''' and stores it on FBLicInfo. It then asks the licence server whether this computer is
    ''' flagged. The flag goes to sharedVars.isIllegalComputer and the cleaned server message to
    ''' isIllegalComputerMsg. Exceptions are swallowed, and those two fields then keep their earlier
    ''' values.
    ''' </summary>
    Public Sub isIllegalComputerSub()
        Try

            If sharedVars.Registered = True Then

                Dim strCPUID As String = KCGetFirstCPU()
                Dim strCurUserName As String = Environment.UserName

                ' The ID has the form <cpu id>-<user name>, so one machine yields a different ID
                ' for each Windows user.
                Dim strComputerID As String = strCPUID & "-" & strCurUserName

                sharedVars.FBLicInfo.ComputerID = strComputerID
                Dim _strIsIllegalRes As String = ""

                sharedVars.isIllegalComputer = sharedVars.sharedLV.QlmLicenseObject.IsIllegalComputer("http://quicklicensemanager.com/vendor/qlm/qlmservice.asmx", sharedVars.sharedLV.ActivationKey, sharedVars.sharedLV.ComputerKey, strComputerID, System.Environment.MachineName, "5.0.00", _strIsIllegalRes)

                ' The two Replace calls strip the fixed XML text around the server's error message
                ' and leave the message itself. A reply that does not match that exact text passes
                ' through unchanged.
                _strIsIllegalRes = _strIsIllegalRes.Replace("<?xml version=""1.0"" encoding=""utf-8""?> <QuickLicenseManager><error>", "")
                _strIsIllegalRes = _strIsIllegalRes.Replace("</error> <errorCode>202</errorCode> </QuickLicenseManager>", "")
                sharedVars.isIllegalComputerMsg = _strIsIllegalRes
                Logger("IsIllegalCOmputer = " & _strIsIllegalRes, True, True)

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps Environment.OSVersion to a short label by platform, then by major and minor version.
    ''' Win32NT 6.1 gives Win7/Win2008Server R2, and an NT major version outside 3 to 6 gives
    ''' Unknown.
    ''' </summary>
    Public Function GetOSVersion() As String
        Select Case Environment.OSVersion.Platform
            Case Is = PlatformID.Win32S
                Return "Win 3.1"
            Case Is = PlatformID.Win32Windows
                Select Case Environment.OSVersion.Version.Minor
                    Case 0
                        Return "Win95"
                    Case 10
                        Return "Win98"
                    Case 90
                        Return "WinME"
                    Case Else
                        Return "Unknown"
                End Select
            Case Is = PlatformID.Win32NT
                Select Case Environment.OSVersion.Version.Major
                    Case Is = 3
                        Return "NT 3.51"
                    Case Is = 4
                        Return "NT 4.0"
                    Case Is = 5
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                Return "Win2000"
                            Case 1
                                Return "WinXP"
                            Case 2
                                Return "Win2003"
                        End Select
                    Case 6
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                Return "Vista/Win2008Server"
                            Case 1
                                Return "Win7/Win2008Server R2"
                            Case 2
                                Return "Win8/Win2012Server"
                            Case 3
                                Return "Win8.1/Win2012Server R2"
                        End Select
                    Case Else
                        Return "Unknown"
                End Select
            Case PlatformID.WinCE
                Return "Win CE"
        End Select
    End Function

    ''' <summary>
    ''' Registers or refreshes this installation with the licensing library's analytics service.
    ''' With update False it adds an install record and stores the returned ID in My.Settings,
    ''' separately for trial and paid licences. With update True it touches the last-access date for
    ''' the stored ID and resends the install details only when the build number has changed. Any
    ''' error goes to sharedVars.TD_ErrorReport.
    ''' </summary>
    Public Sub setAnalytics(ByVal update As Boolean)

        Try

            Dim _qlmAnalytics As New QlmLicenseLib.QlmAnalytics
            _qlmAnalytics.QlmLicenseObject.AdminEncryptionKey = "{QLM-ENCRYPTION-KEY}"
            _qlmAnalytics.QlmLicenseObject.CommunicationEncryptionKey = "{QLM-ENCRYPTION-KEY}"
            _qlmAnalytics.QlmLicenseObject.DefaultWebServiceUrl = "http://quicklicensemanager.com/vendor/qlm/qlmservice.asmx"

            ' The product type is Standard unless IsItPro is set, in which case it is Pro; it is
            ' appended to the fixed product label sent below.
            Dim strProdType As String = "Standard"

            If sharedVars.FBLicInfo.IsItPro = True Then
                strProdType = "Pro"
            End If

            Dim _isItTrial As Boolean = False
            If sharedVars.FBLicInfo.IsItTrial = True Then
                _isItTrial = True
            End If
            'get all this info
            If update = False Then

                Dim pmessage = ""
                ' On success pmessage holds the new analytics ID. Trial and paid IDs are kept in
                ' separate settings, so the two kinds of install are tracked under different IDs.
                If _qlmAnalytics.AddInstall(sharedVars.FBLicInfo.LocalVerNo, _
                                            Environment.OSVersion.VersionString, _
                                            My.Computer.Name, _
                                            sharedVars.FBLicInfo.ComputerID, _
                                            sharedVars.FBLicInfo.ActivationKey, _
                                            sharedVars.FBLicInfo.ComputerKey, _
                                            _isItTrial, _
                                            "Family Browser ver 2 - " & strProdType, _
                                            1, _
                                            2, _
                                            pmessage) = True Then

                    If sharedVars.FBLicInfo.IsItTrial = True Then
                        My.Settings.sAnalyticsIDTrial = pmessage
                    Else
                        My.Settings.sAnalyticsIDPaid = pmessage
                    End If
                    My.Settings.Save()

                End If

            Else

                ' Nothing is sent when no ID has been stored for the current licence kind, so an
                ' update call before any successful add does nothing.
                If sharedVars.FBLicInfo.IsItTrial = True Then
                    'check if we've already written to the db, if so we just update each session
                    If Not My.Settings.sAnalyticsIDTrial = "" Then
                        _qlmAnalytics.UpdateLastAccessedDate(My.Settings.sAnalyticsIDTrial)
                        ' sAnalyticsBuildNo is shared by the trial and paid branches, so switching
                        ' licence kind without a build change sends no UpdateInstall.
                        If Not My.Settings.sAnalyticsBuildNo = sharedVars.FBLicInfo.LocalVerNo Then
                            My.Settings.sAnalyticsBuildNo = sharedVars.FBLicInfo.LocalVerNo
                            My.Settings.Save()
                            _qlmAnalytics.UpdateInstall(My.Settings.sAnalyticsIDTrial, _
                                                        sharedVars.FBLicInfo.LocalVerNo, _
                                                        Environment.OSVersion.VersionString, _
                                                        My.Computer.Name, _
                                                        sharedVars.FBLicInfo.ComputerID, _
                                                        sharedVars.FBLicInfo.ActivationKey, _
                                                        sharedVars.FBLicInfo.ComputerKey, _
                                                        _isItTrial, _
                                                        "Family Browser ver 2 - " & strProdType, _
                                                        1, _
                                                        2)
                        End If

                    End If
                Else
                    'check if we've already written to the db, if so we just update each session
                    If Not My.Settings.sAnalyticsIDPaid = "" Then
                        _qlmAnalytics.UpdateLastAccessedDate(My.Settings.sAnalyticsIDPaid)
                        If Not My.Settings.sAnalyticsBuildNo = sharedVars.FBLicInfo.LocalVerNo Then
                            My.Settings.sAnalyticsBuildNo = sharedVars.FBLicInfo.LocalVerNo
                            My.Settings.Save()
                            _qlmAnalytics.UpdateInstall(My.Settings.sAnalyticsIDPaid, _
                                                       sharedVars.FBLicInfo.LocalVerNo, _
                                                       Environment.OSVersion.VersionString, _
                                                       My.Computer.Name, _
                                                       sharedVars.FBLicInfo.ComputerID, _
                                                       sharedVars.FBLicInfo.ActivationKey, _
                                                       sharedVars.FBLicInfo.ComputerKey, _
                                                       _isItTrial, _
                                                       "Family Browser ver 2 - " & strProdType, _
                                                       1, _
                                                       2)
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            sharedVars.TD_ErrorReport(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Marks every Family row with the given FamilyID as Invalid, using the shared connection,
    ''' which must be open. The ID is bound as a parameter, an unknown ID updates nothing, and
    ''' exceptions reach the caller.
    ''' </summary>
    Public Sub markIndexedFamInvalid(FamGUID As String)
        Dim mSQL As String = "Update Family SET Status = 'Invalid' WHERE FamilyID = @FamilyID"
        Dim sqlCommand1 As New SQLite.SQLiteCommand
        sqlCommand1.CommandText = mSQL
        sqlCommand1.CommandType = CommandType.Text
        sqlCommand1.Parameters.AddWithValue("@FamilyID", FamGUID)
        sqlCommand1.Connection = sharedVars.sqlConnection1
        sqlCommand1.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Returns the UserType of the first Users row whose UserName equals var, or an empty string
    ''' when no row matches. Returning from inside Using still closes the reader.
    ''' </summary>
    Public Function getCurrentUserType(var As String) As String

        Dim mSQL As String = "SELECT UserType FROM Users WHERE UserName = @UserName"
        ' Set the command object
        Dim sqlCommand1 As New SQLite.SQLiteCommand
        ' Set the SQL string
        sqlCommand1.CommandText = mSQL
        ' Say that the SQL string is a text query
        sqlCommand1.CommandType = CommandType.Text
        sqlCommand1.Parameters.AddWithValue("@UserName", var)
        ' Attach the connection for the command object
        sqlCommand1.Connection = sharedVars.sqlConnection1
        ' Execute the command
        Using sqlReader1 As SQLite.SQLiteDataReader = sqlCommand1.ExecuteReader()
            If sqlReader1.HasRows Then
                Do While sqlReader1.Read()
                    Return sqlReader1.GetValue(0).ToString
                Loop
            End If
            Return ""
        End Using
    End Function

    ''' <summary>
    ''' Returns the named column of the Settings table as text; var is spliced into the SELECT, so
    ''' it must be an existing column such as Col5. With runAtStartup False the shared connection is
    ''' used and the first row wins. With True a separate connection to the networked DB at DBLoc is
    ''' opened and the last row wins. Any error is logged and yields an empty string, which callers
    ''' treat as not set.
    ''' </summary>
    Public Function getDefaultGlobalValue(var As String, Optional runAtStartup As Boolean = False) As String

        Try
            Dim mSQL As String = "SELECT " & var & " FROM Settings"
            ' Logged without a line break; the return-value log below completes the same line.
            SharedCode.Logger("getDefaultGlobalValue, runAtStartup = " & runAtStartup.ToString & ", mSQL = " & mSQL, False, True)
            ' Set the command object
            Dim sqlCommand1 As New SQLite.SQLiteCommand
            ' Set the SQL string
            sqlCommand1.CommandText = mSQL
            ' Say that the SQL string is a text query
            sqlCommand1.CommandType = CommandType.Text
            Dim sqlReader1 As SQLite.SQLiteDataReader

            If runAtStartup = False Then
                ' Attach the connection for the command object
                sqlCommand1.Connection = sharedVars.sqlConnection1
                ' Execute the command
                sqlReader1 = sqlCommand1.ExecuteReader()
                If sqlReader1.HasRows Then
                    Do While sqlReader1.Read()
                        Logger(" ,Return Value = " & sqlReader1.GetValue(0).ToString, True, False)
                        Return sqlReader1.GetValue(0).ToString
                    Loop
                End If
                Logger(" ,Return Value = Nothing", True, False)
                Return ""

            Else
                ' Opens FBDB<revitVer>.db under DBLoc directly, independently of the shared
                ' connection. isCacheOutOfDate and iniSettingsTable read through this branch.
                Dim str As String = "Data Source=" & sharedVars.DBLoc & "\FBDB" & sharedVars.revitVer & ".db"
                ' Each pair of backslashes is doubled, so a UNC source \\srv\share becomes
                ' \\\\srv\share; single separators are left alone.
                str = str.Replace("\\", "\\\\")
                Dim sqlConnection1 As New SQLite.SQLiteConnection(str)

                sqlCommand1.Connection = sqlConnection1
                sqlConnection1.Open()
                sqlCommand1 = New SQLite.SQLiteCommand
                sqlCommand1.Connection = sqlConnection1
                sqlCommand1.CommandText = mSQL
                sqlCommand1.CommandType = CommandType.Text
                ' Execute the command
                sqlReader1 = sqlCommand1.ExecuteReader()
                Dim localStr As String = ""
                If sqlReader1.HasRows Then
                    ' Loops over all rows and keeps the last value; with no rows, localStr stays
                    ' empty.
                    Do While sqlReader1.Read()
                        localStr = sqlReader1.GetValue(0).ToString
                    Loop
                End If
                sqlConnection1.Close()
                Logger(" ,Return Value = " & localStr, True, False)
                Return localStr

            End If

        Catch ex As Exception
            Logger("Error in GetDefaultGLoabalValue " & var & vbNewLine & ex.Message.ToString & vbNewLine & ex.StackTrace.ToString, True, True)
            Return ""
        End Try


    End Function

    ''' <summary>
    ''' Writes the given activation key into every Settings row of the networked DB at DBLoc, over a
    ''' connection of its own. Failures are ignored silently.
    ''' </summary>
    Public Sub forceBackActkeyToDB(actkey As String)

        Try
            Dim str As String = "Data Source=" & sharedVars.DBLoc & "\FBDB" & sharedVars.revitVer & ".db"
            str = str.Replace("\\", "\\\\")
            Dim sqlConnection1 As New SQLite.SQLiteConnection(str)

            sqlConnection1.Open()

            Dim mSQL As String = "Update Settings SET ActivationKey = @ActivationKey"
            Dim sqlCommand1 As New SQLite.SQLiteCommand
            sqlCommand1.CommandText = mSQL
            sqlCommand1.CommandType = CommandType.Text
            sqlCommand1.Parameters.AddWithValue("@ActivationKey", actkey)
            sqlCommand1.Connection = sqlConnection1
            sqlCommand1.ExecuteNonQuery()
            sqlConnection1.Close()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Per-user counterpart of getDefaultGlobalValue: returns column var from userSettings for the
    ''' given userID, first match only, or an empty string when nothing matches. userID is bound as
    ''' a parameter while var is inserted as a column name. Errors are not caught here.
    ''' </summary>
    Public Function getDefaultUserValue(var As String, userID As String) As String
        Dim mSQL As String = "SELECT " & var & " FROM userSettings WHERE userID = @userID"
        ' Set the command object
        Dim sqlCommand1 As New SQLite.SQLiteCommand
        ' Set the SQL string
        sqlCommand1.CommandText = mSQL
        ' Say that the SQL string is a text query
        sqlCommand1.CommandType = CommandType.Text
        sqlCommand1.Parameters.AddWithValue("@userID", userID)
        ' Attach the connection for the command object
        sqlCommand1.Connection = sharedVars.sqlConnection1
        ' Execute the command
        Using sqlReader1 As SQLite.SQLiteDataReader = sqlCommand1.ExecuteReader()

            If sqlReader1.HasRows Then
                Do While sqlReader1.Read()
                    Return sqlReader1.GetValue(0).ToString
                Loop
            End If
            Return ""
        End Using
    End Function


    ''' <summary>
    ''' Queries WMI Win32_Processor and returns the first non-empty ProcessorId. In VB a Nothing
    ''' string equals String.Empty, so processors that report no ID are skipped too. If no processor
    ''' has an ID, a fixed fallback is returned, so all such machines share the same value.
    ''' </summary>
    Public Function KCGetFirstCPU() As String

        Dim strID As String = ""
        Dim mc As New ManagementObjectSearcher("Select * FROM WIN32_Processor")
        Dim moc As ManagementObjectCollection = mc.Get
        For Each mo As ManagementObject In moc
            strID = CType((mo("ProcessorId")), String)
            If Not strID = String.Empty Then
                Return strID
            End If
        Next

        Return "9345923IDGS"
    End Function


    ''' <summary>
    ''' Brings the Settings table of the shared DB into line with the licence validator. The
    ''' activation key and expiry date are rewritten only when the stored text differs; then the
    ''' registered company is fetched from the licence server and written if it changed. Does
    ''' nothing when Settings has no rows. The two Try blocks catch errors separately, so a failed
    ''' server lookup keeps the key and date updates.
    ''' </summary>
    Public Sub writeLicInfoToDB(lv As QLM.LicenseValidator)

        Dim mSQL As String = "SELECT ActivationKey, ExpiryDate, RegisteredCompany FROM Settings"
        Dim sqlCommand1 As New SQLite.SQLiteCommand
        sqlCommand1.CommandText = mSQL
        sqlCommand1.CommandType = CommandType.Text
        sqlCommand1.Connection = sharedVars.sqlConnection1
        Dim sqlReader1 As SQLite.SQLiteDataReader = sqlCommand1.ExecuteReader()

        If sqlReader1.HasRows Then

            ' Only the first Settings row is compared. The UPDATE statements have no WHERE clause,
            ' so they rewrite every row.
            sqlReader1.Read()

            Try

                If Not sqlReader1.GetValue(0).ToString = lv.ActivationKey Then
                    mSQL = "Update Settings SET ActivationKey = @ActivationKey"
                    sqlCommand1 = New SQLite.SQLiteCommand
                    sqlCommand1.CommandText = mSQL
                    sqlCommand1.CommandType = CommandType.Text
                    sqlCommand1.Parameters.AddWithValue("@ActivationKey", lv.ActivationKey)
                    sqlCommand1.Connection = sharedVars.sqlConnection1
                    sqlCommand1.ExecuteNonQuery()
                End If


                ' Expiry dates are compared as text produced by DateTime.ToString in the current
                ' culture, so a change of culture makes them differ and rewrites the same date.
                If Not sqlReader1.GetValue(1).ToString = lv.QlmLicenseObject.ExpiryDate.ToString Then
                    mSQL = "Update Settings SET ExpiryDate = @ExpiryDate"
                    sqlCommand1 = New SQLite.SQLiteCommand
                    sqlCommand1.CommandText = mSQL
                    sqlCommand1.CommandType = CommandType.Text
                    sqlCommand1.Parameters.AddWithValue("@ExpiryDate", lv.QlmLicenseObject.ExpiryDate.ToString)
                    sqlCommand1.Connection = sharedVars.sqlConnection1
                    sqlCommand1.ExecuteNonQuery()
                End If

            Catch ex As Exception

            End Try

            Try
                'get the company name
                Dim filter1 = Nothing

                Dim fileName1 As String = filter1
                ' Dashes are stripped from the whole filter, so ActivationKey='AB-CD' becomes
                ' ActivationKey='ABCD'.
                Dim filter2 As String = "ActivationKey='" & lv.ActivationKey & "'"
                filter2 = filter2.Replace("-", "")

                Dim mydoc As String

                Dim str As String = "http://quicklicensemanager.com/vendor/qlm/qlmservice.asmx"

                ' mydoc receives the XML of the qryLicenseInfo dataset for that filter.
                Dim ok = lv.QlmLicenseObject.GetDataSetEx(str, "qryLicenseInfo", filter2, mydoc, filter1)

                Dim strXML As New Xml.XmlDocument
                strXML.LoadXml(mydoc)


                ' Company values are read from the path NewDataSet/Table/Company.
                Dim nodes2 As Xml.XmlNodeList = strXML.SelectNodes("NewDataSet/Table/Company")
                For Each node As Xml.XmlNode In nodes2


                    If Not sqlReader1.GetValue(2).ToString = node.InnerText Then
                        mSQL = "Update Settings SET RegisteredCompany = @RegisteredCompany"
                        sqlCommand1 = New SQLite.SQLiteCommand
                        sqlCommand1.CommandText = mSQL
                        sqlCommand1.CommandType = CommandType.Text
                        sqlCommand1.Parameters.AddWithValue("@RegisteredCompany", node.InnerText)
                        sqlCommand1.Connection = sharedVars.sqlConnection1
                        sqlCommand1.ExecuteNonQuery()
                    End If

                    ' Jumps out after the first Company node, so at most one company is written
                    ' even when several rows match.
                    GoTo GoNext
                Next


GoNext:

            Catch ex As Exception

            End Try

        End If

    End Sub
    ''' <summary>
    ''' Decides whether the local cache DB must be refreshed. It compares Settings.Col7, which is
    ''' logged as a date stamp, in the cached copy with the same column in the networked DB. Returns
    ''' True when they differ, when the cached file is missing, or on any error, so any doubt leads
    ''' to a copy.
    ''' </summary>
    Public Function isCacheOutOfDate() As Boolean
        Try
            SharedCode.Logger("Checking Date of DB's", True, True)
            If System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\FBDB" & sharedVars.revitVer & ".db") Then
                Dim cachedStr As String = ""
                Dim str As String = "Data Source=" & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\FBDB" & sharedVars.revitVer & ".db"
                str = str.Replace("\\", "\\\\")
                Dim sqlConnection1 As New SQLite.SQLiteConnection(str)
                sqlConnection1.Open()
                Dim mSQL As String = "SELECT Col7 FROM Settings"
                Dim sqlCommand1 As New SQLite.SQLiteCommand
                sqlCommand1.CommandText = mSQL
                sqlCommand1.CommandType = CommandType.Text
                sqlCommand1.Connection = sqlConnection1
                Dim sqlReader1 As SQLite.SQLiteDataReader = sqlCommand1.ExecuteReader()
                If sqlReader1.HasRows = True Then
                    ' Keeps the last row's value, the same way getDefaultGlobalValue reads when
                    ' runAtStartup is True.
                    Do While sqlReader1.Read()
                        cachedStr = sqlReader1.GetValue(0).ToString
                    Loop
                End If
                sqlConnection1.Close()
                Dim networkedStr As String = getDefaultGlobalValue("Col7", True)
                SharedCode.Logger("DateStampFromNetworkedDB => " & networkedStr & "  :  DateStampFromCachedDB => " & cachedStr, True, True)
                ' Plain text comparison; an empty value on only one side also counts as different.
                If networkedStr <> cachedStr Then
                    SharedCode.Logger("Returning True", True, True)
                    Return True
                Else
                    SharedCode.Logger("Returning Fase", True, True)
                    Return False
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Refreshes the per-version local copy of the networked DB when the settings allow or require
    ''' it. It then makes sure the cache-data DB FBDBCacheData.db exists with its tables. It reads
    ''' cloudSettings.ByPassDBCopy as set by updateSettingsToCloud, so the value at call time
    ''' decides. Errors are logged, and steps already done are kept.
    ''' </summary>
    Public Sub copyToCache()

        Try

            Dim workingStr As String = sharedVars.cloudSettings.ByPassDBCopy

            If Not IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache") Then
                System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache")
            End If
            ' With no cached copy there is nothing to keep, so the bypass is ignored and a copy is
            ' forced.
            If Not IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\FBDB" & sharedVars.revitVer & ".db") Then
                workingStr = "False"
            End If
            Logger("Bypass DB Copy to Local = " & sharedVars.cloudSettings.ByPassDBCopy, True, True)
            ' True with an up-to-date cache skips the copy, while True with a stale cache, or
            ' False, copies. Any other text matches neither test and skips the copy.
            If workingStr = "True" Then
                If isCacheOutOfDate() = True Then
                    Logger("Cached DB was out of date so going to copy over.", True, True)
                    workingStr = "False" 'set it to false so we can copy it
                Else
                    Logger("Skipping copying DB over to cache location.", True, True)
                End If
            End If
            If workingStr = "False" Then
                'is this instalation local or networked?
                If Not sharedVars.DBLoc = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache" Then
                    'we are networked
                    If System.IO.File.Exists(sharedVars.DBLoc & "\FBDB" & sharedVars.revitVer & ".db") Then
                        ' Overwrite is True, replacing any older cached copy. When DBLoc already
                        ' is the cache folder, the test above skips this, because source and
                        ' target would be the same file.
                        System.IO.File.Copy(sharedVars.DBLoc & "\FBDB" & sharedVars.revitVer & ".db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\FBDB" & sharedVars.revitVer & ".db", True)
                    End If
                End If
            End If

            Dim dbNeedsINIing As Boolean = False
            ' CreateFile makes an empty SQLite file, and the CREATE TABLE IF NOT EXISTS statements
            ' below build its schema. For an existing file those statements leave tables already
            ' present untouched.
            If Not System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\FBDBCacheData.db") Then
                SQLite.SQLiteConnection.CreateFile(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\FBDBCacheData.db")
            Else

                dbNeedsINIing = True

            End If
            'create a sql connection
            Dim str As String = "Data Source=" & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\FBDBCacheData.db"
            str = str.Replace("\\", "\\\\")
            Dim sqlConnection1 As New SQLite.SQLiteConnection(str)
            sqlConnection1.Open()

            'add tblActivity
            Dim mSQL As String = "CREATE TABLE IF NOT EXISTS [Activity] ([Id] bigint NULL , [ActivityID] nchar(100) NOT NULL , [UserID] nchar(100) NOT NULL , [Date] nchar(100) NOT NULL , [ProjectName] nchar(100) NULL , [ActivityType] nchar(100) NOT NULL , [FamilyID] nchar(100) NULL , [FamilyTypeID] nchar(100) NULL , [Col1] nchar(100) NULL , [Col2] nchar(100) NULL , [Col3] nchar(100) NULL , [Col4] nchar(100) NULL , [Col5] nchar(100) NULL , CONSTRAINT [sqlite_master_PK_Activity] PRIMARY KEY ([Id]))"
            Dim sqlCommand1 As New SQLite.SQLiteCommand
            sqlCommand1.Connection = sqlConnection1
            sqlCommand1.CommandText = mSQL
            sqlCommand1.ExecuteNonQuery()


            mSQL = "CREATE TABLE IF NOT EXISTS [userSettings] ([Id] bigint NULL, [userID] nchar(100) NULL, [tabOrentation] nchar(100) NULL, [tabSelColour] nchar(100) NULL, [txtColour] nchar(100) NULL, [iconSize] nchar(100) NULL, [ShowFavTab] nchar(100) NULL, [prevSelGroup] nchar(100) NULL, CONSTRAINT [sqlite_master_PK_userSettings] PRIMARY KEY ([Id]))"
            sqlCommand1 = New SQLite.SQLiteCommand
            sqlCommand1.Connection = sqlConnection1
            sqlCommand1.CommandText = mSQL
            sqlCommand1.ExecuteNonQuery()

            mSQL = "CREATE TABLE IF NOT EXISTS [SearchData] ([Id] bigint NULL, [UserName] nchar(100) NOT NULL, [SearchString] nchar(100) NOT NULL, [SearchID] nchar(100) NULL, [Date] nchar(100) NULL, CONSTRAINT [sqlite_master_PK_SearchData] PRIMARY KEY ([Id]))"
            sqlCommand1 = New SQLite.SQLiteCommand
            sqlCommand1.Connection = sqlConnection1
            sqlCommand1.CommandText = mSQL
            sqlCommand1.ExecuteNonQuery()

            mSQL = "CREATE TABLE IF NOT EXISTS [Rating] ([Id] bigint NULL, [FamilyID] nchar(100) NOT NULL, [UserName] nchar(100) NOT NULL, [Rating] int NOT NULL, CONSTRAINT [sqlite_master_PK_Rating] PRIMARY KEY ([Id]))"
            sqlCommand1 = New SQLite.SQLiteCommand
            sqlCommand1.Connection = sqlConnection1
            sqlCommand1.CommandText = mSQL
            sqlCommand1.ExecuteNonQuery()

            mSQL = "CREATE TABLE IF NOT EXISTS [Tags] ([Id] bigint NULL, [FamilyID] nchar(100) NOT NULL, [Tag] nchar(100) NOT NULL, [TagID] nchar(100) NOT NULL, [UserName] nchar(100) NOT NULL, CONSTRAINT [sqlite_master_PK_Tags] PRIMARY KEY ([Id]))"
            sqlCommand1 = New SQLite.SQLiteCommand
            sqlCommand1.Connection = sqlConnection1
            sqlCommand1.CommandText = mSQL
            sqlCommand1.ExecuteNonQuery()

            mSQL = "CREATE TABLE IF NOT EXISTS [Users] ([Id] bigint NULL, [UserID] nchar(100) NOT NULL, [UserName] nchar(100) NOT NULL, [UserType] nchar(100) NOT NULL, CONSTRAINT [sqlite_master_PK_Users] PRIMARY KEY ([Id]))"
            sqlCommand1 = New SQLite.SQLiteCommand
            sqlCommand1.Connection = sqlConnection1
            sqlCommand1.CommandText = mSQL
            sqlCommand1.ExecuteNonQuery()

            mSQL = "CREATE TABLE IF NOT EXISTS [UserGroups] ([Id] bigint NULL, [UserGroupID] nchar(100) NOT NULL, [UserGroupName] nchar(100) NOT NULL, [UserGroupOrder] nchar(100) NOT NULL, [ColMetricImp] nchar(100) NOT NULL, CONSTRAINT [sqlite_master_PK_UserGroups] PRIMARY KEY ([Id]))"
            sqlCommand1 = New SQLite.SQLiteCommand
            sqlCommand1.Connection = sqlConnection1
            sqlCommand1.CommandText = mSQL
            sqlCommand1.ExecuteNonQuery()

            mSQL = "CREATE TABLE IF NOT EXISTS [Settings] ([Id] bigint NULL, [DBPath] nchar(100) NOT NULL, [ShowFavTab] nchar(100) NOT NULL, [ShowFamCount] nchar(100) NOT NULL, [LimitSearchResults] nchar(100) NOT NULL, [DefaultNewUserType] nchar(100) NOT NULL, [DBVersion] nchar(100) NOT NULL, [ShowRevitVerIcon] nchar(100) NOT NULL, [ShowLiveIcon] nchar(100) NOT NULL, [ShowRefreshIcon] nchar(100) NOT NULL, CONSTRAINT [sqlite_master_PK_UserGroups] PRIMARY KEY ([Id]))"
            sqlCommand1 = New SQLite.SQLiteCommand
            sqlCommand1.Connection = sqlConnection1
            sqlCommand1.CommandText = mSQL
            sqlCommand1.ExecuteNonQuery()

            mSQL = "CREATE TABLE IF NOT EXISTS [Favourites] ([Id] bigint NULL, [FamilyID] nchar(100) NOT NULL, [UserName] nchar(100) NOT NULL, CONSTRAINT [sqlite_master_PK_Favourites] PRIMARY KEY ([Id]))"
            sqlCommand1 = New SQLite.SQLiteCommand
            sqlCommand1.Connection = sqlConnection1
            sqlCommand1.CommandText = mSQL
            sqlCommand1.ExecuteNonQuery()
            sqlConnection1.Close()
        Catch ex As Exception
            Logger(ex.Message.ToString & vbNewLine & ex.StackTrace.ToString, True, True)
        End Try

    End Sub

    ''' <summary>
    ''' Prepares the Settings table of the networked DB. If the table is empty, it inserts a default
    ''' row and mirrors it into the cache-data DB; otherwise it applies the schema upgrades for
    ''' older versions. Finally it forces Col4 to False in both databases. Each failure is logged
    ''' with its own tag.
    ''' </summary>
    Public Sub iniSettingsTable()

        Try

            Dim str As String = "Data Source=" & sharedVars.DBLoc & "\FBDB" & sharedVars.revitVer & ".db"
            str = str.Replace("\\", "\\\\")
            Using sqlConnection1 As New SQLite.SQLiteConnection(str)
                sqlConnection1.Open()

                'first check if anything is written, if not write the basics back into the db.
                Dim mSQL As String = "SELECT DBPath, DBVersion  FROM Settings"
                Dim sqlCommand1 As New SQLite.SQLiteCommand
                sqlCommand1.CommandText = mSQL
                sqlCommand1.CommandType = CommandType.Text
                sqlCommand1.Connection = sqlConnection1
                Dim sqlReader1 As SQLite.SQLiteDataReader = sqlCommand1.ExecuteReader()

                ' An empty Settings table gets one default row whose DBVersion is the newest value
                ' handled here, so no upgrade runs for it.
                If Not sqlReader1.HasRows Then

                    mSQL = "INSERT INTO [Settings] ([DBPath],[ShowFavTab],[ShowFamCount],[LimitSearchResults],[DefaultNewUserType],[DBVersion],[ShowRevitVerIcon],[ShowLiveIcon],[ShowRefreshIcon]) VALUES(@DBPath,'True','True','100','Admin','2017-01-27','True','True','True')"
                    sqlCommand1 = New SQLite.SQLiteCommand
                    sqlCommand1.CommandText = mSQL
                    sqlCommand1.CommandType = CommandType.Text
                    sqlCommand1.Parameters.AddWithValue("@DBPath", sharedVars.DBLoc)
                    sqlCommand1.Connection = sqlConnection1
                    sqlCommand1.ExecuteNonQuery()

                    Try

                        ' The same INSERT text, with its own @DBPath binding, is repeated on the
                        ' cache-data DB; a failure there is logged and does not undo the networked
                        ' insert.
                        Dim str2 As String = "Data Source=" & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\FBDBCacheData.db"
                        str2 = str2.Replace("\\", "\\\\")
                        Dim local_sqlConnection1 As New SQLite.SQLiteConnection(str2)
                        local_sqlConnection1.Open()
                        Dim local_sqlCommand1 As New SQLite.SQLiteCommand
                        local_sqlCommand1.CommandText = mSQL
                        local_sqlCommand1.CommandType = CommandType.Text
                        local_sqlCommand1.Parameters.AddWithValue("@DBPath", sharedVars.DBLoc)
                        local_sqlCommand1.Connection = local_sqlConnection1
                        local_sqlCommand1.ExecuteNonQuery()
                        local_sqlConnection1.Close()

                    Catch ex As Exception
                        Logger("Failed inisettingstable 741" & vbNewLine & ex.Message.ToString, True, True)
                    End Try


                Else
                    ' Upgrades chain by version text. The oldest version runs both steps in order,
                    ' because the first step leaves DBVersion at the value the second step
                    ' expects. The middle version runs only the second step, and any other value
                    ' runs none.
                    Do While sqlReader1.Read()
                        If sqlReader1.GetString(1) = "2016-10-20" Then
                            ' These upgrades use sharedVars.sqlConnection1, not the connection
                            ' opened in this method, so the shared connection must be open and
                            ' point at the DB being upgraded.
                            UpgradeDBFrom_2016_10_20()
                            UpgradeDBFrom_2017_01_02()
                        ElseIf sqlReader1.GetString(1) = "2017-01-02" Then
                            UpgradeDBFrom_2017_01_02()
                        End If

                    Loop

                End If

                ' Read through a separate connection (runAtStartup True). Any value other than the
                ' exact text False, including an empty one, is rewritten to False.
                Dim globalShowAnalyticsButton As String = getDefaultGlobalValue("Col4", True)
                If Not globalShowAnalyticsButton = "False" Then

                    mSQL = "Update Settings SET Col4 = 'False'"
                    sqlCommand1 = New SQLite.SQLiteCommand
                    sqlCommand1.CommandText = mSQL
                    sqlCommand1.CommandType = CommandType.Text
                    sqlCommand1.Connection = sqlConnection1
                    sqlCommand1.ExecuteNonQuery()

                    Try

                        ' Mirrors the Col4 update into the cache-data DB. A failure is logged and
                        ' does not affect the networked DB.
                        Dim str2 As String = "Data Source=" & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\FBDBCacheData.db"
                        str2 = str2.Replace("\\", "\\\\")
                        Dim local_sqlConnection1 As New SQLite.SQLiteConnection(str2)
                        local_sqlConnection1.Open()
                        Dim local_sqlCommand1 As New SQLite.SQLiteCommand
                        local_sqlCommand1.CommandText = mSQL
                        local_sqlCommand1.CommandType = CommandType.Text
                        local_sqlCommand1.Connection = local_sqlConnection1
                        local_sqlCommand1.ExecuteNonQuery()
                        local_sqlConnection1.Close()

                    Catch ex As Exception
                        Logger("Failed inisettingstable 780" & vbNewLine & ex.Message.ToString, True, True)
                    End Try

                End If

                sqlConnection1.Close()
            End Using

        Catch ex As Exception
            Logger("Failed inisettingstable 783" & vbNewLine & ex.Message.ToString & vbNewLine & ex.StackTrace.ToString, True, True)
        End Try
    End Sub

    ''' <summary>
    ''' First schema step: creates userSettings and moves DBVersion on to the value
    ''' UpgradeDBFrom_2017_01_02 handles. A plain CREATE TABLE requires that userSettings does not
    ''' exist yet. ExecuteScalar only runs the statement; its result is ignored.
    ''' </summary>
    Public Sub UpgradeDBFrom_2016_10_20()

        Dim mSQL As String = "CREATE TABLE [userSettings] ([Id] INTEGER NOT NULL, [userID] nchar(100) NULL, [tabOrentation] nchar(100) NULL, [tabSelColour] nchar(100) NULL, [txtColour] nchar(100) NULL, [iconSize] nchar(100) NULL, CONSTRAINT [sqlite_master_PK_userSettings] PRIMARY KEY ([Id]))"
        Dim sqlCommand1 As New SQLite.SQLiteCommand
        sqlCommand1.CommandText = mSQL
        sqlCommand1.CommandType = CommandType.Text
        sqlCommand1.Connection = sharedVars.sqlConnection1
        sqlCommand1.ExecuteScalar()

        mSQL = "Update Settings SET DBVersion = '2017-01-02'"
        sqlCommand1 = New SQLite.SQLiteCommand
        sqlCommand1.CommandText = mSQL
        sqlCommand1.CommandType = CommandType.Text
        sqlCommand1.Connection = sharedVars.sqlConnection1
        sqlCommand1.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Second schema step: adds the ShowFavTab column to userSettings, advances DBVersion, and sets
    ''' ShowFavTab to True for every existing user row. ADD COLUMN requires that the column is not
    ''' already there.
    ''' </summary>
    Public Sub UpgradeDBFrom_2017_01_02()

        Dim mSQL As String = "ALTER TABLE userSettings ADD COLUMN ShowFavTab nchar(100) NULL"
        Dim sqlCommand1 As New SQLite.SQLiteCommand
        sqlCommand1.CommandText = mSQL
        sqlCommand1.CommandType = CommandType.Text
        sqlCommand1.Connection = sharedVars.sqlConnection1
        sqlCommand1.ExecuteScalar()

        mSQL = "Update Settings SET DBVersion = '2017-01-19'"
        sqlCommand1 = New SQLite.SQLiteCommand
        sqlCommand1.CommandText = mSQL
        sqlCommand1.CommandType = CommandType.Text
        sqlCommand1.Connection = sharedVars.sqlConnection1
        sqlCommand1.ExecuteNonQuery()

        mSQL = "Update userSettings SET ShowFavTab = 'True'"
        sqlCommand1 = New SQLite.SQLiteCommand
        sqlCommand1.CommandText = mSQL
        sqlCommand1.CommandType = CommandType.Text
        sqlCommand1.Connection = sharedVars.sqlConnection1
        sqlCommand1.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Returns a copy at half width and height, so 200x100 becomes 100x50. CType rounds half to
    ''' even, so a width of 101 gives 50.5 and then 50.
    ''' </summary>
    Function bitmapScale(ByVal img As Image)

        Dim percent As Single = Single.Parse(0.5)
        Dim bmp As New Bitmap(img)
        Dim scaledBitmap As Bitmap = New Bitmap(CType(bmp.Width * percent, Integer), CType(bmp.Height * percent, Integer))
        Dim gr As Graphics = Graphics.FromImage(scaledBitmap)

        ' The drawing rectangle is one pixel wider and taller than the target bitmap, so the image
        ' reaches past its right and bottom edges, where the extra is clipped.
        gr.DrawImage(bmp, 0, 0, scaledBitmap.Width + 1, scaledBitmap.Height + 1)
        gr.Dispose()
        bmp.Dispose()

        Return scaledBitmap

    End Function
    ''' <summary>
    ''' Converts a GDI+ bitmap to a WPF BitmapSource through an HBITMAP. GetHbitmap creates a new
    ''' GDI handle that the caller owns, so Finally frees it with DeleteObject even if the
    ''' conversion throws.
    ''' </summary>
    Function ConvertBitmapToBitmapSource(ByVal bmp As Bitmap) As System.Windows.Media.Imaging.BitmapSource

        Dim hBmp As IntPtr = bmp.GetHbitmap
        Try
            Return (System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(hBmp, IntPtr.Zero, System.Windows.Int32Rect.Empty, System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions))
        Finally
            DeleteObject(hBmp)
        End Try

    End Function

    ''' <summary>
    ''' Scales in proportion to the target width w: a 400x300 image with w = 100 gives percent 0.25
    ''' and a 100x75 result, with the same one-pixel overdraw as bitmapScale.
    ''' </summary>
    Function bitmapScaleByWidth(ByVal img As Image, ByVal w As Integer) As Image

        Dim percent As Single = w / img.Width
        Dim bmp As New Bitmap(img)
        Dim scaledBitmap As Bitmap = New Bitmap(CType(bmp.Width * percent, Integer), CType(bmp.Height * percent, Integer))
        Dim gr As Graphics = Graphics.FromImage(scaledBitmap)

        gr.DrawImage(bmp, 0, 0, scaledBitmap.Width + 1, scaledBitmap.Height + 1)
        gr.Dispose()
        bmp.Dispose()

        Return scaledBitmap

    End Function

    ''' <summary>
    ''' Builds an image from encoded bytes. The stream is not disposed here, because a Bitmap
    ''' created from a stream needs that stream for its whole lifetime.
    ''' </summary>
    Public Function ByteToImage(ByVal imageBytes As Byte()) As Image
        Dim bytes As New IO.MemoryStream(imageBytes, 0, imageBytes.Length)
        ' Writing the array onto a stream over that same array leaves the bytes unchanged and only
        ' moves Position to the end, which the next line resets.
        bytes.Write(imageBytes, 0, imageBytes.Length)
        bytes.Position = 0
        Dim tImage As New Bitmap(bytes)
        Return tImage
    End Function

    ''' <summary>
    ''' Orders families by name with AlphanumComparator and keeps every item. Names are
    ''' de-duplicated and sorted, then each name collects its families in their input order. The
    ''' cost grows with the number of distinct names times the list length.
    ''' </summary>
    Function sortFamNodeList(ByVal famNodeLst As List(Of cl_Family)) As List(Of cl_Family)

        Dim names As New List(Of String)

        For Each itm In famNodeLst
            names.Add(itm.FamilyName)
        Next

        ' Distinct is needed: without it a repeated name would be visited twice, and each visit
        ' would append all of its items again.
        names = names.Distinct.ToList

        Dim sortedNames() As String = names.ToArray
        System.Array.Sort(sortedNames, New AlphanumComparator)
        Dim sortedList As New List(Of cl_Family)

        For Each name As String In sortedNames
            For Each item In famNodeLst
                If item.FamilyName = name Then
                    sortedList.Add(item)
                End If
            Next
        Next

        Return sortedList

    End Function

    Function sortStringList(ByVal nameLst As List(Of String)) As List(Of String)


        ' Input b, a, b gives sorted distinct names a, b and the output a, b, b; duplicates
        ' survive because the inner loop adds every equal item.
        Dim sortedNames() As String = nameLst.Distinct.ToArray
        System.Array.Sort(sortedNames, New AlphanumComparator)
        Dim sortedList As New List(Of String)

        For Each name As String In sortedNames
            For Each item In nameLst
                If item = name Then
                    sortedList.Add(item)
                End If
            Next
        Next

        Return sortedList

    End Function
    ''' <summary>
    ''' Same method as sortFamNodeList, keyed on cl_FamTypes.Name.
    ''' </summary>
    Function sortFamTypeLst(ByVal famTypeLst As List(Of cl_FamTypes)) As List(Of cl_FamTypes)

        Dim names As New List(Of String)

        For Each itm In famTypeLst
            names.Add(itm.Name)
        Next

        names = names.Distinct.ToList

        Dim sortedNames() As String = names.ToArray
        System.Array.Sort(sortedNames, New AlphanumComparator)
        Dim sortedList As New List(Of cl_FamTypes)

        For Each name As String In sortedNames
            For Each item In famTypeLst
                If item.Name = name Then
                    sortedList.Add(item)
                End If
            Next
        Next

        Return sortedList

    End Function

    ''' <summary>
    ''' Same method as sortFamNodeList, keyed on cl_SubFolder.Name.
    ''' </summary>
    Function sortSubFolderNodeList(ByVal subFolderLst As List(Of cl_SubFolder)) As List(Of cl_SubFolder)

        Dim names As New List(Of String)

        For Each itm In subFolderLst
            names.Add(itm.Name)
        Next

        names = names.Distinct.ToList

        Dim sortedNames() As String = names.ToArray
        System.Array.Sort(sortedNames, New AlphanumComparator)
        Dim sortedList As New List(Of cl_SubFolder)

        For Each name As String In sortedNames
            For Each item In subFolderLst
                If item.Name = name Then
                    sortedList.Add(item)
                End If
            Next
        Next

        Return sortedList

    End Function

    ''' <summary>
    ''' Converts a WPF BitmapSource to a GDI+ bitmap by encoding its single frame as BMP into memory
    ''' and constructing a Bitmap from that stream. The stream is disposed when the Using block
    ''' ends.
    ''' </summary>
    Public Function BitmapFromSource(ByVal bitmapsource As System.Windows.Media.Imaging.BitmapSource) As System.Drawing.Bitmap
        Dim bitmap As System.Drawing.Bitmap
        Using outStream As New System.IO.MemoryStream()
            Dim enc As System.Windows.Media.Imaging.BitmapEncoder = New System.Windows.Media.Imaging.BmpBitmapEncoder()
            enc.Frames.Add(System.Windows.Media.Imaging.BitmapFrame.Create(bitmapsource))
            enc.Save(outStream)
            bitmap = New System.Drawing.Bitmap(outStream)
        End Using
        Return bitmap
    End Function

End Module
