Imports DevComponents.DotNetBar
Imports System.IO
Imports System.ComponentModel
Imports System.Data.SQLite
Imports System.Xml
''' <summary>
''' Registration form that, on a background thread, registers the user with the license web service,
''' obtains and activates a computer-bound trial license, records an analytics install and shows
''' each stage on a progress bar.
''' </summary>
Public Class frm_UserInfo

    ''' <summary>
    ''' Status text shared between threads: the worker sets it before each ReportProgress call, and
    ''' the UI handlers copy it into the progress bar, which shows whatever value is current when
    ''' the handler runs.
    ''' </summary>
    Dim str As String = ""

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' The bar is made visible before the worker starts so that the first status message can be
        ' seen.
        ProgressBarX1.Visible = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        str = "Connecting to Server..."
        ' The percentage passed here is ignored, because the ProgressChanged handler reads only
        ' str.
        BackgroundWorker1.ReportProgress(1)

        Dim QLMValidator As New QLM.LicenseValidator

        'This code shouldn't be necessary, but add in User anyway
        Dim XMLResults1 As String = ""
        QLMValidator.QlmLicenseObject.AddUser("http://quicklicensemanager.com/PriraVia/qlm/qlmservice.asmx", textBox_FirstName.Text & " " & textBox_LastName.Text, textBox_Email.Text, "", "", "", TextBox_Company.Text, "", "", "", "", "", "", "", "", False, XMLResults1)
        MsgBox("1: " & XMLResults1)

        str = "Adding User Details..."
        BackgroundWorker1.ReportProgress(1)

        'Create Computer Key (from VB app)
        Dim fp As String = KCGetFirstCPU()
        Dim un As String = Environment.UserName
        ' The first CPU identifier and the Windows user name are joined with a hyphen, so CPU
        ' "ABC" and user "ann" give "ABC-ann", and each user on one machine gets a different key.
        Dim computerKey As String = fp & "-" & un

        Dim appPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim directory As String = IO.Path.GetDirectoryName(appPath)


        Dim TrialLicense As String = QLMValidator.QlmLicenseObject.CreateComputerBoundTrialKey("http://quicklicensemanager.com/PriraVia/qlm/qlmservice.asmx", computerKey, My.Computer.Name & "-" & Environment.UserName, textBox_Email.Text, " 0:2", "PriraVia", "", XMLResults1)

        MsgBox("2: " & XMLResults1 & vbCrLf & TrialLicense)
        QLMValidator.QlmLicenseObject.GetActivationKeyFromUserData("http://quicklicensemanager.com/PriraVia/qlm/qlmservice.asmx", XMLResults1, XMLResults1)
        MsgBox("2-5: " & XMLResults1)

        str = "Getting Trial License..."
        BackgroundWorker1.ReportProgress(1)


        Dim TrialLicenseKey As String = ""
        Dim xD As New XmlDocument
        xD.LoadXml(XMLResults1)
        Dim xmlNodeList1 As XmlNodeList = xD.SelectNodes("QuickLicenseManager")
        ' Only the first child of the first QuickLicenseManager root element is read, and its
        ' inner text becomes the trial key; if either node is absent, the key stays empty.
        For Each currentTableNode1 As XmlNode In xmlNodeList1
            For Each xmlNode1 As XmlNode In currentTableNode1.ChildNodes
                TrialLicenseKey = xmlNode1.InnerText
                Exit For
            Next

            Exit For
        Next
        Dim XMLResults As String = ""
        QLMValidator.QlmLicenseObject.ActivateLicense("http://quicklicensemanager.com/PriraVia/qlm/qlmservice.asmx", TrialLicenseKey, computerKey, My.Computer.Name & "-" & Environment.UserName, "5.0.00", String.Empty, XMLResults)
        MsgBox("3: " & XMLResults)
        Dim XMLResult As String = String.Empty
        Dim licenseInfo As QlmLicenseLib.ILicenseInfo = New QlmLicenseLib.LicenseInfo
        ' Registered is updated only when the activation XML parses, and otherwise it keeps its
        ' earlier value; validation checks the license's computer key against the locally built
        ' computerKey.
        If QLMValidator.QlmLicenseObject.ParseResults(XMLResults, licenseInfo, XMLResult) Then
            sharedVars.Registered = QLMValidator.ValidateLicense(licenseInfo.ActivationKey, licenseInfo.ComputerKey, computerKey, True, XMLResults)
        End If

        str = "Activating Trial License..."
        BackgroundWorker1.ReportProgress(1)

        Dim qlmAnalytics As New QlmLicenseLib.QlmAnalytics

        qlmAnalytics.QlmLicenseObject.AdminEncryptionKey = "{YOUR-ADMIN-ENCRYPTION-KEY}"
        qlmAnalytics.QlmLicenseObject.CommunicationEncryptionKey = "{YOUR-COMMUNICATION-ENCRYPTION-KEY}"
        qlmAnalytics.QlmLicenseObject.DefaultWebServiceUrl = "http://quicklicensemanager.com/PriraVia/qlm/qlmservice.asmx"

        Dim newInstallId As String = "test"
        ' The assembly version is passed to AddInstall in its string form.
        Dim version As New Version(System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString())

        If qlmAnalytics.AddInstall(version.ToString, Environment.OSVersion.VersionString, My.Computer.Name & "-" & Environment.UserName, computerKey, licenseInfo.ActivationKey, licenseInfo.ComputerKey, True, "Family Browser ver 2", 1, 2, newInstallId) Then
        Else
        End If

        ' Whatever install id is held after AddInstall is saved to user settings.
        My.Settings.sAnalyticsIDTrial = newInstallId
        My.Settings.Save()
    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ProgressBarX1.Text = str
        ' The bar switches to marquee mode because the worker reports stages, not measured
        ' progress.
        ProgressBarX1.ProgressType = Global.DevComponents.DotNetBar.eProgressItemType.Marquee

    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' This runs on the UI thread once DoWork ends, including when DoWork threw. It fills the
        ' bar, enables closing, and disables Button2 so the trial cannot be requested again from
        ' this form.
        ProgressBarX1.ProgressType = Global.DevComponents.DotNetBar.eProgressItemType.Standard
        ProgressBarX1.Value = 100
        str = "Trial License Activated"
        ProgressBarX1.Text = str
        Button1.Enabled = True
        Button2.Enabled = False
    End Sub
End Class
