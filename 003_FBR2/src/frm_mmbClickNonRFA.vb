' Shows the details of one file whose database ID is held in familyGUID: its name, folder, size
' and write time, the average of all stored ratings, how often it was loaded and placed, and its
' tags, with an embedded player for .mp4 files. The caller must set fi, familyGUID,
' pictureBoxImage and an open sqlConnection1 before the form loads, because Load reads all of them
' at once. Rating changes are written when the stars change and again by Button1_Click, and tag
' changes only by Button1_Click. Each write goes to sqlConnection1 and then, with errors ignored,
' to a cache database under the user's application-data folder.
Imports System.ComponentModel
Imports System.Data.SQLite
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Public Class frm_mmbClickNonRFA

    Public familyGUID As String = ""
    ''' <summary>
    ''' Shared with frm_starDetails and used for every main-database command; it is opened and
    ''' closed by the caller, never by this form.
    ''' </summary>
    Public sqlConnection1 As SQLiteConnection
    ''' <summary>
    ''' Set by the star control's handler and read by Button1_Click to decide whether the rating is
    ''' written again on close.
    ''' </summary>
    Private hasRatingChanged As Boolean = False
    Private hasFamilyBeenRated As Boolean = False
    Private oCount, nRated As Integer
    ''' <summary>
    ''' Set only through the SelectedTokensChanged handler, which is attached after the initial tags
    ''' are loaded, so loading alone never marks the tags as changed.
    ''' </summary>
    Private tagsChanged As Boolean = False

    Public pictureBoxImage As Image
    Public famPath As String = ""
    Public fi As FileInfo
    ''' <summary>
    ''' Chooses UPDATE over INSERT when a rating is saved; it is set during Load if any Rating row
    ''' has this Windows user name, and set after the first save.
    ''' </summary>
    Private hasFamBeenRatedByThisUser As Boolean = False
    Public famName As String = ""
    Public bkwker As BackgroundWorker


    ''' <summary>
    ''' Runs the queries in a fixed order on the one shared connection, closing each reader before
    ''' the next command starts.
    ''' </summary>
    Private Sub frm_mmbClick_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        PictureBox1.Image = pictureBoxImage

        'load Info
        Lbl_FileName.Text = fi.Name
        Lbl_FilePath.Text = fi.DirectoryName
        Lbl_FileSize.Text = fi.Length.ToString()
        Lbl_DateCreated.Text = fi.LastWriteTime.ToString()


        'get all ratings and calculate average
        'get all ratings for the current family
        Dim strYesNo As String = "SELECT Rating, UserName FROM Rating WHERE FamilyID = @familyID"
        Dim objYesNo As New SQLiteCommand
        objYesNo.CommandText = strYesNo
        objYesNo.CommandType = CommandType.Text
        objYesNo.Connection = sqlConnection1
        objYesNo.Parameters.AddWithValue("@familyID", familyGUID)
        Dim rdrYesNo As SQLiteDataReader
        rdrYesNo = objYesNo.ExecuteReader
        Dim s As String = ""

        'if the family has been previously rated, put it's average on the bar
        If rdrYesNo.HasRows Then

            hasFamilyBeenRated = True
            Dim aveR As Integer = 0
            Dim countR As Integer = 0

            While rdrYesNo.Read()

                ' Ratings are summed as integers and divided once after the loop; for stored
                ' ratings 4, 5 and 3, aveR is 12 and countR is 3.
                aveR += rdrYesNo.GetValue(0)
                countR += 1

                'check if this user has previously rated this family
                If rdrYesNo.GetValue(1) = Environment.UserName Then
                    hasFamBeenRatedByThisUser = True
                End If

            End While

            ' The VB "/" operator gives a Double, so ratings 4 and 5 give 4.5 on the label, not 4;
            ' HasRows guarantees countR is at least 1 here.
            RatingStar_Average.AverageRating = aveR / countR
            RatingStar_Average.Text = (aveR / countR).ToString
        Else
            RatingStar_Average.AverageRating = 0
            RatingStar_Average.Text = "Not Rated"
        End If


        rdrYesNo.Close()
        objYesNo.Dispose()

        'load no times loaded
        strYesNo = "SELECT ActivityID FROM Activity WHERE FamilyID = @familyID AND (ActivityType = 'Family Load' OR ActivityType = 'Family Type Load')"
        objYesNo = New SQLiteCommand
        objYesNo.CommandText = strYesNo
        objYesNo.CommandType = CommandType.Text
        objYesNo.Connection = sqlConnection1
        objYesNo.Parameters.AddWithValue("@familyID", familyGUID)

        rdrYesNo = objYesNo.ExecuteReader
        Dim noLoaded As Integer = 0

        ' Rows are counted by reading each one, so the label shows 0 when the reader is empty.
        If rdrYesNo.HasRows Then
            While rdrYesNo.Read()
                noLoaded += 1
            End While
        End If

        Lbl_LoadedInPro.Text = noLoaded.ToString

        rdrYesNo.Close()
        objYesNo.Dispose()

        'load no times Placed
        strYesNo = "SELECT ActivityID FROM Activity WHERE FamilyID = @familyID AND ActivityType = 'Family Place'"
        objYesNo = New SQLiteCommand
        objYesNo.CommandText = strYesNo
        objYesNo.CommandType = CommandType.Text
        objYesNo.Connection = sqlConnection1
        objYesNo.Parameters.AddWithValue("@familyID", familyGUID)

        rdrYesNo = objYesNo.ExecuteReader
        Dim noPlaced As Integer = 0

        If rdrYesNo.HasRows Then
            While rdrYesNo.Read()
                noPlaced += 1
            End While
        End If

        rdrYesNo.Close()
        objYesNo.Dispose()

        Lbl_PLacedinProj.Text = noPlaced.ToString

        'add eventhandlers for all changes
        AddHandler RatingStar_Average.RatingChanged, AddressOf RatingStar1_RatingChanged

        'load tags
        addPreUsedTags()

        'Add event Handler for tokeneditor
        AddHandler TokenEditor1.SelectedTokensChanged, AddressOf TokenEditor1_SelectedTokensChanged

        'Preview File
        Try
            ' The match is on the exact lowercase ending of the full path, so a file ending ".MP4"
            ' gets no player.
            If fi.FullName.EndsWith(".mp4") Then

                'play vid
                Dim video As New AxWMPLib.AxWindowsMediaPlayer
                ' FormClosing reads GroupBox1.Controls.Item(0) as this player, so it has to stay
                ' the first control added to GroupBox1.
                GroupBox1.Controls.Add(video)
                video.Dock = DockStyle.Fill
                video.URL = fi.FullName

            ElseIf fi.FullName.EndsWith(".docx") Then

            End If
        Catch ex As Exception
            Call sharedVars.TD_ErrorReport(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Opens the .docx through Word automation with Word hidden, saves it as HTML beside the
    ''' original and opens that HTML with its default program.
    ''' </summary>
    Private Sub covertDoc(fi As System.IO.FileInfo)

        Dim wordApp As Microsoft.Office.Interop.Word.Application
        wordApp = New Microsoft.Office.Interop.Word.Application
        Dim wordDoc As New Microsoft.Office.Interop.Word.Document
        Dim oMissing As Object = System.Reflection.Missing.Value
        wordDoc = wordApp.Documents.Add(oMissing, oMissing, oMissing, False)

        wordApp.Visible = False
        Dim fName As Object
        Dim htmlName As Object
        fName = fi.FullName()
        ' Replace changes every "docx" in the full path, so "C:\Specs\wall.docx" becomes
        ' "C:\Specs\wall.html".
        htmlName = fi.FullName.Replace("docx", "html")
        wordDoc = wordApp.Documents.Open(fName, False, False, oMissing, oMissing, _
                    oMissing, oMissing, oMissing, oMissing, oMissing, _
                    oMissing, oMissing, oMissing, oMissing, oMissing)
        wordDoc.SaveAs(htmlName, Microsoft.Office.Interop.Word.WdSaveFormat.wdFormatHTML)

        Process.Start(fi.FullName.Replace("docx", "html"))
    End Sub


    ''' <summary>
    ''' Converts the .docx to HTML with Word hidden and alerts switched off, then shuts Word down in
    ''' Finally, whether or not the save threw.
    ''' </summary>
    Private Sub ConvertToHtml(fi As FileInfo)

        Dim hasError As Boolean = False

        If System.IO.File.Exists(fi.FullName) Then

            Dim wordApp As Word.Application = Nothing
            Dim htmlName As String = System.IO.Path.GetExtension(fi.FullName)
            Try

                wordApp = New Word.Application
                wordApp.Visible = False
                wordApp.DisplayAlerts = Word.WdAlertLevel.wdAlertsNone

                Dim filetype As Object = Word.WdSaveFormat.wdFormatHTML
                wordApp.Application.Visible = False
                Dim wordDoc As Word.Document

                wordDoc = wordApp.Documents.Open(fi.FullName)

                ' The output name follows the same substitution, for example "D:\Docs\note.docx"
                ' to "D:\Docs\note.html".
                wordDoc.SaveAs2(fi.FullName.Replace("docx", "html"), FileFormat:=filetype)
            Catch ex As Exception
                ' Any open or save failure only sets hasError; it is not reported, and the Finally
                ' block still runs.
                hasError = True
            Finally

                Try
                    wordApp.Quit(False)
                Catch ex As Exception
                Finally
                    ' Every process named WINWORD is ended, including Word instances that were not
                    ' started by this method.
                    For Each wordProcess As Process In Process.GetProcessesByName("WINWORD")
                        wordProcess.Kill()
                    Next
                End Try
                ' Releasing the COM reference and forcing a collection let the runtime drop its
                ' hold on the Word object.
                Marshal.ReleaseComObject(wordApp)
                wordApp = Nothing
                GC.Collect()
            End Try
        End If
        ' Runs even when the file is missing or the conversion failed, so it depends on an HTML
        ' file already being at that path.
        Process.Start(fi.FullName.Replace("docx", "html"))


    End Sub

    ''' <summary>
    ''' Fills the token editor in three passes: every distinct tag this user has used on any file
    ''' becomes a choice, then this file's Admin tags and this user's tags become selected tokens.
    ''' </summary>
    Private Sub addPreUsedTags()

        'get all tags pre used
        Dim strYesNo As String = "SELECT DISTINCT Tag FROM Tags WHERE UserName = @userName ORDER BY Tag"
        Dim objYesNo As New SQLiteCommand
        objYesNo.CommandText = strYesNo
        objYesNo.CommandType = CommandType.Text
        objYesNo.Connection = sqlConnection1
        objYesNo.Parameters.AddWithValue("@userName", Environment.UserName)

        Dim rdrYesNo As SQLiteDataReader
        rdrYesNo = objYesNo.ExecuteReader
        Dim s As String = ""

        If rdrYesNo.HasRows Then

            hasFamilyBeenRated = True


            While rdrYesNo.Read()

                s = rdrYesNo.GetValue(0)
                TokenEditor1.Tokens.Add(New DevComponents.DotNetBar.Controls.EditToken(s))
            End While

        End If


        rdrYesNo.Close()
        objYesNo.Dispose()

        'add tags that are currently associated with  a fam
        'ADMIN #####################################################################################################
        strYesNo = "SELECT Tag FROM Tags WHERE FamilyID = @familyID AND UserName = 'Admin' ORDER BY Tag"
        objYesNo = New SQLiteCommand
        objYesNo.CommandText = strYesNo
        objYesNo.CommandType = CommandType.Text
        objYesNo.Connection = sqlConnection1
        objYesNo.Parameters.AddWithValue("@familyID", familyGUID)

        rdrYesNo = objYesNo.ExecuteReader

        If rdrYesNo.HasRows Then

            While rdrYesNo.Read()

                Dim s2 As String = rdrYesNo.GetValue(0)
                Dim et = New DevComponents.DotNetBar.Controls.EditToken(s2)
                ' The token's Tag is set to "Admin"; Button1_Click checks it and never writes
                ' these tokens back under the current user.
                et.Tag = "Admin"
                et.Tooltip = "Added by Admin"

                TokenEditor1.SelectedTokens.Add(et)

            End While

        End If

        '########################################################################################

        rdrYesNo.Close()
        objYesNo.Dispose()

        'get all tags pre used by this user
        strYesNo = "SELECT Tag FROM Tags WHERE FamilyID = @familyID AND UserName = @userName ORDER BY Tag"
        objYesNo = New SQLiteCommand
        objYesNo.CommandText = strYesNo
        objYesNo.CommandType = CommandType.Text
        objYesNo.Connection = sqlConnection1
        objYesNo.Parameters.AddWithValue("@familyID", familyGUID)
        objYesNo.Parameters.AddWithValue("@userName", Environment.UserName)

        rdrYesNo = objYesNo.ExecuteReader

        If rdrYesNo.HasRows Then

            While rdrYesNo.Read()

                Dim s2 As String = rdrYesNo.GetValue(0)
                Dim et = New DevComponents.DotNetBar.Controls.EditToken(s2)
                ' The Windows user name is stored as the token's Tag, and the tooltip shows the
                ' same name.
                et.Tag = Environment.UserName

                et.Tooltip = "Added by " & Environment.UserName


                TokenEditor1.SelectedTokens.Add(et)

            End While

        End If

        rdrYesNo.Close()
        objYesNo.Dispose()


    End Sub

    ''' <summary>
    ''' Writes the new star value as soon as it changes, and sets hasRatingChanged first so
    ''' Button1_Click writes it once more on close.
    ''' </summary>
    Private Sub RatingStar1_RatingChanged(sender As Object, e As EventArgs)
        'add to database
        hasRatingChanged = True
        If hasRatingChanged Then


            'chek if fam has been rated before and then if this user has rated it before
            Dim strSQL As String = ""

            ' The first save for a user is an INSERT, and the flag is then set, so a second change
            ' in the same session becomes an UPDATE.
            If hasFamBeenRatedByThisUser Then 'if it has been rated by this user then update
                strSQL = "Update Rating SET Rating = @rating WHERE FamilyID = @familyID AND UserName = @userName"
            Else 'if not then add it for the first time
                strSQL = "INSERT INTO [Rating] ([FamilyID],[UserName],[Rating]) " &
                          "VALUES(@familyID, @userName, @rating)"
            End If



            Dim cmd As New SQLiteCommand
            cmd.CommandText = strSQL
            cmd.CommandType = CommandType.Text
            cmd.Connection = sqlConnection1
            ' The value written is the control's Rating, not the average shown before the change.
            cmd.Parameters.AddWithValue("@rating", RatingStar_Average.Rating)
            cmd.Parameters.AddWithValue("@familyID", familyGUID)
            cmd.Parameters.AddWithValue("@userName", Environment.UserName)
            Dim rowsAffected As Integer = cmd.ExecuteNonQuery()
            hasFamBeenRatedByThisUser = True

            'add also to cache
            Try
                Dim cmd2 As New SQLiteCommand
                ' The cache reuses the same SQL text, chosen from what was known about the main
                ' database, so an UPDATE there changes only rows already in the cache.
                cmd2.CommandText = strSQL
                cmd2.CommandType = CommandType.Text
                cmd2.Parameters.AddWithValue("@rating", RatingStar_Average.Rating)
                cmd2.Parameters.AddWithValue("@familyID", familyGUID)
                cmd2.Parameters.AddWithValue("@userName", Environment.UserName)

                Dim cs = "Data Source=" & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\FBDBCacheData.db"
                ' VB strings do not escape backslashes, so this turns each literal pair of
                ' backslashes into four and leaves single ones unchanged.
                cs = cs.Replace("\\", "\\\\")
                Using csqlConnection1 As New SQLiteConnection(cs)
                    csqlConnection1.Open()

                    cmd2.Connection = csqlConnection1
                    Dim rowsAffected2 As Integer = cmd2.ExecuteNonQuery()
                End Using

            Catch ex As Exception
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Saves the pending rating and tag changes, then closes the form; it is the only place where
    ''' tags are written.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'close form
        'add to database and local cache
        If hasRatingChanged Then

            'chek if fam has been rated before and then if this user has rated it before
            Dim strSQL As String = ""

            If hasFamBeenRatedByThisUser Then 'if it has been rated by this user then update
                strSQL = "Update Rating SET Rating = @rating WHERE FamilyID = @familyID AND UserName = @userName"
            Else 'if not then add it for the first time
                strSQL = "INSERT INTO [Rating] ([FamilyID],[UserName],[Rating]) " &
                          "VALUES(@familyID, @userName, @rating)"
            End If



            Dim cmd As New SQLiteCommand
            cmd.CommandText = strSQL
            cmd.CommandType = CommandType.Text
            cmd.Connection = sqlConnection1
            cmd.Parameters.AddWithValue("@rating", RatingStar_Average.Rating)
            cmd.Parameters.AddWithValue("@familyID", familyGUID)
            cmd.Parameters.AddWithValue("@userName", Environment.UserName)
            Dim rowsAffected As Integer = cmd.ExecuteNonQuery()

            'add also to cache
            Try
                Dim cmd2 As New SQLiteCommand
                cmd2.CommandText = strSQL
                cmd2.CommandType = CommandType.Text
                cmd2.Parameters.AddWithValue("@rating", RatingStar_Average.Rating)
                cmd2.Parameters.AddWithValue("@familyID", familyGUID)
                cmd2.Parameters.AddWithValue("@userName", Environment.UserName)

                Dim cs = "Data Source=" & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\FBDBCacheData.db"
                cs = cs.Replace("\\", "\\\\")
                Using csqlConnection1 As New SQLiteConnection(cs)
                    csqlConnection1.Open()

                    cmd2.Connection = csqlConnection1
                    Dim rowsAffected2 As Integer = cmd2.ExecuteNonQuery()
                End Using

            Catch ex As Exception
            End Try


        End If


        If tagsChanged Then


            ' Tags are saved by replacing all of this user's rows for the file, so tokens removed
            ' in the editor disappear from the table.
            Dim strSQL As String = "DELETE FROM [Tags] WHERE FamilyID = @familyID AND UserName = @userName"

            Dim cmd As New SQLiteCommand
            cmd.CommandText = strSQL
            cmd.CommandType = CommandType.Text
            cmd.Connection = sqlConnection1
            cmd.Parameters.AddWithValue("@familyID", familyGUID)
            cmd.Parameters.AddWithValue("@userName", Environment.UserName)
            Dim rowsAffected As Integer = cmd.ExecuteNonQuery()

            'add all the currently selected tags
            For Each et As DevComponents.DotNetBar.Controls.EditToken In TokenEditor1.SelectedTokens

                'if user == Admin, then the admin has added tye tag to this family and it should not show
                'as unselected but editable and not deletable
                If et.Tag <> "Admin" Then
                    Dim strSQLInsert As String = "INSERT INTO [Tags] ([FamilyID],[Tag],[TagID],[UserName]) " &
                         "VALUES(@familyID, @tag, @tagID, @userName)"

                    Dim cmdInsert As New SQLiteCommand
                    cmdInsert.CommandText = strSQLInsert
                    cmdInsert.CommandType = CommandType.Text
                    cmdInsert.Connection = sqlConnection1
                    cmdInsert.Parameters.AddWithValue("@familyID", familyGUID)
                    cmdInsert.Parameters.AddWithValue("@tag", et.Value)
                    cmdInsert.Parameters.AddWithValue("@tagID", System.Guid.NewGuid().ToString())
                    cmdInsert.Parameters.AddWithValue("@userName", Environment.UserName)
                    Dim rowsAffected2 As Integer = cmdInsert.ExecuteNonQuery()

                End If
            Next


            'add the tags added to the database cache
            Try
                Dim csDel = "Data Source=" & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\FBDBCacheData.db"
                csDel = csDel.Replace("\\", "\\\\")
                Using cDelConnection As New SQLiteConnection(csDel)
                    cDelConnection.Open()
                    ' The cache gets the same delete-then-insert as the main database, so both
                    ' hold the same set of this user's tags for the file.
                    Using cmdDel As New SQLiteCommand(strSQL, cDelConnection)
                        cmdDel.Parameters.AddWithValue("@familyID", familyGUID)
                        cmdDel.Parameters.AddWithValue("@userName", Environment.UserName)
                        cmdDel.ExecuteNonQuery()
                    End Using
                End Using
                For Each et As DevComponents.DotNetBar.Controls.EditToken In TokenEditor1.SelectedTokens

                    'if user == Admin, then the admin has added tye tag to this family and it should not show
                    'as unselected but editable and not deletable
                    If et.Tag <> "Admin" Then
                        Dim strSQLInsert As String = "INSERT INTO [Tags] ([FamilyID],[Tag],[TagID],[UserName]) " &
                         "VALUES(@familyID, @tag, @tagID, @userName)"

                        Dim cmdInsert As New SQLiteCommand
                        cmdInsert.CommandText = strSQLInsert
                        cmdInsert.CommandType = CommandType.Text
                        cmdInsert.Parameters.AddWithValue("@familyID", familyGUID)
                        cmdInsert.Parameters.AddWithValue("@tag", et.Value)
                        cmdInsert.Parameters.AddWithValue("@tagID", System.Guid.NewGuid().ToString())
                        cmdInsert.Parameters.AddWithValue("@userName", Environment.UserName)

                        ' Each insert opens its own cache connection, and the first failure skips
                        ' any remaining tokens because the catch is outside the loop.
                        Dim cs = "Data Source=" & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\FBDBCacheData.db"
                        cs = cs.Replace("\\", "\\\\")
                        Using csqlConnection1 As New SQLiteConnection(cs)
                            csqlConnection1.Open()

                            cmdInsert.Connection = csqlConnection1
                            Dim rowsAffected2 As Integer = cmdInsert.ExecuteNonQuery()
                        End Using

                    End If
                Next
            Catch ex As Exception

            End Try
        End If


        ' Closing raises FormClosing, which stops the player when one was created.
        Me.Close()
    End Sub

    Private Sub TokenEditor1_SelectedTokensChanged(sender As Object, e As EventArgs)
        tagsChanged = True
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The details dialog gets the same ID and the same open connection and is shown modally,
        ' so this form waits until it is closed.
        Dim frm__starDetails As New frm_starDetails
        frm__starDetails.famGUID = familyGUID
        frm__starDetails.sqlConnection1 = Me.sqlConnection1
        frm__starDetails.ShowDialog()
    End Sub


    ''' <summary>
    ''' Process.Start opens the file with its associated program; the form then closes without
    ''' saving tag edits.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Process.Start(fi.FullName)
        Me.Close()
    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

    Private Sub frm_mmbClickNonRFA_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' The same extension test as in Load decides whether GroupBox1 holds a player to stop and
        ' dispose.
        If fi.FullName.EndsWith(".mp4") Then

            Dim axWP As AxWMPLib.AxWindowsMediaPlayer = GroupBox1.Controls.Item(0)
            ' The player is closed before it is disposed, which stops playback of the file it
            ' opened.
            axWP.close()
            axWP.Dispose()

        End If

    End Sub
End Class
