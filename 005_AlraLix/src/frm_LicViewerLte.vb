''' <summary>
''' Shows the floating-licence file named by xmlPath as a tree of its elements and attributes,
''' for viewing only.
''' </summary>
Public Class frm_LicViewerLte
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller sets this before showing the form. Load reads it once, so a change made after the
    ''' form opens is not shown.
    ''' </summary>
    Public xmlPath As String = ""
    Private ReadOnly tree As New TreeView With {.Dock = DockStyle.Fill, .Name = "tree"}

    Public Sub New()
        Me.Text = "Floating License Viewer"
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(520, 420)
        Me.Controls.Add(tree)
    End Sub

    Private Sub frm_LicViewerLte_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Floating License Viewer - " & xmlPath
        Try
            ' Any failure here, such as an empty path, a missing file or malformed XML, is caught
            ' below and shown as a single message node in place of the tree.
            Dim doc = XDocument.Load(xmlPath)
            tree.Nodes.Add(ToNode(doc.Root))
            tree.ExpandAll()
        Catch ex As Exception
            tree.Nodes.Add("The licence file could not be read: " & ex.Message)
        End Try
    End Sub

    Private Shared Function ToNode(el As XElement) As TreeNode
        ' A leaf's value follows its name, so <count>5</count> shows as "count = 5". An element
        ' with children, or with no value, shows only its name. LocalName drops any namespace
        ' prefix.
        Dim n As New TreeNode(el.Name.LocalName & If(el.HasElements OrElse el.Value = "", "", " = " & el.Value))
        ' Under each node, the attributes come first, then the child elements in document order.
        For Each a In el.Attributes()
            n.Nodes.Add(a.Name.LocalName & " = " & a.Value)
        Next
        For Each c In el.Elements()
            n.Nodes.Add(ToNode(c))
        Next
        Return n
    End Function
End Class
