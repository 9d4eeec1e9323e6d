' Opens and closes the family browser manager window. On load it records the Revit version and
' unit system, reads the saved auto-index choice, resolves the database folder through
' getDBLocation, then fills the group tree, search tokens and settings fields. revitVer must be
' set before getDBLocation, openDBConnection or the close handler build their version-specific
' paths. templateDOc is shared state: LoadRevitFile and HandleDestroyed both close the Revit
' document it holds without saving before dropping it. LoadDirectories builds tree nodes for
' subfolders and .rfa/.rvt files, marking folders that the database lists for the selected tab as
' live.
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports System.Data.SQLite
Imports System.Drawing.Imaging
Imports System.IO
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Xml
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports LogicNP.FolderView
Imports System.Security.Cryptography
Imports System.ComponentModel
Imports System.Management

Partial Public Class FBManUC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When the window's handle goes away, any document opened for browsing is closed without
    ''' saving, the per-version error.txt in the xml folder is removed, and the index timer is
    ''' stopped and disposed.
    ''' </summary>
    Private Sub FBManUC_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        If Not templateDOc Is Nothing Then
            templateDOc.Close(False)
            templateDOc = Nothing
        End If
        If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\error.txt") Then
            File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\error.txt")
        End If
        TimerIndexSnoop.Stop()
        TimerIndexSnoop.Dispose()
    End Sub

    Private Sub FBManUC_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles Me.Invalidated

    End Sub

    Private Sub FBManUC_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave

    End Sub

    ''' <summary>
    ''' Returns a folder, not a database file; callers append FBDB plus the version and .db. For
    ''' example, with revitVer "2016" the pointer is dbloc2016.txt. If it is missing, the method
    ''' writes and returns AppData\TORBEFEN R2\2016. Otherwise it returns whatever first line the
    ''' pointer holds, which may name any folder.
    ''' </summary>
    Public Function getDBLocation() As String

        ' First run on this machine: creates pointer files and seeded databases for 2015–2017
        ' together, then goes on to read (or, for another version, write) the running version's pointer.
        If System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2") = False Then
            System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2")
            System.IO.Directory.CreateDirectory(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2015")
            System.IO.Directory.CreateDirectory(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2016")
            System.IO.Directory.CreateDirectory(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2017")

            ' Failures writing the three pointer files are swallowed. If the running version's
            ' pointer was not written, the check below finds it missing and tries again.
            Try
                Dim objWriter As New System.IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc2015.txt", False)
                objWriter.WriteLine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2015" & "")
                objWriter.Close()
                objWriter = New System.IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc2016.txt", False)
                objWriter.WriteLine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2016" & "")
                objWriter.Close()
                objWriter = New System.IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc2017.txt", False)
                objWriter.WriteLine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2017" & "")
                objWriter.Close()
            Catch ex As Exception

            End Try
            ' On this first-run path the template is copied only where no database exists yet,
            ' so any database already in these folders is kept.
            If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2015" & "\FBDB2015.db") Then System.IO.File.Copy(DLLrunningPath & "\FBDB.db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2015" & "\FBDB2015.db", True)
            If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2016" & "\FBDB2016.db") Then System.IO.File.Copy(DLLrunningPath & "\FBDB.db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2016" & "\FBDB2016.db", True)
            If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2017" & "\FBDB2017.db") Then System.IO.File.Copy(DLLrunningPath & "\FBDB.db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2017" & "\FBDB2017.db", True)
        End If
        If System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt") = False Then
            'fix a bug when userr delet the d rive
            Try
                If System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\PriraVia\Family Browser R2") = False Then
                    System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\PriraVia\Family Browser R2")
                End If
                ' If this writer cannot be created, the empty catch hides the error and the method
                ' still returns the default AppData folder.
                Dim objWriter As New System.IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt", False)
                objWriter.WriteLine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "")
                objWriter.Close()

            Catch ex As Exception

            End Try
            ' The copy does not overwrite and runs only when the database is missing. It needs the
            ' version folder to exist, and the form's load creates that folder when it makes the
            ' xml subfolder before calling here.
            If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\FBDB" & revitVer & ".db") = False Then
                File.Copy(DLLrunningPath & "\FBDB.db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\FBDB" & revitVer & ".db", False)
            End If
            Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer
        Else
            ' Only the first line is used. StreamReader.ReadLine returns Nothing for an empty
            ' file, so an empty pointer yields Nothing as the location.
            Dim objreader As New System.IO.StreamReader(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt")
            Dim readText As String = objreader.ReadLine()
            objreader.Close()
            Return readText
        End If
    End Function

    Private Sub UserControl1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Logger("Main Form Opening")

            TimerIndexSnoop.Start()
            ' Everything below that builds a per-version path, including getDBLocation, depends on
            ' this value being set first.
            revitVer = formapp.Application.VersionNumber
            ' CreateDirectory also creates the missing parents, so this makes AppData\TORBEFEN
            ' R2\<version> as well.
            If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml") Then
                System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml")
            End If

            Label3.Visible = False
            Label4.Visible = False

            '1. Get Saved Setting for AutoIndex and Populate Checkbox
            If My.Settings.autoIndex = True Then
                CheckBox1.Checked = True
                autoIndex = True
            Else
                CheckBox1.Checked = False
                autoIndex = False
            End If
            ' The handler is attached only after Checked has been set from the saved setting, so
            ' the initial assignment does not run CheckBox1_CheckedChanged.
            AddHandler CheckBox1.CheckedChanged, AddressOf CheckBox1_CheckedChanged

            '2. Get Current Revit Version and fill global variable
            currentApp = formapp

            If formapp.ActiveUIDocument.Document.DisplayUnitSystem = DisplayUnit.METRIC Then
                isDocMetric = True
            Else
                isDocMetric = False
            End If
            ' LoadDirectories assigns this style to every file-size cell, so it must exist before
            ' any folder is expanded.
            _RightAlignFileSizeStyle = New ElementStyle
            _RightAlignFileSizeStyle.TextAlignment = eStyleTextAlignment.Far

            DBLoc = getDBLocation()

            LoguserIn()


            LoadEXGroups2Tree(AdvTree2, Nothing, sqlConnection1, CMS_CollectionRMC)
            AddNewControlBoxItem()


            Dim tc As New DevComponents.AdvTree.NodeConnector
            tc.DashStyle = Drawing2D.DashStyle.Dot
            tc.LineColor = System.Drawing.Color.Black
            tc.LineWidth = 1
            CT_GroupSelector.AdvTree.NodesConnector = tc

            txtBx_IconSize.Text = fbIconSize

            ' populateSearchTokens reads through sqlConnection1, so that connection must already
            ' be open when load reaches this line.
            populateSearchTokens()
            TextBoxDBLoc.Text = DBLoc

            ' The stored value is compared as text, so only the exact string "True" turns local
            ' image reading on.
            If getDefaultGlobalValue("Col9") = "True" Then
                readLocalImageFile = True
            Else
                readLocalImageFile = False
            End If
            Logger("Finished FB Manager Load")

        Catch ex As Exception
            ' Any failure above is only logged. The form still opens, with whatever steps ran
            ' before the exception.
            Logger(ex.Message.ToString & vbCrLf & ex.StackTrace.ToString())
        End Try
    End Sub
    Public Sub openDBConnection(path As String)
        If Not sqlConnection1 Is Nothing Then
            sqlConnection1.Close()
        End If

        ' For path C:\Data and revitVer 2017 this gives "Data Source=C:\Data\FBDB2017.db". A
        ' previous connection is closed first, so only one stays open through this field.
        Dim m_dbConnectionString As String = ("Data Source=" & (path & ("\FBDB" & (revitVer & ".db"))))
        ' VB strings do not escape backslashes, so each literal pair is doubled. A UNC prefix
        ' \\srv becomes \\\\srv, and a single backslash is left as it is.
        m_dbConnectionString = m_dbConnectionString.Replace("\\", "\\\\")
        sqlConnection1 = New SQLiteConnection(m_dbConnectionString)
        sqlConnection1.Open()
    End Sub

    ' Add Search Items
    Private Sub populateSearchTokens()
        ' Only searches saved under the current Windows user name are returned, once each and
        ' sorted.
        Dim sql As String = "SELECT DISTINCT SearchString FROM SearchData WHERE UserName = @userName ORDER BY SearchString"
        Dim command As SQLiteCommand
        command = New SQLiteCommand
        command.CommandText = sql
        command.CommandType = System.Data.CommandType.Text
        command.Connection = sqlConnection1
        command.Parameters.AddWithValue("@userName", Environment.UserName)
        Dim dbReader As SQLiteDataReader = command.ExecuteReader()
        If dbReader.HasRows Then
            While dbReader.Read()
                ' Tokens are appended without clearing the editor first, so calling this method
                ' again adds the same entries a second time.
                TokenEditor1.Tokens.Add(New EditToken(dbReader.GetValue(0)))
            End While
        End If
        dbReader.Close()
        command.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the file as a Revit document held in templateDOc, then lets populateViewTree fill the
    ''' node. Closing the previous document first keeps at most one browsing document open.
    ''' </summary>
    Private Sub LoadRevitFile(ByVal parent As LogicNP.FolderViewControl.FOVTreeNode, ByVal FileInfo As FileInfo)
        If Not templateDOc Is Nothing Then
            templateDOc.Close(False)
            templateDOc = Nothing
        End If

        Dim filePath As String = FileInfo.FullName
        templateDOc = formapp.Application.OpenDocumentFile(filePath)
        populateViewTree(filePath, parent)

    End Sub

    ''' <summary>
    ''' Rebuilds the node's children from scratch on every call. Subfolders come first, then family
    ''' and project files.
    ''' </summary>
    Private Sub LoadDirectories(ByVal parent As DevComponents.AdvTree.Node, ByVal directoryInfo As DirectoryInfo)
        parent.Nodes.Clear()

        ' Load sub-directories
        Dim subDirectories As DirectoryInfo() = directoryInfo.GetDirectories()
        For Each dInfo As DirectoryInfo In subDirectories
            'i do not want to  list objects with visible attribute is turned off
            If (dInfo.Attributes And FileAttributes.Hidden) <> FileAttributes.Hidden Then
                Dim subDirectoryNode As New DevComponents.AdvTree.Node()
                subDirectoryNode.Tag = dInfo
                subDirectoryNode.Text = dInfo.Name
                subDirectoryNode.Image = My.Resources.FolderClosed
                subDirectoryNode.ImageExpanded = My.Resources.FolderOpen
                subDirectoryNode.Cells.Add(New DevComponents.AdvTree.Cell("Local Folder"))
                subDirectoryNode.Cells.Add(New DevComponents.AdvTree.Cell)
                subDirectoryNode.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Visible
                subDirectoryNode.CheckBoxVisible = True
                parent.Nodes.Add(subDirectoryNode)

                'if this folder directory exsits in db, mark it live.
                Dim tempstr As String = Nothing
                tempstr = doesFolderExitinDB(dInfo)

                ' A folder is shown as live only when the database knows it and it also belongs to
                ' the currently selected tab. The " - (Live)" suffix added here is what the file
                ' loop below checks on its parent.
                If Not tempstr Is Nothing AndAlso checkIfFolderExistsInTabItems(selectedTabID, tempstr) Then
                    subDirectoryNode.Text = dInfo.Name & " - (Live)"
                    subDirectoryNode.Checked = True
                    Dim DesignStyle As ElementStyle = New ElementStyle
                    DesignStyle.TextColor = System.Drawing.Color.Green
                    subDirectoryNode.Style = DesignStyle
                End If
            End If
        Next

        ' Load files
        Dim fileInfos As FileInfo() = directoryInfo.GetFiles()
        For Each fInfo As FileInfo In fileInfos
            ' Contains is used rather than an exact match, so any extension with "rfa" or "rvt" in
            ' it passes.
            If fInfo.Extension.ToLower().Contains("rfa") Or fInfo.Extension.ToLower().Contains("rvt") Then
                ' File names with more than one dot are skipped: "Door.rfa" splits into 2 parts
                ' and is listed, while "Door.0001.rfa" splits into 3 and is not.
                Dim count As String() = Split(fInfo.Name, ".")
                If count.Count <= 2 Then
                    Dim rfaFileNode As New DevComponents.AdvTree.Node()
                    ' Files inside a live folder are shown checked, green and disabled, so they
                    ' cannot be selected one by one.
                    If parent.Text.EndsWith(" - (Live)") = True Then
                        rfaFileNode.Checked = True
                        Dim DesignStyle As ElementStyle = New ElementStyle
                        DesignStyle.TextColor = System.Drawing.Color.Green
                        rfaFileNode.Style = DesignStyle
                        rfaFileNode.Enabled = False
                        rfaFileNode.Cells.Add(New DevComponents.AdvTree.Cell("File - Live"))
                    Else
                        rfaFileNode.Cells.Add(New DevComponents.AdvTree.Cell("File"))
                    End If

                    rfaFileNode.Text = fInfo.Name
                    rfaFileNode.Tag = fInfo
                    ' Families get a checkbox. Project files get an expander instead and no
                    ' checkbox.
                    If fInfo.Extension.ToLower().Contains("rfa") Then
                        rfaFileNode.Image = My.Resources.RFAIcon
                        rfaFileNode.CheckBoxVisible = True
                    Else
                        rfaFileNode.Image = My.Resources.RVTIcon
                        rfaFileNode.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Visible
                        rfaFileNode.CheckBoxVisible = False
                    End If

                    ' The size in bytes is formatted with group separators, so 1234567 shows as
                    ' "1,234,567" in a culture that groups with commas, and it is right-aligned by
                    ' the shared style.
                    Dim fileSizeCell As New DevComponents.AdvTree.Cell(fInfo.Length.ToString("N0"))
                    fileSizeCell.StyleNormal = _RightAlignFileSizeStyle
                    rfaFileNode.Cells.Add(fileSizeCell)

                    parent.Nodes.Add(rfaFileNode)
                End If
            End If
        Next fInfo
    End Sub


End Class
