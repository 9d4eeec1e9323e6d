' Stand-in for the licence library (QlmLicenseLib) and its licence server: the members the library
' manager (AlraLix) calls. The stand-in always refuses: no key validates and no floating licence
' location is handed out.
Namespace QlmLicenseLib

    Partial Public Class QlmLicense
        ''' <summary>Whether the last key checked was valid: never, here.</summary>
        Public Property LicenseValid As Boolean
        ''' <summary>Checks a key for this computer: no key validates here, so the answer is the refusal message.</summary>
        Public Function ValidateLicenseEx(activationKey As String, computerID As String) As String
            LicenseValid = False
            Return "The licence could not be validated: no licence server is available."
        End Function

        ''' <summary>Asks the licence server where the floating licence file is kept: it never answers.</summary>
        Public Function GetFloatingLicenseLocation(webServiceUrl As String, activationKey As String, ByRef location As String, ByRef errorMessage As String) As Boolean
            location = ""
            errorMessage = "The licence server could not be reached."
            Return False
        End Function
    End Class

End Namespace
