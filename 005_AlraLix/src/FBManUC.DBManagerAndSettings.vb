' Fills and maintains the family browser's settings and database-manager screens from a SQLite
' database, and runs several background tasks. BKWKer_DBManager_DoWork builds the top level of a
' SuperGrid tree on a worker thread, one row per family, and marshals each grid change to the UI
' thread with Invoke. addTypeDatatoPanel and addParmDatatoPanel fill the type and parameter levels
' below it. They are linked by row Tags and by placeholder child rows that make each row
' expandable. Opening the settings tab copies stored values into switches, a combo box and text
' boxes first, and only then attaches their change handlers, which write each later edit straight
' back to the Settings or userSettings tables. Progress text goes from the workers to a label
' through shared processing* fields and ReportProgress codes.
Imports System.ComponentModel
Imports System.Data.SQLite
Imports System.IO
Imports System.Management
Imports System.Net.Mail
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.SuperGrid
Imports LogicNP.FolderView
Imports QlmLicenseLib
Imports System.Data
Imports System.Data.OleDb
Imports System.Text


Partial Public Class FBManUC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds one row per type of a family under that family's grid row, matching
    ''' FamilyTypes.FamilyID to crow.Tag, which BKWKer_DBManager_DoWork sets to the FamilyID. The
    ''' parameters are untyped, so panel and crow are resolved at run time. Each type row holds
    ''' TypeName then TypeID and gets an empty child row so it shows an expander, as the family rows
    ''' do. If there are no rows, nothing is added.
    ''' </summary>
    Private Sub addTypeDatatoPanel(panel, crow)
        Dim SQLQry As String = "SELECT TypeID, TypeName FROM FamilyTypes WHERE FamilyID = @FamilyID"
        Dim SQLCmd As New SQLiteCommand
        SQLCmd.CommandText = SQLQry
        SQLCmd.CommandType = CommandType.Text
        SQLCmd.Connection = sqlConnection1
        SQLCmd.Parameters.AddWithValue("@FamilyID", crow.Tag)

        Dim dr3 As SQLiteDataReader
        dr3 = SQLCmd.ExecuteReader
        If dr3.HasRows Then
            While dr3.Read()
                Dim gridRowType As GridRow = New GridRow(dr3.GetString(1), dr3.GetString(0))
                gridRowType.Rows.Add(New GridRow)
                panel.Rows.Add(gridRowType)
            End While
        End If

    End Sub

    ''' <summary>
    ''' Adds the parameter rows of one type, with guid matched against Parameters.TypeID.
    ''' </summary>
    Private Sub addParmDatatoPanel(panel As GridPanel, guid As String)
        Dim SQLQry As String = "SELECT parmID, parmName, parmUnit, parmType, parmValue FROM Parameters WHERE TypeID = @TypeID"
        Dim SQLCmd As New SQLiteCommand
        SQLCmd.CommandText = SQLQry
        SQLCmd.CommandType = CommandType.Text
        SQLCmd.Connection = sqlConnection1
        SQLCmd.Parameters.AddWithValue("@TypeID", guid)

        Dim dr3 As SQLiteDataReader
        dr3 = SQLCmd.ExecuteReader
        If dr3.HasRows Then
            While dr3.Read()
                ' Cells are reordered from the query's column order to name, value, type, unit,
                ' ID. For example, the selected row (p1, Width, mm, Length, 900) becomes the cells
                ' Width, 900, Length, mm, p1.
                Dim c2 As Object() = New Object(4) {}
                c2(0) = dr3.GetString(1)
                c2(1) = dr3.GetString(4)
                c2(2) = dr3.GetString(3)
                c2(3) = dr3.GetString(2)
                c2(4) = dr3.GetString(0)

                Dim gridRowParm As New GridRow(c2)
                panel.Rows.Add(gridRowParm)
            End While
        End If


    End Sub



    Private Sub BKWKer_DBManager_DoWork(sender As Object, e As DoWorkEventArgs) Handles BKWKer_DBManager.DoWork
        Try
            ' The grid belongs to the UI thread, so this worker changes it there, through Invoke.
            Dim p As GridPanel = Nothing
            Invoke(Sub()
                       superGridControl1.BeginUpdate()

                       p = superGridControl1.PrimaryGrid

                       p.ShowTreeButtons = True
                       p.ShowTreeLines = True
                       p.ShowRowGridIndex = True

                       DirectCast(p.Caption, GridTextRow).Text = "Families"
                   End Sub)

            ' This reader runs on the worker thread. Only grid changes go through Invoke.
            Dim SQLQry As String = "SELECT FamilyID, FamilyName, FamilyPath, Image, Version FROM Family"
            Dim SQLCmd As New SQLiteCommand
            SQLCmd.CommandText = SQLQry
            SQLCmd.CommandType = CommandType.Text
            SQLCmd.Connection = sqlConnection1

            Dim dr2 As SQLiteDataReader
            dr2 = SQLCmd.ExecuteReader
            If dr2.HasRows Then
                While dr2.Read()
                    ' Rows named FB_Folder are skipped and never appear in the grid.
                    If Not dr2.GetString(1) = "FB_Folder" Then
                        ' The Image column is read as a byte array and decoded by ByteToImage. It
                        ' is then scaled by bitmapScaleByWidth with 25 as the width, to fit a grid
                        ' cell.
                        Dim StreamImage() As Byte = dr2(3)
                        Dim SBImg As Image
                        SBImg = ByteToImage(StreamImage)

                        SBImg = bitmapScaleByWidth(SBImg, 25)

                        ' FamilyPath is split here: the file name feeds the progress label, and
                        ' the directory becomes a grid column.
                        Dim dsf = New FileInfo(dr2.GetString(2))
                        ' processingFamilyName is shared with the UI thread. It is set before
                        ' ReportProgress(0) so that the ProgressChanged handler shows this
                        ' family's name.
                        processingFamilyName = dsf.Name
                        BKWKer_DBManager.ReportProgress(0)

                        Dim verTest As String = Nothing
                        ' If reading the Version column fails, the empty catch leaves verTest as
                        ' Nothing, so the row is still added with an empty version cell.
                        Try
                            If dr2.GetString(4) IsNot Nothing Then
                                verTest = dr2.GetString(4)
                            End If
                        Catch ex As Exception

                        End Try

                        ' Cell order: thumbnail, family name, folder, FamilyID, version.
                        Dim values As Object() = New Object(4) {}
                        values(0) = SBImg
                        values(1) = dr2.GetString(1)
                        values(2) = dsf.DirectoryName
                        values(3) = dr2.GetString(0)
                        values(4) = verTest


                        Dim gridRowT As New GridRow(values)


                        ' Invoke blocks until the UI thread has run this lambda, so dr2 is still
                        ' on the current row when GetString(0) is read inside it. The Tag holds
                        ' the FamilyID that addTypeDatatoPanel later queries by. The empty child
                        ' row gives the family an expander before its types are loaded.
                        Invoke(Sub()
                                   p.Rows.Add(gridRowT)
                                   Dim lrssr As GridRow = p.Rows.Last()
                                   lrssr.Tag = dr2.GetString(0)
                                   lrssr.Rows.Add(New GridRow)
                               End Sub)
                    End If
                End While
            End If

            ' Closes the BeginUpdate opened at the start, so the grid redraws once after all rows
            ' are in.
            Invoke(Sub() superGridControl1.EndUpdate())

        Catch ex As Exception
            ' Any failure in the load is reported in message boxes, one with the message and trace
            ' and one with the trace again, and the worker then ends normally.
            MsgBox(ex.Message.ToString & vbNewLine & ex.StackTrace.ToString)
            MsgBox(ex.StackTrace.ToString)
        End Try

    End Sub


    Private Sub BKWKer_DBManager_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BKWKer_DBManager.ProgressChanged
        Lbl_ProgressReport_Line_One.Text = "Adding Family -> " & processingFamilyName
    End Sub


    ''' <summary>
    ''' Clears the progress label once the family load finishes.
    ''' </summary>
    Private Sub BKWKer_DBManager_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BKWKer_DBManager.RunWorkerCompleted
        Lbl_ProgressReport_Line_One.Text = ""

    End Sub

    Private Sub BKWker_ImportExistingFB_DoWork(sender As Object, e As DoWorkEventArgs) Handles BKWker_ImportExistingFB.DoWork
        ' revitVer is appended to "ZenmeRix" with no separator, so the folder is ZenmeRix followed
        ' directly by the version text.
        Dim strConfigpath As String = (Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ZenmeRix" & revitVer & "\FamilyBrowserMaster.txt")
        ' With no existing master file, nothing is imported and the user gets a message.
        If File.Exists(strConfigpath) Then
            ' The master file is imported as user groups under the name Imported Groups. The group
            ' tree and the group selector are then rebuilt so the new groups appear.
            addUserGroup("Imported Groups", True, strConfigpath)

            LoadEXGroups2Tree(AdvTree2, Nothing, sqlConnection1, CMS_CollectionRMC)
            rebuilduserGroupSelctor()

        Else
            MsgBox("Sorry we couldn't find an existing Family Browser setup.")
        End If

    End Sub

    Private Sub BKWker_ImportExistingFB_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BKWker_ImportExistingFB.ProgressChanged
        ' ProgressPercentage is used as a code, not a percentage: 0 shows the family field, 1 the
        ' group field and 2 the tab field. Any other value leaves the label unchanged.
        If e.ProgressPercentage = 0 Then
            Lbl_ProgressReport_Line_One.Visible = True
            Lbl_ProgressReport_Line_One.Text = "Adding Family -> " & processingFamilyName
        ElseIf e.ProgressPercentage = 1 Then
            Lbl_ProgressReport_Line_One.Visible = True
            Lbl_ProgressReport_Line_One.Text = "Adding Group -> " & processingGroupName
        ElseIf e.ProgressPercentage = 2 Then
            Lbl_ProgressReport_Line_One.Visible = True
            Lbl_ProgressReport_Line_One.Text = "Adding Tab -> " & processingTabName
        End If

    End Sub


    Private Sub BKWker_ImportExistingFB_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BKWker_ImportExistingFB.RunWorkerCompleted
        Lbl_ProgressReport_Line_One.Text = ""
    End Sub


    ''' <summary>
    ''' Walks the same master file as the import, three levels deep. Each line of the master file is
    ''' the path of a list file. Each line of a list file is key####data, where the key is the path
    ''' of a further file whose lines are also key####data. That inner data part is a folder. Every
    ''' line at the two lower levels must contain ####, because element 1 of the split is read
    ''' without a check.
    ''' </summary>
    Private Sub BTN_UndoImport()
        MsgBox("Starting")
        Dim iCounter As Integer = 0

        Dim strConfigpath As String = (Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ZenmeRix" & revitVer & "\FamilyBrowserMaster.txt")
        If File.Exists(strConfigpath) Then
            Dim sr As StreamReader = New StreamReader(strConfigpath)
            Dim lvl1 As String = sr.ReadLine()
            Do While (lvl1 IsNot Nothing)
                If lvl1 IsNot Nothing Then
                    If Not lvl1 = "" Then
                        If File.Exists(lvl1) Then
                            Dim sr2 As StreamReader = New StreamReader(lvl1)
                            Dim lvl2 As String = sr2.ReadLine()
                            Dim iCounter2 As Integer = 0
                            Do While (lvl2 IsNot Nothing)
                                Dim splits As String()
                                splits = Split(lvl2, "####")
                                Dim keyres As String = splits(0)
                                Dim dataRes As String = splits(1)

                                If File.Exists(keyres) Then
                                    Dim sr3 As StreamReader = New StreamReader(keyres)
                                    Dim lvl3 As String = sr3.ReadLine()
                                    Do While (lvl3 IsNot Nothing)
                                        Dim splits2 As String()
                                        splits2 = Split(lvl3, "####")
                                        Dim keyres2 As String = splits2(0)
                                        Dim dataRes2 As String = splits2(1)


                                        ' The backup folder is restored only when both folders
                                        ' exist. For example, with data C:\Lib\Doors,
                                        ' C:\Lib\Doors\Images is deleted with its contents, and
                                        ' C:\Lib\Doors\Images_Bak is renamed to Images.
                                        If Directory.Exists(dataRes2 & "\Images_Bak") AndAlso Directory.Exists(dataRes2 & "\Images") Then
                                            Directory.Delete(dataRes2 & "\Images", True)
                                            Directory.Move(dataRes2 & "\Images_Bak", dataRes2 & "\Images")
                                            ' iCounter counts the folders restored at all levels,
                                            ' and the final message reports it.
                                            iCounter = iCounter + 1
                                        End If

                                        lvl3 = sr3.ReadLine()
                                    Loop
                                End If

                                iCounter2 = iCounter2 + 1
                                lvl2 = sr2.ReadLine()
                            Loop

                        End If
                    End If
                End If

                lvl1 = sr.ReadLine()
            Loop
        End If
        ' The count is joined to the text with no space, for example 3Directories Moved Back.
        MsgBox(iCounter.ToString & "Directories Moved Back.")
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click

        ' CancelAsync only requests cancellation. The form closes at once without waiting for the
        ' status worker to stop.
        If BKWker_CheckFamStatus.IsBusy = True Then
            Logger("Bckground worker is busy.  Going to cancell.")
            BKWker_CheckFamStatus.CancelAsync()
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stores the favourites-tab switch as the text True or False. The update has no WHERE clause,
    ''' so every row of Settings is changed. SuperTabItem7_Click compares the stored value against
    ''' the exact text True.
    ''' </summary>
    Private Sub SwitchButton_FavouritesTab_ValueChanged(sender As Object, e As EventArgs)
        Dim sb As SwitchButton = DirectCast(sender, SwitchButton)
        Dim tabState As String = "True"
        If sb.Value = False Then
            tabState = "False"
        End If

        Dim SQLQry As String = "Update Settings SET ShowFavTab = '" & tabState & "'"
        Dim SQLCmd As New SQLiteCommand
        SQLCmd.CommandText = SQLQry
        SQLCmd.CommandType = CommandType.Text
        SQLCmd.Connection = sqlConnection1
        SQLCmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' On means Right and off means Left. The setting is stored per user in userSettings, under the
    ''' ID that doesUserExistInDB returns for the Windows user name.
    ''' </summary>
    Private Sub SwitchButton_TabHanded_ValueChanged(sender As Object, e As EventArgs)
        Dim sb As SwitchButton = DirectCast(sender, SwitchButton)
        Dim tabOren As String = "Right"
        If sb.Value = False Then
            tabOren = "Left"
        End If

        Dim tmpUserID As String = ""
        doesUserExistInDB(Environment.UserName, tmpUserID)


        Dim SQLQry As String = "Update userSettings SET tabOrentation = @tabOrentation WHERE userID = @userID"
        Dim SQLCmd As New SQLiteCommand
        SQLCmd.CommandText = SQLQry
        SQLCmd.CommandType = CommandType.Text
        SQLCmd.Connection = sqlConnection1
        SQLCmd.Parameters.AddWithValue("@tabOrentation", tabOren)
        SQLCmd.Parameters.AddWithValue("@userID", tmpUserID)
        SQLCmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Same pattern as the favourites switch: writes True or False to ShowFamCount in every
    ''' Settings row.
    ''' </summary>
    Private Sub SwitchButton_FamiliesCount_ValueChanged(sender As Object, e As EventArgs)
        Dim sb As SwitchButton = DirectCast(sender, SwitchButton)
        Dim tabState As String = "True"
        If sb.Value = False Then
            tabState = "False"
        End If

        Dim SQLQry As String = "Update Settings SET ShowFamCount = '" & tabState & "'"
        Dim SQLCmd As New SQLiteCommand
        SQLCmd.CommandText = SQLQry
        SQLCmd.CommandType = CommandType.Text
        SQLCmd.Connection = sqlConnection1
        SQLCmd.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Writes True or False to ShowRevitVerIcon in every Settings row.
    ''' </summary>
    Private Sub SwitchButton_ShowRevitVerIcon_ValueChanged(sender As Object, e As EventArgs)
        Dim sb As SwitchButton = DirectCast(sender, SwitchButton)
        Dim tabState As String = "True"
        If sb.Value = False Then
            tabState = "False"
        End If

        Dim SQLQry As String = "Update Settings SET ShowRevitVerIcon = '" & tabState & "'"
        Dim SQLCmd As New SQLiteCommand
        SQLCmd.CommandText = SQLQry
        SQLCmd.CommandType = CommandType.Text
        SQLCmd.Connection = sqlConnection1
        SQLCmd.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Writes True or False to ShowLiveIcon in every Settings row.
    ''' </summary>
    Private Sub SwitchButton_ShowLiveIcon_ValueChanged(sender As Object, e As EventArgs)
        Dim sb As SwitchButton = DirectCast(sender, SwitchButton)
        Dim tabState As String = "True"
        If sb.Value = False Then
            tabState = "False"
        End If

        Dim SQLQry As String = "Update Settings SET ShowLiveIcon = '" & tabState & "'"
        Dim SQLCmd As New SQLiteCommand
        SQLCmd.CommandText = SQLQry
        SQLCmd.CommandType = CommandType.Text
        SQLCmd.Connection = sqlConnection1
        SQLCmd.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Writes True or False to ShowRefreshIcon in every Settings row.
    ''' </summary>
    Private Sub SwitchButton_ShowRefreshIcon_ValueChanged(sender As Object, e As EventArgs)
        Dim sb As SwitchButton = DirectCast(sender, SwitchButton)
        Dim tabState As String = "True"
        If sb.Value = False Then
            tabState = "False"
        End If

        Dim SQLQry As String = "Update Settings SET ShowRefreshIcon = '" & tabState & "'"
        Dim SQLCmd As New SQLiteCommand
        SQLCmd.CommandText = SQLQry
        SQLCmd.CommandType = CommandType.Text
        SQLCmd.Connection = sqlConnection1
        SQLCmd.ExecuteNonQuery()

    End Sub


    ''' <summary>
    ''' The show-start-tab switch is stored in the generically named column Col4.
    ''' </summary>
    Private Sub SwitchButton_ShowStartTab_ValueChanged(sender As Object, e As EventArgs)
        Dim sb As SwitchButton = DirectCast(sender, SwitchButton)
        Dim tabState As String = "True"
        If sb.Value = False Then
            tabState = "False"
        End If

        Dim SQLQry As String = "Update Settings SET Col4 = '" & tabState & "'"
        Dim SQLCmd As New SQLiteCommand
        SQLCmd.CommandText = SQLQry
        SQLCmd.CommandType = CommandType.Text
        SQLCmd.Connection = sqlConnection1
        SQLCmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Shows the license details held in FBLicInfo, then loads each stored setting into its
    ''' control. Each control's value is set before its change handler is attached, so this first
    ''' load does not write the same values back to the database.
    ''' </summary>
    Private Sub SuperTabItem7_Click(sender As Object, e As EventArgs) Handles SuperTabItem7.Click
        LicInfo_DaysLeft.Text = FBLicInfo(1)
        LicInfo_IVersion.Text = FBLicInfo(3)
        LicInfo_LType.Text = FBLicInfo(0)
        LicInfo_SVersion.Text = FBLicInfo(4)

        TextBox1.Text = FBLicInfo(6)

        'set favourites tab control
        Dim showFavTab As String = getDefaultGlobalValue("ShowFavTab")
        ' Any stored value other than the exact text True, including an empty result, turns the
        ' switch off.
        If showFavTab = "True" Then
            SwitchButton_FavouritesTab.Value = True
        Else
            SwitchButton_FavouritesTab.Value = False
        End If

        AddHandler SwitchButton_FavouritesTab.ValueChanged, AddressOf SwitchButton_FavouritesTab_ValueChanged


        'set show Fam COunt control
        Dim showFamCount As String = getDefaultGlobalValue("ShowFamCount")
        If showFamCount = "True" Then
            SwitchButton_FamiliesCount.Value = True
        Else
            SwitchButton_FamiliesCount.Value = False
        End If

        AddHandler SwitchButton_FamiliesCount.ValueChanged, AddressOf SwitchButton_FamiliesCount_ValueChanged

        'set Revit Version Icon
        Dim ShowRevitVerIcon As String = getDefaultGlobalValue("ShowRevitVerIcon")
        If ShowRevitVerIcon = "True" Then
            SwitchButton_ShowRevitVerIcon.Value = True
        Else
            SwitchButton_ShowRevitVerIcon.Value = False
        End If

        AddHandler SwitchButton_ShowRevitVerIcon.ValueChanged, AddressOf SwitchButton_ShowRevitVerIcon_ValueChanged

        'set Live Icon
        Dim ShowLiveIcon As String = getDefaultGlobalValue("ShowLiveIcon")
        If ShowLiveIcon = "True" Then
            SwitchButton_ShowLiveIcon.Value = True
        Else
            SwitchButton_ShowLiveIcon.Value = False
        End If

        AddHandler SwitchButton_ShowLiveIcon.ValueChanged, AddressOf SwitchButton_ShowLiveIcon_ValueChanged

        'set refresh icon 
        Dim ShowRefreshIcon As String = getDefaultGlobalValue("ShowRefreshIcon")
        If ShowRefreshIcon = "True" Then
            SwitchButton_ShowRefreshIcon.Value = True
        Else
            SwitchButton_ShowRefreshIcon.Value = False
        End If

        AddHandler SwitchButton_ShowRefreshIcon.ValueChanged, AddressOf SwitchButton_ShowRefreshIcon_ValueChanged

        Dim ShowStartTab As String = getDefaultGlobalValue("Col4")
        If ShowStartTab = "True" Then
            SwitchButton_ShowStartTab.Value = True
        Else
            SwitchButton_ShowStartTab.Value = False
        End If

        AddHandler SwitchButton_ShowStartTab.ValueChanged, AddressOf SwitchButton_ShowStartTab_ValueChanged
        ' The current Windows user's ID is looked up once here and used for both per-user settings
        ' below.
        Dim tmpUserID As String = ""
        doesUserExistInDB(Environment.UserName, tmpUserID)

        'set tabhand icon value
        Dim tabOr As String = getDefaultUserValue("tabOrentation", tmpUserID)
        ' Only the exact text Left turns the switch off. Any other value, including an empty
        ' result, shows Right.
        If tabOr = "Left" Then
            SwitchButton_TabHanded.Value = False
        Else
            SwitchButton_TabHanded.Value = True
        End If

        AddHandler SwitchButton_TabHanded.ValueChanged, AddressOf SwitchButton_TabHanded_ValueChanged

        'set icon Size value
        Dim tmpIconSize As String = getDefaultUserValue("iconSize", tmpUserID)
        TextBox_IconSize.Text = tmpIconSize

        AddHandler TextBox_IconSize.TextChanged, AddressOf TextBox_IconSize_TextChanged


        Dim nuType As String = getDefaultGlobalValue("DefaultNewUserType")
        ' Admin selects index 0. Any other stored value selects index 1, which the handler saves
        ' as User.
        If nuType = "Admin" Then
            ComboBoxEx1.SelectedIndex = 0
        Else
            ComboBoxEx1.SelectedIndex = 1
        End If

        AddHandler ComboBoxEx1.SelectedIndexChanged, AddressOf ComboBoxEx1_SelectedIndexChanged

        'get LimitSearchResults
        Dim limitRes As String = getDefaultGlobalValue("LimitSearchResults")
        TextBoxX1.Text = limitRes

        AddHandler TextBoxX1.TextChanged, AddressOf TextBoxX1_TextChanged
    End Sub

    ''' <summary>
    ''' The column name in var is joined into the SQL text, and only userID is passed as a
    ''' parameter. The method returns the first matching row's value as text. A NULL column gives an
    ''' empty string through DBNull.ToString, and if no row matches the result is also "".
    ''' </summary>
    Function getDefaultUserValue(ByVal var As String, ByVal userID As String) As String
        Dim SQLQry As String = "SELECT " & var & " FROM userSettings WHERE userID = @userID"
        Dim SQLCmd As New SQLiteCommand
        SQLCmd.CommandText = SQLQry
        SQLCmd.CommandType = CommandType.Text
        SQLCmd.Connection = sqlConnection1
        SQLCmd.Parameters.AddWithValue("@userID", userID)
        Dim drtemp As SQLiteDataReader
        drtemp = SQLCmd.ExecuteReader
        If drtemp.HasRows Then
            While drtemp.Read()
                Return drtemp.GetValue(0).ToString
            End While
        End If
        Return ""
    End Function

    Private Sub ComboBoxEx1_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim cb As ComboBoxEx = DirectCast(sender, ComboBoxEx)

        Dim nuType As String = "Admin"

        ' Only index 1 means User. Index 0, or no selection (-1), saves Admin.
        If cb.SelectedIndex = 1 Then
            nuType = "User"
        End If

        Dim SQLQry As String = "Update Settings SET DefaultNewUserType = '" & nuType & "'"
        Dim SQLCmd As New SQLiteCommand
        SQLCmd.CommandText = SQLQry
        SQLCmd.CommandType = CommandType.Text
        SQLCmd.Connection = sqlConnection1
        SQLCmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Saves the search-result limit exactly as typed, on every text change and with no numeric
    ''' check, to every Settings row.
    ''' </summary>
    Private Sub TextBoxX1_TextChanged(sender As Object, e As EventArgs)
        Dim txtBox As TextBoxX = DirectCast(sender, TextBoxX)

        Dim SQLQry As String = "Update Settings SET LimitSearchResults = @LimitSearchResults"
        Dim SQLCmd As New SQLiteCommand
        SQLCmd.CommandText = SQLQry
        SQLCmd.CommandType = CommandType.Text
        SQLCmd.Connection = sqlConnection1
        SQLCmd.Parameters.AddWithValue("@LimitSearchResults", txtBox.Text)
        SQLCmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Runs on every keystroke. Each time, it looks up the user ID again and saves the text as
    ''' typed as this user's icon size.
    ''' </summary>
    Private Sub TextBox_IconSize_TextChanged(sender As Object, e As EventArgs)
        Dim tmpUserID As String = ""
        doesUserExistInDB(Environment.UserName, tmpUserID)

        Dim tmpTxtBox As TextBox = DirectCast(sender, TextBox)

        Dim SQLQry As String = "Update userSettings SET iconSize = @iconSize WHERE userID = @userID"
        Dim SQLCmd As New SQLiteCommand
        SQLCmd.CommandText = SQLQry
        SQLCmd.CommandType = CommandType.Text
        SQLCmd.Connection = sqlConnection1
        SQLCmd.Parameters.AddWithValue("@iconSize", tmpTxtBox.Text)
        SQLCmd.Parameters.AddWithValue("@userID", tmpUserID)
        SQLCmd.ExecuteNonQuery()
    End Sub


    ''' <summary>
    ''' Marks the database as modified and rebuilds the user groups after each cell edit.
    ''' </summary>
    Private Sub DataGridView1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
        isDBModified = True
        refreshUserGroups()
    End Sub

    Private Delegate Sub AppendTextBoxDelegate(ByVal LB As Label, ByVal txt As [String])

    ''' <summary>
    ''' When called from another thread, re-invokes itself through the delegate on the label's
    ''' thread. That second call takes the Else branch and sets the text.
    ''' </summary>
    Private Sub AppendTextBox(ByVal LB As Label, ByVal txt As [String])
        If LB.InvokeRequired Then
            Dim d As New AppendTextBoxDelegate(AddressOf AppendTextBox)
            LB.Invoke(d, New Object() {LB, txt})
        Else
            LB.Text = txt
        End If

    End Sub


    ''' <summary>
    ''' The single Object parameter fits a thread-pool callback, and stateInfo is not used. The
    ''' input comes from the addedXML field instead. The companion .txt beside that XML must hold
    ''' three lines in this order: the RVT path, the GUID, and the ID.
    ''' </summary>
    Public Sub ThreadProc(ByVal stateInfo As [Object])


        Try
            Dim fi As FileInfo
            ' Replace changes every .xml in the path, so C:\x\fam.xml becomes C:\x\fam.txt.
            Dim sr As StreamReader = New StreamReader(addedXML.Replace(".xml", ".txt"))

            Dim fileInfo_file_RVT As String = sr.ReadLine()
            Dim fileInfo_file_GUID As String = sr.ReadLine()
            Dim fileInfo_file_ID As String = Nothing
            fileInfo_file_ID = sr.ReadLine()
            sr.Close()

            fi = New FileInfo(addedXML)

            ' The arguments are passed in the order RVT, ID, GUID, not in the file's line order.
            Call partAtomRun(fi, fileInfo_file_RVT, fileInfo_file_ID, fileInfo_file_GUID)

            ' Only fi.Name is used here, so the deletes always target the xml folder under
            ' TORBEFEN R2, whatever folder addedXML pointed to.
            System.IO.File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\" & fi.Name.Replace(".xml", ".txt"))
            System.IO.File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\" & fi.Name)

        Catch ex As Exception
            ' Errors from the read, the partAtomRun call or the deletes are shown in a message
            ' box, and the thread then ends.
            MsgBox(ex.Message.ToString() & vbNewLine & ex.StackTrace.ToString)

        End Try


    End Sub




    Private Sub Btn_ErroLog_Click(sender As Object, e As EventArgs) Handles Btn_ErroLog.Click
        ' Opens error.txt from the per-version xml folder, using the shell's default program for
        ' .txt files.
        Process.Start(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\error.txt")
    End Sub

End Class
