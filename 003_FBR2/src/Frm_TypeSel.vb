' Shows the types of the family in selFam as a name-sorted pick list and returns what the user
' clicks. A caller sets selFam and frm_Location, then calls getSelection, which stores the mode
' and opens the form modally. A click either looks up the FamilySymbol with the clicked name or
' keeps the clicked text, then closes the form so getSelection can return that value.
Imports Autodesk.Revit.DB

Public Class frm_TypeSel

#Region "Variables"
    Public selFam As Family
    Public mode As String = ""
    Public dirs As List(Of String) = Nothing
    Public PGLocPath As String = ""

    Dim selectedSymbol As FamilySymbol
#End Region

#Region "Form functions"

    Public frm_Location As Point
    Public vFolderName As String
    Dim vMode As Boolean

    Private Sub frm_TypeSel_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    ''' <summary>
    ''' selFam must be set before the form opens. The separator and Cancel rows are appended after
    ''' the sorted names, so they always sit at the bottom.
    ''' </summary>
    Private Sub frm_TypeSel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim counter As Integer = 0
        Dim symbols As New List(Of FamilySymbol)

        For Each id As ElementId In selFam.GetFamilySymbolIds
            Dim symbol As FamilySymbol = TryCast(shareduiApp.ActiveUIDocument.Document.GetElement(id), FamilySymbol)
            symbols.Add(symbol)
        Next

        Dim mynames = From symbol In symbols Order By symbol.Name Select symbol
        For Each symbol As FamilySymbol In mynames
            ListBox1.Items.Add(symbol.Name.ToString)
            counter = counter + 1
        Next


        ListBox1.Items.Add("------------------")
        ListBox1.Items.Add("Cancel")

        Me.Location = frm_Location

    End Sub

    Private Sub ListBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseClick
        If ListBox1.SelectedItem Is Nothing Then Exit Sub
        Dim selName As String = ListBox1.SelectedItem.ToString

        ' Separator and Cancel rows match no symbol name, so selectedSymbol keeps its earlier
        ' value, which is Nothing on first use.
        If vMode Then
            For Each id As ElementId In selFam.GetFamilySymbolIds
                Dim symbol As FamilySymbol = TryCast(shareduiApp.ActiveUIDocument.Document.GetElement(id), FamilySymbol)

                If symbol.Name.ToString = selName Then
                    selectedSymbol = symbol
                    Exit For
                End If

            Next
        Else
            ' The clicked text is kept unchanged, including the separator or Cancel row.
            vFolderName = selName

        End If


        Me.Close()
    End Sub


#End Region


    ''' <summary>
    ''' vMode must be set before ShowDialog because the click handler reads it. ShowDialog blocks
    ''' until the form closes.
    ''' </summary>
    Public Function getSelection(mode As Boolean) As Object
        vMode = mode
        Me.ShowDialog()

        If vMode Then
            Return selectedSymbol
        Else
            Return vFolderName
        End If
    End Function

    ''' <summary>
    ''' Escape closes the form without storing any choice.
    ''' </summary>
    Private Sub frm_TypeSel_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = ChrW(Keys.Escape) Then Me.Close()
    End Sub
End Class
