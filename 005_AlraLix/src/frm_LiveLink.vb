''' <summary>
''' The chooser shown when a folder is ticked or an empty sub folder is added: link live or not,
''' link as a sub folder or family by family, and a name (the sub folder's, or a new collection's).
''' closeBtnClick is True only when the choice was confirmed with OK.
''' </summary>
Public Class frm_LiveLink
    Inherits System.Windows.Forms.Form

    Public closeBtnClick As Boolean = False

    Private ReadOnly lblCaption As New Label With {.AutoSize = True, .Location = New Point(12, 12), .MaximumSize = New Size(360, 0)}
    Private ReadOnly chkLive As New CheckBox With {.Text = "Live link: keep the collection in step with the folder.", .AutoSize = True, .Location = New Point(12, 44), .Checked = True}
    Private ReadOnly chkSubFolder As New CheckBox With {.Text = "Link the folder as a sub folder.", .AutoSize = True, .Location = New Point(12, 70)}
    Private ReadOnly lblName As New Label With {.Text = "Name of a new collection for these families (empty: the current one).", .AutoSize = True, .Location = New Point(12, 100), .MaximumSize = New Size(360, 0)}
    Private ReadOnly txtName As New TextBox With {.Location = New Point(12, 132), .Width = 360, .Name = "txtName"}
    Private WithEvents btnOK As New Button With {.Text = "OK", .Location = New Point(216, 166), .Name = "btnOK"}
    Private WithEvents btnCancel As New Button With {.Text = "Cancel", .Location = New Point(297, 166), .Name = "btnCancel"}
    Private WithEvents chkSubFolderEvents As CheckBox = chkSubFolder

    Public Sub New()
        Me.Text = "Link Folder"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(386, 202)
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lblCaption, chkLive, chkSubFolder, lblName, txtName, btnOK, btnCancel})
    End Sub

    ''' <summary>
    ''' Asks how a ticked folder of the collections tree is linked. Returns "live#name": live is
    ''' "True" or "False", name is the new collection's name or "Nothing".
    ''' </summary>
    Public Function run(ByVal folder As Object) As String
        lblCaption.Text = "Add the families of " & If(folder Is Nothing, "this folder", folder.ToString()) & "."
        chkSubFolder.Visible = False
        Me.ShowDialog()
        Dim name As String = txtName.Text.Trim()
        Return chkLive.Checked.ToString() & "#" & If(name = "", "Nothing", name)
    End Function

    ''' <summary>
    ''' Asks how a folder is linked: liveLink, the name (the sub folder's when isFolderLinked,
    ''' otherwise a new collection's, Nothing when left empty) and isFolderLinked.
    ''' </summary>
    Public Sub options(ByVal caption As String, ByRef liveLink As Boolean, ByRef name As String, ByRef isFolderLinked As Boolean)
        lblCaption.Text = "Link " & caption & "."
        txtName.Text = caption
        chkSubFolder.Checked = True
        Me.ShowDialog()
        liveLink = chkLive.Checked
        isFolderLinked = chkSubFolder.Checked
        name = txtName.Text.Trim()
        If name = "" AndAlso Not isFolderLinked Then name = Nothing
    End Sub

    Private Sub chkSubFolder_CheckedChanged(sender As Object, e As EventArgs) Handles chkSubFolderEvents.CheckedChanged
        lblName.Text = If(chkSubFolder.Checked, "Name of the sub folder.", "Name of a new collection for these families (empty: the current one).")
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        closeBtnClick = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        closeBtnClick = False
        Me.Close()
    End Sub
End Class
