Imports QlmLicenseLib

Namespace QLM

    ''' <summary>
    ''' Validates the licence stored for this computer through the licence library. The keys are the
    ''' ones the licence wizard stored (read from the licence file under ProgramData).
    ''' </summary>
    Public Class LicenseValidator
        Public Property QlmLicenseObject As New QlmLicense()
        Public Property ActivationKey As String
        Public Property ComputerKey As String
        Public Property LastMessage As String = ""

        Private Shared ReadOnly keyFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PriraVia\Family Browser R2\license.txt"

        Public Sub New()
            ' The file holds the activation key on its first line and the computer key on its second.
            Try
                If IO.File.Exists(keyFile) Then
                    Dim lines = IO.File.ReadAllLines(keyFile)
                    If lines.Length > 0 Then ActivationKey = lines(0).Trim()
                    If lines.Length > 1 Then ComputerKey = lines(1).Trim()
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' True when the stored key is valid for this computer. Otherwise needsActivation is set and
        ''' returnMsg tells why.
        ''' </summary>
        Public Function ValidateLicenseAtStartup(ByVal computerID As String, ByRef needsActivation As Boolean, ByRef returnMsg As String) As Boolean
            needsActivation = False
            If String.IsNullOrEmpty(ActivationKey) Then
                needsActivation = True
                returnMsg = "No licence key is stored on this computer."
                LastMessage = returnMsg
                Return False
            End If
            Dim answer As String = QlmLicenseObject.ValidateLicenseEx(ActivationKey, computerID)
            returnMsg = answer
            LastMessage = answer
            needsActivation = Not QlmLicenseObject.LicenseValid
            Return QlmLicenseObject.LicenseValid
        End Function
    End Class

End Namespace
