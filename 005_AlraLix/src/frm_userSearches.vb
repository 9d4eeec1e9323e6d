Imports System.Data.SQLite

''' <summary>
''' The searches the current user has saved (SearchData rows under the user's name), newest first.
''' </summary>
Public Class frm_userSearches
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With ReadOnly set and row adding and deleting turned off, the grid only displays the rows
    ''' that Load adds.
    ''' </summary>
    Private ReadOnly grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
        .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .Name = "grid"}

    Public Sub New()
        Me.Text = "User Searches - " & Environment.UserName
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(480, 360)
        Me.Controls.Add(grid)
        grid.Columns.Add("SearchString", "Search")
        grid.Columns.Add("Date", "Date")
    End Sub

    Private Sub frm_userSearches_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The command uses sqlConnection1 as it is. It must already be open, because
            ' ExecuteReader on a closed connection throws, and the error then goes only to the
            ' log.
            Dim cmd As New SQLiteCommand("SELECT SearchString, Date FROM SearchData WHERE UserName = @userName ORDER BY Date DESC", sqlConnection1)
            ' The filter uses the Windows login name, the same one shown in the title, so each
            ' user sees only their own rows; passing it as a parameter keeps it out of the SQL
            ' text.
            cmd.Parameters.AddWithValue("@userName", Environment.UserName)
            Using reader As SQLiteDataReader = cmd.ExecuteReader()
                While reader.Read()
                    ' Convert.ToString turns a DBNull column into an empty string, so a null value
                    ' gives an empty cell instead of an exception.
                    grid.Rows.Add(Convert.ToString(reader.GetValue(0)).Trim(), Convert.ToString(reader.GetValue(1)).Trim())
                End While
            End Using
        Catch ex As Exception
            ' Errors are only logged, so the form still opens, showing whatever rows were added
            ' before the failure.
            Logger("frm_userSearches -> " & ex.Message)
        End Try
    End Sub
End Class
