' A Windows Forms screen for managing users in a SQLite database whose path is kept in the saved
' setting prevDBFile. It opens one shared connection and fills a tree grid with one row per user,
' with each row's Tag holding its UserID. Expanding a row builds the "User Settings" and "Group
' Collections" panels for that user. Edits to any panel are written back straight away in the
' CellValueChanged handler, and two background workers handle loading and deleting the selected
' users. The grid is only rebuilt through iniTable, which reopens the connection, so that call
' must run before any other database access.
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.Metro
Imports Microsoft.Win32
Imports System.IO
Imports System.Data.SQLite
Imports System.ComponentModel
Imports System.Management

Public Class frm_Main

    Private revitVer As String = ""
    Private DBLoc As String = ""
    Private sqlConnection1 As SQLiteConnection
    ''' <summary>
    ''' Option lists handed to TrueFalseComboBox through EditorParams. These three cover true/false
    ''' flags, tab orientation and the user type.
    ''' </summary>
    Private trueFalseArray() As String = {"True", "False"}
    Private leftRightArray() As String = {"Left", "Right"}
    Private adminUserArray() As String = {"Admin", "User"}

    ''' <summary>
    ''' Last progress value from the delete loop, in percent; it goes into ReportProgress.
    ''' </summary>
    Private perComplete As Double
    ''' <summary>
    ''' Closes the shared connection if a load or file choice ever opened one.
    ''' </summary>
    Private Sub frm_Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not sqlConnection1 Is Nothing Then
            sqlConnection1.Close()
        End If

    End Sub

    ''' <summary>
    ''' Reads the last used database path from settings. If it is blank or the file is gone, the
    ''' form stays idle with a prompt to pick a file; otherwise it starts BackgroundWorker1 to build
    ''' the grid.
    ''' </summary>
    Private Sub frm_Main_Load(sender As Object, e As EventArgs) Handles Me.Load

        DBLoc = ""
        Try
            ' A failing settings read is ignored, so DBLoc stays blank and the no-database branch
            ' below runs.
            DBLoc = My.Settings.prevDBFile
        Catch ex As Exception
        End Try
        If DBLoc <> "" Then

            If Not File.Exists(DBLoc) Then
                ProgressBarItem1.Visible = False
                LabelItem1.Text = "CONNECT TO DATABASE FILE"
                Me.Text = "User Manager : No DB Found"
                Me.Refresh()
                Exit Sub
            End If
        Else
            ProgressBarItem1.Visible = False
            LabelItem1.Text = "CONNECT TO DATABASE FILE"
            Me.Text = "User Manager : No DB Found"
            Me.Refresh()
            Exit Sub
        End If

        ' The grid stays hidden until BackgroundWorker1_RunWorkerCompleted makes it visible again.
        Me.Text = "User Manager : " + DBLoc
        SuperGridControl1.Visible = False
        LabelItem1.Text = "FETCHING DATA"
        ProgressBarItem1.Visible = True
        Me.Refresh()
        BackgroundWorker1.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Closes any previous connection before replacing it, so the form only ever holds one open
    ''' connection. The connection string is built from My.Settings.prevDBFile, so that setting must
    ''' already hold the wanted path.
    ''' </summary>
    Public Sub openDBConnection(ByVal path As String)
        'open and connect to database.
        If Not sqlConnection1 Is Nothing Then
            sqlConnection1.Close()
        End If
        Dim ConString As String = "Data Source=" & My.Settings.prevDBFile
        ' Backslash is not an escape in VB strings, so this turns each literal pair of
        ' backslashes, such as the start of a network path, into four.
        ConString = ConString.Replace("\\", "\\\\")
        sqlConnection1 = New SQLiteConnection(ConString)
        sqlConnection1.Open()

    End Sub

    ''' <summary>
    ''' Reconnects and rebuilds the Users grid. It is started by BackgroundWorker1 and also runs straight after
    ''' the add-users dialog. Any exception is shown in a message box, and can leave the grid partly filled.
    ''' </summary>
    Private Sub iniTable()

        openDBConnection(DBLoc)

        Try
            Dim myGrid = SuperGridControl1.PrimaryGrid
            myGrid.ClearAll()
            myGrid.Rows.Clear()
            myGrid.ShowTreeButtons = True
            myGrid.ShowTreeLines = False
            myGrid.ShowRowGridIndex = False

            CType(myGrid.Caption, GridCaption).Text = "Users"

            Dim sqlCE2 As SQLiteCommand

            Dim usersSQLQuery As String = "SELECT UserID, UserName, UserType FROM Users"
            sqlCE2 = New SQLiteCommand
            sqlCE2.CommandText = usersSQLQuery
            sqlCE2.CommandType = CommandType.Text
            sqlCE2.Connection = sqlConnection1
            Dim _FBdata As SQLiteDataReader
            _FBdata = sqlCE2.ExecuteReader()
            ' Each user becomes one top-level row whose cells are UserName and UserType, in that
            ' order; CellValueChanged relies on cell 0 holding the name.
            If _FBdata.HasRows Then
                While _FBdata.Read
                    Dim rowItem() As Object = {_FBdata.GetString(1), _FBdata.GetString(2)}
                    myGrid.Rows.Add(New GridRow(rowItem))
                    Dim row As GridRow = myGrid.Rows.Last

                    ' The UserID kept here is what BeforeExpand, CellValueChanged and the delete
                    ' loop use to find this user's records.
                    row.Tag = _FBdata.GetValue(0)
                    ' An empty child row makes the tree button show up. populatePanels clears it
                    ' and puts the real panels in its place on first expand.
                    row.Rows.Add(New GridRow)
                End While

            End If
            _FBdata.Close()
            sqlCE2.Dispose()
            ' Gives the "User Type" column a drop-down limited to Admin and User.
            Dim sqlComboBox = myGrid.Columns("User Type")

            sqlComboBox.EditorType = GetType(TrueFalseComboBox)
            sqlComboBox.EditorParams = New Object() {adminUserArray}
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Scales an image to the given width and keeps its aspect ratio. For example, a 200x100 image
    ''' with w = 50 gives a ratio of 0.25 and a 50x25 result. An image of zero width gives an
    ''' infinite ratio, and the CInt size conversion then throws.
    ''' </summary>
    Public Function bitmapScaleByWidth(ByVal img As Image, ByVal w As Integer) As Image

        Dim ratio As Single = w / img.Width
        Dim bm1 As New Bitmap(img)
        Dim bm2 As New Bitmap(CInt(bm1.Width * ratio), CInt(bm1.Height * ratio))
        Dim g As Graphics = Graphics.FromImage(bm2)
        ' The source is drawn one pixel wider and taller than the target, so it reaches the last
        ' row and column.
        g.DrawImage(bm1, 0, 0, bm2.Width + 1, bm2.Height + 1)
        g.Dispose()
        bm1.Dispose()
        Return bm2
    End Function

    ''' <summary>
    ''' Decodes image bytes, such as a stored PNG or BMP, into a Bitmap.
    ''' </summary>
    Public Function ByteToImage(ByVal imageBytes As Byte()) As Image
        Dim ms As New MemoryStream(imageBytes, 0, imageBytes.Length)
        ms.Write(imageBytes, 0, imageBytes.Length)
        ' Rewinds the stream, because the Write above leaves the position at the end and the
        ' Bitmap reads from the current position.
        ms.Position = 0
        ' The stream is not disposed; GDI+ needs it to stay open as long as the bitmap is used.
        Dim image As Image = New System.Drawing.Bitmap(ms)
        Return image
    End Function

    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Picks the table and column from the edited panel's caption and column name, then runs one
    ''' parameterised statement on the shared connection. The captions and column names tested here
    ''' must match exactly the ones set in iniTable and populatePanels.
    ''' </summary>
    Private Sub SuperGridControl1_CellValueChanged(sender As Object, e As DevComponents.DotNetBar.SuperGrid.GridCellValueChangedEventArgs) Handles SuperGridControl1.CellValueChanged
        Dim sql As String = ""
        Dim sqlParams As New List(Of SQLiteParameter)

        If TryCast(e.GridCell.GridPanel.Caption, GridCaption).Text = "Users" Then
            ' Cell 0 of a Users row holds the user name. It is compared with the signed-in Windows
            ' account so that nobody can demote themselves.
            Dim sqlComboBox = e.GridCell.GridRow.Cells(0)

            If Environment.UserName = sqlComboBox.Value Then
                If e.GridCell.Value.ToString = "User" Then
                    MessageBox.Show("Sorry, you can not set yourself as a User.",
                        "Error.",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error)
                    ' The cell is put back to Admin, and nothing is written for this row.
                    e.GridCell.Value = "Admin"
                    Exit Sub
                End If
            Else
                ' The row Tag holds the UserID that iniTable set.
                sql = "Update Users SET UserType = @value WHERE userID = @userID"
                sqlParams.Add(New SQLiteParameter("@value", e.GridCell.Value.ToString))
                sqlParams.Add(New SQLiteParameter("@userID", e.GridCell.GridRow.Tag.ToString))
            End If

        ElseIf TryCast(e.GridCell.GridPanel.Caption, GridCaption).Text = "User Settings" Then
            'tabOrentation
            'userID
            'ShowFavTab
            'iconSize
            If e.GridCell.GridColumn.Name = "Tab Orentation" Then
                ' Here the row Tag is the user GUID that populatePanels stored on each settings
                ' row.
                sql = "Update userSettings SET tabOrentation = @value WHERE userID = @userID"
                sqlParams.Add(New SQLiteParameter("@value", e.GridCell.Value.ToString))
                sqlParams.Add(New SQLiteParameter("@userID", e.GridCell.GridRow.Tag.ToString))
            ElseIf e.GridCell.GridColumn.Name = "Icon Size" Then
                sql = "Update userSettings SET iconSize = @value WHERE userID = @userID"
                sqlParams.Add(New SQLiteParameter("@value", e.GridCell.Value.ToString))
                sqlParams.Add(New SQLiteParameter("@userID", e.GridCell.GridRow.Tag.ToString))
            ElseIf e.GridCell.GridColumn.Name = "Show Favourites Tab" Then
                sql = "Update userSettings SET ShowFavTab = @value WHERE userID = @userID"
                sqlParams.Add(New SQLiteParameter("@value", e.GridCell.Value.ToString))
                sqlParams.Add(New SQLiteParameter("@userID", e.GridCell.GridRow.Tag.ToString))
            End If
        ElseIf TryCast(e.GridCell.GridPanel.Caption, GridCaption).Text = "Group Collections" Then
            'groups
            'UserGroupItemsID
            'UserID
            'UserGroupID
            'UserGroupOrder

            'the new value "False" removes the group, any other value adds it.
            If e.GridCell.Value.ToString = "False" Then
                ' The column Tag holds the UserGroupID and the row Tag holds the user. Together
                ' they identify the membership row.
                sql = "DELETE FROM [UserGroupItems] WHERE UserID = @userID AND UserGroupID = @groupID"
                sqlParams.Add(New SQLiteParameter("@userID", e.GridCell.GridRow.Tag.ToString))
                sqlParams.Add(New SQLiteParameter("@groupID", e.GridCell.GridColumn.Tag.ToString))
            Else
                ' Each membership row gets a fresh GUID as its key. New memberships always start
                ' with UserGroupOrder '0'.
                Dim myGuid = Guid.NewGuid()
                Dim guidString = myGuid.ToString
                sql = "INSERT INTO [UserGroupItems] ([UserGroupItemsID],[UserID],[UserGroupID],[UserGroupOrder]) VALUES(@itemID, @userID, @groupID, '0')"
                sqlParams.Add(New SQLiteParameter("@itemID", guidString))
                sqlParams.Add(New SQLiteParameter("@userID", e.GridCell.GridRow.Tag.ToString))
                sqlParams.Add(New SQLiteParameter("@groupID", e.GridCell.GridColumn.Tag.ToString))
            End If
        End If





        ' An empty sql means there is nothing to write, for example an unknown panel or the user's
        ' own row. A failed write is reported in a message box, and the cell keeps its new value.
        Try
            If sql <> "" Then

                Dim cmd = New SQLiteCommand
                cmd.CommandText = sql
                cmd.CommandType = CommandType.Text
                cmd.Connection = sqlConnection1
                cmd.Parameters.AddRange(sqlParams.ToArray)
                cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try

    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        ' Runs iniTable on the UI thread because it touches grid controls. The worker thread only
        ' waits for that call to finish before RunWorkerCompleted fires.
        Me.Invoke(New MethodInvoker(AddressOf iniTable))
    End Sub

    ''' <summary>
    ''' Shows the rebuilt grid and resets the status bar after a load, even if iniTable reported an
    ''' error.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        SuperGridControl1.Visible = True
        LabelItem1.Text = "READY"
        ProgressBarItem1.Visible = False
        ProgressBarItem1.Refresh()
        LabelItem1.Refresh()
        Me.Text = "User Manager : " + DBLoc
        Me.Refresh()
    End Sub

    Private Sub BackgroundWorker2_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted

        LabelItem1.Text = "READY"
        ProgressBarItem1.Visible = False
        ' Switches the bar back to marquee style after the Standard mode used while deleting.
        ProgressBarItem1.ProgressType = DevComponents.DotNetBar.eProgressItemType.Marquee
        ProgressBarItem1.Refresh()
        LabelItem1.Refresh()
        Me.Refresh()


    End Sub

    Private Sub MetroAppButton1_Click(sender As Object, e As EventArgs) Handles MetroAppButton1.Click




    End Sub

    ''' <summary>
    ''' Lets the user pick a database file. If no existing file is chosen, nothing changes.
    ''' </summary>
    Private Sub LabelItem2_Click(sender As Object, e As EventArgs) Handles LabelItem2.Click


        OpenFileDialog1.ShowDialog()
        If File.Exists(OpenFileDialog1.FileName) Then
            ' The setting is saved before loading because openDBConnection reads the path from the
            ' setting, not from DBLoc.
            My.Settings.prevDBFile = OpenFileDialog1.FileName
            My.Settings.Save()
            DBLoc = OpenFileDialog1.FileName
            Dim myGrid = SuperGridControl1.PrimaryGrid
            myGrid.Rows.Clear()
            SuperGridControl1.Visible = False
            LabelItem1.Text = "FETCHING DATA"
            ProgressBarItem1.Visible = True
            Me.Refresh()
            ' Starting while BackgroundWorker1 is still busy throws InvalidOperationException.
            BackgroundWorker1.RunWorkerAsync()
        End If
    End Sub

    Private Sub MetroShell1_HelpButtonClick(sender As Object, e As EventArgs) Handles MetroShell1.HelpButtonClick
        Process.Start("http://www.familybrowser-help.example/Family_Browser:User_Guide#User_Manager_Pro")
    End Sub

    ''' <summary>
    ''' Builds a user's detail panels each time the row expands. Any error is swallowed, so the row
    ''' opens with whatever panels were built before the failure.
    ''' </summary>
    Private Sub SuperGridControl1_BeforeExpand(sender As Object, e As GridBeforeExpandEventArgs) Handles SuperGridControl1.BeforeExpand
        Try
            populatePanels(e.GridContainer.Tag.ToString, e.GridContainer)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the child panels of one user row. The "User Settings" panel is added only when
    ''' userSettings has rows for this user. The "Group Collections" panel is added only when at
    ''' least one group exists.
    ''' </summary>
    Private Sub populatePanels(ByVal userguid As String, ByVal row As GridContainer)

        ' Removes the placeholder row from iniTable, or the panels from an earlier expand, so
        ' repeated expands do not pile up duplicates.
        row.Rows.Clear()
        Dim sqlCE2 As SQLiteCommand
        Dim userSettingsSQLQuery As String = "SELECT tabOrentation, iconSize, ShowFavTab FROM userSettings WHERE UserID = @userID"
        sqlCE2 = New SQLiteCommand
        sqlCE2.CommandText = userSettingsSQLQuery
        sqlCE2.CommandType = CommandType.Text
        sqlCE2.Connection = sqlConnection1
        sqlCE2.Parameters.AddWithValue("@userID", userguid)
        Dim _FBdata As SQLiteDataReader
        _FBdata = sqlCE2.ExecuteReader()
        If _FBdata.HasRows Then
            Dim rowPanel As GridRow = row

            Dim Parent1 = New GridPanel()
            Parent1.ShowTreeButtons = False
            Parent1.ShowTreeLines = True
            Parent1.ShowRowGridIndex = False
            Parent1.Caption = New GridCaption()
            CType(Parent1.Caption, GridCaption).Text = "User Settings"
            Parent1.DefaultVisualStyles.CaptionStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.TopLeft

            ' The column names given here are the ones CellValueChanged tests to choose which
            ' userSettings field to update.
            Dim primaryColumn As New GridColumn("Tab Orentation")
            primaryColumn.EditorType = GetType(TrueFalseComboBox)
            primaryColumn.EditorParams = New Object() {leftRightArray}
            primaryColumn.AutoSizeMode = ColumnAutoSizeMode.Fill
            primaryColumn.ResizeMode = ColumnResizeMode.AutoSize
            primaryColumn.AllowEdit = True
            Parent1.Columns.Add(primaryColumn)

            Dim primaryColumn1 = New GridColumn("Icon Size")
            primaryColumn1.AutoSizeMode = ColumnAutoSizeMode.Fill
            primaryColumn1.ResizeMode = ColumnResizeMode.AutoSize
            primaryColumn1.AllowEdit = True
            Parent1.Columns.Add(primaryColumn1)

            Dim primaryColumn2 = New GridColumn("Show Favourites Tab")
            primaryColumn2.EditorType = GetType(TrueFalseComboBox)
            primaryColumn2.EditorParams = New Object() {trueFalseArray}
            primaryColumn2.AutoSizeMode = ColumnAutoSizeMode.Fill
            primaryColumn2.ResizeMode = ColumnResizeMode.AutoSize
            primaryColumn2.AllowEdit = True
            Parent1.Columns.Add(primaryColumn2)

            While _FBdata.Read
                ' All three settings are read with GetString, so each stored value must be text.
                Dim rowItem() As Object = {_FBdata.GetString(0), _FBdata.GetString(1), _FBdata.GetString(2)}
                Parent1.Rows.Add(New GridRow(rowItem))
                Dim row1 As GridRow = Parent1.Rows.Last
                ' Every settings row carries the user GUID, which is the WHERE key for updates.
                row1.Tag = userguid
            End While

            rowPanel.Rows.Add(Parent1)
        End If
        _FBdata.Close()
        sqlCE2.Dispose()

        'Second Table
        Dim userSettingsQuerySQLQuery As String = "SELECT UserGroupID, UserGroupName FROM UserGroups"
        sqlCE2 = New SQLiteCommand
        sqlCE2.CommandText = userSettingsQuerySQLQuery
        sqlCE2.CommandType = CommandType.Text
        sqlCE2.Connection = sqlConnection1
        _FBdata = sqlCE2.ExecuteReader()

        If _FBdata.HasRows Then
            Dim rowPanel As GridRow = row
            Dim group1 = New GridPanel()
            group1.ShowTreeButtons = True
            group1.ShowTreeLines = True
            group1.ShowRowGridIndex = False
            group1.Caption = New GridCaption()
            CType(group1.Caption, GridCaption).Text = "Group Collections"
            group1.DefaultVisualStyles.CaptionStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleLeft

            ' settings collects one "True" or "False" per group, in the same order the columns are
            ' added. For example, with groups A and B and the user only in B, it ends up as False,
            ' True.
            Dim groupGuid As String = ""
            Dim settings As New List(Of String)
            While _FBdata.Read
                ' Each group becomes a column headed by its UserGroupName.
                Dim primaryColumn = New GridColumn(_FBdata.GetString(1))
                primaryColumn.AutoSizeMode = ColumnAutoSizeMode.Fill
                primaryColumn.ResizeMode = ColumnResizeMode.AutoSize
                primaryColumn.EditorType = GetType(TrueFalseComboBox)
                primaryColumn.EditorParams = New Object() {trueFalseArray}
                ' The UserGroupID in the column Tag tells CellValueChanged which group a changed
                ' cell belongs to.
                primaryColumn.Tag = _FBdata.GetString(0)
                primaryColumn.AllowEdit = True
                Dim val = group1.Columns.Add(primaryColumn)


                ' A second reader is opened on the same connection while the group reader is still
                ' open, one lookup per group.
                Dim sql As String = "SELECT UserGroupItemsID FROM UserGroupItems Where UserID = @userID AND UserGroupID = @groupID"
                Dim sqlCE2user = New SQLiteCommand
                sqlCE2user.CommandText = sql
                sqlCE2user.CommandType = CommandType.Text
                sqlCE2user.Connection = sqlConnection1
                sqlCE2user.Parameters.AddWithValue("@userID", userguid)
                sqlCE2user.Parameters.AddWithValue("@groupID", _FBdata.GetString(0))
                Dim _FBDataUG As SQLiteDataReader = sqlCE2user.ExecuteReader()
                ' Any matching UserGroupItems row counts as membership; how many match does not
                ' matter.
                If _FBDataUG.HasRows Then
                    'checked
                    settings.Add("True")
                Else
                    'not checked
                    settings.Add("False")
                End If
                _FBDataUG.Close()
                sqlCE2user.Dispose()

            End While
            rowPanel.Rows.Add(group1)
            ' The panel holds a single row, one cell per group, showing this user's membership.
            group1.Rows.Add(New GridRow(settings))

            Dim row1 As GridRow = group1.Rows.Last
            row1.Tag = userguid

        End If
        _FBdata.Close()
        sqlCE2.Dispose()

    End Sub

    ''' <summary>
    ''' Starts deleting the selected users on BackgroundWorker2 and sets up a percentage progress
    ''' bar.
    ''' </summary>
    Private Sub ButtonX3_Click(sender As Object, e As EventArgs) Handles ButtonX3.Click
        ProgressBarItem1.Visible = True
        ProgressBarItem1.ProgressType = DevComponents.DotNetBar.eProgressItemType.Standard
        ProgressBarItem1.Refresh()
        LabelItem1.Text = "REMOVING USERS"
        Me.Refresh()
        BackgroundWorker2.RunWorkerAsync()
    End Sub

    Private Sub removeUserInfo(ByVal str As String, ByVal paramValue As String)
        Dim cmd = New SQLiteCommand
        cmd.CommandText = str
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1
        cmd.Parameters.AddWithValue("@value", paramValue)
        cmd.ExecuteNonQuery()
    End Sub


    ''' <summary>
    ''' If called off the UI thread, it calls itself again through Invoke, so the whole delete loop
    ''' runs on the UI thread where the grid can be read.
    ''' </summary>
    Private Sub BackgroundWorker2_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(Sub() BackgroundWorker2_DoWork(sender, e)))
            Exit Sub
        End If
        ' Only selected rows in the top-level Users panel are deleted; rows selected inside
        ' expanded panels are skipped.
        If SuperGridControl1.GetSelectedRows.Count > 0 Then
            Dim total = SuperGridControl1.GetSelectedRows.Count
            Dim Current = 0
            Dim grid = SuperGridControl1.PrimaryGrid
            ' Collapses every expanded user before going through the selection.
            grid.CollapseAll()
            For Each Row As GridElement In SuperGridControl1.GetSelectedRows()
                If CType(Row.Parent.GridPanel.Caption, GridCaption).Text = "Users" Then

                    Dim userName As String = ""

                    Try

                        ' The name is read before the Users row is deleted, because the
                        ' Favourites, Rating, SearchData and Tags tables are keyed by UserName,
                        ' not UserID.
                        Dim userSettingsSelectedUserQuerySQLQuery As String = "SELECT UserName FROM Users WHERE UserID = @userID"
                        Dim sqlCE2user As New SQLiteCommand
                        sqlCE2user.CommandText = userSettingsSelectedUserQuerySQLQuery
                        sqlCE2user.CommandType = CommandType.Text
                        sqlCE2user.Connection = sqlConnection1
                        sqlCE2user.Parameters.AddWithValue("@userID", Row.Tag.ToString)
                        Dim _FBDataUG As SQLiteDataReader = sqlCE2user.ExecuteReader()
                        If _FBDataUG.HasRows Then
                            While _FBDataUG.Read
                                userName = _FBDataUG.GetString(0)
                            End While
                        End If
                        _FBDataUG.Close()
                        sqlCE2user.Dispose()

                        ' Deletes the user and everything linked to them, by UserID or by the name
                        ' read above.
                        removeUserInfo("DELETE FROM [Users] WHERE UserID = @value", Row.Tag.ToString)
                        removeUserInfo("DELETE FROM [Activity] WHERE UserID = @value", Row.Tag.ToString)
                        removeUserInfo("DELETE FROM [Favourites] WHERE UserName = @value", userName)
                        removeUserInfo("DELETE FROM [Rating] WHERE UserName = @value", userName)
                        removeUserInfo("DELETE FROM [SearchData] WHERE UserName = @value", userName)
                        removeUserInfo("DELETE FROM [Tags] WHERE UserName = @value", userName)
                        removeUserInfo("DELETE FROM [UserGroupItems] WHERE UserID = @value", Row.Tag.ToString)
                        removeUserInfo("DELETE FROM [userSettings] WHERE UserID = @value", Row.Tag.ToString)
                        Current += 1
                        ' Progress is worked out as a share of the selected rows. With 3 selected,
                        ' the second removal gives 2/3*100 = 66.67, which becomes 67 when passed
                        ' as an Integer.
                        perComplete = ((Current / total) * 100)
                        BackgroundWorker2.ReportProgress(perComplete)
                        ' The row is hidden, not removed, so it stays in the grid's collection
                        ' until the next reload.
                        Row.Visible = False
                    Catch c As Exception
                        ' A user whose deletion fails is hidden as well once its error is shown,
                        ' and the counter is not advanced for it.
                        Row.Visible = False
                        MsgBox(c.Message.ToString)
                    End Try
                End If
            Next
        Else
            MsgBox("No users Selected")
        End If
    End Sub

    ''' <summary>
    ''' Shows each reported percentage both as the bar's value and as its text.
    ''' </summary>
    Private Sub BackgroundWorker2_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker2.ProgressChanged

        ProgressBarItem1.Visible = True
        ProgressBarItem1.ProgressType = DevComponents.DotNetBar.eProgressItemType.Standard
        ProgressBarItem1.Value = e.ProgressPercentage
        ProgressBarItem1.Text = e.ProgressPercentage.ToString + "%"
        ProgressBarItem1.Refresh()
    End Sub

    ''' <summary>
    ''' Offers the domain accounts that are not yet in Users to the add-users dialog and rebuilds
    ''' the grid once the dialog closes.
    ''' </summary>
    Private Sub ButtonX4_Click(sender As Object, e As EventArgs) Handles ButtonX4.Click

        Dim userArray As List(Of String) = getEnvironmentName()

        Dim myEnvironUser As New frm_EnvironUsers
        myEnvironUser.userLst = userArray
        ' The dialog uses this form's open connection. iniTable then closes it and opens a new
        ' one.
        myEnvironUser.sqlConnection1 = sqlConnection1
        myEnvironUser.ShowDialog()
        iniTable()


    End Sub

    ''' <summary>
    ''' Lists the Windows accounts in the current user's domain, using the Win32_UserAccount WMI
    ''' class, and leaves out names already in Users. A failing WMI query returns whatever was
    ''' gathered before the failure, which may be nothing.
    ''' </summary>
    Private Function getEnvironmentName() As List(Of String)
        Dim dom = Environment.UserDomainName.ToString
        Dim lst As New List(Of String)

        Try
            ' Backslashes and single quotes in the domain name are escaped, so it can sit inside
            ' the quoted WQL string literal.
            Dim query As New SelectQuery("Win32_UserAccount", "Domain='" & dom.Replace("\", "\\").Replace("'", "\'") & "'")
            Dim searcher As New ManagementObjectSearcher(query)
            For Each user As ManagementBaseObject In searcher.Get
                ' Only the yes/no answer is used here; the UserID output is thrown away.
                If Not doesUserExistInDB(user("Name"), "") Then
                    lst.Add(user("Name"))
                End If
            Next
        Catch ex As Exception
            'do nothing
        End Try
        Return lst
    End Function


    ''' <summary>
    ''' Returns every UserName in the Users table, in the order the reader gives them.
    ''' </summary>
    Private Function getUserName() As List(Of String)
        Dim sql As String = "SELECT UserName FROM Users"
        Dim sqlCE2user = New SQLiteCommand
        sqlCE2user.CommandText = sql
        sqlCE2user.CommandType = CommandType.Text
        sqlCE2user.Connection = sqlConnection1
        Dim _FBData As SQLiteDataReader = sqlCE2user.ExecuteReader()
        Dim lst As New List(Of String)
        If _FBData.HasRows Then
            While _FBData.Read
                lst.Add(_FBData.GetString(0))
            End While
        End If
        Return lst
    End Function


    ''' <summary>
    ''' Looks up a user by exact name. When a match is found, userID is set to its UserID; with
    ''' duplicate names, the last row read wins. When there is no match, userID is left as it was.
    ''' </summary>
    Public Function doesUserExistInDB(ByVal name As String, ByRef userID As String) As Boolean
        'Returns true if We have found the user in the table.

        Dim userSettingsFindUserQuerySQLQuery As String = "SELECT UserName, UserID FROM Users WHERE  UserName = @name"
        Dim sqlCE2user As New SQLiteCommand
        sqlCE2user.CommandText = userSettingsFindUserQuerySQLQuery
        sqlCE2user.CommandType = CommandType.Text
        sqlCE2user.Connection = sqlConnection1
        sqlCE2user.Parameters.AddWithValue("@name", name)
        Dim _FBData As SQLiteDataReader = sqlCE2user.ExecuteReader()
        If _FBData.HasRows Then
            While _FBData.Read
                userID = _FBData.GetString(1)
            End While
            _FBData.Close()
            Return True
        Else
            _FBData.Close()
            Return False
        End If

    End Function

    ''' <summary>
    ''' Drop-down cell editor whose items come from the array passed in EditorParams. It is used for
    ''' Admin/User and Left/Right as well as True/False.
    ''' </summary>
    Friend Class TrueFalseComboBox
        Inherits GridComboBoxExEditControl
        ''' <summary>
        ''' The grid builds the editor from the column's EditorParams, so orderArray is one of the
        ''' option arrays held in the form's fields.
        ''' </summary>
        Public Sub New(ByVal orderArray As IEnumerable)
            DataSource = orderArray
        End Sub

    End Class


End Class
