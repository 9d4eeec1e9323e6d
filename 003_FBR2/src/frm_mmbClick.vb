' Shows a details dialog for one family. On load it fills the file labels from fi, averages the
' family's Rating rows, counts its load and place activity, builds one tab per family type and
' fills the tag editor, all through the caller's sqlConnection1 keyed by familyGUID. Picking a tab
' reloads that type's parameters into the TypesCol tree. A star change writes the user's rating at
' once, and Button1 writes the rating again plus the user's tags before closing the form. Each
' write goes first to sqlConnection1 and then to a local cache database file inside a Try whose
' errors are dropped.
Imports System.Data.SQLite
Imports DevComponents.DotNetBar

Public Class frm_mmbClick
    ''' <summary>
    ''' Family key used as the FamilyID filter in every query, so the caller must set it before the
    ''' form is shown.
    ''' </summary>
    Public familyGUID As String = ""
    ''' <summary>
    ''' Connection owned by the caller and never opened or closed here, so it must already be open
    ''' when Load runs; it is also handed on to frm_starDetails.
    ''' </summary>
    Public sqlConnection1 As SQLiteConnection
    ''' <summary>
    ''' Set only by the star rating handler; Button1 writes the rating only when it is true.
    ''' </summary>
    Private hasRatingChanged As Boolean = False
    Private hasFamilyBeenRated As Boolean = False
    Private oCount As Integer
    Private nRated As Integer
    Private tagsChanged As Boolean = False
    Public pictureBoxImage As Image
    Public famPath As String = ""
    Public fi As IO.FileInfo

    ''' <summary>
    ''' Chooses UPDATE over INSERT for the user's Rating row; Load sets it when any existing row
    ''' carries Environment.UserName, and every rating write sets it too.
    ''' </summary>
    Private hasFamBeenRatedByThisUser As Boolean = False
    Public famName As String = ""
    Public bkwker As System.ComponentModel.BackgroundWorker


    Private Sub frm_mmbClick_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' Fills the displays in a fixed order: file labels, rating average, activity counts, tags,
    ''' then type tabs and parameters. The rating, token and tab handlers are attached only after
    ''' their controls have been filled, so the loading itself never sets hasRatingChanged or
    ''' tagsChanged.
    ''' </summary>
    Private Sub frm_mmbClick_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Set Image
        PictureBox1.Image = pictureBoxImage

        'Get File Info
        Lbl_FileName.Text = fi.Name
        Lbl_FilePath.Text = fi.DirectoryName
        ' File size is shown as the raw byte count, and the date label takes the file's last write
        ' time.
        Lbl_FileSize.Text = fi.Length.ToString
        Lbl_DateCreated.Text = fi.LastWriteTime.ToString

        'Populate star rating with information for family
        Dim sqlQuery As String = "SELECT Rating, UserName FROM Rating WHERE FamilyID = @familyID"
        Dim SqlCommand As New SQLiteCommand
        SqlCommand.CommandText = sqlQuery
        SqlCommand.CommandType = CommandType.Text
        SqlCommand.Connection = sqlConnection1
        SqlCommand.Parameters.AddWithValue("@familyID", familyGUID)
        Dim sqlReader As SQLiteDataReader
        sqlReader = SqlCommand.ExecuteReader()
        Dim row As String = ""

        If sqlReader.HasRows Then
            hasFamilyBeenRated = True
            Dim ratingsTotal As Integer = 0
            Dim counter As Integer = 0
            While sqlReader.Read
                'Get Ratings summed together
                ratingsTotal += sqlReader.GetValue(0)
                counter += 1

                'Determine if Family Has ever been ranked by user
                If sqlReader.GetValue(1) = Environment.UserName Then
                    hasFamBeenRatedByThisUser = True
                End If
            End While
            ' The average is every stored rating divided by the row count, e.g. ratings 4 and 5
            ' give 9 / 2 = 4.5; counter is at least 1 here because this branch needs HasRows.
            RatingStar_Average.AverageRating = ratingsTotal / counter
            RatingStar_Average.Text = (ratingsTotal / counter).ToString
        Else
            ' With no Rating rows the stars show zero and the text says "Not Rated" instead of a
            ' number.
            RatingStar_Average.AverageRating = 0
            RatingStar_Average.Text = "Not Rated"
        End If
        sqlReader.Close()

        'Get Number of times family has been loaded into a project
        sqlQuery = "SELECT ActivityID FROM Activity WHERE FamilyID = @familyID AND (ActivityType = 'Family Load' OR ActivityType = 'Family Type Load')"
        SqlCommand = New SQLiteCommand
        SqlCommand.CommandText = sqlQuery
        SqlCommand.CommandType = CommandType.Text
        SqlCommand.Connection = sqlConnection1
        SqlCommand.Parameters.AddWithValue("@familyID", familyGUID)
        sqlReader = SqlCommand.ExecuteReader()
        ' Counts by reading each returned row, so both "Family Load" and "Family Type Load" rows
        ' add to one total, e.g. two of the first and one of the second show 3.
        Dim loadedCount As Integer = 0
        If sqlReader.HasRows Then
            While sqlReader.Read
               loadedCount += 1
            End While
        End If
        sqlReader.Close()
        Lbl_LoadedInPro.Text = loadedCount.ToString

        'Get Number of times family has been used to place a family in a project
        sqlQuery = "SELECT ActivityID FROM Activity WHERE FamilyID = @familyID AND ActivityType = 'Family Place'"
        SqlCommand = New SQLiteCommand
        SqlCommand.CommandText = sqlQuery
        SqlCommand.CommandType = CommandType.Text
        SqlCommand.Connection = sqlConnection1
        SqlCommand.Parameters.AddWithValue("@familyID", familyGUID)
        sqlReader = SqlCommand.ExecuteReader()
        ' Same row counting as above, limited to "Family Place" activity.
        Dim placedCount As Integer = 0
        If sqlReader.HasRows Then
            While sqlReader.Read
                placedCount += 1
            End While
        End If
        sqlReader.Close()
        Lbl_PLacedinProj.Text = placedCount.ToString


        'Setup Star rating event handler
        AddHandler RatingStar_Average.RatingChanged, AddressOf RatingStar1_RatingChanged

        'Add Pre used rags
        addPreUsedTags()

        'Add event Handler for tokeneditor
        AddHandler TokenEditor1.SelectedTokensChanged, AddressOf TokenEditor1_SelectedTokensChanged

        'Add Types to Super Tab Controls
        SetupTypesTabs()

        'Add event Handlers for Tabs
        AddHandler SuperTabControl1.SelectedTabChanged, AddressOf SuperTabControl1_SelectedTabChanged

        'Set to first Tab
        SuperTabControl1.SelectedTabIndex = 0

        'Run procedure to get information for Selected Tab
        BuildSelectedTypesParms(SuperTabControl1.SelectedTab.Tag)


    End Sub

    ''' <summary>
    ''' Rebuilds the tabs from the family's distinct types sorted by name, storing each TypeID in
    ''' the tab's Tag where BuildSelectedTypesParms reads it back.
    ''' </summary>
    Private Sub SetupTypesTabs()

        'Clear tabs
        SuperTabControl1.Tabs.Clear()

        Dim sqlQuery As String = "SELECT DISTINCT TypeID, TypeName FROM FamilyTypes WHERE FamilyID = @familyID ORDER BY TypeName"
        Dim SqlCommand As New SQLiteCommand
        SqlCommand.CommandText = sqlQuery
        SqlCommand.CommandType = CommandType.Text
        SqlCommand.Connection = sqlConnection1
        SqlCommand.Parameters.AddWithValue("@familyID", familyGUID)
        Dim sqlReader As SQLiteDataReader
        sqlReader = SqlCommand.ExecuteReader()

        If sqlReader.HasRows Then
            While sqlReader.Read
                Dim tab As New SuperTabItem
                tab.Text = sqlReader.GetString(1)
                tab.Tag = sqlReader.GetString(0)
                SuperTabControl1.Tabs.Add(tab)
            End While
        Else
            ' With no types a single "No Types" tab with no Tag is added, so the control still has
            ' a tab for index 0.
            Dim tab As New SuperTabItem
            tab.Text = "No Types"
            SuperTabControl1.Tabs.Add(tab)
        End If

    End Sub

    ''' <summary>
    ''' Runs three queries into TokenEditor1: the user's tags from any family become the offered
    ''' pool, then this family's admin tags and the user's own tags for it are added as selected
    ''' tokens.
    ''' </summary>
    Private Sub addPreUsedTags()

        'Add tags that have been used by the current user to the Tag Manager
        Dim sqlQuery As String = "SELECT DISTINCT Tag FROM Tags WHERE UserName = @userName ORDER BY Tag"
        Dim SqlCommand As New SQLiteCommand
        SqlCommand.CommandText = sqlQuery
        SqlCommand.CommandType = CommandType.Text
        SqlCommand.Connection = sqlConnection1
        SqlCommand.Parameters.AddWithValue("@userName", Environment.UserName)
        Dim sqlReader As SQLiteDataReader
        sqlReader = SqlCommand.ExecuteReader()


        If sqlReader.HasRows Then
            hasFamilyBeenRated = True
            While sqlReader.Read
                ' Tokens is the pool the user can pick from; only SelectedTokens are written back
                ' by Button1.
                TokenEditor1.Tokens.Add(New DevComponents.DotNetBar.Controls.EditToken(sqlReader.GetValue(0)))
            End While
        End If

        'Add Tags that have been specifically added for this family
        sqlQuery = "SELECT Tag FROM Tags WHERE FamilyID = @familyID AND UserName = 'Admin' ORDER BY Tag"
        SqlCommand = New SQLiteCommand
        SqlCommand.CommandText = sqlQuery
        SqlCommand.CommandType = CommandType.Text
        SqlCommand.Connection = sqlConnection1
        SqlCommand.Parameters.AddWithValue("@familyID", familyGUID)
        sqlReader = SqlCommand.ExecuteReader()

        If sqlReader.HasRows Then
            While sqlReader.Read
                Dim ed As New DevComponents.DotNetBar.Controls.EditToken(sqlReader.GetValue(0))
                ' The "Admin" Tag marks this token so Button1 skips it when saving, keeping admin
                ' tags from being rewritten under the user's name.
                ed.Tag = "Admin"
                ed.Tooltip = "Added by Admin"
                TokenEditor1.SelectedTokens.Add(ed)
            End While
        End If

        'Add tags that have been specifically added by the user
        sqlQuery = "SELECT Tag FROM Tags WHERE FamilyID = @familyID AND UserName = @userName ORDER BY Tag"
        SqlCommand = New SQLiteCommand
        SqlCommand.CommandText = sqlQuery
        SqlCommand.CommandType = CommandType.Text
        SqlCommand.Connection = sqlConnection1
        SqlCommand.Parameters.AddWithValue("@familyID", familyGUID)
        SqlCommand.Parameters.AddWithValue("@userName", Environment.UserName)
        sqlReader = SqlCommand.ExecuteReader()

        If sqlReader.HasRows Then
            While sqlReader.Read
                Dim ed As New DevComponents.DotNetBar.Controls.EditToken(sqlReader.GetValue(0))
                ' The user's own tokens carry the user name in Tag, so Button1 deletes and
                ' reinserts them.
                ed.Tag = Environment.UserName
                ed.Tooltip = "Added by " & Environment.UserName
                TokenEditor1.SelectedTokens.Add(ed)
            End While
        End If

    End Sub

    ''' <summary>
    ''' Writes the chosen rating at once on every star change, to sqlConnection1 and then to the
    ''' cache file.
    ''' </summary>
    Private Sub RatingStar1_RatingChanged(sender As Object, e As EventArgs)

        hasRatingChanged = True

        'Add rating to database if user has changed it
        If hasRatingChanged Then
            'First determine if this user has already rated the selected family. If so, provide an update statement
            'to update that value

            Dim sqlQuery As String = ""

            ' An existing row for this family and user gets an UPDATE; otherwise a new row is
            ' inserted.
            If hasFamBeenRatedByThisUser Then
                sqlQuery = "Update Rating SET Rating = @rating WHERE FamilyID = @familyID AND UserName = @userName"
            Else
                sqlQuery = "INSERT INTO [Rating] ([FamilyID],[UserName],[Rating]) VALUES(@familyID,@userName,@rating)"
            End If

            ' Insert rating into database
            Dim SqlCommand As New SQLiteCommand
            SqlCommand.CommandText = sqlQuery
            SqlCommand.CommandType = CommandType.Text
            SqlCommand.Connection = sqlConnection1
            ' Rating is the value the user just picked, not the average shown when the form
            ' loaded.
            SqlCommand.Parameters.AddWithValue("@rating", RatingStar_Average.Rating)
            SqlCommand.Parameters.AddWithValue("@familyID", familyGUID)
            SqlCommand.Parameters.AddWithValue("@userName", Environment.UserName)
            SqlCommand.ExecuteNonQuery()
            ' Further changes, and the save on Close, update the row just inserted.
            hasFamBeenRatedByThisUser = True

            'Enter information into cache database for users that are not working in Network. This can be done better
            Try
                ' A fresh command repeats the same SQL and values against the cache file, since
                ' the first command is bound to sqlConnection1.
                SqlCommand = New SQLiteCommand
                SqlCommand.CommandText = sqlQuery
                SqlCommand.CommandType = CommandType.Text
                SqlCommand.Parameters.AddWithValue("@rating", RatingStar_Average.Rating)
                SqlCommand.Parameters.AddWithValue("@familyID", familyGUID)
                SqlCommand.Parameters.AddWithValue("@userName", Environment.UserName)

                ' The cache path is built from the user's application data folder,
                ' sharedVars.revitVer and a fixed file name, so each revitVer value has its own
                ' cache file.
                Dim connStringCache As String = "Data Source=" & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\" & "FBDBCacheData.db"
                connStringCache = connStringCache.Replace("\\", "\\\\")
                ' Using closes the cache connection even when ExecuteNonQuery throws; the empty
                ' Catch then drops the error, leaving only the main database write in place.
                Using sqlConnectionCache As SQLiteConnection = New SQLiteConnection(connStringCache)
                    sqlConnectionCache.Open()
                    SqlCommand.Connection = sqlConnectionCache
                    SqlCommand.ExecuteNonQuery()
                    sqlConnectionCache.Close()
                End Using

            Catch ex As Exception

            End Try


        End If

    End Sub


    ''' <summary>
    ''' Saves the rating and tags when they were changed, then closes the form. Once the rating
    ''' handler has run, hasFamBeenRatedByThisUser is true, so the UPDATE branch is taken here and
    ''' writes the same value again.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'Update and Insert Star Ratings
        If hasRatingChanged Then
            Dim sqlQuery As String = ""

            If hasFamBeenRatedByThisUser Then
                sqlQuery = "Update Rating SET Rating = @rating WHERE FamilyID = @familyID AND UserName = @userName"
            Else
                sqlQuery = "INSERT INTO [Rating] ([FamilyID],[UserName],[Rating]) VALUES(@familyID,@userName,@rating)"
            End If

            ' Insert rating into database
            Dim SqlCommand As New SQLiteCommand
            SqlCommand.CommandText = sqlQuery
            SqlCommand.CommandType = CommandType.Text
            SqlCommand.Connection = sqlConnection1
            SqlCommand.Parameters.AddWithValue("@rating", RatingStar_Average.Rating)
            SqlCommand.Parameters.AddWithValue("@familyID", familyGUID)
            SqlCommand.Parameters.AddWithValue("@userName", Environment.UserName)
            SqlCommand.ExecuteNonQuery()

            'Enter information into cache database for users that are not working in Network. This can be done better
            Try
                SqlCommand = New SQLiteCommand
                SqlCommand.CommandText = sqlQuery
                SqlCommand.CommandType = CommandType.Text
                SqlCommand.Parameters.AddWithValue("@rating", RatingStar_Average.Rating)
                SqlCommand.Parameters.AddWithValue("@familyID", familyGUID)
                SqlCommand.Parameters.AddWithValue("@userName", Environment.UserName)
                Dim connStringCache As String = "Data Source=" & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\" & "FBDBCacheData.db"
                connStringCache = connStringCache.Replace("\\", "\\\\")
                Using sqlConnectionCache As SQLiteConnection = New SQLiteConnection(connStringCache)
                    sqlConnectionCache.Open()
                    SqlCommand.Connection = sqlConnectionCache
                    SqlCommand.ExecuteNonQuery()
                End Using

            Catch ex As Exception

            End Try


        End If

        'Update and Insert Tags
        If tagsChanged Then
            'First Delete related family and user tag entries
            Dim sqlQueryTag As String = "DELETE FROM [Tags] WHERE FamilyID = @familyID AND UserName = @userName"

            ' Deleting before reinserting replaces the user's whole tag set for this family, e.g.
            ' saved A and B with A and C now selected are deleted, then A and C are inserted, so
            ' removed tokens vanish from the database.
            Dim SqlCommand As New SQLiteCommand
            SqlCommand.CommandText = sqlQueryTag
            SqlCommand.CommandType = CommandType.Text
            SqlCommand.Connection = sqlConnection1
            SqlCommand.Parameters.AddWithValue("@familyID", familyGUID)
            SqlCommand.Parameters.AddWithValue("@userName", Environment.UserName)
            SqlCommand.ExecuteNonQuery()

            'Add Tags to Database
            For Each token As DevComponents.DotNetBar.Controls.EditToken In TokenEditor1.SelectedTokens
                ' Admin tokens are not inserted, and the DELETE above filters by the user's name,
                ' so admin rows are left untouched.
                If token.Tag <> "Admin" Then
                    sqlQueryTag = "INSERT INTO [Tags] ([FamilyID],[Tag],[TagID],[UserName]) VALUES(@familyID,@tag,@tagID,@userName)"

                    SqlCommand = New SQLiteCommand
                    SqlCommand.CommandText = sqlQueryTag
                    SqlCommand.CommandType = CommandType.Text
                    SqlCommand.Connection = sqlConnection1
                    SqlCommand.Parameters.AddWithValue("@familyID", familyGUID)
                    SqlCommand.Parameters.AddWithValue("@tag", token.Value)
                    ' Each insert gets a new GUID, so a tag's TagID is not kept from one save to
                    ' the next.
                    SqlCommand.Parameters.AddWithValue("@tagID", Guid.NewGuid.ToString)
                    SqlCommand.Parameters.AddWithValue("@userName", Environment.UserName)
                    SqlCommand.ExecuteNonQuery()
                End If
               
            Next

            'Enter information into cache database for users that are not working in Network. This can be done better
            Try
                ' The cache mirrors the same delete and inserts, with the delete on one connection
                ' and each insert opening its own; any failure skips the remaining cache steps
                ' without any message.
                Dim connStringCacheDelete As String = "Data Source=" & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\" & "FBDBCacheData.db"
                connStringCacheDelete = connStringCacheDelete.Replace("\\", "\\\\")
                Using sqlConnectionCacheDelete As SQLiteConnection = New SQLiteConnection(connStringCacheDelete)
                    sqlConnectionCacheDelete.Open()
                    SqlCommand = New SQLiteCommand
                    SqlCommand.CommandText = "DELETE FROM [Tags] WHERE FamilyID = @familyID AND UserName = @userName"
                    SqlCommand.CommandType = CommandType.Text
                    SqlCommand.Parameters.AddWithValue("@familyID", familyGUID)
                    SqlCommand.Parameters.AddWithValue("@userName", Environment.UserName)
                    SqlCommand.Connection = sqlConnectionCacheDelete
                    SqlCommand.ExecuteNonQuery()
                End Using

                For Each token As DevComponents.DotNetBar.Controls.EditToken In TokenEditor1.SelectedTokens
                    If token.Tag <> "Admin" Then
                        sqlQueryTag = "INSERT INTO [Tags] ([FamilyID],[Tag],[TagID],[UserName]) VALUES(@familyID,@tag,@tagID,@userName)"

                        SqlCommand = New SQLiteCommand
                        SqlCommand.CommandText = sqlQueryTag
                        SqlCommand.CommandType = CommandType.Text
                        SqlCommand.Parameters.AddWithValue("@familyID", familyGUID)
                        SqlCommand.Parameters.AddWithValue("@tag", token.Value)
                        SqlCommand.Parameters.AddWithValue("@tagID", Guid.NewGuid.ToString)
                        SqlCommand.Parameters.AddWithValue("@userName", Environment.UserName)

                        Dim connStringCache As String = "Data Source=" & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & sharedVars.revitVer & "\cache\" & "FBDBCacheData.db"
                        connStringCache = connStringCache.Replace("\\", "\\\\")
                        Using sqlConnectionCache As SQLiteConnection = New SQLiteConnection(connStringCache)
                            sqlConnectionCache.Open()
                            SqlCommand.Connection = sqlConnectionCache
                            SqlCommand.ExecuteNonQuery()
                        End Using
                    End If

                Next
            Catch ex As Exception

            End Try
           
        End If

        'Close form
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only records that tags changed; nothing is written until Button1 is clicked.
    ''' </summary>
    Private Sub TokenEditor1_SelectedTokensChanged(sender As Object, e As EventArgs)
        tagsChanged = True
    End Sub


    ''' <summary>
    ''' Reloads the parameter tree whenever the user picks another type tab; e.NewValue is the newly
    ''' selected tab.
    ''' </summary>
    Private Sub SuperTabControl1_SelectedTabChanged(sender As Object, e As DevComponents.DotNetBar.SuperTabStripSelectedTabChangedEventArgs)
        BuildSelectedTypesParms(e.NewValue.Tag.ToString)


    End Sub


    ''' <summary>
    ''' Clears TypesCol and adds one node per distinct parameter row, with the name as node text and
    ''' value, type and unit as three cells, sorted by name. The type ID comes from the selected
    ''' tab's Tag rather than from typeGUID.
    ''' </summary>
    Private Sub BuildSelectedTypesParms(typeGUID As String)
        Dim tab As SuperTabItem = SuperTabControl1.SelectedTab

        'Clear Parms
        TypesCol.Nodes.Clear()

        'Populate the Paramter List
        Dim sqlQuery As String = "SELECT DISTINCT ParmName, ParmValue, ParmType, ParmUnit FROM Parameters WHERE TypeID = @typeID ORDER BY ParmName"
        Dim SqlCommand As New SQLiteCommand
        SqlCommand.CommandText = sqlQuery
        SqlCommand.CommandType = CommandType.Text
        SqlCommand.Connection = sqlConnection1
        SqlCommand.Parameters.AddWithValue("@typeID", Convert.ToString(tab.Tag))
        Dim sqlReader As SQLiteDataReader
        sqlReader = SqlCommand.ExecuteReader()

        ' Every column is read with GetString, so each parameter row needs text values in all four
        ' columns.
        If sqlReader.HasRows Then
            While sqlReader.Read
                Dim node As New DevComponents.AdvTree.Node

                node.Text = sqlReader.GetString(0)
                Dim cell As DevComponents.AdvTree.Cell = New DevComponents.AdvTree.Cell
                Dim cell2 As DevComponents.AdvTree.Cell = New DevComponents.AdvTree.Cell
                Dim cell3 As DevComponents.AdvTree.Cell = New DevComponents.AdvTree.Cell
                cell.Text = sqlReader.GetString(1)
                cell2.Text = sqlReader.GetString(2)
                cell3.Text = sqlReader.GetString(3)
                node.Cells.Add(cell)
                node.Cells.Add(cell2)
                node.Cells.Add(cell3)

                TypesCol.Nodes.Add(node)
            End While
        End If

        TypesCol.Refresh()

    End Sub

    ''' <summary>
    ''' Opens the rating details dialog modally with the same family key and shared connection; this
    ''' form waits until it is closed.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim ratings As New frm_starDetails
        ratings.famGUID = familyGUID
        ratings.sqlConnection1 = sqlConnection1

        ratings.ShowDialog()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub
End Class
