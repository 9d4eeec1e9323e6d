Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Public Class ExtEvent_ShutPalette
    Implements IExternalEventHandler

    Public Sub New()
        'NA
    End Sub

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Try
            ' A failure to launch the notifier is only logged, so the pane below is still hidden.
            Process.Start(DLLrunningPath & "\FLNotification.exe")
        Catch ex As Exception
            Logger("Failed showing NL Warning. " & vbCrLf & vbCrLf & ex.Message.ToString, True, True)
        End Try

        ' The pane is looked up by docPaneID on the shared UI application and hidden, which leaves
        ' it registered so it can be shown again.
        Dim DPanel As Autodesk.Revit.UI.DockablePane = shareduiApp.GetDockablePane(docPaneID)
        DPanel.Hide()

        Logger("Automatically Shut Down FB Pallete.", True, True)
    End Sub

    Private Sub AlertClicked(alertId As Long)

    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName

    End Function
End Class
