Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms

' A mouse click on a control as the window system delivers it: the button-down and button-up
' messages go into the window's message queue together (Mono's XplatUI.PostMessage), and the
' message loop dispatches them, so whatever runs the loop while the press is handled sees the release.
' A grid cell's click is raised on the grid itself (both test projects use it).
Module Mouse

    Public Sub Click(c As Control, button As MouseButtons, p As Point)
        Dim msg = GetType(Control).Assembly.GetType("System.Windows.Forms.Msg")
        Dim post = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI").GetMethod("PostMessage", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static,
                                                                                                 Nothing, {GetType(IntPtr), msg, GetType(IntPtr), GetType(IntPtr)}, Nothing)
        Dim down = If(button = MouseButtons.Right, &H204, &H201) ' WM_RBUTTONDOWN, WM_LBUTTONDOWN; the up message follows
        ' Both carry the button (MK_RBUTTON, MK_LBUTTON), as X11 gives the buttons held before the event.
        Dim wParam As New IntPtr(If(button = MouseButtons.Right, 2, 1))
        Dim lParam As New IntPtr((p.Y << 16) Or (p.X And &HFFFF))
        For Each m In {down, down + 1}
            post.Invoke(Nothing, {c.Handle, [Enum].ToObject(msg, m), wParam, lParam})
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>A click on a grid's cell, as the mouse gives it: it selects the cell, or opens the
    ''' editor of the cell already selected.</summary>
    Public Sub Click(row As DataGridViewRow, col As Integer)
        Dim r = row.DataGridView.GetCellDisplayRectangle(col, row.Index, False)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
        For Each raise In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
            GetType(Control).GetMethod(raise, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(row.DataGridView, {e})
        Next
    End Sub

End Module
