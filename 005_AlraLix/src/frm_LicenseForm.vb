' Lets the user activate a single-seat or floating license through an external license wizard, or
' link to an existing floating-license XML file, and saves the outcome in the Settings table. Both
' wizard paths build a computer ID from the first CPU's processor ID and the Windows user name.
' They start the wizard from the folder of the executing assembly, wait for it to exit, and treat
' exit code 0 as success. Callers go through run, which shows the form modally and then reads
' LicActivated, the flag the button handlers set while the dialog is open.
Imports System.IO
Imports System.Data.SQLite
Imports System.Management
Imports DaveChambers.FolderBrowserDialogEx
Public Class frm_LicenseForm
    ''' <summary>
    ''' Read by run after the dialog closes; only the two wizard handlers ever set it to True.
    ''' </summary>
    Dim LicActivated As Boolean = False
    Dim lst As New List(Of String)
    Protected webServiceUrl As String = "http://qlm.example/vendor/qlm/qlmservice.asmx"
    Protected communicationEncryptionKey As String = "YOUR_COMMUNICATION_ENCRYPTION_KEY"


    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub

    ''' <summary>
    ''' On success this hands off to readLicInfoSingle, which stores the key and closes the form,
    ''' ending run's ShowDialog.
    ''' </summary>
    Private Sub btn_SingleLic_Click(sender As Object, e As EventArgs) Handles btn_SingleLic.Click
        Dim aPath As String
        aPath = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim rvtPath As String
        rvtPath = Path.GetDirectoryName(aPath)
        ' Any exception in this block, such as a missing wizard executable, is dropped by the
        ' empty Catch, so LicActivated keeps its previous value.
        Try
            Dim cID As String = KCGetFirstCPU()
            Dim sus As String = Environment.UserName()
            Dim Comp_ID As String
            ' With processor ID "ABC123" and user "user1" this gives "ABC123-user1"; if no
            ' processor ID is found it becomes "-user1".
            Comp_ID = cID & "-" & sus
            'Launch license registration form
            Dim licenseParams As String = "/settings " + """" + rvtPath + "\Revit Family Browser 2.0.lw.xml""" + " /computerID " + """" + Comp_ID + """" + " /activationKey " + """" + "" + """"
            Dim licenseProc As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo(rvtPath & "\QlmLicenseWizard.exe", licenseParams)

            ' CreateNoWindow only takes effect when UseShellExecute is False.
            licenseProc.UseShellExecute = False
            licenseProc.CreateNoWindow = True
            Dim proc As New System.Diagnostics.Process
            proc.StartInfo = licenseProc
            proc.Start()
            ' Blocks the form's thread until the wizard exits, so ExitCode is valid on the next
            ' line.
            proc.WaitForExit()
            If proc.ExitCode = 0 Then
                LicActivated = True
                readLicInfoSingle()
            Else
                LicActivated = False
            End If

        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds Comp_ID in exactly the same format as btn_SingleLic_Click; if the two formats
    ''' drifted apart, validation would use a different ID from the one registered.
    ''' </summary>
    Private Sub readLicInfoSingle()
        Dim Comp_ID As String
        Dim cID As String = KCGetFirstCPU()
        Dim sus As String = Environment.UserName()

        Comp_ID = cID & "-" & sus
        Dim aPath As String
        aPath = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim rvtPath As String
        rvtPath = Path.GetDirectoryName(aPath)


        Dim activationKey As String = ""
        Dim Lv As New QLM.LicenseValidator
        Lv.ValidateLicenseAtStartup(Comp_ID, True, activationKey)
        Dim kter As String = "Update Settings SET ActivationKey = @ActivationKey"
        Dim fuck As New SQLiteCommand()
        fuck.CommandText = kter
        fuck.CommandType = CommandType.Text
        ' The saved key comes from Lv.ActivationKey after validation, not from the local
        ' activationKey; Nothing is stored as an empty string.
        fuck.Parameters.AddWithValue("@ActivationKey", If(Lv.ActivationKey, ""))
        fuck.Connection = sqlConnection1
        ' The UPDATE has no WHERE clause, so every row of Settings gets the key.
        fuck.ExecuteNonQuery()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Returns the first non-empty ProcessorId from WMI's Win32_Processor, or "" when none has one.
    ''' </summary>
    Public Function KCGetFirstCPU() As String
        Dim procid As String = ""
        Dim cpus As New Management.ManagementObjectSearcher("Select * FROM WIN32_Processor")

        Dim os As Management.ManagementObjectCollection = cpus.Get()

        For Each imt As ManagementObject In os
            procid = CStr(imt("ProcessorId"))
            If Not String.IsNullOrEmpty(procid) Then
                Return procid
            End If
        Next
        Return ""
    End Function

    Private Sub Btn_NetworkLic_Click(sender As Object, e As EventArgs) Handles Btn_NetworkLic.Click
        Dim aPath As String
        aPath = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim rvtPath As String
        rvtPath = Path.GetDirectoryName(aPath)
        Try
            Dim cID As String = KCGetFirstCPU()
            Dim sus As String = Environment.UserName()
            Dim Comp_ID As String
            ' The "-Net_" infix keeps floating IDs apart from single-seat ones, e.g.
            ' "ABC123-Net_user1".
            Comp_ID = cID & "-Net_" & sus
            'Launch license registration form
            Dim licenseParams As String = "/settings " + """" + rvtPath + "\Revit Family Browser 2.0.lw.xml""" + " /computerID " + """" + Comp_ID + """" + " /activationKey " + """" + "" + """" + " /floating_master "
            Logger("Rego Args => " & licenseParams)
            Dim licenseProc As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo(rvtPath & "\QlmLicenseWizard.exe", licenseParams)

            licenseProc.UseShellExecute = False
            licenseProc.CreateNoWindow = True
            Dim proc As New System.Diagnostics.Process
            proc.StartInfo = licenseProc
            proc.Start()
            proc.WaitForExit()
            Logger(proc.ExitCode.ToString)
            If proc.ExitCode = 0 Then
                LicActivated = True

                Dim activationKey As String = ""
                Dim Lv As New QLM.LicenseValidator

                ' Validation runs first so that Lv.ActivationKey is available for the
                ' floating-location lookup below.
                Lv.ValidateLicenseAtStartup(Comp_ID, True, activationKey)
                Logger(activationKey)
                ' The variable is cleared and then reused as an output argument of
                ' GetFloatingLicenseLocation.
                activationKey = ""
                Dim FlLocation As String = ""
                Lv.QlmLicenseObject.GetFloatingLicenseLocation(webServiceUrl, Lv.ActivationKey, FlLocation, activationKey)
                Logger(activationKey)
                Logger(FlLocation)

                Dim kter As String = "Update Settings SET FloatingXMLLocation = @FloatingXMLLocation"
                Dim fuck As New SQLiteCommand()
                fuck.CommandText = kter
                fuck.CommandType = CommandType.Text
                fuck.Parameters.AddWithValue("@FloatingXMLLocation", If(FlLocation, ""))
                fuck.Connection = sqlConnection1
                ' Unlike the single-seat path, the form stays open after this, so the user has to
                ' close it for run to return.
                fuck.ExecuteNonQuery()
            Else
                LicActivated = False
            End If

        Catch ex As Exception
            Logger("Failed Activastion" & vbNewLine & ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' lstRet is replaced by lst only when activation succeeded; otherwise the caller's list is
    ''' left untouched.
    ''' </summary>
    Function run(ByRef lstRet As List(Of String)) As Boolean
        ShowDialog()
        If LicActivated = True Then
            lstRet = lst
        End If
        Return LicActivated
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Logger("Linking to existng XML")
        Dim openFile As New FolderBrowserDialogEx
        openFile.ShowEditbox = True
        openFile.ShowDialog(Me)
        ' An empty SelectedPath skips the whole handler.
        If openFile.SelectedPath <> "" Then
            ' The chosen folder must contain a file named qlmFloating.xml; its full path is what
            ' gets stored.
            If File.Exists(openFile.SelectedPath + "\qlmFloating.xml") = True Then
                Logger("XML Files exists at -> " & openFile.SelectedPath & "\qlmFloating.xml")
                Dim kter As String = "Update Settings SET FloatingXMLLocation = @FloatingXMLLocation"
                Dim fuck As New SQLiteCommand()
                fuck.CommandText = kter
                fuck.CommandType = CommandType.Text
                fuck.Parameters.AddWithValue("@FloatingXMLLocation", openFile.SelectedPath & "\qlmFloating.xml")
                fuck.Connection = sqlConnection1
                fuck.ExecuteNonQuery()
                MsgBox("Connected Sucessfully.  You will need to restart Revit for changes to take effect.")
            Else
                MsgBox("Floating file does not exist in this directory.")
                Logger("Floating file does not exist in this directory.")
                ' The success branch never sets LicActivated to True, so linking an XML file alone
                ' makes run return False.
                LicActivated = False
            End If

        End If

    End Sub

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click

    End Sub
End Class
