''' <summary>
''' Both a complete licence document and an unrelated element are rejected. Validating or storing
''' the licence throws ApplicationException, and nothing is stored or registered.
''' </summary>
Public Class RegInfoTests
    Private Const License As String = "<QuickCodeLicense><Product>QuickCode</Product><OrderNo>1</OrderNo>" & _
        "<Customer>Someone</Customer><NumUsers>1</NumUsers><LicenseCode>AAAA</LicenseCode></QuickCodeLicense>"

    <Fact>
    Public Sub RefusesEveryLicenceAndStoresNone()
        Assert.False(RegInfo.IsRegInfoValid(License))
        Assert.False(RegInfo.IsRegInfoValid("<Other/>"))
        Assert.Throws(Of ApplicationException)(Sub() RegInfo.ValidateRegistrationInfo(License))
        Assert.Throws(Of ApplicationException)(Sub() QuickCodeConfig.RegistrationInfo = License)
        Assert.NotEqual(License, QuickCodeConfig.RegistrationInfo)
        Assert.False(QuickCodeConfig.IsRegistered())
    End Sub
End Class
