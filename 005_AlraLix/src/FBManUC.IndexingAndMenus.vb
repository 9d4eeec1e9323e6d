' Manages where the family database lives, renames tabs, opens the family details form, and
' indexes families in the background into the SQLite database. A timer polls a per-version xml
' folder under the roaming application data folder. When xml files are present it starts
' BackgroundWorker1, which indexes one file per run through partAtomRun, writeCattoFam and
' writeTypeInfo (or FamTxtFiletoDB). The completion handler deletes that file and its companion,
' so the next tick picks up the next one. The worker shares processingFI, bkgrdwkInfo and
' currentlyIndexing with the UI handlers, and every query goes through sqlConnection1. The three
' updateSearchDBTree methods fill one tree each, chosen by the Family.Status value that
' writeCattoFam and other code set.
Option Strict Off
Imports Autodesk
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.IO
Imports System.Environment
Imports System.Xml
Imports System.Data.SQLite
Imports System.Net.Dns
Imports DevComponents.DotNetBar
Imports DevComponents.Tree
Imports DevComponents.AdvTree
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Linq
Imports System.Xml.Schema
Imports AlraLix.FamilyBrwoserDB

Partial Public Class FBManUC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves the database to a folder the user picks and rewrites the dbloc text file that records
    ''' its location. If the target already holds the database file, the user can overwrite it with
    ''' the current one, adopt it as is, or replace it with the blank template from DLLrunningPath.
    ''' Otherwise the user can start blank or copy the current database. With a revitVer of 2018,
    ''' both the file checked and the file written are FBDB2018.db.
    ''' </summary>
    Private Sub Button1_Click_1(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' Set before the folder dialog opens, so the flag stays True even when the user cancels or
        ' picks nothing.
        isDBModified = True
        ' Captured before any branch changes the text box; the copy branches need it as the source
        ' folder.
        Dim oldDBLoc As String = TextBoxDBLoc.Text
        Dim fbd As New DaveChambers.FolderBrowserDialogEx.FolderBrowserDialogEx
        fbd.ShowEditbox = True
        fbd.ShowDialog(Me)
        ' An empty path, as when the browser is dismissed, skips every dialog and reload below.
        If fbd.SelectedPath <> "" Then
            If System.IO.File.Exists(fbd.SelectedPath & "\FBDB" & revitVer & ".db") = True Then
                'ask user if they want to overwrite exisiting DB or if they want to use the DB else where or overwrite it with new DB now
                Dim td As New Autodesk.Revit.UI.TaskDialog("Existign DB Found")
                td.Id = "TD_ID"
                td.AddCommandLink(Autodesk.Revit.UI.TaskDialogCommandLinkId.CommandLink1, "Overwrite existing Database with this current one.")
                td.AddCommandLink(Autodesk.Revit.UI.TaskDialogCommandLinkId.CommandLink2, "Use existing Database")
                td.AddCommandLink(Autodesk.Revit.UI.TaskDialogCommandLinkId.CommandLink3, "Overwrite existing Database with a new blank DB.")
                td.CommonButtons = TaskDialogCommonButtons.Cancel
                td.DefaultButton = TaskDialogResult.Cancel
                td.AllowCancellation = True
                td.MainIcon = Autodesk.Revit.UI.TaskDialogIcon.TaskDialogIconWarning
                td.MainInstruction = "Warning"
                td.MainContent = "Family Browser manager has found an exisitng Database in this location:" & ControlChars.NewLine _
                                        & ControlChars.NewLine & fbd.SelectedPath & ControlChars.NewLine _
                                        & ControlChars.NewLine & "What would you like to do?"
                td.TitleAutoPrefix = False
                Dim restDisplay As TaskDialogResult = td.Show()

                Select Case restDisplay
                    Case TaskDialogResult.CommandLink1
                        TextBoxDBLoc.Text = fbd.SelectedPath
                        ' Append is False, so the location file holds only the newly chosen folder
                        ' on a single line.
                        Dim writer As New System.IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt", False)
                        writer.WriteLine(TextBoxDBLoc.Text)
                        writer.Close()
                        ' Overwrite is True, so the database already in the chosen folder is
                        ' replaced by the one from the previous location.
                        System.IO.File.Copy(oldDBLoc & "\FBDB" & revitVer & ".db", fbd.SelectedPath & "\FBDB" & revitVer & ".db", True)
                        ' The connection is reopened on the new folder so that the reload calls
                        ' after the dialog read from it.
                        openDBConnection(TextBoxDBLoc.Text)
                    Case TaskDialogResult.CommandLink2
                        TextBoxDBLoc.Text = fbd.SelectedPath
                        Dim writer As New System.IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt", False)
                        writer.WriteLine(TextBoxDBLoc.Text)
                        writer.Close()
                        ' No copy happens here; the database already in the chosen folder is
                        ' simply adopted.
                        openDBConnection(TextBoxDBLoc.Text)
                    Case TaskDialogResult.CommandLink3
                        TextBoxDBLoc.Text = fbd.SelectedPath
                        Dim writer As New System.IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt", False)
                        writer.WriteLine(TextBoxDBLoc.Text)
                        writer.Close()
                        ' The source is the database file beside the running assembly, used here
                        ' as a blank starting database.
                        System.IO.File.Copy(DLLrunningPath & "\FBDB" & revitVer & ".db", fbd.SelectedPath & "\FBDB" & revitVer & ".db", True)
                        openDBConnection(TextBoxDBLoc.Text)
                End Select
            Else
                'ask user if they want to keep exisiting DB and move it to the new location or start a new from scratch
                Dim td As New Autodesk.Revit.UI.TaskDialog("New or Copy")
                td.Id = "TD_ID"
                td.AddCommandLink(Autodesk.Revit.UI.TaskDialogCommandLinkId.CommandLink1, "Start from scratch.")
                td.AddCommandLink(Autodesk.Revit.UI.TaskDialogCommandLinkId.CommandLink2, "Copy Current DB to this location.")
                td.CommonButtons = TaskDialogCommonButtons.Cancel
                td.DefaultButton = TaskDialogResult.Cancel
                td.AllowCancellation = True
                td.MainIcon = Autodesk.Revit.UI.TaskDialogIcon.TaskDialogIconWarning
                td.MainInstruction = "Warning"
                td.MainContent = "Do you want to start from scratch with a blank DB or copy the current one to this location?"
                td.TitleAutoPrefix = False
                Dim restDisplay As TaskDialogResult = td.Show()
                Select Case restDisplay
                    Case TaskDialogResult.CommandLink1
                        TextBoxDBLoc.Text = fbd.SelectedPath
                        Dim writer As New System.IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt", False)
                        writer.WriteLine(TextBoxDBLoc.Text)
                        writer.Close()
                        ' Same blank-template copy as the third choice above, into a folder that
                        ' has no database yet.
                        System.IO.File.Copy(DLLrunningPath & "\FBDB" & revitVer & ".db", fbd.SelectedPath & "\FBDB" & revitVer & ".db", True)
                        openDBConnection(TextBoxDBLoc.Text)
                    Case TaskDialogResult.CommandLink2
                        TextBoxDBLoc.Text = fbd.SelectedPath
                        Dim writer As New System.IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt", False)
                        writer.WriteLine(TextBoxDBLoc.Text)
                        writer.Close()
                        ' Carries the current database over to the new folder and leaves the old
                        ' file where it was.
                        System.IO.File.Copy(oldDBLoc & "\FBDB" & (revitVer) & ".db", fbd.SelectedPath & "\FBDB" & revitVer & ".db", True)
                        openDBConnection(TextBoxDBLoc.Text)
                End Select
            End If
            ' These three reloads run after any dialog result, Cancel included, and use whatever
            ' connection is open by then.
            LoguserIn()
            LoadEXGroups2Tree(AdvTree2, Nothing, sqlConnection1, CMS_CollectionRMC)
            populateSearchTokens()
        End If

    End Sub

    ''' <summary>
    ''' Asks the options form whether the selected folder should become a default sub folder, logs
    ''' the three values the form returns, and writes the folder hierarchy only when the sub folder
    ''' option is on.
    ''' </summary>
    Private Sub ToolStripMenuItem4_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem4.Click
        Dim subFolder As Boolean
        Dim form As New frm_LiveLink
        Dim AutoReloadLinkSet As Boolean
        Dim strVal As String = Nothing
        ' The three variables are read afterwards, so their values are whatever options leaves in
        ' them.
        form.options("Default Sub Folder", AutoReloadLinkSet, strVal, subFolder)
        ' closeBtnClick False means the form closed without confirmation, so nothing is logged or
        ' written.
        If form.closeBtnClick = False Then
            Exit Sub
        End If
        Logger("FolderView1_BeforeCheck -> Return String = Folder Link = " & subFolder.ToString & " , Live Link = " & AutoReloadLinkSet.ToString & " , String = " & strVal)
        If subFolder = True Then
            'set new folder hierarchy to db from currently selected folder'
            folderNodeCheckedasSubFolder(Nothing, True, strVal)
            ' Redraws the selected tab so the new hierarchy appears at once.
            tabClick(TC_FamilyBrwoser.SelectedTab, Nothing)
        End If
    End Sub

    ''tabs context menu methods start

    Private Sub ToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem1.Click
        'get current tab
        Dim superTab = TC_FamilyBrwoser.SelectedTab
        'get new name
        Dim form As New frm_TabRename
        ' The rename form starts from the current tab text, and its return value is used as is.
        Dim newTabtext As String = form.rename(superTab.Text)
        'set new name to DB
        Dim updateReq As String = "Update Tabs SET TabName = @TabName WHERE TabID = @TabID"
        Dim sqlCommand As New System.Data.SQLite.SQLiteCommand
        sqlCommand.CommandText = updateReq
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection1
        sqlCommand.Parameters.AddWithValue("@TabName", newTabtext)
        ' Option Strict Off allows the late-bound Tag(0). The first element of the tab's Tag is
        ' taken as the TabID key in the Tabs table.
        sqlCommand.Parameters.AddWithValue("@TabID", superTab.Tag(0))
        ' The database is updated first, so a failing update throws before the visible tab text
        ' changes.
        sqlCommand.ExecuteNonQuery()
        'update tab
        superTab.Text = newTabtext
    End Sub

    Private Sub ToolStripMenuItem2_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem2.Click
        ' Assumes the first control on the selected panel is the tree. Option Strict Off performs
        ' the implicit cast, which throws if that control is anything else.
        Dim selTree As AdvTree = TC_FamilyBrwoser.SelectedPanel.Controls.Item(0)
        Dim selnode As DevComponents.AdvTree.Node = selTree.SelectedNode
        ' Only family nodes open the details form; other nodes, or no selection, are ignored.
        If selnode IsNot Nothing AndAlso TypeOf selnode.Tag Is cl_Family Then
            Dim selfam As cl_Family = selnode.Tag
            ' The ID returned by the lookup on the family file becomes the form's familyGUID,
            ' linking the form to the family's database row.
            Dim famHexID As String = doesfamilyExitinDB(New FileInfo(selfam.FamilyPath), Nothing, Nothing, Nothing)
            Dim form As New frm_mmbClick
            form.fi = New FileInfo(selfam.FamilyPath)
            form.familyGUID = famHexID
            form.pictureBoxImage = selnode.Image
            form.famPath = selfam.FamilyPath
            form.famName = selnode.Text
            form.sqlConnection1 = sqlConnection1
            form.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Marks a family row as indexed. It stores the category and version taken from the xml and
    ''' uses the family file's last-write time as FamilyDate. Setting Status to 'Indexed' moves the
    ''' family into the set that updateSearchDBTree1 lists.
    ''' </summary>
    Private Sub writeCattoFam(famGUID As String, Cat As String, fi As IO.FileInfo, famfullPath As String, ver As String)
        Dim updateReq As String = "Update Family SET FamilyCat = @FamilyCat, Version = @Version, FamilyDate = @FamilyDate, Status = 'Indexed' WHERE FamilyID = @FamilyID"
        Dim sqlCommand As New System.Data.SQLite.SQLiteCommand
        sqlCommand.CommandText = updateReq
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection1
        sqlCommand.Parameters.AddWithValue("@FamilyCat", Cat)
        sqlCommand.Parameters.AddWithValue("@Version", ver)
        ' The date is written as a culture-formatted local time string, not as a normalised
        ' timestamp.
        sqlCommand.Parameters.AddWithValue("@FamilyDate", New FileInfo(famfullPath).LastWriteTime.ToString)
        sqlCommand.Parameters.AddWithValue("@FamilyID", famGUID)
        sqlCommand.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Writes one FamilyTypes row per type and one Parameters row per parameter found under the
    ''' A:family node. Each A:part child is a type. Inside a part, the title element creates the
    ''' type row and a new GUID. Every other element becomes a parameter linked to the most recent
    ''' title in that part. A title must therefore come before its parameters for them to attach to
    ''' the right type.
    ''' </summary>
    Private Sub writeTypeInfo(famGUID As String, Cat As String, fi As System.IO.FileInfo, TypesNodes As System.Xml.XmlNode, famName As String)
        ' TypesNodes comes from partAtomRun and is Nothing when no A:family element was found.
        ' That makes this loop throw, and the worker's completion handler then logs the error.
        For Each ch_node As XmlNode In TypesNodes.ChildNodes
            If ch_node.Name = "A:part" Then
                ' Reset for each part, so parameters never carry a type ID over from a previous
                ' part.
                Dim typeGUID As String = ""
                For Each gch_node As XmlNode In ch_node.ChildNodes
                    'create new type and save GUID for other to use
                    If gch_node.Name = "title" Then
                        typeGUID = (Guid.NewGuid).ToString
                        ' bkgrdwkInfo is shared with the UI thread. ReportProgress raises
                        ' ProgressChanged there, which reads the name and type set just before.
                        bkgrdwkInfo.Name = famName
                        ' The quote-doubled name is only for the progress label; the database row
                        ' below stores the raw title text.
                        bkgrdwkInfo.Type = removeQuotes(gch_node.InnerText)
                        BackgroundWorker1.ReportProgress(0)
                        Dim typeSTR As String = "INSERT INTO [FamilyTypes] ([TypeID],[FamilyID],[TypeName]) VALUES(@TypeID, @FamilyID, @TypeName)"
                        Dim sqlCommand As New System.Data.SQLite.SQLiteCommand
                        sqlCommand.CommandText = typeSTR
                        sqlCommand.CommandType = CommandType.Text
                        sqlCommand.Connection = sqlConnection1
                        sqlCommand.Parameters.AddWithValue("@TypeID", typeGUID)
                        sqlCommand.Parameters.AddWithValue("@FamilyID", famGUID)
                        sqlCommand.Parameters.AddWithValue("@TypeName", gch_node.InnerText)
                        sqlCommand.ExecuteNonQuery()
                    Else
                        Dim parmID As String = (Guid.NewGuid).ToString
                        Dim parmSTR As String = ""
                        Dim parmType As String = ""
                        ' Only the typeOfParameter attribute is kept; a parameter without it is
                        ' stored with an empty type string.
                        For Each att As XmlAttribute In gch_node.Attributes
                            If att.Name.ToString = "typeOfParameter" Then
                                parmType = att.Value.ToString
                            End If
                        Next
                        ' The unit column always receives the literal text Null, not a database
                        ' NULL.
                        parmSTR = "INSERT INTO [Parameters] ([parmID],[typeID],[familyID],[parmName],[parmType],[parmValue],[parmUnit]) VALUES(@parmID, @typeID, @familyID, @parmName, @parmType, @parmValue, 'Null')"
                        Dim sqlCommand As New System.Data.SQLite.SQLiteCommand
                        sqlCommand.CommandText = parmSTR
                        sqlCommand.CommandType = CommandType.Text
                        sqlCommand.Connection = sqlConnection1
                        sqlCommand.Parameters.AddWithValue("@parmID", parmID)
                        sqlCommand.Parameters.AddWithValue("@typeID", typeGUID)
                        sqlCommand.Parameters.AddWithValue("@familyID", famGUID)
                        ' The element's qualified name, prefix included, becomes the parameter
                        ' name.
                        sqlCommand.Parameters.AddWithValue("@parmName", gch_node.Name)
                        sqlCommand.Parameters.AddWithValue("@parmType", parmType)
                        sqlCommand.Parameters.AddWithValue("@parmValue", gch_node.InnerText)
                        sqlCommand.ExecuteNonQuery()
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Indexes one Atom xml export of a family. It finds the family's category term and its
    ''' A:family node, writes the category and version to the Family row, and then writes the types.
    ''' Types come from the type catalog file at typeCatLoc when one was given, and otherwise from
    ''' the A:family node.
    ''' </summary>
    Private Sub partAtomRun(fi As System.IO.FileInfo, famGUID As String, typeCatLoc As String, famfullPath As String)
        Dim categoryPath As String
        ' Reads the saved-in version from the family file header without opening the family.
        Dim version As String = BasicFileInfo.Extract(famfullPath).SavedInVersion
        ' Reduces the version text to a bare year. A value containing 2016 becomes 2016, and any
        ' year outside 2013 to 2019 becomes an empty string. The checks run from 2013 upward, so
        ' text containing two years keeps the earlier one.
        If version.Contains("2013") = True Then
            version = "2013"
        ElseIf version.Contains("2014") = True Then
            version = "2014"
        ElseIf version.Contains("2015") = True Then
            version = "2015"
        ElseIf version.Contains("2016") = True Then
            version = "2016"
        ElseIf version.Contains("2017") = True Then
            version = "2017"
        ElseIf version.Contains("2018") = True Then
            version = "2018"
        ElseIf version.Contains("2019") = True Then
            version = "2019"
        Else
            version = ""
        End If

        Dim xml As New System.Xml.XmlDocument
        xml.Load(fi.FullName)
        Dim nsMan As New System.Xml.XmlNamespaceManager(xml.NameTable)
        ' Only entry elements are located through the Atom namespace. Their children are matched
        ' below by qualified Name, so they must use exactly the category and A:family names.
        nsMan.AddNamespace("node", "http://www.w3.org/2005/Atom")
        categoryPath = ""
        Dim TypeNode As XmlNode = Nothing
        Dim entryNodes As System.Xml.XmlNodeList = xml.SelectNodes("//node:entry", nsMan)
        For Each entryNode As XmlNode In entryNodes
            For Each ch_node As XmlNode In entryNode.ChildNodes
                ' The term found here is kept, and later entries or category nodes overwrite it,
                ' so the last category term in document order wins.
                If ch_node.Name = "category" Then 'get category node
                    For Each gch_node As XmlNode In ch_node.ChildNodes
                        If gch_node.Name = "term" Then
                            categoryPath = gch_node.InnerText
                            ' Jumps out of the term search once the first term of this category
                            ' node is taken, then goes on to test the same child for A:family.
                            GoTo af
                        End If
                    Next
                End If
af:
                If ch_node.Name = "A:family" Then 'get types node
                    ' As with the category, the last A:family node in the document is the one
                    ' used.
                    TypeNode = ch_node
                End If
            Next
        Next

        ' Replace removes every .xml occurrence in the name, not only the extension.
        Dim famName As String = fi.Name.Replace(".xml", "")
        ' The category, version and Indexed status are written before any type data, so the row is
        ' marked indexed even if the type step then throws.
        writeCattoFam(famGUID, categoryPath, fi, famfullPath, version)
        ' typeCatLoc is the third line of the companion text file; ReadLine gives Nothing when
        ' that file has only two lines.
        If typeCatLoc IsNot Nothing Then
            FamTxtFiletoDB(typeCatLoc, famGUID, True, famName)
        Else
            writeTypeInfo(famGUID, categoryPath, fi, TypeNode, famName)
        End If

    End Sub

    ''' <summary>
    ''' Doubles each single quote, for example it's becomes it''s; here it is applied only to the
    ''' type name shown in the progress labels.
    ''' </summary>
    Public Function removeQuotes(s As String) As String
        s = s.Replace("'", "''")
        Return s
    End Function

    ''' <summary>
    ''' Polls the xml folder on each tick and starts the indexing worker when at least one xml file
    ''' waits and the worker is idle. The currentlyIndexing flag gates the check, and the completion
    ''' handler also sets it.
    ''' </summary>
    Private Sub TimerIndexSnoop_Tick(sender As System.Object, e As System.EventArgs) Handles TimerIndexSnoop.Tick
        If currentlyIndexing = False Then
            currentlyIndexing = True
            Dim indexDir As New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml")
            Dim files() As IO.FileInfo = indexDir.GetFiles("*.xml")
            If files.Count > 0 Then
                If BackgroundWorker1.IsBusy <> True Then
                    ' Start the asynchronous operation.
                    BackgroundWorker1.RunWorkerAsync()
                End If
            End If
            currentlyIndexing = False
        End If
    End Sub

    ''' <summary>
    ''' Indexes exactly one xml file per run. The companion .txt file with the same base name
    ''' supplies three lines: the family key, the full family path, and the type catalog location.
    ''' Exit Sub after the first file ends the run, so the Do and For loops only serve to pick that
    ''' first file. The timer starts the next run after the completion handler deletes it.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim indexDir As New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml")
        Do Until doFilesExist(indexDir) = False
            Dim files() As IO.FileInfo = indexDir.GetFiles("*.xml")
            If files.Count > 0 Then
                For Each fi As System.IO.FileInfo In files
                    ' Set before anything that can throw, so the completion handler knows which
                    ' file to log, copy and delete.
                    processingFI = fi
                    ' A missing companion text file throws here and goes down the completion
                    ' handler's error path.
                    Dim reader As New StreamReader(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\" & fi.Name.Replace(".xml", ".txt"))
                    Dim Key As String = reader.ReadLine
                    Dim famfullPath As String = reader.ReadLine
                    Dim typeCatLoc As String = Nothing
                    typeCatLoc = reader.ReadLine
                    reader.Close()
                    ' The count includes the file being processed; with three xml files waiting,
                    ' the label shows 3.
                    bkgrdwkInfo.Count = files.Count.ToString
                    BackgroundWorker1.ReportProgress(0)
                    partAtomRun(fi, Key, typeCatLoc, famfullPath)
                    Exit Sub
                Next
            End If
        Loop
    End Sub

    ''' <summary>
    ''' True when the folder holds at least one xml file.
    ''' </summary>
    Private Function doFilesExist(di As DirectoryInfo) As Boolean
        Dim files() As IO.FileInfo = di.GetFiles("*.xml")
        If files.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Runs on the UI thread after each worker run. On error it appends a line of time, file path,
    ''' message and stack trace, separated by ##, to error.txt. It shows the error-log button and
    ''' keeps a copy of the failing xml with .error appended. The xml and its text file are then
    ''' deleted whether or not the run failed, so a failing file is not retried, and the copy,
    ''' ending in .error, is not matched by the xml scan.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            currentlyIndexing = True
            Dim errfw As New System.IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\error.txt", True)
            errfw.WriteLine(DateTime.Now.TimeOfDay.ToString & "##" & processingFI.FullName & "##" & e.Error.Message.ToString & "##" & e.Error.StackTrace.ToString)
            errfw.Close()
            Btn_ErroLog.Visible = True
            Dim errorfile As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\" & processingFI.Name
            System.IO.File.Copy(errorfile, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\" & processingFI.Name & ".error", True)
        End If
        System.IO.File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\" & processingFI.Name.Replace(".xml", ".txt"))
        System.IO.File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\" & processingFI.Name)
        ' Cleared on both paths, including after the error branch set it True.
        currentlyIndexing = False
        Label3.Visible = False
        Label4.Visible = False
        Label5.Text = ""
        CheckBox1.Visible = True
        ' Refreshes the selected tab so the newly indexed family shows without user action.
        tabClick(TC_FamilyBrwoser.SelectedTab, Nothing)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread for each ReportProgress call and shows the latest name, type and count
    ''' in bkgrdwkInfo. Values written by the worker after the call may already appear. CheckBox1
    ''' stays hidden until the completion handler shows it again.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(sender As System.Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged

        Label3.Text = "Indexing: " & bkgrdwkInfo.Name & " -> " & bkgrdwkInfo.Type
        Label3.Visible = True
        Label5.Text = "Indexing: " & bkgrdwkInfo.Name & " -> " & bkgrdwkInfo.Type
        Label5.Visible = True
        Label4.Text = "Families still to Process: " & bkgrdwkInfo.Count
        Label4.Visible = True
        CheckBox1.Visible = False
    End Sub

    ''' <summary>
    ''' Stores the auto-index choice both in user settings, saved at once so it lasts across
    ''' sessions, and in the autoIndex field read by other code.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs)
        If CheckBox1.Checked = True Then
            My.Settings.autoIndex = True
            autoIndex = True
        Else
            My.Settings.autoIndex = False
            autoIndex = False
        End If
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Fills the indexed-families tree with every row whose Status is Indexed, as set by
    ''' writeCattoFam. It is meant to run under BKWker_UpdateSearchCtrl, whose pending cancellation
    ''' is checked before each row. Errors, such as a row whose image column cannot be read as a
    ''' byte array, end the fill and are shown in a message box.
    ''' </summary>
    Private Sub updateSearchDBTree1()
        Try
            Dim sqlReq As String = "SELECT FamilyID, FamilyPath, FamilyDate, Image FROM Family WHERE Status = 'Indexed'"
            Dim sqlCommand As New System.Data.SQLite.SQLiteCommand
            sqlCommand.CommandText = sqlReq
            sqlCommand.CommandType = CommandType.Text
            sqlCommand.Connection = sqlConnection1

            Using reader1 As SQLiteDataReader = sqlCommand.ExecuteReader()
                advTree_IndexedFamilies.Nodes.Clear()
                advTree_IndexedFamilies.BeginUpdate()
                If reader1.HasRows Then
                    While reader1.Read
                        ' On cancellation the remaining rows are skipped, and the nodes already
                        ' added stay in the tree.
                        If BKWker_UpdateSearchCtrl.CancellationPending Then
                            BKWker_UpdateSearchCtrl.CancelAsync()
                            BKWker_UpdateSearchCtrl.ReportProgress(0)
                            Exit While
                        End If
                        ' Only paths ending in .rfa, in any case, are listed.
                        If reader1.GetString(1).ToLower.EndsWith(".rfa") Then
                            Dim famID As String = reader1.GetString(0)
                            Dim famPath As String = reader1.GetString(1)
                            ' The Image column must hold a byte array; the thumbnail is then
                            ' scaled to a width of 35.
                            Dim inbyte() As Byte = reader1(3)
                            Dim tempImage As Image = ByteToImage(inbyte)
                            tempImage = bitmapScaleByWidth(tempImage, 35)
                            Dim famImage As Image = tempImage
                            ' Set before ReportProgress so the progress handler can show which
                            ' family is being loaded.
                            validatingFamFileName = famPath
                            BKWker_UpdateSearchCtrl.ReportProgress(0)
                            populateInSyncFamTree(famID, famPath, famImage)
                        End If
                    End While
                End If
            End Using
            advTree_IndexedFamilies.EndUpdate()
        Catch ex As Exception
            MsgBox(ex.Message.ToString & vbNewLine & ex.StackTrace.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same fill as updateSearchDBTree1, but for rows whose Status is OutSync, into the
    ''' invalid-families tree.
    ''' </summary>
    Private Sub updateSearchDBTree2()
        Try
            Dim sqlReq As String = "SELECT FamilyID, FamilyPath, FamilyDate, Image FROM Family WHERE Status = 'OutSync'"
            Dim sqlCommand As New System.Data.SQLite.SQLiteCommand
            sqlCommand.CommandText = sqlReq
            sqlCommand.CommandType = CommandType.Text
            sqlCommand.Connection = sqlConnection1
            Using reader1 As SQLiteDataReader = sqlCommand.ExecuteReader()
                advTree_InvalidFamilies.BeginUpdate()
                advTree_InvalidFamilies.Nodes.Clear()
                If reader1.HasRows Then
                    While reader1.Read
                        If BKWker_UpdateSearchCtrl.CancellationPending Then
                            BKWker_UpdateSearchCtrl.CancelAsync()
                            BKWker_UpdateSearchCtrl.ReportProgress(0)
                            Exit While
                        End If
                        If reader1.GetString(1).ToLower.EndsWith(".rfa") Then
                            Dim famID As String = reader1.GetString(0)
                            Dim famPath As String = reader1.GetString(1)
                            Dim inbyte() As Byte = reader1(3)
                            Dim tempImage As Image = ByteToImage(inbyte)
                            tempImage = bitmapScaleByWidth(tempImage, 35)
                            Dim famImage As Image = tempImage
                            validatingFamFileName = famPath
                            BKWker_UpdateSearchCtrl.ReportProgress(0)
                            populateOutSyncFamTree(famID, famPath, famImage)
                        End If
                    End While
                End If
            End Using
            advTree_InvalidFamilies.EndUpdate()
        Catch ex As Exception
            MsgBox(ex.Message.ToString & vbNewLine & ex.StackTrace.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Same fill again, for rows never indexed (Status NULL) or marked Invalid, into the unindexed
    ''' tree. The IS NULL test is needed because a NULL Status never equals a string.
    ''' </summary>
    Private Sub updateSearchDBTree3()
        Try
            Dim sqlReq As String = "SELECT FamilyID, FamilyPath, FamilyDate, Image FROM Family WHERE Status IS NULL OR Status = 'Invalid'"
            Dim sqlCommand As New System.Data.SQLite.SQLiteCommand
            sqlCommand.CommandText = sqlReq
            sqlCommand.CommandType = CommandType.Text
            sqlCommand.Connection = sqlConnection1

            Using reader1 As SQLiteDataReader = sqlCommand.ExecuteReader()
                advTree_InIndexedFamilies.Nodes.Clear()
                advTree_InIndexedFamilies.BeginUpdate()
                If reader1.HasRows Then
                    While reader1.Read
                        ' Cancellation works as in the other two fills: the loop stops and the
                        ' nodes already added remain.
                        If BKWker_UpdateSearchCtrl.CancellationPending Then
                            BKWker_UpdateSearchCtrl.CancelAsync()
                            BKWker_UpdateSearchCtrl.ReportProgress(0)
                            Exit While
                        End If
                        If reader1.GetString(1).ToLower.EndsWith(".rfa") Then
                            Dim famID As String = reader1.GetString(0)
                            Dim famPath As String = reader1.GetString(1)
                            Dim inbyte() As Byte = reader1(3)
                            Dim tempImage As Image = ByteToImage(inbyte)
                            tempImage = bitmapScaleByWidth(tempImage, 35)
                            Dim famImage As Image = tempImage
                            validatingFamFileName = famPath
                            BKWker_UpdateSearchCtrl.ReportProgress(0)
                            populateUnIndexedFamTree(famID, famPath, famImage)
                        End If
                    End While
                End If
            End Using
            advTree_InIndexedFamilies.EndUpdate()
        Catch ex As Exception
            MsgBox(ex.Message.ToString & vbNewLine & ex.StackTrace.ToString)
        End Try
    End Sub

End Class
