Imports QlmLicenseLib

''' <summary>The start: the licence check stays in force.</summary>
Public Class StartTests

    <Fact>
    Public Sub LicenceCheckRefusesAndSaysWhy()
        Dim settings = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "licence-settings.xml")
        Dim lv As New QLM.LicenseValidator(settings)
        Dim changed As Boolean, err As String = ""
        Assert.False(lv.ValidateLicenseAtStartup(CType(0, ELicenseBinding), changed, err))
        Assert.NotEqual("", err)
        Assert.False(lv.QlmLicenseObject.IsFeatureEnabledEx(0, 1))
    End Sub

End Class
