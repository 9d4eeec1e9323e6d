Imports QlmLicenseLib

Namespace QLM
    ''' <summary>
    ''' The licence validator of the add-in, over the licence library: it keeps the activation and
    ''' computer keys of this user in a file and has the library check them.
    ''' </summary>
    Public Class LicenseValidator
        Private ReadOnly keyFile As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\licence.xml"

        Public ReadOnly Property QlmLicenseObject As New QlmLicense
        Public Property ActivationKey As String = ""
        Public Property ComputerKey As String = ""
        Public Property EvaluationRemainingDays As Integer = 0

        Public Sub New()
            ReadKeys()
        End Sub

        Private Sub ReadKeys()
            If Not IO.File.Exists(keyFile) Then Return
            Dim x = XElement.Load(keyFile)
            ActivationKey = If(x.Element("ActivationKey")?.Value, "")
            ComputerKey = If(x.Element("ComputerKey")?.Value, "")
        End Sub

        Private Sub StoreKeys()
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(keyFile))
            Dim x As New XElement("Licence", New XElement("ActivationKey", ActivationKey), New XElement("ComputerKey", ComputerKey))
            x.Save(keyFile)
        End Sub

        ''' <summary>Removes the stored keys.</summary>
        Public Sub DeleteKeys()
            ActivationKey = ""
            ComputerKey = ""
            If IO.File.Exists(keyFile) Then IO.File.Delete(keyFile)
        End Sub

        ''' <summary>Checks the stored keys for this computer; returnMsg says why they do not validate.</summary>
        Public Function ValidateLicenseAtStartup(computerID As String, ByRef needsActivation As Boolean, ByRef returnMsg As String) As Boolean
            If ActivationKey = "" Then
                needsActivation = True
                returnMsg = "No licence key is stored."
                Return False
            End If
            Return ValidateLicense(ActivationKey, ComputerKey, computerID, needsActivation, returnMsg)
        End Function

        ''' <summary>Has the library check the keys for this computer; keys that validate are stored.</summary>
        Public Function ValidateLicense(activationKey As String, computerKey As String, ByRef computerID As String, ByRef needsActivation As Boolean, ByRef returnMsg As String) As Boolean
            Dim key = If(computerKey <> "", computerKey, activationKey)
            returnMsg = QlmLicenseObject.ValidateLicenseEx(key, computerID)
            If returnMsg <> "" Then
                needsActivation = True
                Return False
            End If
            Me.ActivationKey = activationKey
            Me.ComputerKey = computerKey
            EvaluationRemainingDays = QlmLicenseObject.DaysLeft
            StoreKeys()
            needsActivation = False
            Return True
        End Function
    End Class
End Namespace
