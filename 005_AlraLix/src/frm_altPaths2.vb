' Lets the user view and edit alternative library paths kept in the SQLite AltPaths table through
' a SuperGrid. On load, the grid first gets a read-only row tagged "Common" that holds the deepest
' folder shared by every FamilyPath in the Family table. One row per AltPaths record follows,
' tagged with its AltPathID. Editing a cell updates the matching record, or inserts a new one when
' the row has no ID yet, and deleting rows removes their records. All queries run on the shared
' sqlConnection1, which must already be open when the form loads.
Imports DevComponents.DotNetBar.Metro


Public Class frm_altPaths2

    Private Sub MetroShell1_Click(sender As Object, e As EventArgs) Handles MetroShell1.Click

    End Sub

    Private Sub frm_altPaths2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        readAltPathTableFromDB()

        AddHandler Me.SuperGridControl1.CellValueChanged, AddressOf Me.SuperGridControl1_CellValueChanged

    End Sub

    ''' <summary>
    ''' Fills the grid in two passes: the computed common path row first, then the stored
    ''' alternative paths in the order the reader returns them.
    ''' </summary>
    Sub readAltPathTableFromDB()
        Dim sql As String
        Dim cmd As SQLite.SQLiteCommand
        Dim reader As SQLite.SQLiteDataReader


        sql = "SELECT DISTINCT FamilyPath FROM Family"
        cmd = New SQLite.SQLiteCommand
        cmd.CommandText = sql
        cmd.CommandType = System.Data.CommandType.Text
        cmd.Connection = sqlConnection1
        reader = cmd.ExecuteReader
        ' Every distinct FamilyPath is gathered so that their shared prefix can be worked out in
        ' memory.
        Dim allLibraryPaths = New List(Of String)
        If reader.HasRows Then
            While reader.Read
                allLibraryPaths.Add(reader.GetValue(0))
            End While
        End If
        reader.Close()
        cmd.Dispose()

        Try
            ' Tries prefix lengths from one less than the shortest path down to zero and keeps
            ' each prefix of the first path that every path starts with, so First yields the
            ' longest one.
            Dim combined = (From len In Enumerable.Range(0, allLibraryPaths.Min(Function(s) s.Length)).Reverse
                            Let possibleMatch = allLibraryPaths.First.Substring(0, len)
                            Where allLibraryPaths.All(Function(f) f.StartsWith(possibleMatch))
                            Select possibleMatch)
            ' GetDirectoryName cuts off a partly matched folder name. For example,
            ' "C:\Lib\Alpha\f.rfa" and "C:\Lib\Abc\g.rfa" share "C:\Lib\A", which becomes
            ' "C:\Lib".
            Dim libraryPossible As String = Path.GetDirectoryName(combined.First)
            SuperGridControl1.PrimaryGrid.Rows.Add(New DevComponents.DotNetBar.SuperGrid.GridRow(libraryPossible) With {.Tag = "Common", .[ReadOnly] = True})
        Catch ex As Exception
            ' Reached when no paths were read, since Min throws on an empty list, or when the
            ' prefix step fails. The row is still tagged Common so that it cannot be deleted.
            SuperGridControl1.PrimaryGrid.Rows.Add(New DevComponents.DotNetBar.SuperGrid.GridRow("Error finding any common Library Path.") With {.[ReadOnly] = True, .Tag = "Common"})
        End Try

        sql = "SELECT AltPathStr, AltPathID FROM AltPaths"
        cmd = New SQLite.SQLiteCommand
        cmd.CommandText = sql
        cmd.CommandType = System.Data.CommandType.Text
        cmd.Connection = sqlConnection1
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            With SuperGridControl1.PrimaryGrid

                While reader.Read
                    Dim newRow = New DevComponents.DotNetBar.SuperGrid.GridRow(reader.GetString(0))
                    ' The Tag holds the AltPathID, which the change and delete handlers use as the
                    ' record key.
                    newRow.Tag = reader.GetValue(1)
                    .Rows.Add(newRow)
                End While

            End With
        End If
        reader.Close()
        cmd.Dispose()
    End Sub

    Private Sub SuperGridControl1_CellValidated(sender As Object, e As DevComponents.DotNetBar.SuperGrid.GridCellValidatedEventArgs)

    End Sub

    Private Sub SuperGridControl1_CellValueChanged(sender As Object, e As DevComponents.DotNetBar.SuperGrid.GridCellValueChangedEventArgs) Handles SuperGridControl1.CellValueChanged
        ' Rows loaded from the table carry an ID tag, while rows the user adds have none and take
        ' the insert branch. The Common row is read-only, so it is not edited through here.
        If e.GridCell.GridRow.Tag <> "" Then
            Dim myCommand As SQLite.SQLiteCommand
            Dim sqlCommandStr As String = "Update AltPaths SET AltPathStr = @altPathStr WHERE AltPathID = @altPathId"
            myCommand = New SQLite.SQLiteCommand
            myCommand.CommandText = sqlCommandStr
            myCommand.CommandType = CommandType.Text
            myCommand.Connection = sqlConnection1
            myCommand.Parameters.AddWithValue("@altPathStr", Convert.ToString(e.NewValue))
            myCommand.Parameters.AddWithValue("@altPathId", e.GridCell.GridRow.Tag)
            myCommand.ExecuteNonQuery()
        Else
            ' new tag as GUID
            e.GridCell.GridRow.Tag = Guid.NewGuid.ToString
            Dim insertCommand As SQLite.SQLiteCommand
            Dim insertCommandStr As String = "INSERT INTO [AltPaths] ([AltPathID],[AltPathStr]) VALUES(@altPathId, @altPathStr)"
            insertCommand = New SQLite.SQLiteCommand
            insertCommand.CommandText = insertCommandStr
            insertCommand.CommandType = CommandType.Text
            insertCommand.Connection = sqlConnection1
            insertCommand.Parameters.AddWithValue("@altPathId", e.GridCell.GridRow.Tag)
            insertCommand.Parameters.AddWithValue("@altPathStr", Convert.ToString(e.NewValue))
            Dim insertReader As SQLite.SQLiteDataReader = insertCommand.ExecuteReader
            insertReader.Close()
        End If


    End Sub

    Private Sub SuperGridControl1_RowDeleting(sender As Object, e As DevComponents.DotNetBar.SuperGrid.GridRowDeletingEventArgs) Handles SuperGridControl1.RowDeleting
        Dim sqlDeleteCommandStr As String

        ' Each selected row is handled by its Tag. A "Common" row cancels the grid deletion before any row is deleted.
        For Each element In e.GridPanel.GetSelectedRows
            If CStr(element.Tag) = "Common" Then
                MessageBox.Show("You can not remove the common Path!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
                Return
            End If
        Next

        ' This loop runs only when no Common row is selected. Each record is deleted by the ID in
        ' its row Tag, and the grid then removes the rows itself because e.Cancel stays False.
        For Each element In e.GridPanel.GetSelectedRows
            Dim idToDelete As String = CStr(element.Tag)
            sqlDeleteCommandStr = "DELETE FROM [AltPaths] WHERE AltPathID = @altPathId"
            Dim myCommand As New SQLite.SQLiteCommand
            myCommand.CommandText = sqlDeleteCommandStr
            myCommand.CommandType = CommandType.Text
            myCommand.Connection = sqlConnection1
            myCommand.Parameters.AddWithValue("@altPathId", idToDelete)
            myCommand.ExecuteNonQuery()

        Next


    End Sub

    Private Sub MetroShell1_HelpButtonClick(sender As Object, e As EventArgs) Handles MetroShell1.HelpButtonClick
        ' Opens the user guide section on alternative library paths in the default browser.
        System.Diagnostics.Process.Start("http://www.support.example/Family_Browser:User_Guide#Alternative_Library_Paths")
    End Sub
End Class
