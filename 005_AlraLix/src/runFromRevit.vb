' Starts the add-in from Revit. It finds the folder of the per-version SQLite database and opens a
' connection when the file exists, then shows either an about dialog or the main browser dialog.
' getDBLocation sets up shared pointer files and per-user database copies on first use, and reads
' the saved folder on later runs. run must fill DLLrunningPath and revitVer before calling
' getDBLocation and openDBConnection, because both build their paths from these fields. After the
' browser closes, a settings flag can lead to stamping the database with the current time, and the
' connection is then closed.
Imports Autodesk.Revit.UI
Imports System.Data.SQLite
Imports System.IO

Public Class runFromRevit
    ''' <summary>
    ''' Stores its inputs in shared fields before any other step, since the path-building methods
    ''' below read them. Returns whatever FBLicInfo holds once the dialogs have closed.
    ''' </summary>
    Public Function run(app As UIApplication, lInfo As List(Of String), showAbout As Boolean, revitVersion As String) As List(Of String)
        Logger("Started Run from Revit.")
        Dim assemblyInfo As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        ' The assembly's own folder is where getDBLocation expects the template FBDB.db that it
        ' copies.
        DLLrunningPath = Path.GetDirectoryName(assemblyInfo)
        revitVer = revitVersion
        FBLicInfo = lInfo
        DBLoc = getDBLocation()
        Logger("DBLoc Location = " & DBLoc)
        ' The file name joins FBDB with the version, so "2016" gives DBLoc\FBDB2016.db. When the
        ' file is absent no connection is opened here.
        If (File.Exists(DBLoc & "\FBDB" & revitVer & ".db")) Then
            openDBConnection(DBLoc)
        End If

        If (showAbout) Then
            Dim about As New Frm_About
            about.ShowDialog()
        Else
            Dim fbm As New FBManUC
            fbm.formapp = app
            fbm.ShowDialog()
            ' settings.xml is looked up in the cache subfolder of the per-user folder for this
            ' version.
            If (IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\settings.xml")) Then
                Dim setdoc = System.Xml.Linq.XElement.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\settings.xml")
                ' The flag matches only the exact text "True". Any other value skips the prompt.
                If (setdoc.Element("byPassDBCopy").Value.ToString = "True") Then
                    Dim result As DialogResult = MessageBox.Show("You may have changed the database." & vbCrLf & vbCrLf & "Would you like to datestamp it so that users receive the updates when they next start Revit?", "Database Modified?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = DialogResult.Yes Then
                        ' The query has no WHERE clause, so Col7 is set on every row of Settings.
                        ' The stamp uses the current culture's short date and short time formats.
                        Dim qry As String = "Update Settings SET Col7 = '" & DateTime.Now.ToShortDateString & " " & TimeOfDay.ToShortTimeString & "'"
                        Dim cmd As New SQLiteCommand
                        cmd.CommandText = qry
                        cmd.CommandType = CommandType.Text
                        cmd.Connection = sqlConnection1
                        cmd.ExecuteNonQuery()
                    End If

                End If
            End If
        End If

        ' Errors from Close are ignored, so the license list is still returned when no connection
        ' was made.
        Try
            sqlConnection1.Close()
        Catch ex As Exception
        End Try
        Return FBLicInfo

    End Function

    ''' <summary>
    ''' Closes any earlier connection before opening a new one. Failures are only logged, so callers
    ''' go on whether or not the connection opened.
    ''' </summary>
    Public Sub openDBConnection(path As String)
        Try
            If sqlConnection1 IsNot Nothing Then
                sqlConnection1.Close()
            End If
            Dim connstr As String = "Data Source=" & path & "\FBDB" & revitVer & ".db"
            connstr = connstr.Replace("\\", "\\\\")
            Logger("SQL COn String = " & connstr)
            sqlConnection1 = New SQLiteConnection(connstr)
            sqlConnection1.Open()
            Dim command2 As New SQLiteCommand
            command2.Connection = sqlConnection1
            ' With TRUNCATE, SQLite empties the rollback journal at commit instead of deleting the
            ' file.
            Dim qry As String = "PRAGMA journal_mode = TRUNCATE"
            command2.CommandText = qry
            command2.ExecuteNonQuery()
            Logger("Sql Connection Opened.")
        Catch ex As Exception
            Logger(ex.Message.ToString & vbCrLf & ex.StackTrace.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the folder that holds FBDB&lt;version&gt;.db, using one of three paths. If the
    ''' shared setup folder is missing, it does first-run setup for 2015 to 2017. If this version's
    ''' pointer file is missing, it writes one and seeds the database. Otherwise it returns the
    ''' folder named in the pointer file.
    ''' </summary>
    Public Function getDBLocation() As String
        ' A missing shared folder is treated as a first run on this machine.
        If (Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2")) Then
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2")
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2015")
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2016")
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2017")
            Try
                ' Each pointer file holds one line, the per-user folder for its version. Write
                ' errors are swallowed, so setup still goes on to copying the databases.
                Dim sW As StreamWriter = New StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc2015.txt", False)
                sW.WriteLine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2015")
                sW.Close()
                sW = New StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc2016.txt", False)
                sW.WriteLine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2016")
                sW.Close()
                sW = New StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc2017.txt", False)
                sW.WriteLine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2017")
                sW.Close()
            Catch ex As Exception

            End Try

            ' The template is copied only where no database exists yet, so any existing per-version
            ' copy is kept. Only 2015 to 2017 get a copy, and other versions find no file when run checks for it.
            If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2015\FBDB2015.db") Then File.Copy(DLLrunningPath & "\FBDB.db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2015\FBDB2015.db", True)
            If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2016\FBDB2016.db") Then File.Copy(DLLrunningPath & "\FBDB.db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2016\FBDB2016.db", True)
            If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2017\FBDB2017.db") Then File.Copy(DLLrunningPath & "\FBDB.db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\2017\FBDB2017.db", True)
            ' The returned path is built from revitVer, not read from the pointer files just
            ' written.
            Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer
        Else
            ' A version with no pointer file yet is set up here and gets the default per-user
            ' folder.
            If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt") Then
                Try
                    If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Sample Vendor\Family Browser R2") Then
                        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Sample Vendor\Family Browser R2")
                    End If
                    Dim sW As StreamWriter = New StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt", False)
                    sW.WriteLine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer)
                    sW.Close()
                Catch ex As Exception

                End Try
                ' The copy does not overwrite, and it only runs when the version's database is
                ' missing, so user edits survive.
                If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\FBDB" & revitVer & ".db") Then
                    Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer)
                    File.Copy(DLLrunningPath & "\FBDB.db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\FBDB" & revitVer & ".db")
                End If
                Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer
            Else
                ' Only the first line of the pointer file is used. Editing that file therefore
                ' changes where run looks for the database.
                Dim sR As StreamReader = New StreamReader(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\dbloc" & revitVer & ".txt")
                Dim dbloc As String = sR.ReadLine
                sR.Close()
                Return dbloc
            End If
        End If
    End Function

End Class
