' Keeps a SQLite Family index in step with family (.rfa) files on disk and lets the user re-index
' chosen families. A background status check walks the family rows, compares each file's
' last-write time with the stored FamilyDate, and flags changed ones through
' markIndexedFamInvalid. When that check ends, a second worker runs one of three tree-update
' routines, chosen by searchTabSelected, which the tab-changing handler sets before starting it.
' Checked nodes in the out-of-sync and not-indexed trees are re-mined by dataMineFamily, after any
' old type and parameter rows of out-of-sync families are deleted. The super grid builds nested
' panels of type names and then parameters each time a row expands.
Imports System.ComponentModel
Imports System.Data.SQLite
Imports System.IO
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.SuperGrid.Style

Partial Public Class FBManUC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores a family's preview as a binary blob, and that file's last-write time, in the Family
    ''' row keyed by FAMguid, using two UPDATE commands on the shared sqlConnection1. The image
    ''' update runs first, so if reading the file or that update throws, ImageDate is left as it
    ''' was. The image file must exist, because the stream is opened with FileMode.Open.
    ''' </summary>
    Private Sub updateFamilyImage(ByVal FAMguid As String, ByVal fi As FileInfo)
        Dim sqlLitecmd As SQLiteCommand
        Dim imgPath As String = ""


        ' The capture file in My Documents is used as it stands. Any other family takes its
        ' preview from an Images folder beside the .rfa with the same base name. For example,
        ' C:\Lib\Door.rfa maps to C:\Lib\Images\Door.jpg. This is an exact, case-sensitive string
        ' match on the full path, both as FileInfo gives it.
        If fi.FullName = New FileInfo(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\fb_Capture.jpg").FullName Then
            imgPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\fb_Capture.jpg"
        Else
            imgPath = fi.DirectoryName & "\Images\" & fi.Name.Replace(".rfa", ".jpg")
        End If


        Dim qrystring As String = "Update Family SET Image = (@0) WHERE FamilyID = @1"
        sqlLitecmd = New SQLiteCommand
        Dim img As Image = Nothing
        ' The stream opens before the Try, so a missing file throws before anything needs cleanup.
        ' Image.FromStream needs its stream open for as long as the image is used, so ConvertImage
        ' must run before Finally closes the stream. The image and stream are released whether or
        ' not conversion succeeds.
        Dim fs As New FileStream(imgPath, FileMode.Open, FileAccess.Read)
        Try
            img = Image.FromStream(fs)
            ' Typing the parameter as Binary stores the byte array from ConvertImage as a BLOB.
            Dim bits As New SQLiteParameter("@0", DbType.Binary) With {
                    .Value = ConvertImage(img)
                }
            sqlLitecmd.Parameters.Add(bits)
            sqlLitecmd.Parameters.AddWithValue("@1", FAMguid)
        Finally
            If img IsNot Nothing Then img.Dispose()
            fs.Close()
        End Try

        sqlLitecmd.CommandText = qrystring
        sqlLitecmd.CommandType = CommandType.Text
        sqlLitecmd.Connection = sqlConnection1
        sqlLitecmd.ExecuteNonQuery()

        ' ImageDate is stored as LastWriteTime.ToString, the same text form the status check
        ' compares against. Both sides must be formatted in the same culture for a refreshed image
        ' to read as current.
        Dim FamImg As New FileInfo(imgPath)

        qrystring = "Update Family SET ImageDate = @0 WHERE FamilyID = @1"

        sqlLitecmd = New SQLiteCommand
        sqlLitecmd.Parameters.AddWithValue("@0", FamImg.LastWriteTime.ToString)
        sqlLitecmd.Parameters.AddWithValue("@1", FAMguid)
        sqlLitecmd.CommandText = qrystring
        sqlLitecmd.CommandType = CommandType.Text
        sqlLitecmd.Connection = sqlConnection1
        sqlLitecmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Runs on the worker thread but reads through the shared sqlConnection1. The outer Catch
    ''' swallows every exception, so a failure ends the scan silently and RunWorkerCompleted still
    ''' fires and starts the tree worker.
    ''' </summary>
    Private Sub BKWker_CheckFamStatus_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BKWker_CheckFamStatus.DoWork
        Try
            Dim qrystring As String = ""
            ' Rows whose Status is NULL or 'Invalid' are not rechecked, so families already
            ' flagged drop out of this scan.
            qrystring = "SELECT FamilyID, FamilyPath, FamilyDate, Image, ImageDate FROM Family WHERE Status IS NOT NULL AND Status <> 'Invalid'"

            Dim sqlLitecmd As SQLiteCommand
            sqlLitecmd = New SQLiteCommand

            sqlLitecmd.CommandText = qrystring
            sqlLitecmd.CommandType = CommandType.Text
            sqlLitecmd.Connection = sqlConnection1
            Using SqlReader As SQLiteDataReader = sqlLitecmd.ExecuteReader

                If SqlReader.HasRows = True Then
                    While SqlReader.Read()
                        ' Cancellation is checked once per row. Setting e.Cancel is what lets
                        ' RunWorkerCompleted see Cancelled as True.
                        If Me.BKWker_CheckFamStatus.CancellationPending Then
                            e.Cancel = True
                            Exit While
                        End If

                        ' Only paths ending in .rfa, in any letter case, are checked. A NULL
                        ' FamilyPath makes GetString throw, and the outer Catch then ends the
                        ' whole scan.
                        If SqlReader.GetString(1).ToLower.EndsWith(".rfa") Then
                            Dim fi As New FileInfo(SqlReader.GetString(1))

                            ' validatingFamFileName is a field shared with the ProgressChanged
                            ' handler on the UI thread. That handler shows whatever name the field
                            ' holds when it runs.
                            validatingFamFileName = fi.Name
                            BKWker_CheckFamStatus.ReportProgress(0)
                            Try

                                ' The comparison is between text forms, so FamilyDate must have
                                ' been saved as LastWriteTime.ToString. For example, a file saved
                                ' again after indexing gives a different string and is marked
                                ' invalid. For a file that no longer exists, LastWriteTime returns
                                ' a fixed 1601 date rather than throwing, so the row is also
                                ' marked invalid. The inner Catch keeps one bad row, such as a
                                ' NULL FamilyDate, from stopping the scan.
                                If fi.LastWriteTime.ToString <> SqlReader.GetString(2) Then
                                    markIndexedFamInvalid(SqlReader.GetString(0))
                                End If

                            Catch ex As Exception

                            End Try

                            ' A changed image only raises progress code 1, which the label shows
                            ' as an image update; this worker never calls updateFamilyImage
                            ' itself. GetValue(4).ToString turns a NULL ImageDate into an empty
                            ' string, so an existing jpg whose family has no stored ImageDate is
                            ' always reported.
                            If File.Exists(fi.DirectoryName & "\Images\" & fi.Name.Replace(".rfa", ".jpg")) Then
                                Dim FamImg As New FileInfo(fi.DirectoryName & "\Images\" & fi.Name.Replace(".rfa", ".jpg"))
                                If FamImg.LastWriteTime.ToString <> SqlReader.GetValue(4).ToString Then
                                    validatingFamFileName = fi.Name
                                    BKWker_CheckFamStatus.ReportProgress(1)
                                End If

                            End If


                        End If

                    End While
                End If
            End Using


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Node Tag holds the family GUID and Text holds the full path, the pair later read back for
    ''' indexing. A missing file gives a disabled node. No checkbox is shown in this tree, so
    ''' in-sync families cannot be picked for indexing.
    ''' </summary>
    Private Sub populateInSyncFamTree(ByVal famGuid As String, famPath As String, FamIcon As Image)

        Dim n As Node
        With advTree_IndexedFamilies
            n = New Node
            n.Tag = famGuid
            n.Image = FamIcon
            n.Text = famPath

            Dim Finfo As New FileInfo(famPath)

            If File.Exists(Finfo.FullName) = False Then
                n.Enabled = False
            End If

            .Nodes.Add(n)
        End With

    End Sub
    ''' <summary>
    ''' Same node layout as the in-sync tree, but existing files get a checkbox. Disabled nodes for
    ''' missing files have none and are skipped by the select-all button.
    ''' </summary>
    Private Sub populateOutSyncFamTree(ByVal famGuid As String, famPath As String, FamIcon As Image)
        Dim n As Node
        With advTree_InvalidFamilies
            n = New Node
            n.Tag = famGuid
            n.Image = FamIcon
            n.Text = famPath
            Dim Finfo As New FileInfo(famPath)

            If File.Exists(Finfo.FullName) = False Then
                n.Enabled = False
            Else
                n.CheckBoxVisible = True
            End If

            .Nodes.Add(n)
        End With

    End Sub
    ''' <summary>
    ''' Same as the out-of-sync tree, for families not yet in the index. Only nodes with a checkbox
    ''' can be checked and then mined.
    ''' </summary>
    Private Sub populateUnIndexedFamTree(ByVal famGuid As String, famPath As String, FamIcon As Image)

        Dim n As Node
        With advTree_InIndexedFamilies
            n = New Node
            n.Tag = famGuid
            n.Image = FamIcon
            n.Text = famPath

            Dim Finfo As New FileInfo(famPath)

            If File.Exists(Finfo.FullName) = False Then
                n.Enabled = False
            Else
                n.CheckBoxVisible = True
            End If

            .Nodes.Add(n)
        End With
    End Sub

    ''' <summary>
    ''' Completion always chains into the tree worker unless it is already busy, so the tree refresh
    ''' follows the check even after a cancel or a swallowed error. The label is hidden here because
    ''' only ProgressChanged makes it visible.
    ''' </summary>
    Private Sub BKWker_CheckFamStatus_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BKWker_CheckFamStatus.RunWorkerCompleted
        If e.Cancelled = True Then
            Logger("Cancelled backgroundworker sucessfully")
        End If
        Lbl_ProgressReport_Line_One.Visible = False


        If BKWker_UpdateSearchCtrl.IsBusy <> True Then
            ' Start the asynchronous operation.
            BKWker_UpdateSearchCtrl.RunWorkerAsync()
        End If
    End Sub
    ''' <summary>
    ''' The progress value is used as a code, not a percentage: 0 means validating, and any other
    ''' value means an image update.
    ''' </summary>
    Private Sub BKWker_CheckFamStatus_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BKWker_CheckFamStatus.ProgressChanged
        If e.ProgressPercentage = 0 Then
            Lbl_ProgressReport_Line_One.Text = "Validating Family -> " & validatingFamFileName
            Lbl_ProgressReport_Line_One.Visible = True
        Else
            Lbl_ProgressReport_Line_One.Text = "Updating Family Image -> " & validatingFamFileName
            Lbl_ProgressReport_Line_One.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Re-indexes checked families on the UI thread. isDBModified is set first, even when nothing
    ''' is checked. For out-of-sync families, the FamilyTypes and Parameters rows are deleted before
    ''' dataMineFamily runs, so no rows from the earlier index remain for that GUID. No transaction
    ''' wraps the deletes and the mining in this method. Out-of-sync nodes stay in their tree; only
    ''' not-indexed nodes are removed afterwards.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        isDBModified = True
        Dim rmvNode As New List(Of Node)
        Dim Finfo As FileInfo = Nothing

        Dim famGUID As String = ""
        Dim qrystring As String
        Dim sqlLitecmd As SQLiteCommand
        Dim n As Node

        For Each n In advTree_InvalidFamilies.Nodes
            If n.Checked Then
                Finfo = New FileInfo(n.Text)
                famGUID = n.Tag
                qrystring = "DELETE FROM [FamilyTypes] WHERE FamilyID = @0"

                sqlLitecmd = New SQLiteCommand
                sqlLitecmd.Parameters.AddWithValue("@0", famGUID)
                sqlLitecmd.CommandText = qrystring
                sqlLitecmd.CommandType = CommandType.Text
                sqlLitecmd.Connection = sqlConnection1
                sqlLitecmd.ExecuteNonQuery()

                qrystring = "DELETE FROM [Parameters] WHERE FamilyID = @0"

                sqlLitecmd = New SQLiteCommand
                sqlLitecmd.Parameters.AddWithValue("@0", famGUID)
                sqlLitecmd.CommandText = qrystring
                sqlLitecmd.CommandType = CommandType.Text
                sqlLitecmd.Connection = sqlConnection1
                sqlLitecmd.ExecuteNonQuery()

                dataMineFamily(Finfo, famGUID)
            End If
        Next

        ' Checked nodes are gathered in rmvNode and removed after the loop, because removing from
        ' Nodes during For Each would break the enumeration.
        For Each n In advTree_InIndexedFamilies.Nodes
            If n.Checked Then
                rmvNode.Add(n)
                Finfo = New FileInfo(n.Text)
                famGUID = n.Tag
                dataMineFamily(Finfo, famGUID)
            End If
        Next

        For Each n In rmvNode
            advTree_InIndexedFamilies.Nodes.Remove(n)
        Next

    End Sub


    ''' <summary>
    ''' Checks every enabled node in the out-of-sync tree and leaves disabled ones (missing files)
    ''' unchecked. Each check fires AfterCheck, which refreshes the button count.
    ''' </summary>
    Private Sub Button4_Click_1(sender As Object, e As EventArgs) Handles Button4.Click
        Dim n As Node
        For Each n In advTree_InvalidFamilies.Nodes
            If n.Enabled Then
                n.Checked = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every node, disabled ones included.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim n As Node
        For Each n In advTree_InvalidFamilies.Nodes
            n.Checked = False
        Next
    End Sub


    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim n As Node
        For Each n In advTree_InIndexedFamilies.Nodes
            If n.Enabled Then
                n.Checked = True
            End If
        Next
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim n As Node
        For Each n In advTree_InIndexedFamilies.Nodes
            n.Checked = False
        Next
    End Sub

    ''' <summary>
    ''' Both AfterCheck handlers count checked nodes across both trees, so Button3 shows the
    ''' combined total. For example, 2 out-of-sync and 3 not-indexed nodes checked gives "(5)".
    ''' </summary>
    Private Sub advTree_InvalidFamilies_AfterCheck(sender As Object, e As AdvTreeCellEventArgs) Handles advTree_InvalidFamilies.AfterCheck
        Dim checkedCtr As Integer = 0
        Dim n As Node
        For Each n In advTree_InIndexedFamilies.Nodes
            If n.Checked Then
                checkedCtr += 1
            End If

        Next
        Dim nn As Node
        For Each nn In advTree_InvalidFamilies.Nodes
            If nn.Checked Then
                checkedCtr += 1
            End If

        Next
        Button3.Text = "Index Selected Families (" & checkedCtr.ToString & ")"

    End Sub
    Private Sub advTree_InIndexedFamilies_AfterCheck(sender As Object, e As AdvTreeCellEventArgs) Handles advTree_InIndexedFamilies.AfterCheck
        Dim checkedCtr As Integer = 0
        Dim n As Node
        For Each n In advTree_InIndexedFamilies.Nodes
            If n.Checked Then
                checkedCtr += 1
            End If

        Next
        Dim nn As Node
        For Each nn In advTree_InvalidFamilies.Nodes
            If nn.Checked Then
                checkedCtr += 1
            End If

        Next

        Button3.Text = "Index Selected Families (" & checkedCtr.ToString & ")"
    End Sub

    ''' <summary>
    ''' Starts the tree worker only when the target tree has no nodes. It does not set
    ''' searchTabSelected, so the worker uses the value left by SelectedTabChanging. Tabs are
    ''' matched by caption prefix in order: "Un Synchronized Families (4)" fails the first test and
    ''' matches the second, and the count suffix does not affect the match.
    ''' </summary>
    Private Sub SuperTabControl2_SelectedTabChanged(sender As Object, e As SuperTabStripSelectedTabChangedEventArgs)

        If e.NewValue.Text.StartsWith("Synchronized Families") Then

            If advTree_IndexedFamilies.Nodes.Count = 0 Then
                If BKWker_UpdateSearchCtrl.IsBusy Then
                    e.Cancel = True
                End If
                BKWker_UpdateSearchCtrl.RunWorkerAsync()
            End If

        ElseIf e.NewValue.Text.StartsWith("Un Synchronized Families") Then

            If advTree_InvalidFamilies.Nodes.Count = 0 Then
                If BKWker_UpdateSearchCtrl.IsBusy Then
                    e.Cancel = True
                End If
                BKWker_UpdateSearchCtrl.RunWorkerAsync()
            End If

        ElseIf e.NewValue.Text.StartsWith("Families Not Indexed") Then

            If advTree_InIndexedFamilies.Nodes.Count = 0 Then
                If BKWker_UpdateSearchCtrl.IsBusy Then
                    e.Cancel = True
                End If
                BKWker_UpdateSearchCtrl.RunWorkerAsync()
            End If

        End If

    End Sub


    ''' <summary>
    ''' Picks the refresh routine by searchTabSelected; any value other than 1 to 3 does nothing.
    ''' </summary>
    Private Sub BKWker_UpdateSearchCtrl_DoWork(sender As Object, e As DoWorkEventArgs) Handles BKWker_UpdateSearchCtrl.DoWork
        If searchTabSelected = 1 Then
            updateSearchDBTree1()
        ElseIf searchTabSelected = 2 Then
            updateSearchDBTree2()
        ElseIf searchTabSelected = 3 Then
            updateSearchDBTree3()
        End If
    End Sub

    ''' <summary>
    ''' Reads the shared validatingFamFileName field; the progress value itself is ignored.
    ''' </summary>
    Private Sub BKWker_UpdateSearchCtrl_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BKWker_UpdateSearchCtrl.ProgressChanged
        Me.Label5.Text = "Adding Family -> " & validatingFamFileName
    End Sub

    ''' <summary>
    ''' Writes the node count into the caption of the selected tab, by index 0, 1 or 2. The captions
    ''' keep their prefixes, so the StartsWith tests in the tab handlers still match.
    ''' </summary>
    Private Sub BKWker_UpdateSearchCtrl_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BKWker_UpdateSearchCtrl.RunWorkerCompleted
        Me.Label5.Text = ""

        If SuperTabControl2.SelectedTabIndex = 0 Then
            Me.SuperTabItem9.Text = "Synchronized Families (" & Me.advTree_IndexedFamilies.Nodes.Count.ToString & ")"

        ElseIf SuperTabControl2.SelectedTabIndex = 1 Then
            Me.tab.Text = "Un Synchronized Families (" & Me.advTree_InvalidFamilies.Nodes.Count.ToString & ")"

        ElseIf SuperTabControl2.SelectedTabIndex = 2 Then
            Me.SuperTabItem11.Text = "Families Not Indexed (" & Me.advTree_InIndexedFamilies.Nodes.Count.ToString & ")"

        End If
    End Sub


    ''' <summary>
    ''' Runs before the switch happens. While the tree worker is busy the switch is refused, so the
    ''' user stays on the current tab until the refresh ends. Otherwise searchTabSelected is set
    ''' before RunWorkerAsync, which is the order DoWork needs to read the new value.
    ''' </summary>
    Private Sub SuperTabControl2_SelectedTabChanging(sender As Object, e As SuperTabStripSelectedTabChangingEventArgs) Handles SuperTabControl2.SelectedTabChanging

        If e.NewValue.Text.StartsWith("Synchronized Families") Then

            If BKWker_UpdateSearchCtrl.IsBusy Then
                e.Cancel = True
            Else
                searchTabSelected = 1
                BKWker_UpdateSearchCtrl.RunWorkerAsync()
            End If

        ElseIf e.NewValue.Text.StartsWith("Un Synchronized Families") Then
            If BKWker_UpdateSearchCtrl.IsBusy Then
                e.Cancel = True
            Else
                searchTabSelected = 2
                BKWker_UpdateSearchCtrl.RunWorkerAsync()
            End If

        ElseIf e.NewValue.Text.StartsWith("Families Not Indexed") Then
            If BKWker_UpdateSearchCtrl.IsBusy Then
                e.Cancel = True
            Else
                searchTabSelected = 3
                BKWker_UpdateSearchCtrl.RunWorkerAsync()
            End If

        End If

    End Sub


    ''' <summary>
    ''' Background form of the Button3 indexing: the same deletes and dataMineFamily calls, plus a
    ''' progress report per family. It does not set isDBModified or remove nodes from the
    ''' not-indexed tree. Tree nodes are read from the worker thread.
    ''' </summary>
    Private Sub BKWKer_IndexSelected_DoWork(sender As Object, e As DoWorkEventArgs) Handles BKWKer_IndexSelected.DoWork
        Dim Finfo As FileInfo = Nothing

        Dim famGUID As String = ""
        Dim qrystring As String
        Dim sqlLitecmd As SQLiteCommand
        Dim n As Node

        For Each n In advTree_InvalidFamilies.Nodes
            If n.Checked Then
                Finfo = New FileInfo(n.Text)
                famGUID = n.Tag
                qrystring = "DELETE FROM [FamilyTypes] WHERE FamilyID = @0"

                sqlLitecmd = New SQLiteCommand
                sqlLitecmd.Parameters.AddWithValue("@0", famGUID)
                sqlLitecmd.CommandText = qrystring
                sqlLitecmd.CommandType = CommandType.Text
                sqlLitecmd.Connection = sqlConnection1
                sqlLitecmd.ExecuteNonQuery()

                qrystring = "DELETE FROM [Parameters] WHERE FamilyID = @0"

                sqlLitecmd = New SQLiteCommand
                sqlLitecmd.Parameters.AddWithValue("@0", famGUID)
                sqlLitecmd.CommandText = qrystring
                sqlLitecmd.CommandType = CommandType.Text
                sqlLitecmd.Connection = sqlConnection1
                sqlLitecmd.ExecuteNonQuery()

                ' processingFamilyName is shared with the ProgressChanged handler; progress value
                ' 0 carries no meaning beyond triggering it.
                processingFamilyName = Finfo.Name
                BKWKer_IndexSelected.ReportProgress(0)
                dataMineFamily(Finfo, famGUID)
            End If
        Next

        For Each n In advTree_InIndexedFamilies.Nodes
            If n.Checked Then
                Finfo = New FileInfo(n.Text)
                famGUID = n.Tag
                processingFamilyName = Finfo.Name
                BKWKer_IndexSelected.ReportProgress(0)
                dataMineFamily(Finfo, famGUID)
            End If
        Next

    End Sub

    Private Sub BKWKer_IndexSelected_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BKWKer_IndexSelected.ProgressChanged
        Me.Label5.Text = "Processing Family -> " & processingFamilyName

    End Sub

    ''' <summary>
    ''' Only clears the label; nothing here inspects e.Error or refreshes the trees.
    ''' </summary>
    Private Sub BKWKer_IndexSelected_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BKWKer_IndexSelected.RunWorkerCompleted
        Me.Label5.Text = ""
    End Sub

    ''' <summary>
    ''' Every expansion rebuilds the row's children: existing rows are cleared, then one sub-panel
    ''' is added. A row inside a "Type Names" panel gets a parameter panel; any other row gets a
    ''' type panel. If the parent caption is absent, CType yields Nothing, .Text throws, and the
    ''' Catch leaves the row empty after Clear.
    ''' </summary>
    Private Sub superGridControl1_BeforeExpand_1(sender As Object, e As GridBeforeExpandEventArgs) Handles superGridControl1.BeforeExpand
        Try
            Dim crow As GridRow = TryCast(e.GridContainer, GridRow)
            If crow IsNot Nothing Then
                crow.Rows.Clear()
                Dim parentPanel As GridPanel = crow.GridPanel
                If CType(parentPanel.Caption, GridTextRow).Text.StartsWith("Type Names") Then
                    Dim subPanel As New GridPanel()
                    CustomizeFamTParmsPanel(subPanel, crow)
                    crow.Rows.Add(subPanel)
                Else
                    Dim subPanel As New GridPanel()
                    CustomizeFamTypesPanel(subPanel, crow)
                    crow.Rows.Add(subPanel)
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The caption text "Type Names" is what BeforeExpand tests to choose the next level, so
    ''' changing it here changes the drill-down. addTypeDatatoPanel fills the rows from the expanded
    ''' row.
    ''' </summary>
    Private Sub CustomizeFamTypesPanel(panel As GridPanel, crow As GridRow)
        panel.ShowTreeButtons = True
        panel.ShowTreeLines = True
        panel.ShowRowGridIndex = True
        panel.Caption = New GridCaption()
        CType(panel.Caption, GridTextRow).Text = "Type Names"
        panel.DefaultVisualStyles.CaptionStyles.Default.Alignment = Style.Alignment.MiddleLeft

        Dim newcolumn As New GridColumn("Type Name")
        newcolumn.AutoSizeMode = ColumnAutoSizeMode.ColumnHeader
        newcolumn.ResizeMode = ColumnResizeMode.MoveAdjacentElements
        newcolumn.InfoImageAlignment = Style.Alignment.MiddleLeft
        newcolumn.EditorType = GetType(GridDoubleInputEditControl)
        panel.Columns.Add(newcolumn)

        newcolumn = New GridColumn("Type ID")
        newcolumn.AutoSizeMode = ColumnAutoSizeMode.ColumnHeader
        newcolumn.InfoImageAlignment = Style.Alignment.MiddleLeft
        newcolumn.EditorType = GetType(GridDoubleInputEditControl)
        panel.Columns.Add(newcolumn)

        addTypeDatatoPanel(panel, crow)

    End Sub
    ''' <summary>
    ''' Builds a five-column parameter panel. Its rows are looked up by the expanded row's second
    ''' cell (index 1), which in a Type Names panel is the "Type ID" column.
    ''' </summary>
    Private Sub CustomizeFamTParmsPanel(panel As GridPanel, crow As GridRow)
        panel.ShowTreeButtons = True
        panel.ShowTreeLines = True
        panel.ShowRowGridIndex = True
        panel.Caption = New GridCaption()
        CType(panel.Caption, GridTextRow).Text = "Paramater Names"
        panel.DefaultVisualStyles.CaptionStyles.Default.Alignment = Style.Alignment.MiddleLeft

        Dim newcolumn As New GridColumn("Paramater Name")
        newcolumn.AutoSizeMode = ColumnAutoSizeMode.ColumnHeader
        newcolumn.ResizeMode = ColumnResizeMode.MoveAdjacentElements
        newcolumn.InfoImageAlignment = Style.Alignment.MiddleLeft
        newcolumn.EditorType = GetType(GridDoubleInputEditControl)
        panel.Columns.Add(newcolumn)

        newcolumn = New GridColumn("Paramater Value")
        newcolumn.AutoSizeMode = ColumnAutoSizeMode.ColumnHeader
        newcolumn.InfoImageAlignment = Style.Alignment.MiddleLeft
        newcolumn.EditorType = GetType(GridDoubleInputEditControl)
        panel.Columns.Add(newcolumn)

        newcolumn = New GridColumn("Paramater Type")
        newcolumn.AutoSizeMode = ColumnAutoSizeMode.ColumnHeader
        newcolumn.InfoImageAlignment = Style.Alignment.MiddleLeft
        newcolumn.EditorType = GetType(GridDoubleInputEditControl)
        panel.Columns.Add(newcolumn)

        newcolumn = New GridColumn("Paramater Unit")
        newcolumn.AutoSizeMode = ColumnAutoSizeMode.ColumnHeader
        newcolumn.InfoImageAlignment = Style.Alignment.MiddleLeft
        newcolumn.EditorType = GetType(GridDoubleInputEditControl)
        panel.Columns.Add(newcolumn)

        newcolumn = New GridColumn("Paramater GUID")
        newcolumn.AutoSizeMode = ColumnAutoSizeMode.ColumnHeader
        newcolumn.InfoImageAlignment = Style.Alignment.MiddleLeft
        newcolumn.EditorType = GetType(GridDoubleInputEditControl)
        panel.Columns.Add(newcolumn)

        addParmDatatoPanel(panel, CType(crow.Cells(1).Value, String))

    End Sub

End Class
