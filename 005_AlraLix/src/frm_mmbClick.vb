' Shows a details dialog for one family file: its preview image and file facts, the average star
' rating, its tags, and one tab per stored type whose parameters fill a tree grid, all read from
' SQLite tables keyed by familyGUID. The caller must set familyGUID, an open sqlConnection1, fi
' and pictureBoxImage before the form loads. A star change is written to the Rating table at once,
' and tag edits are written when Button1 closes the form. Button2 re-indexes the family: it clears
' its types and parameters, extracts the family's part-atom XML into a temporary folder through
' the Revit API, parses that XML or the family's type catalog text file back into the FamilyTypes
' and Parameters tables, and rebuilds the tabs.
Imports System.Data.SQLite
Imports System.IO
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports System.Xml
Imports System.ComponentModel

Public Class frm_mmbClick

    ''' <summary>
    ''' Key of this family in the Family, Rating, Tags, FamilyTypes and Parameters tables; every
    ''' query and write in this form filters on it.
    ''' </summary>
    Public familyGUID As String = ""
    ''' <summary>
    ''' Shared connection supplied by the caller; it must already be open, because Load runs readers
    ''' on it straight away.
    ''' </summary>
    Public sqlConnection1 As SQLiteConnection

    ''' <summary>
    ''' Raised by the star control's change handler; Button1 writes the rating again only when this
    ''' is True.
    ''' </summary>
    Private hasRatingChanged As Boolean = False
    Private hasFamilyBeenRated As Boolean = False
    Private oCount As Integer
    Private nRated As Integer
    ''' <summary>
    ''' Set by any change to the selected tokens; Button1 rewrites this family's whole tag set only
    ''' when this is True.
    ''' </summary>
    Private tagsChanged As Boolean = False
    Public pictureBoxImage As Image
    Public famPath As String = ""
    ''' <summary>
    ''' The family file being shown; Load reads it for the labels, and Button2 re-indexes from it.
    ''' </summary>
    Public fi As FileInfo
    ''' <summary>
    ''' Chooses UPDATE over INSERT when a rating is saved, so that one user keeps a single Rating
    ''' row per family; Load sets it when a row has the current Windows user name.
    ''' </summary>
    Private hasFamBeenRatedByThisUser As Boolean = False
    Public famName As String = ""
    ''' <summary>
    ''' Path of a file whose disappearance Timer1 waits for before reloading the type tabs.
    ''' </summary>
    Public indexingFamName As String = ""
    Public bkwker As BackgroundWorker

    Private Sub frm_mmbClick_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    ''' <summary>
    ''' Fills the labels from fi, computes the average rating, loads the tags, then builds the type
    ''' tabs. Each handler is attached only after its control has been filled, so loading rows does
    ''' not count as a user change.
    ''' </summary>
    Private Sub frm_mmbClick_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        PictureBox1.Image = pictureBoxImage
        Lbl_FileName.Text = fi.Name
        Lbl_FilePath.Text = fi.DirectoryName
        Lbl_FileSize.Text = fi.Length.ToString
        ' The label shows the last write time, not the creation time.
        Lbl_DateCreated.Text = fi.LastWriteTime.ToString
        Dim sql As String
        Dim command As SQLiteCommand

        sql = "SELECT Rating, UserName FROM Rating WHERE FamilyID = @familyID"
        command = New SQLiteCommand
        command.CommandText = sql
        command.CommandType = CommandType.Text
        command.Connection = sqlConnection1
        command.Parameters.AddWithValue("@familyID", familyGUID)
        Dim reader As SQLiteDataReader = command.ExecuteReader()
        Dim txt As String = ""
        If reader.HasRows Then
            hasFamilyBeenRated = True
            Dim totalrating As Integer = 0
            Dim numrecords As Integer = 0

            ' Sums every user's rating and counts the rows. For ratings 4, 5 and 3 the total is 12
            ' over 3 rows, so the average is 4; for 4 and 5 the VB "/" operator yields the Double
            ' 4.5, not an integer.
            Do While reader.Read
                totalrating += reader.GetValue(0)
                numrecords += 1
                ' Marks whether the current Windows user already has a row, so the next save
                ' updates that row instead of adding another.
                If reader.GetValue(1) = Environment.UserName Then
                    hasFamBeenRatedByThisUser = True
                End If
            Loop
            RatingStar_Average.AverageRating = totalrating / numrecords
            RatingStar_Average.Text = (totalrating / numrecords).ToString
        Else
            RatingStar_Average.AverageRating = 0
            RatingStar_Average.Text = "Not Rated"
        End If
        AddHandler RatingStar_Average.RatingChanged, AddressOf RatingStar1_RatingChanged

        addPreUsedTags()
        AddHandler TokenEditor1.SelectedTokensChanged, AddressOf TokenEditor1_SelectedTokensChanged

        SetupTypesTabs()
        AddHandler SuperTabControl1.SelectedTabChanged, AddressOf SuperTabControl1_SelectedTabChanged
        ' Index 0 is the first type by name. BuildSelectedTypesParms is also called directly
        ' below, so the grid is filled whether or not setting the index raises the change event.
        SuperTabControl1.SelectedTabIndex = 0 ' selectedTab
        BuildSelectedTypesParms(SuperTabControl1.SelectedTab.Tag)

    End Sub

    ''' <summary>
    ''' Rebuilds the tabs with one per distinct type of this family, sorted by name, storing the
    ''' TypeID in each tab's Tag for BuildSelectedTypesParms to query.
    ''' </summary>
    Private Sub SetupTypesTabs()
        SuperTabControl1.Tabs.Clear()
        Dim sql As String
        Dim command As SQLiteCommand

        sql = "SELECT DISTINCT TypeID, TypeName FROM FamilyTypes WHERE FamilyID = @familyID ORDER BY TypeName"
        command = New SQLiteCommand
        command.CommandText = sql
        command.CommandType = CommandType.Text
        command.Connection = sqlConnection1
        command.Parameters.AddWithValue("@familyID", familyGUID)
        Dim reader As SQLiteDataReader = command.ExecuteReader()
        If reader.HasRows Then
            While reader.Read
                Dim newType As New SuperTabItem
                newType.Text = reader.GetString(1)
                newType.Tag = reader.GetString(0)
                SuperTabControl1.Tabs.Add(newType)
            End While
        Else
            Dim newType As New SuperTabItem
            newType.Text = "No Types"
            SuperTabControl1.Tabs.Add(newType)
        End If
    End Sub

    ''' <summary>
    ''' Fills the tag editor in two passes: first the pool of suggestions, then the tags already
    ''' attached to this family as selected tokens.
    ''' </summary>
    Private Sub addPreUsedTags()

        Dim sql As String
        Dim command As SQLiteCommand

        ' The suggestions are every distinct tag written by 'Admin' or by the current user, across
        ' all families.
        sql = "SELECT DISTINCT Tag FROM Tags WHERE UserName = 'Admin' OR UserName = @userName ORDER BY Tag"
        command = New SQLiteCommand
        command.CommandText = sql
        command.CommandType = CommandType.Text
        command.Connection = sqlConnection1
        command.Parameters.AddWithValue("@userName", Environment.UserName)
        Dim reader As SQLiteDataReader = command.ExecuteReader()
        If reader.HasRows Then
            hasFamilyBeenRated = True
            While reader.Read
                TokenEditor1.Tokens.Add(New DevComponents.DotNetBar.Controls.EditToken(reader.GetValue(0)))
            End While
        End If

        sql = "SELECT Tag, TagID, UserName FROM Tags WHERE FamilyID = @familyID ORDER BY Tag"
        command = New SQLiteCommand
        command.CommandText = sql
        command.CommandType = CommandType.Text
        command.Connection = sqlConnection1
        command.Parameters.AddWithValue("@familyID", familyGUID)
        reader = command.ExecuteReader()
        If reader.HasRows Then
            While reader.Read
                ' Each attached tag carries a List holding its TagID and its author (index 0 and
                ' index 1). Button1 reads that list back, so the original ID and author are kept
                ' when the tags are rewritten.
                Dim t As New DevComponents.DotNetBar.Controls.EditToken(reader.GetValue(0))
                Dim tagA As New List(Of String)
                tagA.Add(reader.GetValue(1))
                tagA.Add(reader.GetValue(2))
                t.Tag = tagA
                t.Tooltip = "Added by " + reader.GetValue(2)
                TokenEditor1.SelectedTokens.Add(t)
            End While
        End If
    End Sub
    ''' <summary>
    ''' Saves the current user's star rating as soon as it changes: an UPDATE of their row if one
    ''' exists, otherwise an INSERT.
    ''' </summary>
    Private Sub RatingStar1_RatingChanged(sender As Object, e As EventArgs)
        hasRatingChanged = True
        If hasRatingChanged Then
            Dim rating As String = ""
            If hasFamBeenRatedByThisUser Then
                rating = "Update Rating SET Rating = @rating WHERE FamilyID = @familyID AND UserName = @userName"
            Else
                rating = "INSERT INTO [Rating] ([FamilyID],[UserName],[Rating]) VALUES(@familyID, @userName, @rating)"
            End If


            Dim ratingCmd As New SQLiteCommand
            ratingCmd.CommandText = rating
            ratingCmd.CommandType = CommandType.Text
            ratingCmd.Connection = sqlConnection1
            ratingCmd.Parameters.AddWithValue("@rating", RatingStar_Average.Rating)
            ratingCmd.Parameters.AddWithValue("@familyID", familyGUID)
            ratingCmd.Parameters.AddWithValue("@userName", Environment.UserName)
            ratingCmd.ExecuteNonQuery()
            ' After the first INSERT the flag is set, so any later change in the same session
            ' updates that row rather than adding a second one.
            hasFamBeenRatedByThisUser = True
        End If


    End Sub

    ''' <summary>
    ''' Saves and closes. It writes the rating again when it changed, then replaces all of this
    ''' family's tags with the tokens now selected.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        If hasRatingChanged Then
            Dim rating As String = ""
            If hasFamBeenRatedByThisUser Then
                rating = "Update Rating SET Rating = @rating WHERE FamilyID = @familyID AND UserName = @userName"
            Else
                rating = "INSERT INTO [Rating] ([FamilyID],[UserName],[Rating]) VALUES(@familyID, @userName, @rating)"
            End If
            Dim ratingCmd As New SQLiteCommand
            ratingCmd.CommandText = rating
            ratingCmd.CommandType = CommandType.Text
            ratingCmd.Connection = sqlConnection1
            ratingCmd.Parameters.AddWithValue("@rating", RatingStar_Average.Rating)
            ratingCmd.Parameters.AddWithValue("@familyID", familyGUID)
            ratingCmd.Parameters.AddWithValue("@userName", Environment.UserName)
            ratingCmd.ExecuteNonQuery()
        End If
        If tagsChanged Then
            Dim sqlTags As String
            Dim tagcommand As SQLiteCommand

            ' Tags are replaced wholesale rather than compared. Every Tags row of the family is
            ' deleted, then one row per selected token is inserted, so tokens the user removed
            ' simply are not re-inserted.
            sqlTags = "DELETE FROM [Tags] WHERE FamilyID = @familyID"
            tagcommand = New SQLiteCommand
            tagcommand.CommandText = sqlTags
            tagcommand.CommandType = CommandType.Text
            tagcommand.Connection = sqlConnection1
            tagcommand.Parameters.AddWithValue("@familyID", familyGUID)
            tagcommand.ExecuteNonQuery()
            For Each token As DevComponents.DotNetBar.Controls.EditToken In TokenEditor1.SelectedTokens
                ' A token without the List(Of String) tag was typed in or picked from the
                ' suggestions. It gets a new GUID and "Admin" as its user name; a token loaded
                ' from the family keeps its stored TagID and author.
                Dim username As String = "Admin"
                Dim tagID As String = Guid.NewGuid.ToString

                If TypeOf token.Tag Is List(Of String) Then
                    Dim ta As List(Of String) = token.Tag
                    username = ta(1)
                    tagID = ta(0)
                End If
                Dim tagsql As String = "INSERT INTO [Tags] ([FamilyID],[Tag],[TagID],[UserName]) VALUES(@familyID, @tag, @tagID, @userName)"

                Dim tagcmd As New SQLiteCommand
                tagcmd.CommandText = tagsql
                tagcmd.CommandType = CommandType.Text
                tagcmd.Connection = sqlConnection1
                tagcmd.Parameters.AddWithValue("@familyID", familyGUID)
                tagcmd.Parameters.AddWithValue("@tag", token.Value)
                tagcmd.Parameters.AddWithValue("@tagID", tagID)
                tagcmd.Parameters.AddWithValue("@userName", username)
                tagcmd.ExecuteNonQuery()
            Next
        End If

        Me.Close()
    End Sub

    Private Sub TokenEditor1_ValidateToken(ByVal sender As Object, ByVal ea As DevComponents.DotNetBar.Controls.ValidateTokenEventArgs) Handles TokenEditor1.ValidateToken

    End Sub
    ''' <summary>
    ''' Only records that the tags changed; the database is written when Button1 is clicked.
    ''' </summary>
    Private Sub TokenEditor1_SelectedTokensChanged(sender As Object, e As EventArgs)
        tagsChanged = True
    End Sub

    ''' <summary>
    ''' Loads the parameters of the newly chosen tab. The Try absorbs the NullReferenceException
    ''' raised when the tab's Tag is Nothing, as it is on the "No Types" tab.
    ''' </summary>
    Private Sub SuperTabControl1_SelectedTabChanged(sender As Object, e As DevComponents.DotNetBar.SuperTabStripSelectedTabChangedEventArgs)

        Try
            BuildSelectedTypesParms(e.NewValue.Tag.ToString)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Clears the TypesCol tree and adds one node per distinct parameter row of the type, with the
    ''' name as the node text and value, type and unit as cells. The query is keyed on the selected
    ''' tab's Tag, not on the typeGUID argument.
    ''' </summary>
    Private Sub BuildSelectedTypesParms(typeGUID As String)
        Dim selectedTab As SuperTabItem
        selectedTab = SuperTabControl1.SelectedTab
        TypesCol.Nodes.Clear()
        Dim sql As String = "SELECT DISTINCT ParmName, ParmValue, ParmType, ParmUnit FROM Parameters WHERE TypeID = @typeID ORDER BY ParmName"
        Dim command As New SQLiteCommand
        command.CommandText = sql
        command.CommandType = CommandType.Text
        command.Connection = sqlConnection1
        ' For a tab with no Tag, Convert.ToString returns an empty string, so no rows match and
        ' the tree stays empty.
        command.Parameters.AddWithValue("@typeID", Convert.ToString(selectedTab.Tag))
        Dim reader As SQLiteDataReader = command.ExecuteReader()
        If reader.HasRows Then
            While reader.Read
                Dim node As New Node
                node.Text = reader.GetString(0)
                Dim parmValue As New Cell
                Dim parmType As New Cell
                Dim parmUnit As New Cell
                ' GetString expects text in all four columns, including ParmUnit; writeTypeInfo
                ' stores the literal text 'Null' there rather than a database NULL.
                parmValue.Text = reader.GetString(1)
                parmType.Text = reader.GetString(2)
                parmUnit.Text = reader.GetString(3)
                node.Cells.Add(parmValue)
                node.Cells.Add(parmType)
                node.Cells.Add(parmUnit)

                TypesCol.Nodes.Add(node)
            End While
        End If
        TypesCol.Refresh()
    End Sub

    ''' <summary>
    ''' Opens frm_starDetails modally, passing the same family key and the shared connection.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim f As New frm_starDetails
        f.famGUID = familyGUID
        f.sqlConnection1 = sqlConnection1
        f.ShowDialog()
    End Sub


    ''' <summary>
    ''' Re-indexes the family. It deletes its FamilyTypes and Parameters rows, writes the companion
    ''' text file and extracts the part-atom XML into the tmp folder, parses them back into the
    ''' database, deletes the tmp folder, and rebuilds the tabs.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim sql As String
        Dim command As SQLiteCommand

        sql = "DELETE FROM [FamilyTypes] WHERE FamilyID = @familyID"
        command = New SQLiteCommand
        command.CommandText = sql
        command.CommandType = CommandType.Text
        command.Connection = sqlConnection1
        command.Parameters.AddWithValue("@familyID", familyGUID)
        command.ExecuteNonQuery()

        ' Delete All Parameters
        sql = "DELETE FROM [Parameters] WHERE FamilyID = @familyID"
        command = New SQLiteCommand
        command.CommandText = sql
        command.CommandType = CommandType.Text
        command.Connection = sqlConnection1
        command.Parameters.AddWithValue("@familyID", familyGUID)
        command.ExecuteNonQuery()


        ' The two calls must run in this order: dataMineFamily2 writes the .txt and .xml pair that
        ' run reads.
        dataMineFamily2(fi, familyGUID)
        run()

        ' The tmp folder is removed recursively, so the next re-index starts empty. That matters
        ' because run only handles the first .xml it finds, and the companion .txt is opened in
        ' append mode.
        Directory.Delete(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\tmp", True)

        SetupTypesTabs()
        AddHandler SuperTabControl1.SelectedTabChanged, AddressOf SuperTabControl1_SelectedTabChanged
        SuperTabControl1.SelectedTabIndex = 0 ' selectedTab
        BuildSelectedTypesParms(SuperTabControl1.SelectedTab.Tag)
    End Sub

    ''' <summary>
    ''' Writes a companion text file named after the family with ".rfa" replaced by ".txt". Its
    ''' lines are the family GUID, the family's full path, and, only when a type catalog .txt sits
    ''' beside the family, that catalog's path. It then asks Revit to extract the family's part-atom
    ''' XML into the same folder under the matching ".xml" name.
    ''' </summary>
    Public Sub dataMineFamily2(ByVal fi As FileInfo, famGUID As String)
        Dim writer As StreamWriter
        Try
            If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\tmp") Then
                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\tmp")
            End If
            writer = New StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\tmp\" & fi.Name.Replace(".rfa", ".txt"), True)
            writer.WriteLine(famGUID)
            writer.WriteLine(fi.FullName)
            If File.Exists(fi.FullName.Replace(".rfa", ".txt")) Then
                writer.WriteLine(fi.FullName.Replace(".rfa", ".txt"))
            End If
            writer.Close()
            ' Any failure here, including the extraction, is swallowed. When no .xml is produced,
            ' run finds nothing to parse.
            Dim xfamFile As Autodesk.Revit.ApplicationServices.Application = currentApp.ActiveUIDocument.Document.Application
            xfamFile.ExtractPartAtomFromFamilyFile(fi.FullName, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\tmp\" & fi.Name.Replace(".rfa", ".xml"))
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Takes the first .xml in the tmp folder, reads its companion .txt and hands both to
    ''' partAtomRun; Exit Sub stops after that one file.
    ''' </summary>
    Private Sub run()
        Dim d As DirectoryInfo = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\tmp")
        Dim Arr() As FileInfo = d.GetFiles("*.xml")

        If Arr.Count > 0 Then
            For Each fi As FileInfo In Arr
                Dim reader As StreamReader
                Dim listout As String
                Dim strLine As String
                Dim fampath As String
                reader = New StreamReader(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\tmp\" & fi.Name.Replace(".xml", ".txt"))
                listout = reader.ReadLine
                fampath = reader.ReadLine
                strLine = Nothing
                ' ReadLine returns Nothing when the optional third line is missing. partAtomRun
                ' uses that Nothing to choose XML parsing over the type catalog.
                strLine = reader.ReadLine
                reader.Close()
                partAtomRun(fi, listout, strLine, fampath)
                Exit Sub
            Next
        End If
    End Sub

    ''' <summary>
    ''' Parses the part-atom XML for the family's category and its types element, stores the
    ''' category, version and file date on the Family row, then fills types and parameters from
    ''' either the type catalog text file or the XML.
    ''' </summary>
    Private Sub partAtomRun(ByVal fi As FileInfo, famGUID As String, typeCatLoc As String, famfullPath As String)
        Dim xmlDoc As New XmlDocument
        Dim itemNodes As XmlNodeList
        Dim xRamespace As XmlNamespaceManager
        ' The saved-in version string is reduced to a bare year. For example, a string containing
        ' "2016" becomes "2016"; a year outside 2013 to 2019 becomes an empty string.
        Dim revitVer As String = Autodesk.Revit.DB.BasicFileInfo.Extract(famfullPath).SavedInVersion
        If revitVer.Contains("2013") Then
            revitVer = "2013"
        ElseIf revitVer.Contains("2014") Then
            revitVer = "2014"
        ElseIf revitVer.Contains("2015") Then
            revitVer = "2015"
        ElseIf revitVer.Contains("2016") Then
            revitVer = "2016"
        ElseIf revitVer.Contains("2017") Then
            revitVer = "2017"
        ElseIf revitVer.Contains("2018") Then
            revitVer = "2018"
        ElseIf revitVer.Contains("2019") Then
            revitVer = "2019"
        Else
            revitVer = ""
        End If
        ' With no resolver, Load does not fetch any external DTD or entity the file refers to.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(fi.FullName)
        xRamespace = New XmlNamespaceManager(xmlDoc.NameTable)
        ' The "node" prefix is mapped to the Atom namespace so that XPath can select the entry
        ' elements.
        xRamespace.AddNamespace("node", "http://www.w3.org/2005/Atom")
        Dim Cat As String = ""
        Dim TypesNodes As XmlNode = Nothing

        itemNodes = xmlDoc.SelectNodes("//node:entry", xRamespace)

        For Each itemNode As XmlNode In itemNodes
            For Each childNode As XmlNode In itemNode.ChildNodes
                ' Category takes the text of the first child element named "term". Because Cat and
                ' TypesNodes are overwritten on every match, the last matching entry wins.
                If childNode.Name = "category" Then
                    For Each CatChildNode As XmlNode In childNode.ChildNodes
                        If CatChildNode.Name = "term" Then
                            Cat = CatChildNode.InnerText
                            Exit For
                        End If
                    Next
                End If


                If childNode.Name = "A:family" Then
                    TypesNodes = childNode
                End If

            Next

        Next
        writeCattoFam(famGUID, Cat, fi, famfullPath, revitVer)
        ' A type catalog, when present, takes precedence; its rows are inserted with computeParms
        ' True, so its parameter values are stored as well.
        If typeCatLoc IsNot Nothing Then
            FamTxtFiletoDB(typeCatLoc, famGUID, True, fi.Name.Replace(".xml", ""))
        Else
            writeTypeInfo(famGUID, Cat, fi, TypesNodes, fi.Name.Replace(".xml", ""))
        End If
    End Sub
    ''' <summary>
    ''' Marks the Family row as 'Indexed' and records its category, its reduced version and the
    ''' family file's last write time as text.
    ''' </summary>
    Private Sub writeCattoFam(famGUID As String, Cat As String, fi As FileInfo, famfullPath As String, ver As String)
        Dim xfi As New FileInfo(famfullPath)

        Dim sql As String = "Update Family SET FamilyCat = @cat, Version = @ver, FamilyDate = @famDate, Status = 'Indexed' WHERE FamilyID = @familyID"
        Dim command As New SQLiteCommand
        command.CommandText = sql
        command.CommandType = CommandType.Text
        command.Connection = sqlConnection1
        command.Parameters.AddWithValue("@cat", Cat)
        command.Parameters.AddWithValue("@ver", ver)
        command.Parameters.AddWithValue("@famDate", xfi.LastWriteTime.ToString)
        command.Parameters.AddWithValue("@familyID", famGUID)
        command.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Walks each "A:part" under the types element. A "title" child starts a new type row with a
    ''' fresh TypeID, and every other child becomes a Parameters row of the most recent type.
    ''' </summary>
    Private Sub writeTypeInfo(famGUID As String, Cat As String, fi As FileInfo, TypesNodes As XmlNode, famName As String)
        For Each item As XmlNode In TypesNodes.ChildNodes
            If item.Name = "A:part" Then
                Dim typeid As String = ""

                For Each subItem As XmlNode In item.ChildNodes

                    If subItem.Name = "title" Then
                        ' The TypeID is only created when a title is met, so a parameter child
                        ' appearing before the title is stored with an empty typeID.
                        typeid = Guid.NewGuid.ToString
                        Dim sql As String = "INSERT INTO [FamilyTypes] ([TypeID],[FamilyID],[TypeName]) VALUES(@typeID, @familyID, @typeName)"
                        Dim cmd As New SQLiteCommand
                        cmd.CommandText = sql
                        cmd.CommandType = CommandType.Text
                        cmd.Connection = sqlConnection1
                        cmd.Parameters.AddWithValue("@typeID", typeid)
                        cmd.Parameters.AddWithValue("@familyID", famGUID)
                        cmd.Parameters.AddWithValue("@typeName", subItem.InnerText)
                        cmd.ExecuteNonQuery()

                    Else
                        Dim parmId As String = Guid.NewGuid.ToString
                        Dim parmType As String = ""
                        ' The parameter type comes from the typeOfParameter attribute; when that
                        ' attribute is absent it stays an empty string.
                        For Each attrib As XmlAttribute In subItem.Attributes

                            If attrib.Name.ToString = "typeOfParameter" Then
                                parmType = attrib.Value.ToString
                            End If

                        Next
                        ' The parameter name is the element's qualified name, and the unit is
                        ' stored as the literal text 'Null'.
                        Dim sql As String = "INSERT INTO [Parameters] ([parmID],[typeID],[familyID],[parmName],[parmType],[parmValue],[parmUnit]) VALUES(@parmID, @typeID, @familyID, @parmName, @parmType, @parmValue, 'Null')"
                        Dim cmd As New SQLiteCommand
                        cmd.CommandText = sql
                        cmd.CommandType = CommandType.Text
                        cmd.Connection = sqlConnection1
                        cmd.Parameters.AddWithValue("@parmID", parmId)
                        cmd.Parameters.AddWithValue("@typeID", typeid)
                        cmd.Parameters.AddWithValue("@familyID", famGUID)
                        cmd.Parameters.AddWithValue("@parmName", subItem.Name)
                        cmd.Parameters.AddWithValue("@parmType", parmType)
                        cmd.Parameters.AddWithValue("@parmValue", subItem.InnerText)
                        cmd.ExecuteNonQuery()
                    End If
                Next

            End If
        Next
    End Sub
    ''' <summary>
    ''' Doubles each apostrophe; for example O'Neil becomes O''Neil.
    ''' </summary>
    Public Function removeQuotes(s As String) As String
        s = s.Replace("'", "''")
        Return s
    End Function

    ''' <summary>
    ''' Reads a type catalog text file. The first non-blank line defines the columns and every later
    ''' non-blank line is one type. Any exception is logged through Logger and ends the read, so
    ''' rows inserted before it remain.
    ''' </summary>
    Private Sub FamTxtFiletoDB(txtfile As String, famID As String, computeParms As Boolean, famname As String)
        Try
            Dim sr As New StreamReader(txtfile)
            Dim lineData() As String
            Dim line As String
            Dim inparmloop As Boolean = False
            Dim seporator As String = "##"
            Dim parms As New List(Of cl_txtcatparmds)
            Dim parmDs As cl_txtcatparmds
            Dim parmnds() As String
            line = sr.ReadLine()
            While line IsNot Nothing

                If line = "" Then
                    line = sr.ReadLine()
                    Continue While
                End If
                If inparmloop = False Then
                    ' Each comma-separated header entry has the form Name##Type##Unit. For
                    ' ",Width##LENGTH##FEET,Height##LENGTH##FEET" the empty first entry is
                    ' skipped, leaving two columns. An entry with fewer than three ## parts throws
                    ' and goes to the outer Catch.
                    lineData = Split(line, ",")
                    For Each loopline As String In lineData
                        If loopline = "" Then
                            Continue For
                        End If
                        parmnds = Split(loopline, seporator)
                        parmDs = New cl_txtcatparmds
                        parmDs.PName = parmnds(0)
                        parmDs.PType = parmnds(1)
                        parmDs.PUnit = parmnds(2)
                        parms.Add(parmDs)
                    Next
                    inparmloop = True
                Else
                    Dim typename As String
                    lineData = Split(line, ",")
                    Dim typed As String
                    ' A data line such as "Type A,2,3" gives the type name "Type A" and, by
                    ' position, the values 2 for Width and 3 for Height. Splitting is on every
                    ' comma, with no special handling of quotes.
                    typename = lineData(0)
                    typed = Guid.NewGuid.ToString
                    'Add item to type table
                    Dim sql As String = "INSERT INTO [FamilyTypes] ([TypeID],[FamilyID],[TypeName]) VALUES(@typeID, @familyID, @typeName)"
                    Dim cmd As New SQLiteCommand
                    cmd.CommandText = sql
                    cmd.CommandType = CommandType.Text
                    cmd.Connection = sqlConnection1
                    cmd.Parameters.AddWithValue("@typeID", typed)
                    cmd.Parameters.AddWithValue("@familyID", famID)
                    cmd.Parameters.AddWithValue("@typeName", removeDoubleDoubleQuotesinTypeName(typename))
                    cmd.ExecuteNonQuery()
                    If computeParms Then
                        ' i starts at 1 because index 0 of a data line holds the type name.
                        Dim i As Integer = 1
                        For Each parm As cl_txtcatparmds In parms
                            Dim parmname As String = ""
                            Dim parmunit As String = ""
                            Dim parmtype As String = ""
                            Dim parmvalue As String = ""
                            Try
                                parmname = parm.PName
                                parmunit = parm.PUnit
                                parmtype = parm.PType
                                ' When a data line has fewer values than there are header columns,
                                ' this index throws and the inner Catch leaves the value empty.
                                ' The name, unit and type were assigned before it, so the
                                ' Parameters row is still inserted.
                                parmvalue = lineData(i)

                            Catch ex As Exception

                            End Try
                            i += 1
                            Dim Pid = Guid.NewGuid.ToString
                            Dim sqlparm As String = "INSERT INTO [Parameters] ([parmID],[typeID],[familyID],[parmName],[parmUnit],[parmType],[parmValue]) VALUES(@parmID, @typeID, @familyID, @parmName, @parmUnit, @parmType, @parmValue)"
                            Dim cmd2 As New SQLiteCommand
                            cmd2.CommandText = sqlparm
                            cmd2.CommandType = CommandType.Text
                            cmd2.Connection = sqlConnection1
                            cmd2.Parameters.AddWithValue("@parmID", Pid)
                            cmd2.Parameters.AddWithValue("@typeID", typed)
                            cmd2.Parameters.AddWithValue("@familyID", famID)
                            cmd2.Parameters.AddWithValue("@parmName", parmname)
                            cmd2.Parameters.AddWithValue("@parmUnit", parmunit)
                            cmd2.Parameters.AddWithValue("@parmType", parmtype)
                            cmd2.Parameters.AddWithValue("@parmValue", removeDoubleDoubleQuotesinTypeName(parmvalue))
                            cmd2.ExecuteNonQuery()

                        Next

                    End If

                End If
                line = sr.ReadLine()
            End While
        Catch ex As Exception
            Logger(ex.Message.ToString)
            Logger(ex.StackTrace.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Collapses each doubled quote into one, as quoted catalog values carry them; for example 12""
    ''' becomes 12".
    ''' </summary>
    Private Function removeDoubleDoubleQuotesinTypeName(name As String) As String
        Dim ty As String = ""
        ty = name.Replace("""""", """")
        Return ty
    End Function

    ''' <summary>
    ''' Polls until the file at indexingFamName no longer exists, then stops the timer and rebuilds
    ''' the type tabs and parameter grid from the database.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If Not File.Exists(indexingFamName) Then
            Timer1.Stop()
            SetupTypesTabs()
            AddHandler SuperTabControl1.SelectedTabChanged, AddressOf SuperTabControl1_SelectedTabChanged
            SuperTabControl1.SelectedTabIndex = 0 ' selectedTab
            BuildSelectedTypesParms(SuperTabControl1.SelectedTab.Tag)
        End If
    End Sub
End Class
