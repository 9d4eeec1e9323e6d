' Stand-in for the Metro tile parts of DevComponents DotNetBar for Windows Forms (MetroForm, MetroTilePanel,
' MetroTileItem, MetroTileFrame, eMetroTileColor), on Windows Forms: the panel lays out and paints its tiles
' with their title, text and image, a click on a tile raises the tile's Click, and a tile whose
' AutoRotateFramesInterval is above 0 shows its own face and each of its frames in turn.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar.Metro
    ' A tile's colour; Default is the base colour of StyleManager.MetroColorGeneratorParameters.
    Public Enum eMetroTileColor
        [Default]
        Blue
        Green
        Teal
        Orange
        Red
        Magenta
        Purple
        Brown
        Lime
        Pink
        Yellow
        Gray
        Navy
        Silver
    End Enum

    Partial Public Class MetroForm
        Inherits Form
    End Class

    ' A face of a tile besides its own: title, text and colour.
    Partial Public Class MetroTileFrame
        Inherits System.ComponentModel.Component

        Public Property Text As String = ""
        Public Property TitleText As String = ""
        Public Property TileColor As eMetroTileColor
        Public ReadOnly Property TileStyle As New ElementStyle()
        Public Property TitleTextAlignment As ContentAlignment = ContentAlignment.TopLeft
        Public Property TitleTextColor As Color = Color.Empty
        Public Property TitleTextFont As Font
    End Class

    ' A tile of a MetroTilePanel.
    Partial Public Class MetroTileItem
        Inherits BaseItem

        Private _interval As Integer
        Private _frame As Integer
        Private _lastTurn As Integer

        Public ReadOnly Property Frames As New Collection(Of MetroTileFrame)()
        Public Property ImageIndent As Point
        Public Property ImageTextAlignment As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property ItemAlignment As eItemAlignment
        ''' <summary>
        ''' Paint never reads SymbolColor and draws no symbol, while a DotNetBar tile draws its
        ''' symbol in this colour.
        ''' </summary>
        Public Property SymbolColor As Color
        Public Property TileColor As eMetroTileColor
        Public Property TileSize As New Size(150, 100)
        ''' <summary>
        ''' Paint never reads TileStyle, so a style set here changes nothing on screen, while in
        ''' DotNetBar the tile's ElementStyle takes part in how the tile is drawn, such as its
        ''' background and border.
        ''' </summary>
        Public ReadOnly Property TileStyle As New ElementStyle()
        Public Property TitleText As String = ""
        Public Property TitleTextAlignment As ContentAlignment = ContentAlignment.TopLeft
        Public Property TitleTextColor As Color = Color.Empty
        Public Property TitleTextFont As Font
        ' Where the panel last laid the tile out.
        Friend Property Bounds As Rectangle

        ' Milliseconds each face shows; 0 keeps the tile on its own face.
        Public Property AutoRotateFramesInterval As Integer
            Get
                Return _interval
            End Get
            Set(value As Integer)
                _interval = value
                _lastTurn = Environment.TickCount
                If value <= 0 AndAlso _frame <> 0 Then
                    _frame = 0
                    Refresh()
                End If
            End Set
        End Property

        ' Turns to the next face when its time has come; says whether it turned.
        Friend Function TurnIfDue() As Boolean
            If _interval <= 0 OrElse Frames.Count = 0 Then Return False
            If Environment.TickCount - _lastTurn < _interval Then Return False
            _lastTurn = Environment.TickCount
            _frame = (_frame + 1) Mod (Frames.Count + 1)
            Return True
        End Function

        Friend Sub Paint(g As Graphics, textFont As Font)
            Dim title = TitleText, text = Me.Text, color = TileColor, titleAlign = TitleTextAlignment
            Dim titleColor = TitleTextColor, titleFont = If(TitleTextFont, textFont), image = Me.Image
            If _frame > 0 AndAlso _frame <= Frames.Count Then
                Dim f = Frames(_frame - 1)
                title = f.TitleText : text = f.Text : color = f.TileColor : titleAlign = f.TitleTextAlignment
                titleColor = f.TitleTextColor : titleFont = If(f.TitleTextFont, textFont) : image = Nothing
            End If
            If titleColor.IsEmpty Then titleColor = Drawing.Color.White
            Using back As New SolidBrush(TileBackColor(color))
                g.FillRectangle(back, Bounds)
            End Using
            Dim inner = Rectangle.Inflate(Bounds, -6, -4)
            If image IsNot Nothing Then
                Dim r = Align(New Rectangle(Point.Empty, image.Size), inner, ImageTextAlignment)
                r.Offset(ImageIndent)
                g.DrawImage(image, r)
            End If
            Using fore As New SolidBrush(titleColor)
                Using sf = Format(titleAlign)
                    g.DrawString(title, titleFont, fore, inner, sf)
                End Using
                Dim titleHeight = CInt(Math.Ceiling(g.MeasureString(If(title = "", "X", title), titleFont).Height))
                Dim textArea = New Rectangle(inner.X, inner.Y + titleHeight, inner.Width, inner.Height - titleHeight)
                Using lines As New StringFormat(StringFormatFlags.LineLimit)
                    g.DrawString(text, textFont, fore, textArea, lines)
                End Using
            End Using
        End Sub

        Private Shared Function TileBackColor(c As eMetroTileColor) As Color
            Select Case c
                Case eMetroTileColor.Blue : Return Color.FromArgb(27, 161, 226)
                Case eMetroTileColor.Green : Return Color.FromArgb(96, 169, 23)
                Case eMetroTileColor.Teal : Return Color.FromArgb(0, 171, 169)
                Case eMetroTileColor.Orange : Return Color.FromArgb(250, 104, 0)
                Case eMetroTileColor.Red : Return Color.FromArgb(229, 20, 0)
                Case eMetroTileColor.Magenta : Return Color.FromArgb(216, 0, 115)
                Case eMetroTileColor.Purple : Return Color.FromArgb(162, 0, 255)
                Case eMetroTileColor.Brown : Return Color.FromArgb(160, 80, 0)
                Case eMetroTileColor.Lime : Return Color.FromArgb(164, 196, 0)
                Case eMetroTileColor.Pink : Return Color.FromArgb(230, 113, 184)
                Case eMetroTileColor.Yellow : Return Color.FromArgb(227, 200, 0)
                Case eMetroTileColor.Gray : Return Color.FromArgb(130, 130, 130)
                Case eMetroTileColor.Navy : Return Color.FromArgb(0, 80, 239)
                Case eMetroTileColor.Silver : Return Color.FromArgb(200, 200, 200)
                Case Else : Return StyleManager.MetroColorGeneratorParameters.BaseColor
            End Select
        End Function

        Private Shared Function Align(r As Rectangle, area As Rectangle, a As ContentAlignment) As Rectangle
            Dim x = area.X, y = area.Y
            Select Case a
                Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter : x = area.X + (area.Width - r.Width) \ 2
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight : x = area.Right - r.Width
            End Select
            Select Case a
                Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight : y = area.Y + (area.Height - r.Height) \ 2
                Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight : y = area.Bottom - r.Height
            End Select
            Return New Rectangle(x, y, r.Width, r.Height)
        End Function

        Private Shared Function Format(a As ContentAlignment) As StringFormat
            Dim sf As New StringFormat()
            Dim s = a.ToString()
            sf.Alignment = If(s.EndsWith("Center"), StringAlignment.Center, If(s.EndsWith("Right"), StringAlignment.Far, StringAlignment.Near))
            sf.LineAlignment = If(s.StartsWith("Middle"), StringAlignment.Center, If(s.StartsWith("Bottom"), StringAlignment.Far, StringAlignment.Near))
            Return sf
        End Function
    End Class

    ' A panel of tiles: its items (tiles, or item containers holding tiles under a title) are laid out in rows.
    Partial Public Class MetroTilePanel
        Inherits Panel

        Private Const Edge As Integer = 10
        Private ReadOnly _turn As New Timer() With {.Interval = 100}

        Public Sub New()
            Items = New SubItemsCollection(Nothing, Me)
            DoubleBuffered = True
            AddHandler _turn.Tick, AddressOf TurnTiles
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public Property ContainerControlProcessDialogKey As Boolean
        ''' <summary>
        ''' Neither drag flag is read anywhere: this panel only handles clicks. DotNetBar's tile
        ''' panel with drag and drop turned on lets the user drag tiles to new places.
        ''' </summary>
        Public Property DragDropSupport As Boolean
        Public Property EnableDragDrop As Boolean
        ''' <summary>
        ''' The key is kept and never read in this stub, while DotNetBar reads a control's
        ''' LicenseKey for its licence check.
        ''' </summary>
        Public Property LicenseKey As String = ""

        ' Every tile, in the order shown.
        Private ReadOnly Property Tiles As List(Of MetroTileItem)
            Get
                Dim list As New List(Of MetroTileItem)
                For Each item In Items
                    If TypeOf item Is MetroTileItem Then list.Add(DirectCast(item, MetroTileItem))
                    list.AddRange(item.SubItems.OfType(Of MetroTileItem)())
                Next
                Return list
            End Get
        End Property

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            _turn.Start()
        End Sub

        Protected Overrides Sub OnHandleDestroyed(e As EventArgs)
            _turn.Stop()
            MyBase.OnHandleDestroyed(e)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _turn.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Private Sub TurnTiles(sender As Object, e As EventArgs)
            Dim turned = False
            For Each t In Tiles
                If t.TurnIfDue() Then turned = True
            Next
            If turned Then Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            Dim x = Edge, y = Edge, rowHeight = 0
            Using fore As New SolidBrush(ForeColor)
                For Each item In Items
                    Dim container = TryCast(item, ItemContainer)
                    Dim spacing = If(container Is Nothing, 5, container.ItemSpacing)
                    Dim tiles As IEnumerable(Of BaseItem) = {item}
                    If container IsNot Nothing Then
                        If container.TitleText <> "" Then
                            If x > Edge Then x = Edge : y += rowHeight + spacing : rowHeight = 0
                            g.DrawString(container.TitleText, Font, fore, x, y)
                            y += CInt(g.MeasureString(container.TitleText, Font).Height) + spacing
                        End If
                        tiles = container.SubItems
                    End If
                    For Each t In tiles.OfType(Of MetroTileItem)()
                        Dim size = t.TileSize
                        If x > Edge AndAlso x + size.Width > ClientSize.Width - Edge AndAlso (container Is Nothing OrElse container.MultiLine) Then
                            x = Edge : y += rowHeight + spacing : rowHeight = 0
                        End If
                        t.Bounds = New Rectangle(x, y, size.Width, size.Height)
                        t.Paint(g, Font)
                        x += size.Width + spacing
                        rowHeight = Math.Max(rowHeight, size.Height)
                    Next
                Next
            End Using
        End Sub

        ' The form scales its controls to the font in use; the tiles scale with the panel.
        Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
            MyBase.ScaleControl(factor, specified)
            For Each t In Tiles
                t.TileSize = New Size(CInt(t.TileSize.Width * factor.Width), CInt(t.TileSize.Height * factor.Height))
            Next
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim hit = Tiles.FirstOrDefault(Function(t) t.Bounds.Contains(e.Location))
            If hit IsNot Nothing Then hit.PerformClick()
        End Sub
    End Class
End Namespace
