Imports System.Diagnostics

''' <summary>
''' The web UI as a browser uses it, against the service started by ServiceFixture. Each test
''' starts with no users and signs up the first one, the admin.
''' </summary>
<Collection("service")>
Public Class WebTests
    Private ReadOnly fixture As ServiceFixture
    Private ReadOnly admin As Browser

    Public Sub New(ByVal fixture As ServiceFixture)
        Me.fixture = fixture
        admin = fixture.ResetWithAdmin()
    End Sub

    Private Function User(ByVal id As String) As SyncUser
        Dim result As SyncUser = Nothing
        fixture.Service.GlobalData.GetUserByID(id, result)
        Return result
    End Function

    Private Function AddBob() As String
        admin.Post("adname=bob&adminPass=pw2&email=bob%40example.com&exten=102&vmPass=4321&postSubmit=Add+User")
        Dim users As Dictionary(Of String, SyncUser) = Nothing
        fixture.Service.GlobalData.GetUserDictionary(users)
        For Each kvp As KeyValuePair(Of String, SyncUser) In users
            If kvp.Value.ADAccount = "bob" Then Return kvp.Key
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub ServiceStartIsLoggedAsUnlicensed()
        Dim log As New EventLog("Application")
        Dim started As Boolean = False
        For Each entry As EventLogEntry In log.Entries
            If entry.Source = "Quarelor" AndAlso entry.Message.StartsWith("Quarelor started.") AndAlso entry.Message.Contains("UNLICENSED") Then started = True
        Next
        Assert.True(started)
        Assert.Contains("Quarelor started.", admin.Get("?getSubmit=View+Log"))
    End Sub

    <Fact>
    Public Sub FirstSignupBecomesAdminAndLaterSignupIsChecked()
        Assert.True(User(admin.Cookie).IsAdmin)
        Assert.Equal("alice@example.com", User(admin.Cookie).Email)
        ' A later sign-up is checked against the NBX; with no NBX address set it is refused.
        Dim page As String = New Browser().Post("adname=carol&adminPass=pw3&email=c.o%27neil%40example.com&exten=103&vmPass=1&postSubmit=Signup")
        Assert.Contains("Could not communicate with NBX", page)
        Assert.Contains("value='c.o&#39;neil@example.com'", page)
        Assert.Equal(1, fixture.Service.GlobalData.UserCount)
    End Sub

    <Fact>
    Public Sub LoginNeedsTheWindowsPasswordAndLogoutExpiresTheCookie()
        Dim visitor As New Browser
        Assert.Contains("Bad email address or password", visitor.Post("email=alice%40example.com&pass=wrong&postSubmit=Login"))
        Assert.Contains("Quarelor Status Overview", visitor.Post("email=alice%40example.com&pass=alicepw&postSubmit=Login"))
        Assert.Equal(admin.Cookie, visitor.Cookie)
        visitor.Post("postSubmit=Logout")
        Assert.Equal("this has expired", visitor.Cookie)
        Assert.Contains("Sign up for this service", visitor.Get("?getSubmit=Manage+Users"))
    End Sub

    <Fact>
    Public Sub ManageUsersUpdatesDisablesAndDeletes()
        Dim bob As String = AddBob()
        Assert.Contains("bob@example.com", admin.Get("?getSubmit=Manage+Users"))
        admin.Post(admin.Cookie & "%5Bemail%5D=alice%40example.com&" & bob & "%5Bemail%5D=o%27brien%40example.com&" & bob & "%5Bdisabled%5D=true&postSubmit=Update+Users")
        Assert.Equal("o'brien@example.com", User(bob).Email)
        ' The form shows the address whole, so it is posted back unchanged.
        Assert.Contains("value='o&#39;brien@example.com'", admin.Get("?getSubmit=Manage+Users"))
        Assert.True(User(bob).Disabled)
        admin.Post(admin.Cookie & "%5Bemail%5D=alice%40example.com&" & bob & "%5Bemail%5D=robert%40example.com&" & bob & "%5Bdelete%5D=true&postSubmit=Update+Users")
        Assert.Equal(1, fixture.Service.GlobalData.UserCount)
    End Sub

    <Fact>
    Public Sub MyProfileChangesOnlyTheUsersOwnRecord()
        Dim bob As String = AddBob()
        Dim bobsBrowser As New Browser With {.Cookie = bob}
        Assert.Contains("Manage Profile", bobsBrowser.Get("?getSubmit=My+Profile"))
        bobsBrowser.Post(bob & "%5Bemail%5D=bob%40example.org&" & bob & "%5Bexten%5D=202&postSubmit=Update+Profile")
        Assert.Equal("202", User(bob).VMExtension)
        Assert.Equal("bob@example.org", User(bob).Email)
        Assert.False(User(bob).IsAdmin)
        ' Bob is no admin: his Update Users and Add User posts change no one else and add no one.
        bobsBrowser.Post(admin.Cookie & "%5Bemail%5D=alice%40example.com&" & admin.Cookie & "%5Bdisabled%5D=true&" & bob & "%5Bemail%5D=bob%40example.org&postSubmit=Update+Users")
        Assert.True(User(admin.Cookie).IsAdmin)
        Assert.False(User(admin.Cookie).Disabled)
        bobsBrowser.Post("adname=carol&adminPass=pw3&email=carol%40example.com&exten=103&vmPass=1&postSubmit=Add+User")
        Assert.Equal(2, fixture.Service.GlobalData.UserCount)
    End Sub

    <Fact>
    Public Sub MyCredentialsRefusesMismatchesAndStoresBothPasswords()
        Assert.Contains("Windows Login Passwords either do not match", admin.Post("adpass=a&adpass2=b&vmpass=1&vmpass2=1&postSubmit=Update+Credentials"))
        Assert.Contains("NBX Voicemail Passwords either do not match", admin.Post("adpass=new&adpass2=new&vmpass=1&vmpass2=2&postSubmit=Update+Credentials"))
        admin.Post("adpass=new2&adpass2=new2&vmpass=999&vmpass2=999&postSubmit=Update+Credentials")
        Assert.Equal("new2", User(admin.Cookie).ADPassword)
        Assert.Equal("999", User(admin.Cookie).VMPassword)
    End Sub
End Class
