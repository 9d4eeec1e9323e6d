' Stand-in for DevComponents DotNetBar SuperGrid (Windows Forms): SuperGridControl on the WinForms
' DataGridView. The grid keeps a tree of panels and rows (PrimaryGrid); the view shows the rows of
' the primary panel, with the rows and sub-panels of an expanded row below it (a sub-panel shows its
' caption, its own column names and its rows, each cell edited as its column says: a combo editor
' offers the items of its EditorParams). A click on the expand cell raises BeforeExpand (which may
' cancel) and opens the row; a click selects a cell and a second click, F2 or typing edits it (a
' combo opens on the cell's value and commits the item picked); a changed value raises
' CellValueChanged; the Delete key raises RowDeleting (which may cancel) and removes the selected
' rows; typing into the insert row adds a row. Selected rows stay selected when the view is filled
' again; the model may change from any thread (the view is filled on the control's own).
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar.SuperGrid.Style

    Public Enum Alignment
        NotSet
        TopLeft
        TopCenter
        TopRight
        MiddleLeft
        MiddleCenter
        MiddleRight
        BottomLeft
        BottomCenter
        BottomRight
    End Enum

    Partial Public Class BackColorBlend
        Public Property Colors As Color()
        Public Property Positions As Single()
    End Class

    Partial Public Class Background
        Public Sub New()
        End Sub
        Public Sub New(color1 As Color)
            Me.Color1 = color1
        End Sub
        Public Sub New(color1 As Color, color2 As Color, gradientAngle As Integer)
            Me.Color1 = color1
            Me.Color2 = color2
            Me.GradientAngle = gradientAngle
        End Sub
        Public Property BackColorBlend As BackColorBlend
        Public Property Color1 As Color
        Public Property Color2 As Color
        Public Property GradientAngle As Integer
    End Class

    Partial Public Class VisualStyle
        Public Property Alignment As Alignment
        Public Property Background As Background
        Public Property GroupBoxBackground As Background
    End Class

    Partial Public Class VisualStyles
        Public ReadOnly Property [Default] As New VisualStyle()
        Public ReadOnly Property MouseOver As New VisualStyle()
        Public ReadOnly Property Selected As New VisualStyle()
        Public ReadOnly Property SelectedMouseOver As New VisualStyle()
    End Class

    Partial Public Class DefaultVisualStyles
        Public ReadOnly Property CaptionStyles As New VisualStyles()
        Public ReadOnly Property CellStyles As New VisualStyles()
        Public ReadOnly Property FilterColumnHeaderStyles As New VisualStyles()
        Public ReadOnly Property GroupByStyles As New VisualStyles()
    End Class

End Namespace

Namespace DevComponents.DotNetBar.SuperGrid

    Public Enum ColumnAutoSizeMode
        NotSet
        None
        AllCells
        DisplayedCells
        ColumnHeader
        Fill
    End Enum

    Public Enum ColumnResizeMode
        None
        MoveAdjacentElements
        MaintainTotalWidth
        AutoSize
    End Enum

    Public Enum ImageVisibility
        NotSet
        Auto
        Always
        Never
    End Enum

    ''' <summary>Editor types a column names: the image editor shows the cell's picture.</summary>
    Partial Public Class GridImageEditControl
    End Class

    Partial Public Class GridLabelXEditControl
    End Class

    Partial Public Class GridDoubleInputEditControl
    End Class

    ''' <summary>A row or panel of the grid.</summary>
    Partial Public Class GridElement
        Private _visible As Boolean = True
        Public Property Tag As Object
        Public Property [ReadOnly] As Boolean
        Friend Property ParentContainer As GridContainer

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Changed()
            End Set
        End Property

        ''' <summary>The panel the element is in (a panel's is itself).</summary>
        Public ReadOnly Property GridPanel As GridPanel
            Get
                Dim c = If(TypeOf Me Is GridPanel, DirectCast(Me, GridContainer), ParentContainer)
                While c IsNot Nothing AndAlso Not TypeOf c Is GridPanel
                    c = c.ParentContainer
                End While
                Return TryCast(c, GridPanel)
            End Get
        End Property

        ''' <summary>The control showing the element.</summary>
        Public ReadOnly Property SuperGrid As SuperGridControl
            Get
                Dim e As GridElement = Me
                While e.ParentContainer IsNot Nothing
                    e = e.ParentContainer
                End While
                Return TryCast(e, GridPanel)?.Owner
            End Get
        End Property

        Friend Sub Changed()
            SuperGrid?.ModelChanged()
        End Sub
    End Class

    Partial Public Class GridItemsCollection
        Inherits System.Collections.ObjectModel.Collection(Of GridElement)
        Private ReadOnly owner As GridContainer
        Public Sub New(owner As GridContainer)
            Me.owner = owner
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As GridElement)
            item.ParentContainer = owner
            MyBase.InsertItem(index, item)
            owner.Changed()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            owner.Changed()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            owner.Changed()
        End Sub
    End Class

    ''' <summary>An element holding rows.</summary>
    Partial Public Class GridContainer
        Inherits GridElement
        Public Sub New()
            Rows = New GridItemsCollection(Me)
        End Sub
        Public ReadOnly Property Rows As GridItemsCollection
        Public Property Expanded As Boolean
    End Class

    ''' <summary>A cell of a row.</summary>
    Partial Public Class GridCell
        Private _value As Object
        Public Sub New(value As Object)
            _value = value
        End Sub
        Public Property GridRow As GridRow
        Public ReadOnly Property ColumnIndex As Integer
            Get
                Return If(GridRow Is Nothing, -1, GridRow.Cells.IndexOf(Me))
            End Get
        End Property
        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                _value = value
                GridRow?.Changed()
            End Set
        End Property
    End Class

    ''' <summary>A row: its cells, and rows or panels below it.</summary>
    Partial Public Class GridRow
        Inherits GridContainer
        Public Sub New()
        End Sub
        Public Sub New(ParamArray values As Object())
            For Each v In values
                Cells.Add(New GridCell(v) With {.GridRow = Me})
            Next
        End Sub
        Public ReadOnly Property Cells As New List(Of GridCell)
        ''' <summary>
        ''' A row's own ShowCheckBox is never read here, since only the primary panel's ShowCheckBox
        ''' decides whether the check column shows. SuperGrid reads it to show or hide that row's
        ''' check box.
        ''' </summary>
        Public Property ShowCheckBox As Boolean
        Public Property Checked As Boolean
    End Class

    ''' <summary>A text row of a panel.</summary>
    Partial Public Class GridTextRow
        Inherits GridElement
        Public Property Text As String = ""
    End Class

    Partial Public Class GridCaption
        Inherits GridTextRow
    End Class

    Partial Public Class GridGroupByRow
        Inherits GridTextRow
        Public Property FilterImageVisibility As ImageVisibility
    End Class

    Partial Public Class GridColumnHeader
        ''' <summary>
        ''' These header settings are only stored. The view's header height and sort glyphs come
        ''' from the DataGridView itself, and no filter image is drawn, while SuperGrid lays out and
        ''' draws its column header by these values.
        ''' </summary>
        Public Property FilterImageAlignment As Style.Alignment
        Public Property FilterImageVisibility As ImageVisibility
        Public Property RowHeight As Integer
        Public Property SortImageAlignment As Style.Alignment
    End Class

    Partial Public Class GridFilter
        Public Property Visible As Boolean
    End Class

    Partial Public Class FilterExprColors
        Public Property SysFunction As Color
    End Class

    ''' <summary>A column of a panel.</summary>
    Partial Public Class GridColumn
        Inherits Component
        Public Sub New()
        End Sub
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public Property Name As String = ""
        Public Property HeaderText As String
        Public Property AutoSizeMode As ColumnAutoSizeMode
        Public Property EditorType As Type
        Public Property AllowEdit As Boolean = True
        Public Property ResizeMode As ColumnResizeMode = ColumnResizeMode.MoveAdjacentElements
        Public Property InfoImageAlignment As Style.Alignment
        ''' <summary>
        ''' Fill never copies Width into the view's column, so setting it changes nothing here,
        ''' while in SuperGrid a column's Width sets how wide the column is drawn.
        ''' </summary>
        Public Property Width As Integer = 100
    End Class

    Partial Public Class GridColumnCollection
        Inherits System.Collections.ObjectModel.Collection(Of GridColumn)
        Private ReadOnly owner As GridPanel
        Public Sub New(owner As GridPanel)
            Me.owner = owner
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As GridColumn)
            item.Panel = owner
            MyBase.InsertItem(index, item)
            owner.Changed()
        End Sub
    End Class

    ''' <summary>A panel: columns and rows.</summary>
    Partial Public Class GridPanel
        Inherits GridContainer
        Public Sub New()
            Columns = New GridColumnCollection(Me)
        End Sub
        Friend Property Owner As SuperGridControl
        Public ReadOnly Property Columns As GridColumnCollection
        Public Property Caption As GridTextRow = New GridCaption()
        ''' <summary>
        ''' DefaultVisualStyles, ColumnHeader, Filter and GroupByRow are kept but never read when
        ''' the view is filled, so no styles, backgrounds, filter row or group-by row show in this
        ''' stub. SuperGrid uses them to style a panel and to show its filter and group-by rows.
        ''' </summary>
        Public ReadOnly Property DefaultVisualStyles As New Style.DefaultVisualStyles()
        Public ReadOnly Property ColumnHeader As New GridColumnHeader()
        Public ReadOnly Property Filter As New GridFilter()
        Public ReadOnly Property GroupByRow As New GridGroupByRow()
        Public Property ShowTreeButtons As Boolean
        ''' <summary>
        ''' ShowTreeLines, ShowRowGridIndex, UseAlternateRowStyle, NullString, the filtering and
        ''' resize switches, RowHeaderWidth and DefaultRowHeight are only stored, and nothing in
        ''' this stub reads them. SuperGrid uses them to draw tree lines, row indexes, alternate row
        ''' colours and filter rows, to show NullString for empty values and to size its rows.
        ''' </summary>
        Public Property ShowTreeLines As Boolean
        Public Property ShowRowGridIndex As Boolean
        Public Property ShowCheckBox As Boolean
        Public Property AllowRowDelete As Boolean
        Public Property AllowRowInsert As Boolean
        Public Property ShowInsertRow As Boolean
        Public Property UseAlternateRowStyle As Boolean
        Public Property EnableFiltering As Boolean
        Public Property EnableColumnFiltering As Boolean
        Public Property EnableRowFiltering As Boolean
        Public Property AllowRowHeaderResize As Boolean
        Public Property AllowRowResize As Boolean
        Public Property NullString As String = ""
        Public Property RowHeaderWidth As Integer
        Public Property DefaultRowHeight As Integer

        ''' <summary>Removes the rows.</summary>
        Public Sub ClearAll()
            Rows.Clear()
        End Sub

        ''' <summary>The rows of this panel selected in the grid.</summary>
        Public Function GetSelectedRows() As List(Of GridElement)
            Return If(SuperGrid?.GetSelectedRows().Where(Function(r) r.ParentContainer Is Me).ToList(), New List(Of GridElement))
        End Function
    End Class

    Partial Public Class GridBeforeExpandEventArgs
        Inherits CancelEventArgs
        Public Sub New(panel As GridPanel, container As GridContainer)
            GridPanel = panel
            GridContainer = container
        End Sub
        Public ReadOnly Property GridPanel As GridPanel
        Public ReadOnly Property GridContainer As GridContainer
    End Class

    Partial Public Class GridCellValueChangedEventArgs
        Inherits EventArgs
        Public Sub New(panel As GridPanel, cell As GridCell, oldValue As Object, newValue As Object)
            GridPanel = panel
            GridCell = cell
            Me.OldValue = oldValue
            Me.NewValue = newValue
        End Sub
        Public ReadOnly Property GridPanel As GridPanel
        Public ReadOnly Property GridCell As GridCell
        Public ReadOnly Property OldValue As Object
        Public ReadOnly Property NewValue As Object
    End Class

    Partial Public Class GridCellValidatedEventArgs
        Inherits EventArgs
        Public Sub New(panel As GridPanel, cell As GridCell)
            GridPanel = panel
            GridCell = cell
        End Sub
        Public ReadOnly Property GridPanel As GridPanel
        Public ReadOnly Property GridCell As GridCell
    End Class

    Partial Public Class GridRowDeletingEventArgs
        Inherits CancelEventArgs
        Public Sub New(panel As GridPanel)
            GridPanel = panel
        End Sub
        Public ReadOnly Property GridPanel As GridPanel
    End Class

    ''' <summary>The grid control, drawn by a DataGridView.</summary>
    Partial Public Class SuperGridControl
        Inherits DataGridView

        Private updating As Integer
        Private filling As Boolean
        Private raising As Boolean
        Private columnKinds As String
        Private refillAfterEvent As Boolean
        Private ReadOnly shown As New List(Of GridElement)

        Public Sub New()
            PrimaryGrid = New GridPanel() With {.Owner = Me}
            AllowUserToDeleteRows = False
            AllowUserToAddRows = False
            RowHeadersVisible = False
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
            EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            BackgroundColor = SystemColors.Window
        End Sub

        Public ReadOnly Property PrimaryGrid As GridPanel
        Public ReadOnly Property FilterExprColors As New FilterExprColors()
        ''' <summary>
        ''' LicenseKey, ShowCustomFilterHelp and FilterExprColors are only stored and never read
        ''' here, while DotNetBar reads LicenseKey for its licence check.
        ''' </summary>
        Public Property LicenseKey As String
        Public Property ShowCustomFilterHelp As Boolean

        Public Shadows Event CellValueChanged As EventHandler(Of GridCellValueChangedEventArgs)
        Public Event CellValidated2 As EventHandler(Of GridCellValidatedEventArgs)
        Public Event RowDeleting As EventHandler(Of GridRowDeletingEventArgs)
        Public Event BeforeExpand As EventHandler(Of GridBeforeExpandEventArgs)

        Public Sub BeginUpdate()
            updating += 1
        End Sub

        Public Sub EndUpdate()
            updating = Math.Max(0, updating - 1)
            If updating = 0 Then ModelChanged()
        End Sub

        ''' <summary>The selected rows.</summary>
        Public Function GetSelectedRows() As List(Of GridElement)
            Dim result As New List(Of GridElement)
            For Each r As DataGridViewRow In Rows
                If r.Index < shown.Count AndAlso r.Selected Then
                    If Not result.Contains(shown(r.Index)) Then result.Add(shown(r.Index))
                End If
            Next
            Return result
        End Function

        ''' <summary>Shows the model again after a change.</summary>
        Friend Sub ModelChanged()
            Dim host As Control = If(IsHandleCreated, Me, TopLevelControl)
            If host IsNot Nothing AndAlso host.IsHandleCreated AndAlso host.InvokeRequired Then
                host.Invoke(New MethodInvoker(AddressOf ModelChanged))
                Return
            End If
            If raising Then
                refillAfterEvent = True
                Return
            End If
            If updating > 0 OrElse filling Then Return
            filling = True
            Try
                Fill()
            Finally
                filling = False
            End Try
        End Sub

        Private ReadOnly Property CheckColumn As Boolean
            Get
                Return PrimaryGrid.ShowCheckBox
            End Get
        End Property

        Private ReadOnly Property FirstData As Integer
            Get
                Return 1 + If(CheckColumn, 1, 0)
            End Get
        End Property

        Private Sub Fill()
            Dim want = Math.Max(PrimaryGrid.Columns.Count, WidestPanel(PrimaryGrid)) + FirstData
            Dim kinds = want & String.Concat(PrimaryGrid.Columns.Select(Function(c) "|" & c.Name & ":" & c.EditorType?.FullName & ":" & If(c.EditorParams Is Nothing, 0, c.EditorParams.GetHashCode())))
            If columnKinds <> kinds Then
                columnKinds = kinds
                CurrentCell = Nothing
                Rows.Clear()
                Columns.Clear()
                Columns.Add(New DataGridViewTextBoxColumn() With {.HeaderText = "", .Width = 24, .ReadOnly = True, .Visible = PrimaryGrid.ShowTreeButtons OrElse HasChildRows(PrimaryGrid)})
                If CheckColumn Then Columns.Add(New DataGridViewCheckBoxColumn() With {.HeaderText = "", .Width = 24})
                For Each c In PrimaryGrid.Columns
                    Dim col As DataGridViewColumn
                    If c.EditorType Is GetType(GridImageEditControl) Then
                        col = New DataGridViewImageColumn() With {.ImageLayout = DataGridViewImageCellLayout.Zoom}
                    ElseIf ComboItems(c) IsNot Nothing Then
                        col = New DataGridViewComboBoxColumn()
                        DirectCast(col, DataGridViewComboBoxColumn).Items.AddRange(ComboItems(c).ToArray())
                    Else
                        ' In this stub GridLabelXEditControl, GridDoubleInputEditControl and any
                        ' other non-image editor type give a plain text cell unless the column
                        ' yields combo items. SuperGrid edits such a column with the named editor,
                        ' for example a LabelX or a numeric double input.
                        col = New DataGridViewTextBoxColumn()
                    End If
                    col.HeaderText = If(c.HeaderText, c.Name)
                    ' Only Fill and AllCells are carried over to the view. DisplayedCells,
                    ' ColumnHeader and the other modes leave the column at the DataGridView's own
                    ' width here, while SuperGrid sizes a column by its shown cells or its header
                    ' text for those modes.
                    If c.AutoSizeMode = ColumnAutoSizeMode.Fill Then col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    If c.AutoSizeMode = ColumnAutoSizeMode.AllCells Then col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    Columns.Add(col)
                Next
                For i = PrimaryGrid.Columns.Count To want - FirstData - 1
                    Columns.Add(New DataGridViewTextBoxColumn() With {.HeaderText = ""})
                Next
            End If
            AllowUserToAddRows = PrimaryGrid.ShowInsertRow AndAlso PrimaryGrid.AllowRowInsert
            Dim selected = GetSelectedRows()
            Rows.Clear()
            shown.Clear()
            AddRows(PrimaryGrid, 0)
            ClearSelection()
            For i = 0 To shown.Count - 1
                If selected.Contains(shown(i)) Then Rows(i).Selected = True
            Next
        End Sub

        Private Shared Function HasChildRows(c As GridContainer) As Boolean
            Return c.Rows.OfType(Of GridRow).Any(Function(r) r.Rows.Count > 0)
        End Function

        Private Sub AddRows(container As GridContainer, depth As Integer)
            For Each el In container.Rows
                If Not el.Visible Then Continue For
                Dim i = Rows.Add()
                shown.Add(el)
                Dim view = Rows(i)
                Dim indent = New String(" "c, depth * 2)
                If TypeOf el Is GridPanel Then
                    Dim p = DirectCast(el, GridPanel)
                    view.Cells(0).Value = indent & "▸"
                    ' The caption, then the panel's own column names on a row of their own: text cells.
                    Dim header = Rows(Rows.Add())
                    shown.Add(p)
                    For c = FirstData To Columns.Count - 1
                        view.Cells(c) = New DataGridViewTextBoxCell()
                        header.Cells(c) = New DataGridViewTextBoxCell()
                    Next
                    If Columns.Count > FirstData Then view.Cells(FirstData).Value = If(p.Caption Is Nothing, "", p.Caption.Text)
                    view.ReadOnly = True
                    view.DefaultCellStyle.BackColor = SystemColors.Control
                    For c = 0 To p.Columns.Count - 1
                        header.Cells(c + FirstData).Value = If(p.Columns(c).HeaderText, p.Columns(c).Name)
                    Next
                    header.ReadOnly = True
                    header.DefaultCellStyle.BackColor = SystemColors.ControlLight
                    AddRows(p, depth + 1)
                ElseIf TypeOf el Is GridRow Then
                    Dim r = DirectCast(el, GridRow)
                    view.Cells(0).Value = indent & If(r.Rows.Count > 0, If(r.Expanded, "−", "+"), "")
                    If CheckColumn Then view.Cells(1).Value = r.Checked
                    ' Each cell is edited as its panel's column says (a sub-panel's cells are made so).
                    Dim panel = If(r.GridPanel, PrimaryGrid)
                    For c = FirstData To Columns.Count - 1
                        If panel IsNot PrimaryGrid Then view.Cells(c) = If(c - FirstData < panel.Columns.Count, NewCell(panel.Columns(c - FirstData)), New DataGridViewTextBoxCell())
                        view.Cells(c).ReadOnly = c - FirstData >= panel.Columns.Count OrElse Not panel.Columns(c - FirstData).AllowEdit
                    Next
                    For c = 0 To Math.Min(r.Cells.Count, Columns.Count - FirstData) - 1
                        Dim v = r.Cells(c).Value
                        Dim target = view.Cells(c + FirstData)
                        If TypeOf target Is DataGridViewImageCell AndAlso Not TypeOf v Is Image Then v = Nothing
                        If Not TypeOf target Is DataGridViewImageCell AndAlso TypeOf v Is Image Then v = Nothing
                        target.Value = v
                    Next
                    view.ReadOnly = r.ReadOnly
                    If r.Expanded Then AddRows(r, depth + 1)
                End If
            Next
        End Sub

        ''' <summary>Opens or closes a row as a click on its expand cell does.</summary>
        Public Sub ToggleRow(r As GridRow)
            If Not r.Expanded Then
                Dim args As New GridBeforeExpandEventArgs(r.GridPanel, r)
                RaiseEvent BeforeExpand(Me, args)
                If args.Cancel Then Return
            End If
            r.Expanded = Not r.Expanded
            ModelChanged()
        End Sub

        Protected Overrides Sub OnCellClick(e As DataGridViewCellEventArgs)
            MyBase.OnCellClick(e)
            If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 AndAlso e.RowIndex < shown.Count AndAlso TypeOf shown(e.RowIndex) Is GridRow Then
                Dim r = DirectCast(shown(e.RowIndex), GridRow)
                If r.Rows.Count > 0 Then BeginInvoke(New MethodInvoker(Sub() ToggleRow(r)))
            End If
        End Sub

        Protected Overrides Sub OnCurrentCellDirtyStateChanged(e As EventArgs)
            MyBase.OnCurrentCellDirtyStateChanged(e)
            If IsCurrentCellDirty AndAlso TypeOf CurrentCell Is DataGridViewCheckBoxCell Then CommitEdit(DataGridViewDataErrorContexts.Commit)
        End Sub

        ''' <summary>A combo cell's editor commits the item the user picks from its list.</summary>
        Protected Overrides Sub OnEditingControlShowing(e As DataGridViewEditingControlShowingEventArgs)
            MyBase.OnEditingControlShowing(e)
            Dim combo = TryCast(e.Control, ComboBox)
            If combo Is Nothing Then Return
            RemoveHandler combo.SelectionChangeCommitted, AddressOf ComboPicked
            AddHandler combo.SelectionChangeCommitted, AddressOf ComboPicked
        End Sub

        Private Sub ComboPicked(sender As Object, e As EventArgs)
            CommitEdit(DataGridViewDataErrorContexts.Commit)
        End Sub

        ''' <summary>The grid is bound to no data source. Mono's grid rebinds, ending (committing) the edit
        ''' in progress, when the form's binding context is first made: a combo editor asks for it while
        ''' it is set up.</summary>
        Protected Overrides Sub OnBindingContextChanged(e As EventArgs)
            If Not IsCurrentCellInEditMode Then MyBase.OnBindingContextChanged(e)
        End Sub

        Protected Overrides Sub OnCellValueChanged(e As DataGridViewCellEventArgs)
            MyBase.OnCellValueChanged(e)
            If filling OrElse e.RowIndex < 0 Then Return
            Dim view = Rows(e.RowIndex)
            Dim v = view.Cells(e.ColumnIndex).Value
            Dim r As GridRow
            If e.RowIndex < shown.Count Then
                r = TryCast(shown(e.RowIndex), GridRow)
            Else
                ' A value typed into the insert row makes a new row of the primary panel. Mono's
                ' grid commits that row without the value, which validation kept.
                If IsNothing(v) OrElse CStr(v) = "" Then v = typedNew
                typedNew = Nothing
                If IsNothing(v) OrElse CStr(v) = "" Then Return
                r = New GridRow(New Object(PrimaryGrid.Columns.Count - 1) {})
                filling = True
                PrimaryGrid.Rows.Add(r)
                filling = False
                shown.Add(r)
            End If
            If r Is Nothing Then Return
            If CheckColumn AndAlso e.ColumnIndex = 1 Then
                r.Checked = CBool(If(view.Cells(1).Value, False))
                Return
            End If
            Dim c = e.ColumnIndex - FirstData
            If c < 0 Then Return
            While r.Cells.Count <= c
                r.Cells.Add(New GridCell(Nothing) With {.GridRow = r})
            End While
            Dim old = r.Cells(c).Value
            If Equals(old, v) Then Return
            filling = True
            r.Cells(c).Value = v
            filling = False
            ' The handler may change the model; the view is filled again once the edit is done.
            raising = True
            Try
                RaiseEvent CellValueChanged(Me, New GridCellValueChangedEventArgs(r.GridPanel, r.Cells(c), old, r.Cells(c).Value))
            Finally
                raising = False
            End Try
            If refillAfterEvent Then
                refillAfterEvent = False
                BeginInvoke(New MethodInvoker(AddressOf ModelChanged))
            End If
        End Sub

        Private typedNew As Object

        Protected Overrides Sub OnCellValidating(e As DataGridViewCellValidatingEventArgs)
            MyBase.OnCellValidating(e)
            If e.RowIndex >= shown.Count Then typedNew = e.FormattedValue
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.Delete AndAlso Not IsCurrentCellInEditMode AndAlso PrimaryGrid.AllowRowDelete Then
                DeleteSelectedRows()
                e.Handled = True
                Return
            End If
            MyBase.OnKeyDown(e)
        End Sub

        ''' <summary>Deletes the selected rows as the Delete key does, after RowDeleting.</summary>
        Public Sub DeleteSelectedRows()
            Dim sel = GetSelectedRows()
            If sel.Count = 0 Then Return
            Dim args As New GridRowDeletingEventArgs(sel(0).GridPanel)
            RaiseEvent RowDeleting(Me, args)
            If args.Cancel Then Return
            For Each el In sel
                el.ParentContainer?.Rows.Remove(el)
            Next
        End Sub
    End Class

End Namespace
