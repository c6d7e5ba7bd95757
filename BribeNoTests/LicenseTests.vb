Imports BribeNo.General

''' <summary>
''' No licence can be made here: each check below ends in demo mode, for its own reason.
''' </summary>
Public Class LicenseTests
    Private ReadOnly env As Exact.Core.Environment = TestDatabase.NewEnvironment()

    Private Function Check(key As String) As LicenseFile
        Dim licFile As LicenseFile = New LicenseFile()
        Assert.False(New License().HasValidLicense(env, env.Connection, licFile, key))
        Return licFile
    End Function

    <Fact>
    Public Sub NoKeyGivenOrStoredIsNoLicence()
        Assert.Null(Check(Nothing))
    End Sub

    <Fact>
    Public Sub MalformedKeysAreRefused()
        Assert.Null(Check("not a key"))
        Assert.Null(Check("!!!.???"))
    End Sub

    <Fact>
    Public Sub KeyWithAForgedSignatureIsRefused()
        Dim text = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes("100200|Fabrikam Demo|2020-01-01|2099-12-31"))
        Dim signature = Convert.ToBase64String(New Byte(255) {})
        Assert.Null(Check(text & "." & signature))
        ' A stored key goes through the same check.
        env.Setting(Exact.Core.SettingType.Device, "BribeNolic", Nothing) = text & "." & signature
        Assert.Null(Check(Nothing))
    End Sub
End Class
