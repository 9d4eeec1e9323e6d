Imports Xunit

''' <summary>
''' Checks shared helpers directly: EncryptStr must give the payload back only with the same key
''' string, and AlphanumComparator must order names by the numbers inside them.
''' </summary>
Public Class SharedCodeTests
    <Fact>
    Public Sub TheAnalyticsLinkPayloadDecryptsBackWithTheSameKey()
        Dim payload = "ABCD1234|user|False"
        Dim enc = New FBR2.EncryptStr("ok").EncryptData(payload)
        Assert.NotEqual(payload, enc)
        Assert.Equal(payload, New FBR2.EncryptStr("ok").DecryptData(enc))
    End Sub

    <Fact>
    Public Sub AnotherKeyDoesNotGiveThePayloadBack()
        Dim enc = New FBR2.EncryptStr("ok").EncryptData("ABCD1234|user|False")
        Dim other As String = Nothing
        Try
            ' A wrong key may throw CryptographicException or return other text; either way other
            ' must differ from the payload.
            other = New FBR2.EncryptStr("other").DecryptData(enc)
        Catch ex As Security.Cryptography.CryptographicException
        End Try
        Assert.NotEqual("ABCD1234|user|False", other)
    End Sub

    <Fact>
    Public Sub NamesSortByTheNumbersInThemNotTheirDigits()
        ' 12345678901 is larger than Int32 holds, yet must sort after 10; the empty string sorts
        ' first.
        Dim names = {"Door 10", "Door 12345678901", "Door 9", "", "Door 1a", "Door 1", "Chair"}
        Array.Sort(names, New FBR2.AlphanumComparator())
        Assert.Equal({"", "Chair", "Door 1", "Door 1a", "Door 9", "Door 10", "Door 12345678901"}, names)
    End Sub
End Class
