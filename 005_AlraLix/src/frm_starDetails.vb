' On load, the form reads every Rating row for one family, counts the rows at each star value from
' 1 to 5, and fills five progress bars, five percentage labels and an overall average label. The
' caller must set famGUID and an open sqlConnection1 before showing the form.
Imports System.Data.SQLite
Public Class frm_starDetails
    Public famGUID As String
    Public sqlConnection1 As SQLiteConnection
    Private Sub frm_starDetails_Load(sender As Object, e As EventArgs) Handles Me.Load

        'Find how many users have rated this particular family
        Dim sql As String = "SELECT Rating, UserName FROM Rating WHERE FamilyID = @FamilyID"
        Dim sqlCmd1 As SQLiteCommand = New SQLiteCommand
        sqlCmd1.CommandType = CommandType.Text
        sqlCmd1.CommandText = sql
        ' A null famGUID becomes an empty string, so the query then matches only rows whose
        ' FamilyID is empty.
        sqlCmd1.Parameters.AddWithValue("@FamilyID", If(famGUID, ""))

        sqlCmd1.Connection = sqlConnection1
        ''      SQLiteDataReader object to read result from_command
        Dim cmdReader1 As SQLiteDataReader = sqlCmd1.ExecuteReader
        Dim resultText As String = ""
        ''      Read and then print result
        If cmdReader1.HasRows Then
            Dim ratingSum As Integer = 0
            Dim totalRaters As Integer = 0
            Dim fiveStarNumber As Integer = 0
            Dim fourStarNumber As Integer = 0
            Dim threeStarNumber As Integer = 0
            Dim twoStarNumber As Integer = 0
            Dim oneStarNumber As Integer = 0

            Do While cmdReader1.Read
                ' Ratings outside 1 to 5 still add to the sum and the rater count but land in no
                ' bucket, so the percentages can then total less than 100.
                ratingSum += cmdReader1.GetValue(0)
                totalRaters += 1
                If cmdReader1.GetValue(0) = 5 Then
                    fiveStarNumber += 1
                ElseIf cmdReader1.GetValue(0) = 4 Then
                    fourStarNumber += 1
                ElseIf cmdReader1.GetValue(0) = 3 Then
                    threeStarNumber += 1
                ElseIf cmdReader1.GetValue(0) = 2 Then
                    twoStarNumber += 1
                ElseIf cmdReader1.GetValue(0) = 1 Then
                    oneStarNumber += 1
                End If

            Loop
            ' Example: 1 five-star row out of 3 gives 33.33…, which the bar takes as an integer,
            ' while the label shows the unrounded value.
            ProgressBarX5.Value = (fiveStarNumber / totalRaters) * 100
            FiveStarPerc.Text = ((fiveStarNumber / totalRaters) * 100).ToString & "%"
            ProgressBarX4.Value = (fourStarNumber / totalRaters) * 100
            FourStarPerc.Text = ((fourStarNumber / totalRaters) * 100).ToString & "%"
            ProgressBarX3.Value = (threeStarNumber / totalRaters) * 100
            ThreeStarPerc.Text = ((threeStarNumber / totalRaters) * 100).ToString & "%"
            ProgressBarX2.Value = (twoStarNumber / totalRaters) * 100
            TwoStarPerc.Text = ((twoStarNumber / totalRaters) * 100).ToString & "%"
            ProgressBarX1.Value = (oneStarNumber / totalRaters) * 100
            OneStarPerc.Text = ((oneStarNumber / totalRaters) * 100).ToString & "%"
            ' Example: ratings 5, 4 and 4 give 13 / 3, shown as about 4.33.
            LabelOverAllAverage.Text = (ratingSum / totalRaters).ToString & " out of 5 stars"
        End If
        ' The reader and the command are released, but the shared connection stays open for its
        ' owner.
        cmdReader1.Close()
        sqlCmd1.Dispose()
        Me.Focus()
    End Sub
End Class
