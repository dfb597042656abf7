Imports TorneTix

Public Class AppLicenseTests

    <Fact>
    Public Sub OnlyAlwaysPassesAlsoAfterACodeIsStored()
        TestHost.NewDrawing()
        Assert.True(AppLicense.SysLicValidate(AppLicense.LicFlags.Always))
        For Each Flg As AppLicense.LicFlags In {AppLicense.LicFlags.NumShot, AppLicense.LicFlags.Explode, AppLicense.LicFlags.Zoom, AppLicense.LicFlags.Surface, AppLicense.LicFlags.Alignment, AppLicense.LicFlags.Profile, AppLicense.LicFlags.Geology}
            Assert.False(AppLicense.SysLicValidate(Flg))
        Next
        Assert.Contains("not licensed", TestHost.Output.ToString())

        ' "TOO-SHORT" has 9 characters and is refused, while the 24-character code is accepted.
        Assert.False(AppLicense.SysLicSetCode("TOO-SHORT"))
        Assert.True(AppLicense.SysLicSetCode("ABCDEFGHIJKLMNOPQRSTUVWX"))
        ' After the reset the licence value is 0, so a stored code on its own licenses no module.
        AppLicense.SysLicValReset()
        Assert.Equal(0, AppLicense.SysLicValue)
        Assert.False(AppLicense.SysLicValidate(AppLicense.LicFlags.Surface))
        Assert.False(AppLicense.SysLicValidate(16))
    End Sub

End Class
