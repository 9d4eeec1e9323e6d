' Stand-in for DevComponents DotNetBar (Windows Forms): SuperTabControl, a tab control whose strip
' is drawn here (tabs, close buttons, control-box items) over the panels of its tabs (a tab with no
' panel of its own leaves the shown panel in place). A click selects a tab (SelectedTabChanging,
' which may cancel, then SelectedTabChanged and the item's Click), a double click raises
' TabStripMouseDoubleClick, dragging a tab reorders (TabMoved) and leaves it selected, and the
' close button raises TabItemClose (which may cancel). Between BeginInit and EndInit no events are
' raised.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    ''' <summary>The page of a tab.</summary>
    Partial Public Class SuperTabControlPanel
        Inherits Panel
        Public Property TabItem As SuperTabItem
        Public Property CanvasColor As Color = SystemColors.Control
        Private _dock As DockStyle = DockStyle.Fill
        ''' <summary>The page always fills the space below the strip; the setting is kept only.</summary>
        Public Shadows Property Dock As DockStyle
            Get
                Return _dock
            End Get
            Set(value As DockStyle)
                _dock = value
            End Set
        End Property
    End Class

    ''' <summary>A tab of a SuperTabControl.</summary>
    Partial Public Class SuperTabItem
        Inherits BaseItem
        Public Property AttachedControl As Control
        Public Property TabColor As Color = Color.Empty
    End Class

    ''' <summary>The buttons at the strip's end: the menu, the close box and items the code adds.</summary>
    Partial Public Class SuperTabControlBox
        Inherits BaseItem
        Public ReadOnly Property MenuBox As New BaseItem() With {.Visible = False}
        Public ReadOnly Property CloseBox As New BaseItem() With {.Visible = False}
    End Class

    Partial Public Class SuperTabStripSelectedTabChangingEventArgs
        Inherits CancelEventArgs
        Public Sub New(oldValue As BaseItem, newValue As BaseItem)
            Me.OldValue = oldValue
            Me.NewValue = newValue
        End Sub
        Public ReadOnly Property OldValue As BaseItem
        Public ReadOnly Property NewValue As BaseItem
    End Class

    Partial Public Class SuperTabStripSelectedTabChangedEventArgs
        Inherits EventArgs
        Public Sub New(oldValue As BaseItem, newValue As BaseItem)
            Me.OldValue = oldValue
            Me.NewValue = newValue
        End Sub
        Public ReadOnly Property OldValue As BaseItem
        Public ReadOnly Property NewValue As BaseItem
        ''' <summary>Set by handlers; the change has already happened.</summary>
        Public Property Cancel As Boolean
    End Class

    Partial Public Class SuperTabStripTabItemCloseEventArgs
        Inherits CancelEventArgs
        Public Sub New(tab As BaseItem)
            Me.Tab = tab
        End Sub
        Public ReadOnly Property Tab As BaseItem
    End Class

    Partial Public Class SuperTabStripTabMovedEventArgs
        Inherits CancelEventArgs
        Public Sub New(tab As BaseItem, oldOrder As List(Of BaseItem), newOrder As List(Of BaseItem))
            Me.Tab = tab
            Me.OldOrder = oldOrder
            Me.NewOrder = newOrder
        End Sub
        Public ReadOnly Property Tab As BaseItem
        Public ReadOnly Property OldOrder As List(Of BaseItem)
        Public ReadOnly Property NewOrder As List(Of BaseItem)
    End Class

    ''' <summary>Tabs over pages: the strip is drawn along one side, the selected tab's page fills the rest.</summary>
    Partial Public Class SuperTabControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly strip As New TabStrip(Me)
        Private initializing As Boolean
        Private _selected As SuperTabItem
        Private shownPanel As Control
        Private moving As Boolean
        Private pendingIndex As Integer = -1
        Private _alignment As eTabStripAlignment = eTabStripAlignment.Top

        Public Sub New()
            Tabs = New SubItemsCollection(Nothing, strip)
            AddHandler Tabs.Changed, AddressOf TabsChanged
            ControlBox.OwnerControl = strip
            AddHandler ControlBox.SubItems.Changed, Sub(s, e) strip.Invalidate()
            Controls.Add(strip)
        End Sub

        Public ReadOnly Property Tabs As SubItemsCollection
        Public ReadOnly Property ControlBox As New SuperTabControlBox()
        Public Property ReorderTabsEnabled As Boolean = True
        Public Property CloseButtonOnTabsVisible As Boolean
        Public Property CloseButtonOnTabsAlwaysDisplayed As Boolean = True
        ''' <summary>
        ''' The style is only stored: OnPaint below draws every tab the same flat way whatever it
        ''' holds, whereas DotNetBar draws the strip in the look of the chosen eSuperTabStyle.
        ''' </summary>
        Public Property TabStyle As eSuperTabStyle = eSuperTabStyle.Office2007
        Public Property TabFont As Font
        Public Property SelectedTabFont As Font

        Public Event SelectedTabChanging As EventHandler(Of SuperTabStripSelectedTabChangingEventArgs)
        Public Event SelectedTabChanged As EventHandler(Of SuperTabStripSelectedTabChangedEventArgs)
        Public Event TabItemClose As EventHandler(Of SuperTabStripTabItemCloseEventArgs)
        Public Event TabMoved As EventHandler(Of SuperTabStripTabMovedEventArgs)
        Public Event TabStripMouseDoubleClick As MouseEventHandler

        Public Property TabAlignment As eTabStripAlignment
            Get
                Return _alignment
            End Get
            Set(value As eTabStripAlignment)
                _alignment = value
                PerformLayout()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            initializing = False
            If pendingIndex >= 0 AndAlso pendingIndex < Tabs.Count Then
                SetSelected(DirectCast(Tabs(pendingIndex), SuperTabItem), False)
            ElseIf _selected Is Nothing AndAlso Tabs.Count > 0 Then
                SetSelected(DirectCast(Tabs(0), SuperTabItem), False)
            End If
            pendingIndex = -1
        End Sub

        Public Property SelectedTab As SuperTabItem
            Get
                Return _selected
            End Get
            Set(value As SuperTabItem)
                SelectTab(value, False)
            End Set
        End Property

        Public Property SelectedTabIndex As Integer
            Get
                Return If(_selected Is Nothing, -1, Tabs.IndexOf(_selected))
            End Get
            Set(value As Integer)
                If initializing OrElse value >= Tabs.Count Then
                    pendingIndex = value
                ElseIf value >= 0 Then
                    SelectTab(DirectCast(Tabs(value), SuperTabItem), False)
                End If
            End Set
        End Property

        Public ReadOnly Property SelectedPanel As SuperTabControlPanel
            Get
                Return If(_selected Is Nothing, Nothing, TryCast(_selected.AttachedControl, SuperTabControlPanel))
            End Get
        End Property

        ''' <summary>Adds a tab with its page at the end of the strip.</summary>
        Public Function CreateTab(text As String) As SuperTabItem
            Return CreateTab(text, Tabs.Count)
        End Function

        ''' <summary>Adds a tab with its page at the given place in the strip.</summary>
        Public Function CreateTab(text As String, insertPos As Integer) As SuperTabItem
            Dim item As New SuperTabItem With {.Text = text, .Name = text}
            Dim panel As New SuperTabControlPanel With {.TabItem = item}
            item.AttachedControl = panel
            Controls.Add(panel)
            Tabs.Insert(Math.Max(0, Math.Min(insertPos, Tabs.Count)), item)
            Return item
        End Function

        ''' <summary>Selects a tab as a click does: Changing (cancellable), Changed, then the tab's Click.</summary>
        Public Function SelectTab(item As SuperTabItem, byUser As Boolean) As Boolean
            If item Is _selected Then
                If byUser AndAlso item IsNot Nothing Then item.PerformClick()
                Return True
            End If
            If Not initializing Then
                Dim args As New SuperTabStripSelectedTabChangingEventArgs(_selected, item)
                RaiseEvent SelectedTabChanging(Me, args)
                If args.Cancel Then Return False
            End If
            SetSelected(item, Not initializing)
            If byUser AndAlso item IsNot Nothing Then item.PerformClick()
            Return True
        End Function

        Private Sub SetSelected(item As SuperTabItem, raise As Boolean)
            Dim old = _selected
            _selected = item
            ShowSelectedPanel()
            If raise Then RaiseEvent SelectedTabChanged(Me, New SuperTabStripSelectedTabChangedEventArgs(old, item))
        End Sub

        ''' <summary>Shows the selected tab's page; a tab with no page of its own leaves the page shown before in place.</summary>
        Private Sub ShowSelectedPanel()
            If _selected IsNot Nothing AndAlso _selected.AttachedControl IsNot Nothing Then shownPanel = _selected.AttachedControl
            For Each t In Tabs
                Dim item = TryCast(t, SuperTabItem)
                If item IsNot Nothing AndAlso item.AttachedControl IsNot Nothing Then
                    If item.AttachedControl.Parent IsNot Me Then Controls.Add(item.AttachedControl)
                    item.AttachedControl.Visible = item.AttachedControl Is shownPanel
                End If
            Next
            For Each c As Control In Controls
                If TypeOf c Is SuperTabControlPanel Then
                    Dim ti = DirectCast(c, SuperTabControlPanel).TabItem
                    If ti Is Nothing OrElse Not Tabs.Contains(ti) Then c.Visible = _selected IsNot Nothing AndAlso c Is shownPanel
                End If
            Next
            PerformLayout()
            strip.Invalidate()
        End Sub

        Private Sub TabsChanged(sender As Object, e As EventArgs)
            If initializing OrElse moving Then
                ShowSelectedPanel()
                Return
            End If
            If _selected IsNot Nothing AndAlso Not Tabs.Contains(_selected) Then
                _selected = Nothing
            End If
            If _selected Is Nothing AndAlso Tabs.Count > 0 Then
                SetSelected(DirectCast(Tabs(0), SuperTabItem), True)
            Else
                ShowSelectedPanel()
            End If
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is SuperTabControlPanel Then
                e.Control.Visible = DirectCast(e.Control, SuperTabControlPanel).TabItem IsNot Nothing AndAlso
                    DirectCast(e.Control, SuperTabControlPanel).TabItem Is _selected
            End If
        End Sub

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            Dim size = strip.StripSize()
            Dim page As Rectangle
            Select Case _alignment
                Case eTabStripAlignment.Left
                    strip.Bounds = New Rectangle(0, 0, size, Height)
                    page = New Rectangle(size, 0, Math.Max(0, Width - size), Height)
                Case eTabStripAlignment.Right
                    strip.Bounds = New Rectangle(Width - size, 0, size, Height)
                    page = New Rectangle(0, 0, Math.Max(0, Width - size), Height)
                Case eTabStripAlignment.Bottom
                    strip.Bounds = New Rectangle(0, Height - size, Width, size)
                    page = New Rectangle(0, 0, Width, Math.Max(0, Height - size))
                Case Else
                    strip.Bounds = New Rectangle(0, 0, Width, size)
                    page = New Rectangle(0, size, Width, Math.Max(0, Height - size))
            End Select
            For Each c As Control In Controls
                If TypeOf c Is SuperTabControlPanel AndAlso c.Bounds <> page Then c.Bounds = page
            Next
        End Sub

        Friend Sub CloseTab(item As SuperTabItem)
            Dim args As New SuperTabStripTabItemCloseEventArgs(item)
            RaiseEvent TabItemClose(Me, args)
            If args.Cancel Then Return
            Tabs.Remove(item)
            If item.AttachedControl IsNot Nothing Then Controls.Remove(item.AttachedControl)
        End Sub

        Friend Sub MoveTab(item As SuperTabItem, newIndex As Integer)
            Dim oldOrder = Tabs.ToList()
            Dim newOrder = Tabs.ToList()
            newOrder.Remove(item)
            newOrder.Insert(Math.Max(0, Math.Min(newIndex, newOrder.Count)), item)
            If newOrder.SequenceEqual(oldOrder) Then Return
            Dim args As New SuperTabStripTabMovedEventArgs(item, oldOrder, newOrder)
            RaiseEvent TabMoved(Me, args)
            If args.Cancel Then Return
            ' The moved tab stays selected: taking it out for the move selects no other.
            moving = True
            Tabs.Remove(item)
            Tabs.Insert(newOrder.IndexOf(item), item)
            moving = False
        End Sub

        Friend Sub OnStripDoubleClick(e As MouseEventArgs)
            RaiseEvent TabStripMouseDoubleClick(Me, e)
        End Sub

        ''' <summary>The strip: draws the tabs and the control-box items and turns mouse gestures into tab actions.</summary>
        Private Class TabStrip
            Inherits Control
            Private ReadOnly owner As SuperTabControl
            Private dragItem As SuperTabItem
            Private dragStart As Point

            Public Sub New(owner As SuperTabControl)
                Me.owner = owner
                SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
                BackColor = SystemColors.Control
            End Sub

            Private ReadOnly Property Vertical As Boolean
                Get
                    Return owner._alignment = eTabStripAlignment.Left OrElse owner._alignment = eTabStripAlignment.Right
                End Get
            End Property

            Private Function TabFont(item As SuperTabItem) As Font
                If item Is owner._selected AndAlso owner.SelectedTabFont IsNot Nothing Then Return owner.SelectedTabFont
                Return If(owner.TabFont, owner.Font)
            End Function

            Public Function StripSize() As Integer
                If Not Vertical Then Return 25
                Dim w = 60
                Using g = CreateGraphics()
                    For Each t In owner.Tabs
                        If t.Visible Then w = Math.Max(w, CInt(g.MeasureString(t.Text, TabFont(DirectCast(t, SuperTabItem))).Width) + 30)
                    Next
                End Using
                Return w
            End Function

            ''' <summary>The places of the visible tabs, then of the control-box items.</summary>
            Private Function TabPlaces() As List(Of KeyValuePair(Of BaseItem, Rectangle))
                Dim result As New List(Of KeyValuePair(Of BaseItem, Rectangle))
                Dim pos = 2
                Using g = CreateGraphics()
                    For Each t In owner.Tabs
                        If Not t.Visible Then Continue For
                        Dim r As Rectangle
                        If Vertical Then
                            r = New Rectangle(0, pos, Width, 24)
                            pos += 25
                        Else
                            Dim w = CInt(g.MeasureString(t.Text, TabFont(DirectCast(t, SuperTabItem))).Width) + If(owner.CloseButtonOnTabsVisible, 30, 14)
                            r = New Rectangle(pos, 0, w, Height)
                            pos += w + 1
                        End If
                        result.Add(New KeyValuePair(Of BaseItem, Rectangle)(t, r))
                    Next
                End Using
                For Each b In owner.ControlBox.SubItems
                    If Not b.Visible Then Continue For
                    If Vertical Then
                        result.Add(New KeyValuePair(Of BaseItem, Rectangle)(b, New Rectangle(0, pos, Width, 22)))
                        pos += 23
                    Else
                        result.Add(New KeyValuePair(Of BaseItem, Rectangle)(b, New Rectangle(pos + 2, 1, 22, Height - 2)))
                        pos += 25
                    End If
                Next
                Return result
            End Function

            Private Shared Function CloseRect(r As Rectangle) As Rectangle
                Return New Rectangle(r.Right - 16, r.Top + (r.Height - 10) \ 2, 10, 10)
            End Function

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                MyBase.OnPaint(e)
                For Each kv In TabPlaces()
                    Dim r = kv.Value
                    Dim tab = TryCast(kv.Key, SuperTabItem)
                    If tab IsNot Nothing Then
                        Dim sel = tab Is owner._selected
                        Using b As New SolidBrush(If(sel, Color.White, SystemColors.ControlLight))
                            e.Graphics.FillRectangle(b, r)
                        End Using
                        e.Graphics.DrawRectangle(SystemPens.ControlDark, r.X, r.Y, r.Width - 1, r.Height - 1)
                        Dim textRect = New Rectangle(r.X + 6, r.Y, r.Width - If(owner.CloseButtonOnTabsVisible, 22, 8), r.Height)
                        TextRenderer.DrawText(e.Graphics, tab.Text, TabFont(tab), textRect, SystemColors.ControlText, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
                        If owner.CloseButtonOnTabsVisible AndAlso (sel OrElse owner.CloseButtonOnTabsAlwaysDisplayed) Then
                            Dim c = CloseRect(r)
                            e.Graphics.DrawLine(SystemPens.ControlDarkDark, c.Left, c.Top, c.Right, c.Bottom)
                            e.Graphics.DrawLine(SystemPens.ControlDarkDark, c.Left, c.Bottom, c.Right, c.Top)
                        End If
                    ElseIf kv.Key.Image IsNot Nothing Then
                        e.Graphics.DrawImage(kv.Key.Image, New Rectangle(r.X + (r.Width - 16) \ 2, r.Y + (r.Height - 16) \ 2, 16, 16))
                        e.Graphics.DrawRectangle(SystemPens.ControlDark, r.X, r.Y, r.Width - 1, r.Height - 1)
                    Else
                        TextRenderer.DrawText(e.Graphics, If(kv.Key.Text = "", "+", kv.Key.Text), Font, r, SystemColors.ControlText)
                    End If
                Next
            End Sub

            Private Function HitTest(p As Point) As KeyValuePair(Of BaseItem, Rectangle)
                Return TabPlaces().FirstOrDefault(Function(kv) kv.Value.Contains(p))
            End Function

            Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
                MyBase.OnMouseDown(e)
                If e.Button <> MouseButtons.Left Then Return
                Dim hit = HitTest(e.Location)
                If hit.Key Is Nothing Then Return
                Dim tab = TryCast(hit.Key, SuperTabItem)
                If tab Is Nothing Then
                    hit.Key.PerformClick()
                    Return
                End If
                If owner.CloseButtonOnTabsVisible AndAlso CloseRect(hit.Value).Contains(e.Location) Then
                    owner.CloseTab(tab)
                    Return
                End If
                owner.SelectTab(tab, True)
                dragItem = tab
                dragStart = e.Location
            End Sub

            Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
                MyBase.OnMouseUp(e)
                If dragItem IsNot Nothing AndAlso owner.ReorderTabsEnabled AndAlso
                        Math.Abs(If(Vertical, e.Y - dragStart.Y, e.X - dragStart.X)) > 8 Then
                    Dim hit = HitTest(e.Location)
                    Dim target = TryCast(hit.Key, SuperTabItem)
                    If target IsNot Nothing AndAlso target IsNot dragItem Then owner.MoveTab(dragItem, owner.Tabs.IndexOf(target))
                End If
                dragItem = Nothing
            End Sub

            Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
                MyBase.OnMouseDoubleClick(e)
                If TypeOf HitTest(e.Location).Key Is SuperTabItem Then owner.OnStripDoubleClick(e)
            End Sub
        End Class
    End Class

End Namespace
