' Stand-in for DaveChambers.FolderBrowserDialogEx, a folder picker with an edit box: it shows the
' WinForms FolderBrowserDialog. SelectedPath holds the chosen folder, or "" when nothing was chosen.
Imports System.Windows.Forms

Namespace DaveChambers.FolderBrowserDialogEx

    Partial Public Class FolderBrowserDialogEx
        Public Property ShowEditbox As Boolean
        Public Property Title As String = "Choose a folder."
        Public Property SelectedPath As String = ""

        Public Function ShowDialog(owner As IWin32Window) As DialogResult
            Using dlg As New FolderBrowserDialog With {.Description = Title, .ShowNewFolderButton = True}
                Dim result = dlg.ShowDialog(owner)
                SelectedPath = If(result = DialogResult.OK, dlg.SelectedPath, "")
                Return result
            End Using
        End Function

        Public Function ShowDialog() As DialogResult
            Return ShowDialog(Nothing)
        End Function
    End Class

End Namespace
