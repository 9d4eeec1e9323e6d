' Toggles a Revit dockable pane: if the window behind windowHwnd is visible, the pane is hidden,
' otherwise it is shown. When isFloating is set, showing first requests a floating license named
' after the machine and user. Success enables automatic registration and validation, sets
' Registered, starts inactiveTimer and reports the license status off the command thread. Failure
' turns those off but still shows the pane. clickedOnDialogX is False while the command runs and
' becomes True only after a normal finish.
Imports Autodesk.Revit.UI

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
Public Class ExtCmd_FB
    Implements IExternalCommand

#Region "Get Windows Hanlde to Run window"
    Declare Auto Function IsWindowVisible Lib "user32.dll" _
    (ByVal hWnd As IntPtr) As Boolean

    Declare Function SetWindowText Lib "user32.dll" _
        (ByVal hwnd As IntPtr, _
        ByVal windowName As String) As Boolean
#End Region

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Try
            Logger("Family Browser Command Icon Clicked", True, True)
            ' The pane is kept in fbDocablePane so it can be reached outside this call.
            Dim fbPane As DockablePane = shareduiApp.GetDockablePane(docPaneID)
            fbDocablePane = fbPane
            clickedOnDialogX = False
            ' The toggle direction comes from the Win32 visibility of windowHwnd, not from the
            ' pane object itself.
            If IsWindowVisible(windowHwnd) Then
                Logger("Family Browser Closing", True, True)
                fbPane.Hide()
                If isFloating = True Then
                    ' inactiveTimer only runs in floating mode, so it is stopped only when a
                    ' floating pane is hidden.
                    inactiveTimer.Stop()
                End If
            Else
                Logger("Family Browser Opening", True, True)
                If isFloating = False Then
                    ' nonfloating code
                    dockFrm.refreshFBPalette()
                    fbPane.Show()
                Else
                    ' this is a floating license licensing method here 
                    'Check for A License here 
                    Dim sMessageBack As String = ""
                    ' The license holder is "machine-user", for example "HOST1-ann"; sMessageBack
                    ' receives the activation text for the log.
                    Dim qlmStatus As QlmLicenseLib.QlmActivationStatus = floatingLicenseObject.ActivateFloatingLicense(Environment.MachineName & "-" & Environment.UserName, sMessageBack)
                    Logger("Activating Floating Lic message = " & sMessageBack & " : Days Left => " & sharedLV.QlmLicenseObject.DaysLeft.ToString, True, True)
                    FBLicInfo.DayLeft = sharedLV.QlmLicenseObject.DaysLeft.ToString
                    ' now it has the new lic so we can do the valid lic application and run the code 
                    If qlmStatus = QlmLicenseLib.QlmActivationStatus.qasLicensed Or qlmStatus = QlmLicenseLib.QlmActivationStatus.qasLicensedActivationOk Then
                        floatingLicenseObject.EnableAutomaticRegistration = True
                        floatingLicenseObject.ValidationTimerEnabled = True
                        Registered = True
                        ' bPalShown is saved as True in both branches, whether or not a license
                        ' was obtained.
                        My.Settings.bPalShown = True
                        My.Settings.Save()
                        dockFrm.refreshFBPalette()
                        fbPane.Show()
                        inactiveTimer.Start()
                        Logger("Family Browser Loaded Correctly and has taken a floating lciense", True, True)
                        'send Lic status on a asynchronous working thread
                        'we do it this was as we want to allow the command to move on as soon as possible
                        Dim FloatingLicBGW As New System.ComponentModel.BackgroundWorker
                        ' The status write runs on a BackgroundWorker, so the command returns
                        ' without waiting, and errors there are not caught by this Try.
                        AddHandler FloatingLicBGW.DoWork, Sub(sender1, e)
                                                              WriteFloatingLicStatus(True)
                                                          End Sub
                        FloatingLicBGW.RunWorkerAsync()
                    Else
                        floatingLicenseObject.EnableAutomaticRegistration = False
                        floatingLicenseObject.ValidationTimerEnabled = False
                        Registered = False
                        My.Settings.bPalShown = True
                        My.Settings.Save()
                        dockFrm.refreshFBPalette()
                        fbPane.Show()
                        Logger("Family Browser did NOT Load Correctly because of Error Code -> " & qlmStatus.ToString, True, True)
                    End If
                End If
            End If
            ' This is reached only without an exception, so a failure leaves the flag False.
            clickedOnDialogX = True
            Return Result.Succeeded
        Catch ex As Exception
            Logger(ex.Message.ToString & vbNewLine & ex.StackTrace.ToString, True, True)
            ' Returning Failed with message lets Revit report the error to the user.
            message = ex.Message
            Return Result.Failed
        End Try
    End Function

End Class
