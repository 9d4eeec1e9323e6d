Namespace LanreVio.QLM
    ' The program's licence validator: it holds the licence library's object, through which the program asks
    ' the licence server.
    Public Class LicenseValidator
        Public ReadOnly Property QlmLicenseObject As QlmLicenseLib.QlmLicense

        Public Sub New()
            QlmLicenseObject = New QlmLicenseLib.QlmLicense()
        End Sub
    End Class
End Namespace
