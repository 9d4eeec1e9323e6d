' Lets the user pick names from a list and add them as application users in an SQLite database.
' The caller must set userLst and sqlConnection1 before the form is shown. On load, each name
' becomes a checkable grid row whose Tag holds the name. ButtonX2 passes each selected row to
' addUsertoDB, which inserts the user and links it to every user group. getDefaultGlobalValue
' supplies the new user's type from the Settings table.
Imports System.Data.SQLite
Imports DevComponents.DotNetBar.SuperGrid

Public Class frm_EnvironUsers
    ''' <summary>
    ''' Names to offer for adding; Load enumerates this list, so it must not be Nothing when the
    ''' form loads.
    ''' </summary>
    Public userLst As List(Of String)
    ''' <summary>
    ''' Connection used by every query and transaction here; the caller is expected to provide it
    ''' already open.
    ''' </summary>
    Public sqlConnection1 As SQLiteConnection

    Private Sub frm_EnvironUsers_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        With SuperGridControl1.PrimaryGrid

            Dim vr As Object()

            Dim r As GridRow

            ' Clearing first means loading the form again rebuilds the rows instead of appending
            ' duplicates.
            .ClearAll()

            .ShowCheckBox = True
            .ShowTreeButtons = False
            .ShowTreeLines = False

            For Each itm In userLst
                vr = New Object() {itm}
                .Rows.Add(New GridRow(vr))
                r = CType(.Rows.Last, GridRow)

                r.ShowCheckBox = True


                ' ButtonX2 reads the name back from this Tag and stores it as the user name.
                r.Tag = itm

            Next
        End With

    End Sub

    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click
        Me.Close()
    End Sub

    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        ' Each selected row gets its own transaction, so a failure on one row leaves users added
        ' from earlier rows in place.
        For Each itm As GridElement In SuperGridControl1.GetSelectedRows

            ' A user that could not be added gets no UserID back and stays listed.
            Dim userID As String = ""
            Call addUsertoDB(itm.Tag, userID)
            ' Hiding an added row keeps that user from being added twice in the same session.
            If userID <> "" Then itm.Visible = False
        Next
    End Sub


    Private Sub addUsertoDB(ByVal name As String, ByRef userIDRet As String)
        ' The GUID is handed back before the inserts run; the Catch block clears it if they fail.
        Dim userID As String = Guid.NewGuid.ToString
        userIDRet = userID
        ' Reads the DefaultNewUserType column; if the lookup yields Nothing, the If at the
        ' @UserType parameter stores "" instead.
        Dim userType As String = getDefaultGlobalValue("DefaultNewUserType", True)

        ' One transaction wraps these statements, so if any of them fails, nothing of the user stays;
        ' the error is shown and no UserID is handed back.
        Dim transaction As SQLiteTransaction = Nothing
        Try
            transaction = sqlConnection1.BeginTransaction()
            Dim sSql As String = "INSERT INTO [Users] ([UserID],[UserName],[UserType]) VALUES(@UserID, @UserName, @UserType)"
            Dim sqlCommand As New SQLite.SQLiteCommand With {
                    .CommandText = sSql,
                    .CommandType = CommandType.Text,
                    .Connection = sqlConnection1
                }
            sqlCommand.Parameters.AddWithValue("@UserID", userID)
            sqlCommand.Parameters.AddWithValue("@UserName", If(name, ""))
            sqlCommand.Parameters.AddWithValue("@UserType", If(userType, ""))
            sqlCommand.ExecuteNonQuery()


            sSql = "SELECT UserGroupID FROM UserGroups"
            sqlCommand = New SQLite.SQLiteCommand With {
                    .CommandText = sSql,
                    .CommandType = CommandType.Text,
                    .Connection = sqlConnection1
                }
            Dim dr As SQLiteDataReader = sqlCommand.ExecuteReader

            'Insert every UserGroupId for the new user.
            While dr.Read

                Dim userGroupItemID As String = Guid.NewGuid.ToString

                ' Every membership starts with order '0'; with three rows in UserGroups, the user
                ' gets three UserGroupItems rows.
                sSql = "INSERT INTO [UserGroupItems] ([UserGroupItemsID],[UserID],[UserGroupID],[UserGroupOrder]) VALUES(@UserGroupItemsID, @UserID, @UserGroupID, '0')"
                sqlCommand = New SQLite.SQLiteCommand With {
                    .CommandText = sSql,
                    .CommandType = CommandType.Text,
                    .Connection = sqlConnection1
                }
                sqlCommand.Parameters.AddWithValue("@UserGroupItemsID", userGroupItemID)
                sqlCommand.Parameters.AddWithValue("@UserID", userID)
                sqlCommand.Parameters.AddWithValue("@UserGroupID", dr.GetString(0))
                sqlCommand.ExecuteNonQuery()

            End While
            ' The reader is closed before Commit so the transaction can finish.
            dr.Close()
            transaction.Commit()
        Catch ex As Exception
            If transaction IsNot Nothing Then transaction.Rollback()
            userIDRet = ""
            MsgBox(ex.Message)
        End Try


    End Sub

    Function getDefaultGlobalValue(ByVal var As String, ByVal runAtStartup As Boolean) As String
        Try
            ' The column name comes straight from var.
            Dim sSql As String = "SELECT " & var & " FROM Settings"
            Dim sqlCommand As New SQLite.SQLiteCommand With {
                .CommandText = sSql,
                .CommandType = CommandType.Text,
                .Connection = sqlConnection1
            }
            Using sqlReader As SQLiteDataReader = sqlCommand.ExecuteReader()

                If sqlReader.HasRows Then
                    While sqlReader.Read()

                        ' Only the first column of the first row is returned; any further rows are
                        ' ignored.
                        Return (sqlReader.GetValue(0)).ToString

                    End While
                End If
            End Using
            ' An empty Settings table gives ""; an exception is swallowed, and the function then
            ' returns Nothing.
            Return ""

        Catch ex As Exception

        End Try

    End Function
End Class
