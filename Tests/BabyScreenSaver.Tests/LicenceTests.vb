''' <summary>
''' Checks that CheckLicenseKey returns Invalid for an empty key, for text that is no hex, and for a
''' properly encrypted key with three |-separated fields, and that the error message reports how
''' many parts the decoded key had.
''' </summary>
Public Class LicenceTests

    <Fact>
    Public Sub TheKeyCheckRefusesEmptyGarbageAndAWrongNumberOfParts()
        Dim strError As String = ""
        Dim dtExpiryDate As Date
        Assert.Equal(frmOptions.LicenseKeyStatus.Invalid, frmOptions.CheckLicenseKey("", strError, dtExpiryDate))
        Assert.Equal("String has 1 parts", strError)
        Assert.Equal(frmOptions.LicenseKeyStatus.Invalid, frmOptions.CheckLicenseKey("not a hex key!", strError, dtExpiryDate))
        Assert.Equal("String has 1 parts", strError)
        Dim threeParts = MainForm.Encrypt("1000|bss|1000000", "LICENSE_DECRYPTION_KEY_PLACEHOLDER")
        Assert.Equal(frmOptions.LicenseKeyStatus.Invalid, frmOptions.CheckLicenseKey(threeParts, strError, dtExpiryDate))
        Assert.Equal("String has 3 parts", strError)
    End Sub

End Class
