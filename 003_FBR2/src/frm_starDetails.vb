''' <summary>
''' Loads every rating stored for one family ID from the SQLite Rating table when the form opens,
''' then shows what share of ratings each star level holds and the mean rating. The caller must set
''' famGUID and give sqlConnection1 an already open connection before the form loads, since the load
''' handler runs its query straight away and never opens or closes the connection.
''' </summary>
Public Class frm_starDetails


    Public famGUID As String
    Public sqlConnection1 As SQLite.SQLiteConnection
    Private Sub frm_starDetails_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sqlQery1 As String = ("SELECT Rating, UserName FROM Rating WHERE FamilyID = @famID")
        Dim sqlComm As New SQLite.SQLiteCommand
        sqlComm.CommandText = sqlQery1
        sqlComm.CommandType = CommandType.Text
        sqlComm.Connection = sqlConnection1
        ' A Nothing famGUID is sent as an empty string rather than a null parameter.
        sqlComm.Parameters.AddWithValue("@famID", If(famGUID, ""))
        Dim SQdataread As SQLite.SQLiteDataReader = sqlComm.ExecuteReader
        Dim userName As String = ""
        ' With no rows, the bars and labels keep their designer values, and no division by zero
        ' occurs.
        If SQdataread.HasRows = True Then
            Dim cumulativeRating As Integer = 0
            Dim numRatings As Integer = 0
            Dim fiveRatings As Integer = 0
            Dim fourRatings As Integer = 0
            Dim threeRatings As Integer = 0
            Dim twoRatings As Integer = 0
            Dim oneRatings As Integer = 0
            While SQdataread.Read = True
                ' Ratings outside 1 to 5 still count toward the average and total but fill no
                ' bucket, so the five percentages can sum below 100.
                cumulativeRating += SQdataread.GetValue(0)
                numRatings += 1
                'count numbers of each 
                If SQdataread.GetValue(0) = 5 Then fiveRatings += 1 _
                   Else If SQdataread.GetValue(0) = 4 Then fourRatings += 1 _
                   Else If SQdataread.GetValue(0) = 3 Then threeRatings += 1 _
                   Else If SQdataread.GetValue(0) = 2 Then twoRatings += 1 _
                   Else If SQdataread.GetValue(0) = 1 Then oneRatings += 1
            End While
            ' For example, 3 five-star ratings out of 8 give 37.5, so the bar shows 38 and the
            ' label reads "37.5%".
            ProgressBarX5.Value = Math.Round((fiveRatings / numRatings) * 100)
            FiveStarPerc.Text = (((fiveRatings / numRatings) * 100).ToString() + "%")

            ProgressBarX4.Value = Math.Round((fourRatings / numRatings) * 100)
            FourStarPerc.Text = (((fourRatings / numRatings) * 100).ToString() + "%")

            ProgressBarX3.Value = Math.Round((threeRatings / numRatings) * 100)
            ThreeStarPerc.Text = (((threeRatings / numRatings) * 100).ToString() + "%")

            ProgressBarX2.Value = Math.Round((twoRatings / numRatings) * 100)
            TwoStarPerc.Text = (((twoRatings / numRatings) * 100).ToString() + "%")

            ProgressBarX1.Value = Math.Round((oneRatings / numRatings) * 100)
            OneStarPerc.Text = (((oneRatings / numRatings) * 100).ToString() + "%")

            ' The division is floating point, so 29 over 8 ratings reads "3.625 out of 5 stars".
            LabelOverAllAverage.Text = ((cumulativeRating / numRatings).ToString() + " out of 5 stars")
        End If
        ' Only the reader and command are released here; the connection stays open for the caller.
        SQdataread.Close()
        sqlComm.Dispose()
        Me.Focus()
    End Sub
End Class
