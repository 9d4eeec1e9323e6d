' Edits two floating-license release settings stored in columns Col5 and Col6 of the Settings
' table: an inactive time in minutes and a license file threshold in percent. On load, two integer
' inputs are filled from the stored values or from defaults. Each change to an input is written
' straight back with an UPDATE on sqlConnection1. ButtonX1 only closes the form once both values
' pass range checks, and both help events open the same user-guide page.
Imports System.Data.SQLite
Imports System.ComponentModel

Public Class frm_FLReleaseOptions

    Private Sub frm_FLReleaseOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'values init.
        Dim inactTime As String = getDefaultGlobalValue("Col5")
        Dim thresHold As String = getDefaultGlobalValue("Col6")


        ' An empty stored value falls back to 30 minutes; any other text is converted with CInt.
        If inactTime = "" Then
            IntegerInput1.Value = "30"
        Else
            IntegerInput1.Value = CInt(inactTime)
        End If

        If thresHold = "" Then
            IntegerInput2.Value = "90"
        Else
            IntegerInput2.Value = CInt(thresHold)
        End If

    End Sub

    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click

        ' The ValueChanged handlers have already saved the values, so this check only decides
        ' whether the form may close. An inactive time of 9 shows a warning and keeps the form
        ' open, while 10 passes; a threshold of 100 is refused.
        If IntegerInput1.Value < 10 Then
            MsgBox("The Inactive time must be more than 10 minutes.")
        ElseIf IntegerInput2.Value > 99 Then
            MsgBox("The License file threshold must be less than 100%")
        Else
            Me.Close()
        End If
      
    End Sub

    Private Sub IntegerInput1_ValueChanged(sender As Object, e As EventArgs) Handles IntegerInput1.ValueChanged
        Dim varValue As String = IntegerInput1.Value.ToString
        ' There is no WHERE clause, so every row of Settings gets the new Col5 value.
        Dim SQL As String = "Update Settings SET Col5 = @value"
        Dim sqlCmd As New SQLiteCommand

        sqlCmd.CommandText = SQL
        sqlCmd.CommandType = System.Data.CommandType.Text
        sqlCmd.Parameters.AddWithValue("@value", varValue)
        sqlCmd.Connection = sqlConnection1
        sqlCmd.ExecuteNonQuery()
    End Sub

    Private Sub IntegerInput2_ValueChanged(sender As Object, e As EventArgs) Handles IntegerInput2.ValueChanged
        Dim varValue As String = IntegerInput2.Value.ToString
        Dim SQL As String = "Update Settings SET Col6 = @value"
        Dim sqlCmd As New SQLiteCommand

        sqlCmd.CommandText = SQL
        sqlCmd.CommandType = System.Data.CommandType.Text
        sqlCmd.Parameters.AddWithValue("@value", varValue)
        sqlCmd.Connection = sqlConnection1
        sqlCmd.ExecuteNonQuery()
    End Sub

    Private Sub frm_FLReleaseOptions_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked
        System.Diagnostics.Process.Start("http://www.help-desk.example/Family_Browser:User_Guide#Floating_License_Options")
    End Sub

    Private Sub frm_FLReleaseOptions_HelpButtonClick(sender As Object, e As EventArgs) Handles Me.HelpButtonClick
        System.Diagnostics.Process.Start("http://www.help-desk.example/Family_Browser:User_Guide#Floating_License_Options")
    End Sub

End Class
