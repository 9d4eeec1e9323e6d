' Shows license details and lets the user edit application settings, with each change saved as
' soon as it is made. On load it fills labels from the shared FBLicInfo array and, when the main
' database file is absent, points the shared sqlConnection1 at a cache copy. It then reads each
' setting from the Settings table, the per-user userSettings table or settings.xml, and sets the
' matching control. Only after a control has its value does the load attach its change handler.
' Each handler writes its one value straight back, so the form keeps no pending state and has no
' save step. Per-user writes resolve the current login name to a user ID on every change.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls

Public Class Frm_About

    Dim build As Boolean = False
    Dim workingoffline = False
    Dim cacheCon As SQLite.SQLiteConnection
    Protected webServiceUrl As String = "http://quicklicensemanager.com/priravia/qlm/qlmservice.asmx"
    Protected communicationEncryptionKey As String = "<communication-encryption-key>"



    Private Sub BTN_Check4Updates_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub linkUrl_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        ' TryCast gives Nothing when LinkData isn't a String, so the null-or-empty test covers
        ' both a missing target and a non-string one; Process.Start hands the string to the shell,
        ' which opens it with its default handler.
        Dim s As String = TryCast(e.Link.LinkData, String)
        If Not String.IsNullOrEmpty(s) Then
            System.Diagnostics.Process.Start(s)
        End If
    End Sub


    Private Sub FillrichTXTBxfromFile()


    End Sub


    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        Me.Close()
    End Sub


    Public Function getDefaultUserValue(var As String, userID As String) As String

        ' var is spliced in as a column name because SQL parameters bind only values, not
        ' identifiers, while userID is bound; passing "iconSize" reads userSettings.iconSize.
        Dim sqlQuery = "SELECT " & var & " FROM userSettings WHERE userID = @userID"

        Using sqlCommand As New SQLite.SQLiteCommand

            sqlCommand.CommandText = sqlQuery
            sqlCommand.CommandType = CommandType.Text
            sqlCommand.Connection = sqlConnection1
            sqlCommand.Parameters.AddWithValue("@userID", userID)

            Using sqlReader As SQLite.SQLiteDataReader = sqlCommand.ExecuteReader()


                ' Returns from inside the loop on the first row, so only the first of several rows
                ' for one userID counts; GetValue(0).ToString turns a database NULL (DBNull) into
                ' an empty string, the same result as no row at all.
                If sqlReader.HasRows Then
                    While sqlReader.Read()
                        Return sqlReader.GetValue(0).ToString()
                    End While
                End If
            End Using
        End Using


        ' Reached when no row matched, for instance when the user lookup left userID as "", so
        ' callers compare against exact strings such as "True" or "Left" and treat "" as the off
        ' or default case.
        Return ""

    End Function

    ''' <summary>
    ''' Reports whether at least one row has this UserName; userID is ByRef and is written only when
    ''' rows exist, so callers pre-set it to "" and use that as the not-found value.
    ''' </summary>
    Public Function doesUserExistInDB(name As String, ByRef userID As String) As Boolean
        Dim sqlQuery = "SELECT UserName, UserID FROM Users WHERE  UserName = @userName"

        Using sqlCommand As New SQLite.SQLiteCommand

            sqlCommand.CommandText = sqlQuery
            sqlCommand.CommandType = CommandType.Text
            sqlCommand.Connection = sqlConnection1
            sqlCommand.Parameters.AddWithValue("@userName", name)

            Using sqlReader As SQLite.SQLiteDataReader = sqlCommand.ExecuteReader()


                If sqlReader.HasRows Then
                    ' The loop reads every matching row, so with duplicate user names the ID of
                    ' the last row read wins, and the return value is True whatever the count.
                    While sqlReader.Read()
                        userID = sqlReader.GetString(1)
                    End While

                    Return True
                Else
                    Return False
                End If
            End Using
        End Using

    End Function


    Private Sub Frm_About_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The whole load runs in one Try, so an exception part-way shows a message box and leaves
        ' every later control at its designer default and without its change handler.
        Try

            ' FBLicInfo is read by position: index 8 sets the caption of ButtonX3, 2 the edition
            ' label, 0, 1, 3 and 4 the license labels, 6 the text box and 7 the admin lock below.
            If FBLicInfo(8) = "True" Then
                ButtonX3.Visible = True
            Else
                ButtonX3.Visible = True
                ButtonX3.Text = "Manage Licenses"
            End If


            If FBLicInfo(2) = "True" Then
                Label1.Text = "Family Browser Pro"
            Else
                Label1.Text = "Family Browser Standard"
            End If


            LicInfo_DaysLeft.Text = FBLicInfo(1)
            LicInfo_IVersion.Text = FBLicInfo(3)
            LicInfo_LType.Text = FBLicInfo(0)
            LicInfo_SVersion.Text = FBLicInfo(4)

            TextBox1.Text = FBLicInfo(6)
            ' Indices 3 and 4 are compared as text, so any difference, not only a newer value,
            ' reveals LinkLabel1.
            If LicInfo_IVersion.Text <> LicInfo_SVersion.Text Then
                LinkLabel1.Visible = True
            End If


            ' When the main database file for this revitVer is absent under DBLoc, the form works
            ' offline: the admin controls are disabled or hidden, and sqlConnection1 becomes a
            ' newly opened connection to the cache copy under the user's AppData folder. Every
            ' later read and write in this form then goes to that cache file.
            If Not System.IO.File.Exists(DBLoc & "\FBDB" & revitVer & ".db") Then
                GroupPanel1.Enabled = False
                workingoffline = True
                ButtonX1.Enabled = False
                Btn_Activate.Visible = False
                ButtonX3.Visible = False

                Dim sqlConnection As String = "Data Source=" & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\FBDB" & revitVer & ".db"
                ' Only runs of two backslashes are doubled; the single separators built on the
                ' line above are left as they are.
                sqlConnection = sqlConnection.Replace("\\", "\\\\")
                sqlConnection1 = New SQLite.SQLiteConnection(sqlConnection)
                sqlConnection1.Open()

            End If

            ' This runs after the offline block, so a non-admin user loses the settings panel and
            ' license buttons whether or not the main database exists.
            If FBLicInfo(7) <> "Admin" Then
                GroupPanel1.Enabled = False
                Btn_Activate.Visible = False
                ButtonX3.Visible = False
            End If


            ' Each switch gets its value before AddHandler wires its handler; because these
            ' handlers aren't bound with Handles, setting Value here raises no write back to the
            ' database. Any value other than the exact string "True", including "" for a missing
            ' row, shows as off.
            Dim showfamcount = getDefaultGlobalValue("ShowFamCount")
            If showfamcount = "True" Then
                SwitchButton_FamiliesCount.Value = True
            Else
                SwitchButton_FamiliesCount.Value = False
            End If
            AddHandler SwitchButton_FamiliesCount.ValueChanged, AddressOf Me.SwitchButton_FamiliesCount_ValueChanged

            Dim showRVerIcon = getDefaultGlobalValue("ShowRevitVerIcon")
            If showRVerIcon = "True" Then
                SwitchButton_ShowRevitVerIcon.Value = True
            Else
                SwitchButton_ShowRevitVerIcon.Value = False
            End If
            AddHandler SwitchButton_ShowRevitVerIcon.ValueChanged, AddressOf Me.SwitchButton_ShowRevitVerIcon_ValueChanged

            Dim showLiveIcon = getDefaultGlobalValue("ShowLiveIcon")
            If showLiveIcon = "True" Then
                SwitchButton_ShowLiveIcon.Value = True
            Else
                SwitchButton_ShowLiveIcon.Value = False
            End If
            AddHandler SwitchButton_ShowLiveIcon.ValueChanged, AddressOf Me.SwitchButton_ShowLiveIcon_ValueChanged

            Dim showREfreshIcon = getDefaultGlobalValue("ShowRefreshIcon")
            If showREfreshIcon = "True" Then
                SwitchButton_ShowRefreshIcon.Value = True
            Else
                SwitchButton_ShowRefreshIcon.Value = False
            End If
            AddHandler SwitchButton_ShowRefreshIcon.ValueChanged, AddressOf Me.SwitchButton_ShowRefreshIcon_ValueChanged

            ' The start-tab and read-local-image switches are stored in the Settings columns Col4
            ' and Col9, which their handlers write back to.
            Dim showStartTab = getDefaultGlobalValue("Col4")
            If showStartTab = "True" Then
                SwitchButton_ShowStartTab.Value = True
            Else
                SwitchButton_ShowStartTab.Value = False
            End If
            AddHandler SwitchButton_ShowStartTab.ValueChanged, AddressOf Me.SwitchButton_ShowStartTab_ValueChanged

            Dim readLoc = getDefaultGlobalValue("Col9")
            If readLoc = "True" Then
                SwitchButton_ReadLocalImage.Value = True
            Else
                SwitchButton_ReadLocalImage.Value = False
            End If
            AddHandler SwitchButton_ReadLocalImage.ValueChanged, AddressOf Me.SwitchButton_ReadFromLocalFileSYstem_ValueChanged

            ' settings.xml is optional: without it the three XML-backed switches are disabled and
            ' never get handlers, so those handlers run only when the file existed at load time.
            If IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\settings.xml") Then
                Dim xmlsettings As XElement = XElement.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\settings.xml")

                ' Element(name) returns Nothing when the element is absent, so .Value would throw
                ' here and the outer Catch would end the load; the file must contain all three
                ' elements.
                If xmlsettings.Element("byPassDBCopy").Value.ToString = "True" Then
                    SwitchButton_BypassDBCopy.Value = True
                Else
                    SwitchButton_BypassDBCopy.Value = False
                End If

                If xmlsettings.Element("byPassFileCheck").Value.ToString = "True" Then
                    SwitchButton_BypassFileCheck.Value = True
                Else
                    SwitchButton_BypassFileCheck.Value = False
                End If


                If xmlsettings.Element("showAnalyticsButton").Value.ToString = "True" Then
                    SwitchButton_ShowAnalyticsButton.Value = True
                Else
                    SwitchButton_ShowAnalyticsButton.Value = False
                End If


                AddHandler SwitchButton_BypassDBCopy.ValueChanged, AddressOf Me.SwitchButton_byPassDBCopy_ValueChanged
                AddHandler SwitchButton_BypassFileCheck.ValueChanged, AddressOf Me.SwitchButton_byPassFileCheck_ValueChanged
                AddHandler SwitchButton_ShowAnalyticsButton.ValueChanged, AddressOf Me.SwitchButton_showAnalyticsButton_ValueChanged

            Else
                SwitchButton_BypassDBCopy.Enabled = False
                SwitchButton_BypassFileCheck.Enabled = False
                SwitchButton_ShowAnalyticsButton.Enabled = False
            End If


            ' The lookup's Boolean result is ignored; if the login name isn't in Users, userID
            ' stays "" and the three user settings below come back empty.
            Dim userID As String = ""
            doesUserExistInDB(Environment.UserName, userID)

            Dim showFavTab = getDefaultUserValue("ShowFavTab", userID)
            If showFavTab = "True" Then
                SwitchButton_FavouritesTab.Value = True
            Else
                SwitchButton_FavouritesTab.Value = False
            End If
            AddHandler SwitchButton_FavouritesTab.ValueChanged, AddressOf Me.SwitchButton_FavouritesTab_ValueChanged

            Dim tabOrentation = getDefaultUserValue("tabOrentation", userID)
            ' Only the exact value "Left" gives False; "Right", "" or anything else shows as True,
            ' which the handler then stores as "Right".
            If tabOrentation = "Left" Then
                SwitchButton_TabHanded.Value = False
            Else
                SwitchButton_TabHanded.Value = True
            End If
            AddHandler SwitchButton_TabHanded.ValueChanged, AddressOf Me.SwitchButton_TabHanded_ValueChanged


            ' The icon size is shown as stored, so a missing setting gives an empty box; the
            ' handler is attached afterwards, so filling the box writes nothing.
            Dim iconsize = getDefaultUserValue("iconSize", userID)
            TextBox_IconSize.Text = iconsize
            AddHandler TextBox_IconSize.TextChanged, AddressOf Me.TextBox_IconSize_TextChanged

            Dim defaultUserType = getDefaultGlobalValue("DefaultNewUserType")
            ' Anything other than "Admin" selects index 1, which the change handler stores as
            ' "User".
            If defaultUserType = "Admin" Then ComboBoxEx1.SelectedIndex = 0 Else ComboBoxEx1.SelectedIndex = 1
            AddHandler ComboBoxEx1.SelectedIndexChanged, AddressOf Me.ComboBoxEx1_SelectedIndexChanged

            Dim limitSearch = getDefaultGlobalValue("LimitSearchResults")
            TextBoxX1.Text = limitSearch
            AddHandler TextBoxX1.TextChanged, AddressOf Me.TextBoxX1_TextChanged


            FillrichTXTBxfromFile()
        Catch ex As Exception
            MsgBox(ex.Message.ToString & vbNewLine & ex.StackTrace.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Shows a modal Revit TaskDialog warning and returns True only when the user picks OK. Cancel
    ''' is the default button, so pressing Enter declines. Any result other than Ok ends in False,
    ''' either through the Cancel case or by falling out of the Select to the Boolean default.
    ''' </summary>
    Private Function FB_TD_LicenseRelease() As Boolean

        Dim taskDialog As Autodesk.Revit.UI.TaskDialog = New Autodesk.Revit.UI.TaskDialog("Family Browser Warning Message")
        taskDialog.Id = "TD_ID"
        taskDialog.CommonButtons = Autodesk.Revit.UI.TaskDialogCommonButtons.Ok Or Autodesk.Revit.UI.TaskDialogCommonButtons.Cancel
        taskDialog.DefaultButton = Autodesk.Revit.UI.TaskDialogResult.Cancel
        taskDialog.AllowCancellation = True
        taskDialog.MainIcon = Autodesk.Revit.UI.TaskDialogIcon.TaskDialogIconWarning
        taskDialog.MainInstruction = "Release Family Browser License."
        taskDialog.MainContent = "Releasing your license will make Family Browser unavailable on this machine until you restart Revit with Family Browser still installed.  Are you sure you want to continue?"
        Dim res As Autodesk.Revit.UI.TaskDialogResult = taskDialog.Show()

        Select Case res
            Case Autodesk.Revit.UI.TaskDialogResult.Cancel


                Return False
            Case Autodesk.Revit.UI.TaskDialogResult.Ok

                Return True


        End Select


    End Function


    Private Sub Btn_Release_MouseClick(sender As Object, e As MouseEventArgs)

    End Sub

    Private Sub Btn_Release_Click(sender As Object, e As EventArgs)




    End Sub

    ''' <summary>
    ''' Each XML switch reloads settings.xml from disk, changes one element and saves the whole
    ''' file. The element must already exist; otherwise Element returns Nothing and setting Value
    ''' throws.
    ''' </summary>
    Private Sub SwitchButton_byPassDBCopy_ValueChanged(sender As Object, e As EventArgs)
        Dim switchbtn = CType(sender, SwitchButton)

        Dim xmlsettings As XElement = XElement.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\settings.xml")

        If switchbtn.Value = False Then
            xmlsettings.Element("byPassDBCopy").Value = "False"
        Else
            xmlsettings.Element("byPassDBCopy").Value = "True"
        End If

        xmlsettings.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\settings.xml")
    End Sub

    ''' <summary>
    ''' Same load, change and save cycle as the byPassDBCopy switch, applied to the byPassFileCheck
    ''' element.
    ''' </summary>
    Private Sub SwitchButton_byPassFileCheck_ValueChanged(sender As Object, e As EventArgs)
        Dim switchbtn = CType(sender, SwitchButton)

        Dim xmlsettings As XElement = XElement.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\settings.xml")

        If switchbtn.Value = False Then
            xmlsettings.Element("byPassFileCheck").Value = "False"
        Else
            xmlsettings.Element("byPassFileCheck").Value = "True"
        End If

        xmlsettings.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\settings.xml")
    End Sub

    ''' <summary>
    ''' Same load, change and save cycle, applied to the showAnalyticsButton element.
    ''' </summary>
    Private Sub SwitchButton_showAnalyticsButton_ValueChanged(sender As Object, e As EventArgs)
        Dim switchbtn = CType(sender, SwitchButton)

        Dim xmlsettings As XElement = XElement.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\settings.xml")

        If switchbtn.Value = False Then
            xmlsettings.Element("showAnalyticsButton").Value = "False"
        Else
            xmlsettings.Element("showAnalyticsButton").Value = "True"
        End If

        xmlsettings.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\cache\settings.xml")
    End Sub


    ''' <summary>
    ''' Writes "True" or "False" to ShowFavTab in the current user's row. The user ID is looked up
    ''' again on every change; if none is found, the WHERE clause matches userID = "" and usually
    ''' updates no row.
    ''' </summary>
    Private Sub SwitchButton_FavouritesTab_ValueChanged(sender As Object, e As EventArgs)
        Dim switchbtn = CType(sender, SwitchButton)

        '---------------------------------------------------------
        ' Update DB to new filter value
        '---------------------------------------------------------

        Dim data As String = "True"
        If switchbtn.Value = False Then
            data = "False"
        End If

        Dim userID As String = ""
        doesUserExistInDB(Environment.UserName, userID)

        ' data can only be one of two fixed literals, so it is spliced into the SQL, while userID
        ' is bound as a parameter.
        Dim sqlQuery = "Update userSettings SET ShowFavTab = '" & data & "' WHERE userID = @userID"

        Dim sqlCommand = New SQLite.SQLiteCommand

        sqlCommand.CommandText = sqlQuery
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection1
        sqlCommand.Parameters.AddWithValue("@userID", userID)
        sqlCommand.ExecuteNonQuery()


    End Sub
    ''' <summary>
    ''' Follows the favourites switch but stores "Right" for on and "Left" for off, matching how the
    ''' load maps "Left" to off; unlike the other database handlers, errors here are caught and
    ''' shown.
    ''' </summary>
    Private Sub SwitchButton_TabHanded_ValueChanged(sender As Object, e As EventArgs)

        '---------------------------------------------------------
        ' Update DB to new filter value
        '---------------------------------------------------------
        Try

            Dim switchbtn = CType(sender, SwitchButton)

            Dim data As String = "Right"
            If switchbtn.Value = False Then
                data = "Left"
            End If

            Dim userID As String = ""
            doesUserExistInDB(Environment.UserName, userID)

            Dim sqlQuery = "Update userSettings SET tabOrentation = '" & data & "' WHERE userID = @userID"

            Dim sqlCommand = New SQLite.SQLiteCommand

            sqlCommand.CommandText = sqlQuery
            sqlCommand.CommandType = CommandType.Text
            sqlCommand.Connection = sqlConnection1
            sqlCommand.Parameters.AddWithValue("@userID", userID)
            sqlCommand.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message.ToString & vbNewLine & ex.StackTrace.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' The Settings update has no WHERE clause, so it sets the column in every row of the table.
    ''' </summary>
    Private Sub SwitchButton_FamiliesCount_ValueChanged(sender As Object, e As EventArgs)
        Dim switchbtn = CType(sender, SwitchButton)

        Dim data As String = "True"
        If switchbtn.Value = False Then
            data = "False"
        End If

        Dim sqlQuery = "Update Settings SET ShowFamCount = '" & data & "'"

        Dim sqlCommand = New SQLite.SQLiteCommand

        sqlCommand.CommandText = sqlQuery
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection1
        sqlCommand.ExecuteNonQuery()


    End Sub
    ''' <summary>
    ''' Same global Settings update as the families-count switch, for the ShowRevitVerIcon column.
    ''' </summary>
    Private Sub SwitchButton_ShowRevitVerIcon_ValueChanged(sender As Object, e As EventArgs)
        Dim switchbtn = CType(sender, SwitchButton)

        Dim data As String = "True"
        If switchbtn.Value = False Then
            data = "False"
        End If

        Dim sqlQuery = "Update Settings SET ShowRevitVerIcon = '" & data & "'"

        Dim sqlCommand = New SQLite.SQLiteCommand

        sqlCommand.CommandText = sqlQuery
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection1

        sqlCommand.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Same global Settings update, for the ShowLiveIcon column.
    ''' </summary>
    Private Sub SwitchButton_ShowLiveIcon_ValueChanged(sender As Object, e As EventArgs)
        Dim switchbtn = CType(sender, SwitchButton)

        Dim data As String = "True"
        If switchbtn.Value = False Then
            data = "False"
        End If

        Dim sqlQuery = "Update Settings SET ShowLiveIcon = '" & data & "'"

        Dim sqlCommand = New SQLite.SQLiteCommand

        sqlCommand.CommandText = sqlQuery
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection1
        sqlCommand.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Same global Settings update, for the ShowRefreshIcon column.
    ''' </summary>
    Private Sub SwitchButton_ShowRefreshIcon_ValueChanged(sender As Object, e As EventArgs)
        Dim switchbtn = CType(sender, SwitchButton)

        Dim data As String = "True"
        If switchbtn.Value = False Then
            data = "False"
        End If

        Dim sqlQuery = "Update Settings SET ShowRefreshIcon = '" & data & "'"

        Dim sqlCommand = New SQLite.SQLiteCommand

        sqlCommand.CommandText = sqlQuery
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection1
        sqlCommand.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' The start-tab switch is stored in the Col4 column, the same column the load reads for it.
    ''' </summary>
    Private Sub SwitchButton_ShowStartTab_ValueChanged(sender As Object, e As EventArgs)
        Dim switchbtn = CType(sender, SwitchButton)

        Dim data As String = "True"
        If switchbtn.Value = False Then
            data = "False"
        End If

        Dim sqlQuery = "Update Settings SET Col4 = '" & data & "'"

        Dim sqlCommand = New SQLite.SQLiteCommand

        sqlCommand.CommandText = sqlQuery
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection1
        sqlCommand.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Besides storing Col9, this sets readLocalImageFile, so the running session sees the change
    ''' without reading the setting again.
    ''' </summary>
    Private Sub SwitchButton_ReadFromLocalFileSYstem_ValueChanged(sender As Object, e As EventArgs)
        Dim switchbtn = CType(sender, SwitchButton)

        Dim data As String = "True"
        If switchbtn.Value = False Then
            data = "False"
            readLocalImageFile = False
        Else
            readLocalImageFile = True
        End If

        Dim sqlQuery = "Update Settings SET Col9 = '" & data & "'"

        Dim sqlCommand = New SQLite.SQLiteCommand

        sqlCommand.CommandText = sqlQuery
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection1
        sqlCommand.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Index 1 stores "User"; index 0, and any other index such as -1 for no selection, stores
    ''' "Admin".
    ''' </summary>
    Private Sub ComboBoxEx1_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim cmbBx = CType(sender, ComboBoxEx)

        Dim data As String = "Admin"

        If cmbBx.SelectedIndex = 1 Then
            data = "User"
        End If


        Dim sqlQuery = "Update Settings SET DefaultNewUserType = '" & data & "'"

        Dim sqlCommand = New SQLite.SQLiteCommand

        sqlCommand.CommandText = sqlQuery
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection1
        sqlCommand.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' This fires on every text change, so typing 250 writes "2", "25" and then "250". The text is
    ''' bound as a parameter and stored as entered, with no numeric check.
    ''' </summary>
    Private Sub TextBoxX1_TextChanged(sender As Object, e As EventArgs)
        Dim cmbBx = CType(sender, DevComponents.DotNetBar.Controls.TextBoxX)


        Dim sqlQuery = "Update Settings SET LimitSearchResults = @data"

        Dim sqlCommand = New SQLite.SQLiteCommand

        sqlCommand.CommandText = sqlQuery
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection1
        sqlCommand.Parameters.AddWithValue("@data", cmbBx.Text)
        sqlCommand.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Per-user counterpart of TextBoxX1_TextChanged: each edit resolves the user ID again and
    ''' writes the raw text to iconSize in that user's row.
    ''' </summary>
    Private Sub TextBox_IconSize_TextChanged(sender As Object, e As EventArgs)

        Dim userID As String = ""
        doesUserExistInDB(Environment.UserName, userID)

        Dim txtbox = CType(sender, TextBox)


        Dim sqlQuery = "Update userSettings SET iconSize = @data WHERE userID = @userID"

        Dim sqlCommand = New SQLite.SQLiteCommand

        sqlCommand.CommandText = sqlQuery
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection1
        sqlCommand.Parameters.AddWithValue("@data", txtbox.Text)
        sqlCommand.Parameters.AddWithValue("@userID", userID)
        sqlCommand.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Opens a fixed web page through the shell; the link is visible only when the two version
    ''' labels differ.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("http://www.support.example/Family_Browser:Latest_Release")
    End Sub

    ''' <summary>
    ''' Opens the license form with an empty key list; the user is told to restart Revit only when
    ''' run returns True.
    ''' </summary>
    Private Sub Btn_Activate_Click(sender As Object, e As EventArgs) Handles Btn_Activate.Click
        Dim frmActivate As New frm_LicenseForm

        Dim kees As New Generic.List(Of String)

        If frmActivate.run(kees) Then
            MsgBox("Restart Revit for changes to take effect.")
        End If
    End Sub

    ''' <summary>
    ''' Shows frm_userSearches modally; ButtonX1 is disabled when the form works offline.
    ''' </summary>
    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click

        Dim frm_userS As New frm_userSearches
        frm_userS.ShowDialog()

    End Sub

    ''' <summary>
    ''' The button's caption picks its action: the load sets it to "Manage Licenses" when
    ''' FBLicInfo(8) isn't "True", and then a click opens a web page. Otherwise the floating-license
    ''' XML path comes from the global setting FloatingXMLLocation. An empty setting does nothing,
    ''' and a path to a missing file shows a message.
    ''' </summary>
    Private Sub ButtonX3_Click(sender As Object, e As EventArgs) Handles ButtonX3.Click
        If ButtonX3.Text = "Manage Licenses" Then
            System.Diagnostics.Process.Start("https://quicklicensemanager.com/priravia/qlmCustomerSite/index.html")
        Else

            Dim XMLlocation = getDefaultGlobalValue("FloatingXMLLocation")
            If XMLlocation <> "" Then

                'Check if the file exists.
                If System.IO.File.Exists(XMLlocation) Then
                    ' The viewer opens only when File.Exists returns False for the fixed install
                    ' path; it receives the XML path through xmlPath before ShowDialog.
                    If System.IO.File.Exists("C:\Program Files\PriraVia\Floating License Viewer\") = False Then

                        Dim fm As New frm_LicViewerLte
                        fm.xmlPath = XMLlocation
                        fm.ShowDialog()
                    End If
                Else
                    MsgBox("Family Browser can not find the file -> " & XMLlocation)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Modal dialog; its result isn't read here.
    ''' </summary>
    Private Sub ButtonX4_Click_1(sender As Object, e As EventArgs) Handles ButtonX4.Click
        Dim altpath As New frm_altPaths2
        altpath.ShowDialog()
    End Sub

    Private Sub ButtonX5_Click(sender As Object, e As EventArgs) Handles ButtonX5.Click
        Dim xframe As New frm_FLReleaseOptions
        xframe.ShowDialog()
    End Sub
End Class
