''' <summary>
''' What GlobalDataType keeps across restarts, and the licence state of an unregistered copy.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub UsersAndSettingsSurviveSaveAndLoad()
        File.Delete(ServiceFixture.SettingsPath)
        Dim saved As New GlobalDataType
        Dim user As New SyncUser With {.ADAccount = "alice", .Email = "alice@example.com", .VMExtension = "101", .IsAdmin = True}
        user.LastReadChangeStates.Add("7", New LastReadFlags With {.ExchangeRead = True})
        saved.AddUser("id-1", user)
        saved.SetGlobalSettings(New GlobalSettings With {.NBXAddress = "127.0.0.1", .DomainName = "localhost", .OwaFQDN = "localhost"})
        Assert.True(saved.SaveSettings())

        Dim loaded As New GlobalDataType
        Assert.True(loaded.LoadSettings())
        Dim back As SyncUser = Nothing
        loaded.GetUserByID("id-1", back)
        Assert.Equal("alice@example.com", back.Email)
        Assert.True(back.IsAdmin)
        Assert.True(back.LastReadChangeStates("7").ExchangeRead)
        Dim settings As GlobalSettings = Nothing
        loaded.GetGlobalSettings(settings)
        Assert.Equal("127.0.0.1", settings.NBXAddress)
        File.Delete(ServiceFixture.SettingsPath)
    End Sub

    <Fact>
    Public Sub UnregisteredCopyHasNoDaysAndRefusesAMalformedKey()
        Dim data As New GlobalDataType
        data.LoadSettings()
        Assert.Equal(0, data.LicenseDaysLeft)
        Assert.False(data.IsValidLicense("NOT A KEY"))
        Assert.False(data.IsValidLicense(""))
    End Sub
End Class
