' Stand-in for Autodesk.Revit.UI.TaskDialog (see Attributes.vb): a real modal WinForms dialog with
' the main instruction, the content, the command links and the common buttons; Show answers the
' button or link the user pressed.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Autodesk.Revit.UI

    Public Enum TaskDialogResult
        None = 0
        Ok = 1
        Cancel = 2
        Retry = 4
        Yes = 6
        No = 7
        Close = 8
        CommandLink1 = 1001
        CommandLink2 = 1002
        CommandLink3 = 1003
        CommandLink4 = 1004
    End Enum

    <Flags>
    Public Enum TaskDialogCommonButtons
        None = 0
        Ok = 1
        Yes = 2
        No = 4
        Cancel = 8
        Retry = 16
        Close = 32
    End Enum

    Public Enum TaskDialogCommandLinkId
        CommandLink1 = 1001
        CommandLink2 = 1002
        CommandLink3 = 1003
        CommandLink4 = 1004
    End Enum

    Public Enum TaskDialogIcon
        TaskDialogIconNone
        TaskDialogIconWarning
        TaskDialogIconError
        TaskDialogIconInformation
        TaskDialogIconShield
    End Enum

    Partial Public Class TaskDialog
        Private ReadOnly links As New List(Of KeyValuePair(Of TaskDialogCommandLinkId, String))

        Public Sub New(title As String)
            Me.Title = title
        End Sub

        Public Property Title As String
        Public Property Id As String = ""
        Public Property MainInstruction As String = ""
        Public Property MainContent As String = ""
        Public Property CommonButtons As TaskDialogCommonButtons = TaskDialogCommonButtons.None
        Public Property DefaultButton As TaskDialogResult = TaskDialogResult.None
        Public Property AllowCancellation As Boolean = True
        Public Property MainIcon As TaskDialogIcon = TaskDialogIcon.TaskDialogIconNone
        Public Property TitleAutoPrefix As Boolean = True

        Public Sub AddCommandLink(id As TaskDialogCommandLinkId, text As String)
            links.Add(New KeyValuePair(Of TaskDialogCommandLinkId, String)(id, text))
        End Sub

        ''' <summary>Shows the dialog and answers what the user pressed (Cancel when closed without a choice).</summary>
        Public Function Show() As TaskDialogResult
            Dim answer = If(AllowCancellation, TaskDialogResult.Cancel, TaskDialogResult.Close)
            ' MainIcon and Id are not used, so no icon appears. The Escape key does nothing
            ' because no CancelButton is set, whereas Revit lets Escape cancel when
            ' AllowCancellation is true.
            Using f As New Form With {.Text = If(TitleAutoPrefix, "Revit - ", "") & Title, .FormBorderStyle = FormBorderStyle.FixedDialog,
                    .MaximizeBox = False, .MinimizeBox = False, .StartPosition = FormStartPosition.CenterScreen, .Width = 460, .AutoSize = True,
                    .AutoSizeMode = AutoSizeMode.GrowAndShrink, .ControlBox = AllowCancellation}
                Dim panel As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .Padding = New Padding(10), .WrapContents = False}
                panel.Controls.Add(New Label With {.Text = MainInstruction, .AutoSize = True, .MaximumSize = New Size(420, 0),
                    .Font = New Font(f.Font.FontFamily, 11, FontStyle.Bold), .ForeColor = Color.DarkBlue})
                panel.Controls.Add(New Label With {.Text = MainContent, .AutoSize = True, .MaximumSize = New Size(420, 0)})
                For Each l In links
                    Dim id = l.Key
                    Dim b As New Button With {.Text = "➜ " & l.Value, .AutoSize = True, .MinimumSize = New Size(420, 30), .TextAlign = ContentAlignment.MiddleLeft, .Name = id.ToString()}
                    AddHandler b.Click, Sub()
                                            answer = CType(id, TaskDialogResult)
                                            f.Close()
                                        End Sub
                    panel.Controls.Add(b)
                Next
                Dim row As New FlowLayoutPanel With {.FlowDirection = FlowDirection.RightToLeft, .AutoSize = True, .MinimumSize = New Size(420, 0)}
                For Each pair In {(TaskDialogCommonButtons.Cancel, TaskDialogResult.Cancel, "Cancel"), (TaskDialogCommonButtons.Close, TaskDialogResult.Close, "Close"),
                                  (TaskDialogCommonButtons.Retry, TaskDialogResult.Retry, "Retry"), (TaskDialogCommonButtons.No, TaskDialogResult.No, "No"),
                                  (TaskDialogCommonButtons.Yes, TaskDialogResult.Yes, "Yes"), (TaskDialogCommonButtons.Ok, TaskDialogResult.Ok, "OK")}
                    If (CommonButtons And pair.Item1) = 0 Then Continue For
                    Dim result = pair.Item2
                    Dim b As New Button With {.Text = pair.Item3, .Name = result.ToString()}
                    AddHandler b.Click, Sub()
                                            answer = result
                                            f.Close()
                                        End Sub
                    row.Controls.Add(b)
                    ' Only common buttons can become the default button in this stub; a command
                    ' link named as DefaultButton is never made the accept button, as Revit would
                    ' do.
                    If result = DefaultButton Then f.AcceptButton = b
                Next
                If row.Controls.Count > 0 Then panel.Controls.Add(row)
                f.Controls.Add(panel)
                If ShowHook IsNot Nothing Then AddHandler f.Shown, Sub() ShowHook.Invoke(f)
                f.ShowDialog()
            End Using
            Return answer
        End Function

        ''' <summary>Called with each dialog once shown (tests press its buttons through it).</summary>
        Public Shared Property ShowHook As Action(Of Form)
    End Class

End Namespace
