' Stand-in for the licence library (QlmLicenseLib) and its server, the members FBR2 calls: it always
' refuses. No key validates, activation and floating seats fail, analytics calls fail, and every server
' call answers with an error message, since no licence server is reachable here.
Namespace QlmLicenseLib

    ''' <summary>The activation statuses the add-ins compare against.</summary>
    Public Enum QlmActivationStatus
        qasUndefined = 0
        qasLicensed
        qasLicensedActivationOk
        qasNotLicensed
        qasActivationFailed
        qasFloatingLicenseNotAvailable
        Activated
        EvaluationIsValid
    End Enum

    Public Interface ILicenseInfo
        Property ActivationKey As String
        Property ComputerKey As String
    End Interface

    Partial Public Class LicenseInfo
        Implements ILicenseInfo
        Public Property ActivationKey As String = "" Implements ILicenseInfo.ActivationKey
        Public Property ComputerKey As String = "" Implements ILicenseInfo.ComputerKey
    End Class

    Partial Public Class QlmProductInfo
        Public Property ProductData As String = ""
    End Class

    Partial Public Class QlmLicense
        Friend Const NoServer As String = "The licence server cannot be reached."
        Private Shared Function ErrorXml(message As String) As String
            Return "<?xml version=""1.0"" encoding=""utf-8""?><QuickLicenseManager><error>" & message & "</error></QuickLicenseManager>"
        End Function

        Public Property AdminEncryptionKey As String = ""
        Public Property CommunicationEncryptionKey As String = ""
        Public Property DefaultWebServiceUrl As String = ""
        ''' <summary>No licence is held, so no day is left and the expiry date is unset.</summary>
        Public ReadOnly Property DaysLeft As Integer
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property ExpiryDate As Date
            Get
                Return Date.MinValue
            End Get
        End Property

        Public Function IsFeatureEnabledEx(featureSet As Integer, feature As Integer) As Boolean
            Return False
        End Function

        Public Function GetProductInfo(webServiceUrl As String, productName As String, productID As Integer, majorVersion As Integer, minorVersion As Integer) As QlmProductInfo
            ' Throws a WebException straight away, unlike the other server calls here, which
            ' answer with an error message. The real call asks the licence web service at
            ' webServiceUrl for the product's details.
            Throw New System.Net.WebException(NoServer)
        End Function

        Public Sub ActivateLicense(webServiceUrl As String, activationKey As String, computerID As String, computerName As String, qlmVersion As String, userData As String, ByRef response As String)
            response = ErrorXml("Activation failed: " & NoServer)
        End Sub

        ''' <summary>Reads a server answer; an error answer (all that comes here) gives False and its message.</summary>
        Public Function ParseResults(response As String, ByRef licenseInfo As ILicenseInfo, ByRef message As String) As Boolean
            Try
                Dim x = System.Xml.Linq.XElement.Parse(response)
                Dim err = x.Element("error")
                If err IsNot Nothing Then
                    message = err.Value
                    Return False
                End If
                licenseInfo.ActivationKey = If(x.Element("activationKey")?.Value, "")
                licenseInfo.ComputerKey = If(x.Element("computerKey")?.Value, "")
                message = ""
                Return licenseInfo.ComputerKey <> ""
            Catch ex As System.Xml.XmlException
                message = ex.Message
                Return False
            End Try
        End Function

        Public Function IsIllegalComputer(webServiceUrl As String, activationKey As String, computerKey As String, computerID As String, computerName As String, qlmVersion As String, ByRef response As String) As Boolean
            response = ErrorXml(NoServer)
            Return False
        End Function

        Public Function GetDataSetEx(webServiceUrl As String, tableName As String, filter As String, ByRef dataSet As String, ByRef response As String) As Boolean
            dataSet = Nothing
            response = ErrorXml(NoServer)
            Return False
        End Function

        Public Sub AddUser(webServiceUrl As String, fullName As String, email As String, phone As String, fax As String, mobile As String, company As String,
                           address1 As String, address2 As String, city As String, state As String, zip As String, country As String,
                           comments As String, userData As String, mailingList As Boolean, ByRef response As String)
            response = ErrorXml(NoServer)
        End Sub

        Public Function CreateComputerBoundTrialKey(webServiceUrl As String, computerID As String, computerName As String, email As String, features As String, affiliateID As String, userData As String, ByRef response As String) As String
            response = ErrorXml(NoServer)
            Return ""
        End Function

        Public Sub GetActivationKeyFromUserData(webServiceUrl As String, userData As String, ByRef response As String)
            response = ErrorXml(NoServer)
        End Sub

    End Class

    Partial Public Class QlmAnalytics
        Public ReadOnly Property QlmLicenseObject As New QlmLicense
        Public Function AddInstall(version As String, os As String, computerName As String, computerID As String, activationKey As String, computerKey As String,
                                   isTrial As Boolean, productName As String, majorVersion As Integer, minorVersion As Integer, ByRef installID As String) As Boolean
            installID = QlmLicense.NoServer
            Return False
        End Function
        Public Function UpdateInstall(installID As String, version As String, os As String, computerName As String, computerID As String, activationKey As String, computerKey As String,
                                      isTrial As Boolean, productName As String, majorVersion As Integer, minorVersion As Integer) As Boolean
            Return False
        End Function
        Public Function UpdateLastAccessedDate(installID As String) As Boolean
            Return False
        End Function
    End Class

    Partial Public Class QlmFloatingLicenseViolationEventArgs
        Inherits EventArgs
        Public Property ErrorMessage As String = ""
        Public Property Status As QlmActivationStatus
    End Class

    ''' <summary>Floating seats kept in a shared file: no seat is ever granted.</summary>
    Partial Public Class QlmFloatingLicenseMgr
        Public Sub New(computerID As String, xmlLocation As String, password As String, license As QlmLicense)
            Me.ComputerID = computerID
            Me.XmlLocation = xmlLocation
            Me.License = license
        End Sub
        Public ReadOnly Property ComputerID As String
        Public ReadOnly Property XmlLocation As String
        Public ReadOnly Property License As QlmLicense
        Public Property ConcurrentAccessRetries As Integer
        Public Property RemoveNodeTimeout As Integer
        Public Property EnableAutomaticRegistration As Boolean
        Public Property ValidationTimerEnabled As Boolean
        Public Event QlmFloatingLicenseViolationEvent As EventHandler(Of QlmFloatingLicenseViolationEventArgs)

        Public Function InitializeDb(xmlLocation As String, password As String, createNew As Boolean, ByRef registered As Boolean, ByRef message As String) As Boolean
            registered = False
            message = "No floating licence is registered in " & xmlLocation & "."
            Return False
        End Function
        Public Sub ValidateLicense(ByRef numberOfLicenses As Integer, ByRef activeLicenses As Integer, ByRef message As String)
            numberOfLicenses = 0
            activeLicenses = 0
            message = "No floating licence is available."
        End Sub
        Public Function ActivateFloatingLicense(computerID As String, ByRef message As String) As QlmActivationStatus
            message = "No floating licence is available."
            Return QlmActivationStatus.qasFloatingLicenseNotAvailable
        End Function
        Public Function ReleaseFloatingLicense(computerID As String, ByRef message As String) As Boolean
            message = "No floating licence was held."
            Return False
        End Function
        Public Function GetActivationKey() As String
            Return ""
        End Function
    End Class

End Namespace
