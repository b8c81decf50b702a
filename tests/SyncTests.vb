Imports System.Reflection

''' <summary>
''' QuarelorService.SyncUsers, the sync pass the worker thread runs, on its own GlobalData against
''' the stand-ins. A licensed pass needs a registration this test run cannot have, so the tests
''' that need one set it in their own process by reflection.
''' </summary>
Public Class SyncTests

    Friend Shared Function NewService(ByVal id As String, ByVal user As SyncUser, ByVal settings As GlobalSettings, ByVal licensed As Boolean) As QuarelorService
        Dim service As New QuarelorService
        service.GlobalData.SetGlobalSettings(settings)
        service.GlobalData.AddUser(id, user)
        If licensed Then
            Dim key As Object = GetType(GlobalDataType).GetField("_RegistrationKey", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(service.GlobalData)
            key.GetType().GetField("expireDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(key, Long.MaxValue)
        End If
        Return service
    End Function

    Friend Shared Function UserAfter(ByVal service As QuarelorService, ByVal id As String) As SyncUser
        Dim user As SyncUser = Nothing
        service.GlobalData.GetUserByID(id, user)
        Return user
    End Function

    Private Shared Function Voicemails(ByVal account As String, ByVal extension As String) As List(Of ExchangeMailbox.ExchangeMessage)
        Dim list As New List(Of ExchangeMailbox.ExchangeMessage)(New ExchangeMailbox(NewUser(account, account & "pw", extension, ""), Settings()).GetExchangeMessagesForUser())
        Return list
    End Function

    <Fact>
    Public Sub VoicemailArrivesInExchangeAndReadsAndDeletesCarryAcross()
        Dim folder As String = AddVoicemailBox("401", "4010", "5551234567", "5552223333")
        Dim service As QuarelorService = NewService("u401", NewUser("alice", "alicepw", "401", "4010"), Settings(), True)
        service.SyncUsers()
        Assert.Equal(SyncStatus.SyncStatus_SYNC_OK, UserAfter(service, "u401").Status)
        Dim arrived As List(Of ExchangeMailbox.ExchangeMessage) = Voicemails("alice", "401")
        Assert.Equal(2, arrived.Count)
        Assert.Equal("\Flagged", NbxFlags("401")("5551234567.wav"))
        Dim first As ExchangeMailbox.ExchangeMessage = arrived.Find(Function(m) m.ImapId = "1")
        Dim eml As String = File.ReadAllText(Path.Combine(MailboxFolder("alice"), first.ID.Split("@"c)(0) & ".eml"))
        Assert.Contains("Dave Dalton", eml)
        Assert.Contains("Springfield, IL", eml)
        Assert.Contains("(555) 123-4567", eml)
        Assert.Contains("Content-Disposition: attachment", eml)
        Assert.Contains("ReplyTo: dave@example.net", File.ReadAllText(Path.Combine(MailboxFolder("alice"), first.ID.Split("@"c)(0) & ".txt")))

        ' Read in Exchange: the NBX copy becomes read on the next pass.
        first.Read = True
        Dim exchange As New ExchangeMailbox(NewUser("alice", "alicepw", "401", "4010"), Settings())
        exchange.UpdateReadStatuses(New ExchangeMailbox.ExchangeMessage() {first})
        service.SyncUsers()
        Assert.Contains("\Seen", NbxFlags("401")("5551234567.wav"))

        ' Deleted in Exchange: gone from the NBX; deleted on the NBX: gone from Exchange.
        exchange.DeleteExchangeMessages(New ExchangeMailbox.ExchangeMessage() {first})
        File.Delete(Path.Combine(folder, "5552223333.wav"))
        service.SyncUsers()
        Assert.False(File.Exists(Path.Combine(folder, "5551234567.wav")))
        Assert.Empty(Voicemails("alice", "401"))
        Assert.Equal(SyncStatus.SyncStatus_SYNC_OK, UserAfter(service, "u401").Status)
    End Sub

    <Fact>
    Public Sub UnlicensedPassChangesNothing()
        AddVoicemailBox("402", "4020", "5551234567")
        Dim service As QuarelorService = NewService("u402", NewUser("alice", "alicepw", "402", "4020"), Settings(), False)
        service.SyncUsers()
        Assert.Empty(Voicemails("alice", "402"))
        Assert.False(File.Exists(Path.Combine(DataFolder, "nbx", "402", "flags.txt")))
        Assert.Equal(SyncStatus.SyncStatus_VERIFYING, UserAfter(service, "u402").Status)
    End Sub

    <Fact>
    Public Sub FailuresSetTheUsersStatus()
        AddVoicemailBox("403", "4030")
        Dim cases As New Dictionary(Of SyncStatus, QuarelorService) From {
            {SyncStatus.SyncStatus_BAD_CREDS_VM, NewService("u", NewUser("bob", "bobpw", "403", "wrong"), Settings(), True)},
            {SyncStatus.SyncStatus_BAD_CREDS_AD, NewService("u", NewUser("bob", "wrong", "403", "4030"), Settings(), True)},
            {SyncStatus.SyncStatus_CONNECTION_ERROR_NBX, NewService("u", NewUser("bob", "bobpw", "403", "4030"), Settings("127.0.0.2"), True)}}
        For Each expected As KeyValuePair(Of SyncStatus, QuarelorService) In cases
            expected.Value.SyncUsers()
            Dim user As SyncUser = UserAfter(expected.Value, "u")
            Assert.Equal(expected.Key, user.Status)
            Assert.Equal(expected.Key <> SyncStatus.SyncStatus_CONNECTION_ERROR_NBX, user.Notify)
            Assert.Equal(expected.Key <> SyncStatus.SyncStatus_CONNECTION_ERROR_NBX, Not user.ShouldTrySync())
        Next
    End Sub
End Class

''' <summary>
''' The profile-update mail a sync pass sends to a user with Notify set, and its link.
''' </summary>
<Collection("service")>
Public Class NotificationTests
    Private ReadOnly fixture As ServiceFixture

    Public Sub New(ByVal fixture As ServiceFixture)
        Me.fixture = fixture
    End Sub

    <Fact>
    Public Sub NotifiedUserGetsTheMailAndItsLinkLogsIn()
        ' A wrong voicemail password sets Notify on the first pass; the second pass sends the mail.
        AddVoicemailBox("404", "4040")
        Dim user As SyncUser = NewUser("carol", "carolpw", "404", "wrong")
        Dim service As QuarelorService = SyncTests.NewService("carol-id", user, Settings(), True)
        service.SyncUsers()
        Assert.True(SyncTests.UserAfter(service, "carol-id").Notify)
        Assert.Empty(Directory.GetFiles(MailboxFolder("carol"), "*.eml"))
        service.SyncUsers()
        Assert.False(SyncTests.UserAfter(service, "carol-id").Notify)
        Dim firstMail As String = Directory.GetFiles(MailboxFolder("carol"), "*.eml")(0)
        Dim mail As MimeKit.MimeMessage = MimeKit.MimeMessage.Load(firstMail)
        Assert.Equal("Please update your Quarelor profile", mail.Subject)
        Dim link As String = Text.RegularExpressions.Regex.Match(mail.HtmlBody, "\?goober=[0-9a-f]{64}").Value

        ' Notified again, carol gets a link of her own that is not the first one.
        Dim notified As SyncUser = SyncTests.UserAfter(service, "carol-id")
        notified.Notify = True
        service.GlobalData.UpdateUserByID("carol-id", notified)
        service.SyncUsers()
        Dim secondMail As String = Array.Find(Directory.GetFiles(MailboxFolder("carol"), "*.eml"), Function(f) f <> firstMail)
        Dim secondLink As String = Text.RegularExpressions.Regex.Match(MimeKit.MimeMessage.Load(secondMail).HtmlBody, "\?goober=[0-9a-f]{64}").Value
        Assert.NotEqual(link, secondLink)

        fixture.Reset()
        fixture.Service.GlobalData.AddUser("carol-id", SyncTests.UserAfter(service, "carol-id"))
        Dim stale As New Browser
        stale.Get(link)
        Assert.Equal("this has expired", stale.Cookie)
        Dim browser As New Browser
        Assert.Contains("My Credentials", browser.Get(secondLink))
        Assert.Equal("carol-id", browser.Cookie)
    End Sub
End Class
