' Loads library entries from the SQLite database into cl_Family lists and builds the tab items for
' a tab group. It indexes new .rfa files together with a JPEG preview, and maps missing paths onto
' alternative library roots. It also starts a one-time background worker that syncs analytics IDs,
' and supports the view tree nodes: their icons, view activation, name search and the creation of
' sub-nodes. PopulateTabsFromSlectedGroup gives each tab a Tag of [TabID, TabName, TabGrouPID] and
' attaches tabMousedownFB, which passes left clicks to tabClick. getFamInfo turns a Family row
' into cl_Family items, expanding folder entries by listing their .rfa files and indexing unknown
' ones through addFamRFADatatoDB. The members share sqlConnection1, which must be open before any
' of them run, as well as rootLibPath, altLibPaths, selectedTabID, pNodeShared and uiApp.
Imports System.Data.SQLite
Imports System.IO
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports DevComponents.WPF.Controls
Imports DevComponents.WpfEditors
Imports System.Windows.Controls
Imports Autodesk.Revit.UI.Selection
Imports System.Windows
Imports System.Windows.Input
Imports System.ComponentModel

Partial Public Class mainFrm
    Inherits Page
    Implements IDockablePaneProvider

    ''' <summary>
    ''' Inserts one Family row under a fresh GUID, which is handed back through familyguidRet. The
    ''' row's image is taken from a sidecar JPEG in an Images subfolder beside the file if one
    ''' exists. Otherwise it comes from the file's preview thumbnail, scaled, encoded as JPEG at
    ''' quality 100 through a temp file, and optionally saved as that sidecar.
    ''' </summary>
    Private Sub addFamRFADatatoDB(ByVal fi As FileInfo, computeParmVales As Boolean, live As Boolean, ByRef familyguidRet As String)

        Dim familyGUID As String = Guid.NewGuid.ToString
        familyguidRet = familyGUID
        ' Doubling single quotes keeps the name and path valid inside the SQL literals; for
        ' example, O'Brien.rfa is written as 'O''Brien.rfa'. The image bytes are bound separately
        ' through the @0 parameter.
        Dim SQLcmd As String = "INSERT INTO [Family] ([FamilyID],[FamilyName],[FamilyPath],[Image]) VALUES('" _
            & familyGUID & "', '" & fi.Name.Replace("'", "''") & "','" & fi.FullName.Replace("'", "''") & "',(@0))"
        Dim cmd As New SQLiteCommand

        Dim im As System.Drawing.Image = Nothing
        ' For C:\Lib\Door.rfa this gives C:\Lib\Images\Door.jpg. The Replace call is
        ' case-sensitive, so for Door.RFA the extension is not swapped and the path becomes
        ' C:\Lib\Images\Door.RFA.
        Dim imgPath As String = fi.DirectoryName & "\Images\" & fi.Name.Replace(".rfa", ".jpg")

        ' An existing sidecar image supplies the @0 bytes through ConvertImage, and the thumbnail
        ' extraction below is skipped entirely.
        If File.Exists(imgPath) Then
            Dim b As New FileStream(imgPath, FileMode.Open, FileAccess.Read)
            im = System.Drawing.Image.FromStream(b)
            Dim param0 As New SQLiteParameter("@0", DbType.Binary)
            param0.Value = ConvertImage(im)
            cmd.Parameters.Add(param0)
            b.Close()
        Else
            ' Any failure while extracting the thumbnail is swallowed, and the Family insert below
            ' still runs afterwards.
            Try
                ' The FBTemp folder is deleted and recreated on every call, so the temporary JPEG
                ' is always written into an empty folder.
                If Not Directory.Exists(Path.GetTempPath & "\FBTemp") Then
                    Directory.CreateDirectory(Path.GetTempPath & "\FBTemp")
                Else
                    Directory.Delete(Path.GetTempPath & "\FBTemp", True)
                    Directory.CreateDirectory(Path.GetTempPath & "\FBTemp")
                End If

                ' Storage supplies the file's preview image, and bitmapScale resizes it before it
                ' is encoded.
                Dim fileStore As New Storage(fi.FullName)

                Dim img As System.Drawing.Image = fileStore.ThumbnailImage.GetPreviewAsImage
                img = bitmapScale(img)

                Dim ie As New JpegBitmapEncoder
                ie.Frames.Add(BitmapFrame.Create(ConvertBitmapToBitmapSource(img)))

                ie.QualityLevel = 100
                ' The encoded JPEG is written to disk and then read back with Image.FromStream, so
                ' ConvertImage receives a System.Drawing image.
                Dim bit As New FileStream(Path.GetTempPath & "\FBTemp\tmpjpg.jpg", FileMode.Create, FileAccess.ReadWrite)
                ie.Save(bit)
                bit.Close()

                Dim b As New FileStream(Path.GetTempPath & "\FBTemp\tmpjpg.jpg", FileMode.Open, FileAccess.Read)
                im = System.Drawing.Image.FromStream(b)
                Dim param0 As New SQLiteParameter("@0", DbType.Binary)
                param0.Value = ConvertImage(im)
                cmd.Parameters.Add(param0)

                ' When readLocalImageFile is set, the extracted preview is also saved as the
                ' sidecar, so the next indexing of this file takes the File.Exists branch above.
                ' Errors here are swallowed so that a folder that cannot be written does not stop
                ' the row from being added.
                If readLocalImageFile Then
                    Try
                        If Not Directory.Exists(fi.DirectoryName & "\Images") Then
                            Directory.CreateDirectory(fi.DirectoryName & "\Images")
                        End If

                        im.Save(fi.DirectoryName & "\Images\" & fi.Name.Replace(".rfa", ".jpg"))

                    Catch ex As Exception
                    End Try

                End If
                ' The stream stays open until after im.Save, because an image loaded with
                ' Image.FromStream needs its source stream to remain open while it is used.
                b.Close()

            Catch ex As Exception
            End Try

        End If


        ' The Family insert runs on the shared sqlConnection1, which must already be open.
        cmd.CommandText = SQLcmd
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1
        cmd.ExecuteNonQuery()

        ' Live families, which getFamInfo finds by listing a folder entry, get no TabItems link.
        ' Otherwise the family is linked to selectedTabID with Live set to 'False', and an empty
        ' string is used as the TabID when no tab is selected.
        If Not live Then
            SQLcmd = "INSERT INTO [TabItems] ([TabID],[FamilyID],[Live]) VALUES(@tabID, @familyID,'False')"
            cmd = New SQLiteCommand
            cmd.CommandText = SQLcmd
            cmd.Parameters.AddWithValue("@tabID", If(selectedTabID, ""))
            cmd.Parameters.AddWithValue("@familyID", familyGUID)
            cmd.CommandType = CommandType.Text
            cmd.Connection = sqlConnection1
            cmd.ExecuteNonQuery()
        End If

    End Sub

    ''' <summary>
    ''' Returns folderPath if it exists. Otherwise it swaps the rootLibPath part for each entry of
    ''' altLibPaths in turn and returns the first folder that exists. If none does, it returns the
    ''' original, non-existent DirectoryInfo, so callers must check Exists. Example: with root
    ''' C:\Lib and alternative %USERPROFILE%\Lib, C:\Lib\Doors is tried as
    ''' &lt;profile&gt;\lib\doors.
    ''' </summary>
    Private Function checkDirExist(ByVal folderPath As String) As DirectoryInfo
        Dim rtn As New DirectoryInfo(folderPath)

        If rtn.Exists Then
            Return rtn
        Else

            For Each altPath In altLibPaths

                If altPath.ToLower.Contains("%userprofile%") Then
                    ' Strings.Replace with CompareMethod.Text expands the token in any letter
                    ' case, such as %UserProfile% or %USERPROFILE%.
                    altPath = Microsoft.VisualBasic.Strings.Replace(altPath, "%userprofile%", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), 1, -1, CompareMethod.Text)
                End If

                Logger("replacing rootlibPath from -> " & rootLibPath.ToLower & " to -> " & altPath.ToLower, True, True)
                ' Both strings are lowercased before replacing, so the candidate path is all
                ' lowercase, and the root is replaced wherever it appears in the path, not only at
                ' its start.
                Dim altVerPath = folderPath.ToLower.Replace(rootLibPath.ToLower, altPath.ToLower)
                Dim altDirInfo As New DirectoryInfo(altVerPath)
                Logger("New Folder Path -> " & altDirInfo.FullName, True, True)
                If altDirInfo.Exists Then
                    Logger("Returning Folder Path -> " & altDirInfo.FullName, True, True)
                    Return altDirInfo
                End If
            Next

            Logger("Returning Folder Path -> " & rtn.FullName, True, True)
            Return rtn

        End If
    End Function

    ''' <summary>
    ''' Works like checkDirExist but for files and without logging. It returns the first alternative
    ''' path that exists, or else the original FileInfo, whose Exists property is then False.
    ''' </summary>
    Private Function checkFileExist(ByVal filePath As String) As FileInfo
        Dim rtn As New FileInfo(filePath)

        If rtn.Exists Then
            Return rtn
        Else
            For Each altPath In altLibPaths
                If altPath.ToLower.Contains("%userprofile%") Then
                    ' Unlike checkDirExist, this String.Replace is case-sensitive, so only the
                    ' exact lowercase %userprofile% token is expanded, even though the Contains
                    ' test above matches any case.
                    altPath = altPath.Replace("%userprofile%", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile))
                End If

                Dim altVerPath = filePath.ToLower.Replace(rootLibPath.ToLower, altPath.ToLower)
                Dim altFInfo As New FileInfo(altVerPath)
                If altFInfo.Exists Then
                    Return altFInfo
                End If
            Next
            Return rtn
        End If
    End Function

    ''' <summary>
    ''' Builds the part of a query after SELECT. For example, columns "A, B" and table "Family" give
    ''' "A, B FROM main.Family".
    ''' </summary>
    Private Function selectStrBuilder(ByVal columns As String, ByVal table As String) As String
        Dim rtn = columns & " FROM main." & table
        Return rtn
    End Function


    ''' <summary>
    ''' Turns the Family row with this FamilyID into cl_Family items. A folder entry can yield many
    ''' items, while any other row yields one. Column indexes: 0 FamilyName, 1 FamilyPath, 2
    ''' FamilyDate, 3 Status, 4 Version, 6 FamilyCat, 7 NonRFAID. The timestamp checks run only when
    ''' bypassFileCheck is the exact string "False".
    ''' </summary>
    Private Function getFamInfo(guid As String, bypassFileCheck As String) As List(Of cl_Family)
        Dim sqlcmd = "SELECT " & selectStrBuilder("FamilyName, FamilyPath, FamilyDate, Status, Version, FamilyDate, FamilyCat, NonRFAID", "Family") & _
                         " WHERE " & "FamilyID" & " = " & "@guid"
        Dim cmd = New SQLiteCommand
        cmd.CommandText = sqlcmd
        cmd.Parameters.AddWithValue("@guid", guid)
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1
        Dim r As SQLiteDataReader = cmd.ExecuteReader

        Dim famList As New List(Of cl_Family)
        If r.HasRows Then

            While r.Read()
                ' A row named FB_Folder stores a folder path in FamilyPath. Every non-backup .rfa
                ' file directly in that folder becomes a live family, and subfolders are not
                ' searched.
                If r.GetString(0) = "FB_Folder" Then

                    Dim newFolderPath As String = r.GetString(1)
                    Logger("Tab CLicked - > Live Folder = " & newFolderPath, True, True)
                    Dim foundDir As DirectoryInfo = checkDirExist(newFolderPath)
                    Logger("Tab CLicked - > Returned Folder = " & foundDir.FullName.ToString, True, True)

                    If foundDir.Exists Then

                        Dim foundFiles() As FileInfo = foundDir.GetFiles
                        Logger("Tab CLicked - > Found = " & foundFiles.Count.ToString & " files", True, True)
                        For Each f In foundFiles
                            If f.Extension.ToLower = ".rfa" Then
                                If Not isFileABackup(f.Name) Then
                                    Dim thisFamily As New cl_Family
                                    thisFamily.FamilyName = Path.GetFileNameWithoutExtension(f.Name)
                                    thisFamily.FamilyPathName = f.FullName
                                    thisFamily.FamilyPath = f.FullName
                                    thisFamily.FamilyCatalogPathName = f.DirectoryName & "\" & Path.GetFileNameWithoutExtension(f.Name) & ".txt"
                                    thisFamily.ObjectType = "Family"
                                    ' Every file found under the folder takes its version from the
                                    ' folder row's Version column.
                                    thisFamily.FamilyVer = r.GetValue(4).ToString

                                    Dim dbTimeStamp As String = Nothing
                                    Dim fbStatus As String = Nothing
                                    ' doesfamilyExitinDB looks up an existing index entry for the
                                    ' file and also returns its stored timestamp and status. Files
                                    ' it does not find are indexed with live set to True, so they
                                    ' get no tab link.
                                    thisFamily.FamilyGUID = doesfamilyExitinDB(f, dbTimeStamp, fbStatus)

                                    If thisFamily.FamilyGUID = Nothing Then
                                        addFamRFADatatoDB(f, True, True, thisFamily.FamilyGUID)
                                    End If

                                    thisFamily.FamilyIsLive = True
                                    famList.Add(thisFamily)

                                    If bypassFileCheck = "False" Then
                                        ' The file's LastWriteTime is compared as text, so the
                                        ' stored timestamp must use the same current-culture
                                        ' format. Any difference marks the entry invalid unless it
                                        ' is already "Invalid".
                                        If f.LastWriteTime.ToString = dbTimeStamp Then

                                        Else
                                            If fbStatus = "Invalid" Then
                                            Else
                                                markIndexedFamInvalid(thisFamily.FamilyGUID)
                                            End If
                                        End If
                                    End If

                                End If
                            End If

                        Next
                    Else
                        Logger("Tab CLicked - > Returned Folder = " & foundDir.FullName.ToString & " could not be found.", True, True)
                    End If


                Else
                    Dim thisFamily As New cl_Family
                    ' A .rvt path identifies an item inside a project. Column 6 chooses between
                    ' DraftingView, Schedule, and a system family whose category is column 6
                    ' itself. Column 7 holds the element's ID.
                    If r.GetString(1).ToLower.EndsWith(".rvt") Then
                        If r.GetString(6) = "DraftingView" Then
                            thisFamily.FamilyName = r.GetString(0)
                            thisFamily.FamilyPath = r.GetString(1)
                            thisFamily.FamilyPathName = r.GetString(1)
                            thisFamily.FamilyCatalogPathName = ""
                            thisFamily.FamilyGUID = guid
                            thisFamily.ObjectType = "DraftingView"
                            thisFamily.FamilyVer = ""
                            thisFamily.FamilyIsLive = False
                            thisFamily.NonRFAEleID = r.GetString(7)
                            thisFamily.sysFamCat = "DraftingView"
                            famList.Add(thisFamily)

                        ElseIf r.GetString(6) = "Schedule" Then
                            thisFamily.FamilyName = r.GetString(0)
                            thisFamily.FamilyPath = r.GetString(1)
                            thisFamily.FamilyPathName = r.GetString(1)
                            thisFamily.FamilyCatalogPathName = ""
                            thisFamily.FamilyGUID = guid
                            thisFamily.ObjectType = "Schedule"
                            thisFamily.FamilyVer = ""
                            thisFamily.FamilyIsLive = False
                            thisFamily.NonRFAEleID = r.GetString(7)
                            thisFamily.sysFamCat = "Schedule"
                            famList.Add(thisFamily)

                        Else
                            thisFamily.FamilyName = r.GetString(0)
                            thisFamily.FamilyPath = r.GetString(1)
                            thisFamily.FamilyPathName = r.GetString(1)
                            thisFamily.FamilyCatalogPathName = ""
                            thisFamily.FamilyGUID = guid
                            thisFamily.ObjectType = "System Family"
                            thisFamily.FamilyVer = ""
                            thisFamily.FamilyIsLive = False
                            thisFamily.NonRFAEleID = r.GetString(7)
                            thisFamily.sysFamCat = r.GetString(6)
                            famList.Add(thisFamily)

                        End If
                    ElseIf r.GetString(1).ToLower.EndsWith(".rfa") Then
                        Dim foundFileInfo As FileInfo = Nothing
                        ' With checks enabled, the stored path is mapped onto the alternative
                        ' roots through checkFileExist. With the bypass, the stored path is used
                        ' as it is.
                        If bypassFileCheck = "False" Then
                            foundFileInfo = checkFileExist(r.GetString(1))
                        Else
                            foundFileInfo = New FileInfo(r.GetString(1))
                        End If

                        thisFamily.FamilyName = Path.GetFileNameWithoutExtension(r.GetString(0))
                        thisFamily.FamilyPath = foundFileInfo.FullName
                        thisFamily.FamilyPathName = foundFileInfo.FullName
                        thisFamily.FamilyCatalogPathName = foundFileInfo.DirectoryName & "\" & Path.GetFileNameWithoutExtension(foundFileInfo.Name) & ".txt"
                        thisFamily.FamilyGUID = guid
                        thisFamily.ObjectType = "Family"
                        thisFamily.FamilyVer = r.GetValue(4).ToString
                        thisFamily.FamilyIsLive = False
                        famList.Add(thisFamily)

                        If bypassFileCheck = "False" Then
                            ' GetValue(2).ToString turns a NULL date into an empty string, so a
                            ' missing date skips the comparison instead of marking the entry
                            ' invalid.
                            If r.GetValue(2).ToString = "" Then

                            Else
                                If foundFileInfo.LastWriteTime.ToString = r.GetString(2) Then

                                Else
                                    If r.GetString(3) = "Invalid" Then
                                    Else
                                        markIndexedFamInvalid(guid)
                                    End If
                                End If
                            End If
                        End If


                    Else

                        ' Other file types are always resolved through checkFileExist, whatever
                        ' bypassFileCheck holds, and never get a timestamp check.
                        Dim foundFileInfo As FileInfo = checkFileExist(r.GetString(1))

                        thisFamily.FamilyName = Path.GetFileNameWithoutExtension(r.GetString(0))
                        thisFamily.FamilyPath = foundFileInfo.FullName
                        thisFamily.FamilyPathName = foundFileInfo.FullName
                        thisFamily.FamilyCatalogPathName = foundFileInfo.DirectoryName & "\" & Path.GetFileNameWithoutExtension(foundFileInfo.Name) & ".txt"
                        thisFamily.FamilyGUID = guid
                        thisFamily.ObjectType = "Other"
                        thisFamily.FamilyVer = r.GetValue(4).ToString
                        thisFamily.FamilyIsLive = False
                        famList.Add(thisFamily)

                    End If

                End If
            End While
        End If
        ' The reader is closed before returning, so later commands on the shared connection are
        ' not run while it is still open.
        r.Close()

        Return famList
    End Function

    ''' <summary>
    ''' Adds one SuperTabItem per row of the group, in TabOrder order. The sqlConnection1 parameter
    ''' hides the shared field of the same name. Code reading a tab's Tag relies on its order: index
    ''' 0 is TabID, 1 is TabName and 2 is TabGrouPID.
    ''' </summary>
    Public Sub PopulateTabsFromSlectedGroup(groupID As String, sqlConnection1 As SQLiteConnection, STC As SuperTabControl)

        Dim sqlcmd = "SELECT " & _
        selectStrBuilder("TabID,TabName,TabGrouPID", "Tabs") & _
            " WHERE " & "TabGrouPID" & " = " & "@groupID ORDER BY TabOrder"

        Logger("PopulateTabsFromSelectedGroup SQL -> " & sqlcmd, True, True)
        Dim cmd = New SQLiteCommand
        cmd.CommandText = sqlcmd
        cmd.Parameters.AddWithValue("@groupID", groupID)
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1

        Dim r As SQLiteDataReader = cmd.ExecuteReader
        Logger("Adding Tabs -> ", True, True)

        If r.HasRows Then
            While r.Read()

                Dim tagList = New List(Of String)
                tagList.Add(r.GetString(0))
                tagList.Add(r.GetString(1))
                tagList.Add(r.GetString(2))

                Dim thisTabHeader As String = r.GetString(1)
                Dim thisTab As New SuperTabItem

                thisTab.Header = thisTabHeader

                thisTab.Tag = tagList

                Try

                    ' The handler is attached to each tab individually, so tabMousedownFB receives
                    ' the clicked SuperTabItem as its sender.
                    AddHandler thisTab.PreviewMouseDown, AddressOf tabMousedownFB

                Catch ex As Exception
                    MsgBox(ex.StackTrace.ToString)
                End Try


                Logger(" NewTab -> " & thisTabHeader & ",", False, False)
                STC.Items.Add(thisTab)

                thisTab.ToolTip = r.GetString(1)

            End While

        End If
        r.Close()

        Try
            Logger("PopulateTabsFromSelectedGroup Tabs Added", True, True)
        Catch ex As Exception
            TD_ErrorReport(ex)
        End Try
    End Sub

    Private Sub bkWker_DoWork(sender As Object, e As DoWorkEventArgs)
        If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\analyticsID.txt") Then
            Dim sr As New StreamReader(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\analyticsID.txt")
            Dim x As String = sr.ReadLine
            ' The prefix is removed wherever it occurs, so "TrialID=abc" becomes "abc". If the
            ' line holds only "TrialID=", the setting becomes empty and analytics stay off for
            ' trials.
            x = x.Replace("TrialID=", "")
            My.Settings.sAnalyticsIDTrial = x
            x = sr.ReadLine
            x = x.Replace("PaidID=", "")
            My.Settings.sAnalyticsIDPaid = x
            sr.Close()
            My.Settings.Save()
        Else
            Dim sw As New StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\analyticsID.txt")
            sw.WriteLine("TrialID=" & My.Settings.sAnalyticsIDTrial)
            sw.WriteLine("PaidID=" & My.Settings.sAnalyticsIDPaid)
            sw.Close()
        End If

        If FBLicInfo.IsItTrial Then
            If My.Settings.sAnalyticsIDTrial = "" Then
                setAnalytics(False)
            Else
                setAnalytics(True)
            End If
        Else
            If My.Settings.sAnalyticsIDPaid = "" Then
                setAnalytics(False)
            Else
                setAnalytics(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting AnalyticsSent means later tab clicks no longer start a worker. RunWorkerCompleted
    ''' fires even when DoWork throws, so a failed run also counts as sent.
    ''' </summary>
    Private Sub bkWker_Complete(sender As Object, e As RunWorkerCompletedEventArgs)
        AnalyticsSent = True
    End Sub

    Private bkWkerStarted As Boolean = False

    ''' <summary>
    ''' Handles left-button presses on a tab only. It starts the analytics worker at most once,
    ''' stores the tab's Name in the settings, and passes the tab to tabClick with Nothing and 0.0
    ''' as its other arguments.
    ''' </summary>
    Private Sub tabMousedownFB(sender As Object, e As MouseButtonEventArgs)
        Try

            If e.LeftButton = MouseButtonState.Pressed Then
                ' AnalyticsSent is set only when the worker finishes, so bkWkerStarted keeps clicks
                ' before then from starting another worker.
                If AnalyticsSent = False AndAlso Not bkWkerStarted Then
                    bkWkerStarted = True
                    Dim bkWker As New BackgroundWorker
                    AddHandler bkWker.DoWork, AddressOf bkWker_DoWork
                    AddHandler bkWker.RunWorkerCompleted, AddressOf bkWker_Complete
                    bkWker.RunWorkerAsync()
                End If

                Dim vTab As SuperTabItem = sender
                Dim e2 As Double = 0.0
                My.Settings.sTabSelected = vTab.Name
                tabClick(vTab, Nothing, e2)
            End If


        Catch ex As Exception
            MsgBox(ex.StackTrace.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' node.Tag holds a view ID as text, compared against each open UI view's ViewId.ToString. A
    ''' view that is open gets the checked radio icon, and any other view gets the unchecked one.
    ''' </summary>
    Public Function getNodeImage(node As AdvTreeNode) As ImageSource
        Dim v As List(Of UIView) = uiApp.ActiveUIDocument.GetOpenUIViews
        For Each i In v
            If i.ViewId.ToString = node.Tag Then
                Dim img As ImageSource = BmpImageSource("FBR2.ui_radio_button.png")
                Return BmpImageSource("FBR2.ui_radio_button.png")
            End If
        Next

        Return BmpImageSource("FBR2.ui_radio_button_uncheck.png")

    End Function


    Private Sub nodeExpanded(sender As Object, e As RoutedEventArgs)
        Dim thisNode As AdvTreeNode = sender

    End Sub

    Public Sub Nodemousedown(sender As Object, e As MouseButtonEventArgs)
        Dim thisNode As AdvTreeNode = sender

        ' Convert.ToInt32 requires the Tag to be numeric text. TryCast yields Nothing if the
        ' element is not a View, and that value is then assigned as the active view.
        Dim view As ElementId = New ElementId(Convert.ToInt32(thisNode.Tag))
        Dim myView As View = TryCast(uiApp.ActiveUIDocument.Document.GetElement(view), View)
        uiApp.ActiveUIDocument.ActiveView = myView

    End Sub


    ''' <summary>
    ''' Returns every non-template view that passes the current project browser filters and whose
    ''' name contains the filter text, ignoring case. An empty filter matches every such view,
    ''' because Contains("") is True. Views whose first folder name is "???" are skipped.
    ''' </summary>
    Private Function simpleNameSearchFilter(filter As String) As List(Of View)


        Dim fec As FilteredElementCollector = New FilteredElementCollector(uiApp.ActiveUIDocument.Document)
        fec.OfClass(GetType(View))

        Dim famfilterList As New List(Of View)

        Dim browser_org As BrowserOrganization = BrowserOrganization.GetCurrentBrowserOrganizationForViews(uiApp.ActiveUIDocument.Document)


        For Each e As View In fec
            If Not e.IsTemplate Then
                If browser_org.AreFiltersSatisfied(e.Id) Then
                    Dim folder_items As IList(Of FolderItemInfo)
                    folder_items = browser_org.GetFolderItems(e.Id)
                    ' Views with no folder grouping get an empty name here, so they are never
                    ' skipped by the "???" test.
                    Dim name As String = If(folder_items.Count > 0, folder_items(0).Name, "")

                    If name = "???" Then
                        Continue For
                    ElseIf e.Name.ToLower.Contains(filter.ToLower) Then
                        famfilterList.Add(e)
                    End If
                End If
            End If
        Next

        Return famfilterList

    End Function

    ''' <summary>
    ''' Loads a PNG embedded in this assembly by its manifest resource name, in the form
    ''' "RootNamespace.file.png", and returns its first frame.
    ''' </summary>
    Private Function BmpImageSource(embeddedPath As String) As ImageSource

        Dim _assembly As System.Reflection.Assembly =
        Me.GetType.Assembly

        Dim _imageStream As Stream =
        _assembly.GetManifestResourceStream(embeddedPath)

        Dim _decoder As BitmapDecoder = New PngBitmapDecoder(_imageStream, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.Default)
        Return _decoder.Frames(0)

    End Function

    ''' <summary>
    ''' Maps tree levels 2, 3 and 4 to the node fonts stored in the settings.
    ''' </summary>
    Private Function getFontFromInt(i As Integer) As System.Drawing.Font
        Dim rtnf As System.Drawing.Font

        Select Case i
            Case 2
                rtnf = My.Settings.font_Leve2lNode
            Case 3
                rtnf = My.Settings.font_Leve3lNode
            Case 4
                rtnf = My.Settings.font_Leve4lNode
        End Select

        Return rtnf
    End Function

    ''' <summary>
    ''' Finds or creates the child node of pnode whose header is nodeName and leaves it in
    ''' pNodeShared, so the caller can add the next level beneath it. For example, calling it for
    ''' "Floor Plans" and then, on that result, for "Level 1" builds a two-level path. The font
    ''' comes from level i and the colour from getFontColFromInt(i + 1).
    ''' </summary>
    Private Sub buildSubNodes(pnode As AdvTreeNode, nodeName As String, v As View, i As Integer)
        If pnode.HasItems Then
            For Each child As AdvTreeNode In pnode.Items
                If child.Header = nodeName Then
                    ' An exact, case-sensitive header match reuses the existing node, so views in
                    ' the same folder share one parent node.
                    pNodeShared = child
                    Return
                End If
            Next
            Dim newNode As New AdvTreeNode
            newNode.Header = nodeName
            newNode.FontSize = getFontFromInt(i).Size
            newNode.FontFamily = New System.Windows.Media.FontFamily(getFontFromInt(i).Name)
            newNode.FontStyle = getFontStyle(getFontFromInt(i).Style)
            newNode.FontWeight = getFontWeight(getFontFromInt(i).Style)
            newNode.Foreground = New SolidColorBrush(System.Windows.Media.Color.FromArgb(getFontColFromInt(i + 1).A, getFontColFromInt(i + 1).R, getFontColFromInt(i + 1).G, getFontColFromInt(i + 1).B))
            pnode.Items.Add(newNode)
            ' Children are sorted by Header in ascending order only once the parent already has
            ' items; a parent's first child needs no sort.
            pnode.Items.SortDescriptions.Clear()
            pnode.Items.SortDescriptions.Add(New System.ComponentModel.SortDescription("Header", System.ComponentModel.ListSortDirection.Ascending))
            pNodeShared = newNode
        Else
            Dim newNode As New AdvTreeNode
            newNode.Header = nodeName
            newNode.FontSize = getFontFromInt(i).Size
            newNode.FontFamily = New System.Windows.Media.FontFamily(getFontFromInt(i).Name)
            newNode.FontStyle = getFontStyle(getFontFromInt(i).Style)
            newNode.FontWeight = getFontWeight(getFontFromInt(i).Style)
            newNode.Foreground = New SolidColorBrush(System.Windows.Media.Color.FromArgb(getFontColFromInt(i + 1).A, getFontColFromInt(i + 1).R, getFontColFromInt(i + 1).G, getFontColFromInt(i + 1).B))
            pnode.Items.Add(newNode)
            pNodeShared = newNode
        End If

    End Sub


End Class
