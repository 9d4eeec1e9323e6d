' Stand-in for the licence library QlmLicenseLib and its licence server. No server is reached here: every
' request is refused and says so.
Namespace QlmLicenseLib
    ' The licence object that the program's own QLM.LicenseValidator holds.
    Partial Public Class QlmLicense
        ' Asks the licence server for the latest version of a product. There is no server: the answer is ""
        ' and errorMessage says why.
        Public Function GetLatestVersion(webServiceUrl As String, productID As Integer, majorVersion As Integer, minorVersion As Integer,
                                         ByRef errorMessage As String, ByRef downloadUrl As String, ByRef releaseDate As String) As String
            errorMessage = "The licence server " & webServiceUrl & " cannot be reached: no licence server is available."
            Return ""
        End Function
    End Class
End Namespace
