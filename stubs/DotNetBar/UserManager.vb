' Stand-in for DevComponents DotNetBar for Windows Forms: the members the user manager (frm_Main) uses
' besides those in the other files: the Metro tab panel, tab item and application button of the Metro
' shell, the label item's look, and of SuperGrid the combo editor, the column
' settings, a row made from a list of strings, an element's parent, a cell's panel and column, a
' column looked up by its name, and collapsing every row of a panel.
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    <Flags>
    Public Enum eBorderSide
        None = 0
        Left = 1
        Right = 2
        Top = 4
        Bottom = 8
        All = 15
    End Enum

    Partial Public Class LabelItem
        Public Property BackColor As Color = Color.Empty
        Public Property ForeColor As Color = Color.Empty
        Public Property BorderSide As eBorderSide
        Public Property BorderType As eBorderType
        Public Property PaddingBottom As Integer
        Public Property PaddingLeft As Integer
        Public Property PaddingTop As Integer
        Public Property SingleLineColor As Color = Color.Empty
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Metro

    ''' <summary>The page a Metro tab shows.</summary>
    Partial Public Class MetroTabPanel
        Inherits Panel
        Public Property ColorSchemeStyle As eDotNetBarStyle = eDotNetBarStyle.StyleManagerControlled
        Public ReadOnly Property Style As New ElementStyle()
        Public ReadOnly Property StyleMouseDown As New ElementStyle()
        Public ReadOnly Property StyleMouseOver As New ElementStyle()
    End Class

    ''' <summary>A tab of the Metro shell; the checked tab shows its panel.</summary>
    Partial Public Class MetroTabItem
        Inherits ButtonItem
        Private _checked As Boolean
        Private _panel As MetroTabPanel

        Public Property Panel As MetroTabPanel
            Get
                Return _panel
            End Get
            Set(value As MetroTabPanel)
                _panel = value
                If _panel IsNot Nothing Then _panel.Visible = _checked
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                _checked = value
                If _panel IsNot Nothing Then _panel.Visible = value
                Refresh()
            End Set
        End Property
    End Class

    ''' <summary>The application button (File) of the Metro shell: a click opens its sub-items as a menu.</summary>
    Partial Public Class MetroAppButton
        Inherits ButtonItem
        Public Property AutoExpandOnClick As Boolean
        Public Property CanCustomize As Boolean = True
        Public Property ImageFixedSize As Size
        Public Property ImagePaddingHorizontal As Integer
        Public Property ImagePaddingVertical As Integer
        Public Property ShowSubItems As Boolean = True
    End Class

End Namespace

Namespace DevComponents.DotNetBar.SuperGrid.Style

    Public Enum Tbool
        NotSet
        [True]
        [False]
    End Enum

End Namespace

Namespace DevComponents.DotNetBar.SuperGrid

    Public Enum FilterMatchType
        NotSet
        None
        RegularExpressions
        Wildcard
    End Enum

    ''' <summary>A combo box editor: the cell offers the items of its DataSource (or Items).</summary>
    Partial Public Class GridComboBoxExEditControl
        Inherits Controls.ComboBoxEx
    End Class

    Partial Public Class GridColumn
        Private _editorParams As Object()

        Public Property Tag As Object
        Public Property EnableFiltering As Style.Tbool
        Public Property FilterAutoScan As Boolean
        Public Property FilterMatchType As FilterMatchType
        Public Property ShowPanelFilterExpr As Style.Tbool
        Friend Property Panel As GridPanel

        ''' <summary>The arguments the editor (EditorType) is made with.</summary>
        Public Property EditorParams As Object()
            Get
                Return _editorParams
            End Get
            Set(value As Object())
                _editorParams = value
                Panel?.Changed()
            End Set
        End Property
    End Class

    Partial Public Class GridColumnCollection
        ''' <summary>The column of that name.</summary>
        Default Public Overloads ReadOnly Property Item(name As String) As GridColumn
            Get
                Return Me.FirstOrDefault(Function(c) c.Name = name)
            End Get
        End Property

        ''' <summary>Adds the column; returns its index.</summary>
        Public Shadows Function Add(column As GridColumn) As Integer
            MyBase.Add(column)
            Return Count - 1
        End Function
    End Class

    Partial Public Class GridElement
        ''' <summary>The container the element is in.</summary>
        Public ReadOnly Property Parent As GridContainer
            Get
                Return ParentContainer
            End Get
        End Property
    End Class

    Partial Public Class GridRow
        ''' <summary>A row with one cell per item.</summary>
        Public Sub New(values As List(Of String))
            Me.New(values.Cast(Of Object)().ToArray())
        End Sub
    End Class

    Partial Public Class GridCell
        Public ReadOnly Property GridPanel As GridPanel
            Get
                Return GridRow?.GridPanel
            End Get
        End Property

        ''' <summary>The column of the cell's panel the cell is in.</summary>
        Public ReadOnly Property GridColumn As GridColumn
            Get
                Dim p = GridPanel
                If p Is Nothing OrElse ColumnIndex < 0 OrElse ColumnIndex >= p.Columns.Count Then Return Nothing
                Return p.Columns(ColumnIndex)
            End Get
        End Property
    End Class

    Partial Public Class GridPanel
        ''' <summary>Closes every row of the panel and of the panels below it.</summary>
        Public Sub CollapseAll()
            For Each r In Rows.OfType(Of GridContainer)()
                r.Expanded = False
                If TypeOf r Is GridPanel Then DirectCast(r, GridPanel).CollapseAll()
            Next
            Changed()
        End Sub
    End Class

    Partial Public Class SuperGridControl
        ''' <summary>The most columns of a panel shown below an open row.</summary>
        Private Shared Function WidestPanel(c As GridContainer) As Integer
            Dim widest = 0
            For Each el In c.Rows
                If Not el.Visible Then Continue For
                If TypeOf el Is GridPanel Then widest = Math.Max(widest, Math.Max(DirectCast(el, GridPanel).Columns.Count, WidestPanel(DirectCast(el, GridPanel))))
                If TypeOf el Is GridRow AndAlso DirectCast(el, GridRow).Expanded Then widest = Math.Max(widest, WidestPanel(DirectCast(el, GridRow)))
            Next
            Return widest
        End Function

        ''' <summary>The items a combo editor column offers, or Nothing for other editors.</summary>
        Private Shared Function ComboItems(c As GridColumn) As List(Of Object)
            If c.EditorType Is Nothing OrElse Not GetType(GridComboBoxExEditControl).IsAssignableFrom(c.EditorType) Then Return Nothing
            Using editor = DirectCast(Activator.CreateInstance(c.EditorType, If(c.EditorParams, New Object() {})), GridComboBoxExEditControl)
                Dim items = TryCast(editor.DataSource, IEnumerable)
                If items Is Nothing Then items = editor.Items
                Return items.Cast(Of Object)().ToList()
            End Using
        End Function

        ''' <summary>A cell edited as the column says.</summary>
        Private Shared Function NewCell(c As GridColumn) As DataGridViewCell
            If c.EditorType Is GetType(GridImageEditControl) Then Return New DataGridViewImageCell() With {.ImageLayout = DataGridViewImageCellLayout.Zoom}
            Dim items = ComboItems(c)
            If items IsNot Nothing Then
                Dim cell As New DataGridViewComboBoxCell()
                cell.Items.AddRange(items.ToArray())
                Return cell
            End If
            Return New DataGridViewTextBoxCell()
        End Function

        ''' <summary>The columns are shown with the names the designer gave them after adding them.</summary>
        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            ModelChanged()
        End Sub

        ''' <summary>A value a cell can't show (a combo value not among its items) is shown blank.</summary>
        Protected Overrides Sub OnDataError(displayErrorDialogIfNoHandler As Boolean, e As DataGridViewDataErrorEventArgs)
            e.ThrowException = False
        End Sub
    End Class

End Namespace

Namespace DevComponents.DotNetBar

    Partial Public Class ButtonX
        ''' <summary>Mono draws a button's text only where a whole line fits within a 4-pixel margin: the text
        ''' of a lower button is drawn here.</summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If ClientSize.Height - 8 < Font.Height Then
                TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, If(Enabled, ForeColor, SystemColors.GrayText),
                                      TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
            End If
        End Sub
    End Class

End Namespace
