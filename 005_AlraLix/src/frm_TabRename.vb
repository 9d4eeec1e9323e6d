''' <summary>
''' Shows a modal dialog with the given string in the text box and, once the dialog closes, returns
''' whatever text the box then holds.
''' </summary>
Public Class frm_TabRename

    Private Sub frm_TabRename_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    Public Function rename(ByVal str As String) As String
        Me.TextBox1.Text = str
        Me.ShowDialog()
        Return Me.TextBox1.Text
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
