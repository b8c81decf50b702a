''' <summary>
''' ImapMailbox against the NBX stand-in, and the checks QuarelorResponseHandler makes against the
''' NBX and Active Directory stand-ins.
''' </summary>
<Collection("service")>
Public Class NbxAndDirectoryTests
    Private ReadOnly fixture As ServiceFixture

    Public Sub New(ByVal fixture As ServiceFixture)
        Me.fixture = fixture
    End Sub

    Private Function Handler(ByVal settings As GlobalSettings) As QuarelorResponseHandler
        Dim data As New GlobalDataType
        data.SetGlobalSettings(settings)
        Return New QuarelorResponseHandler(data)
    End Function

    <Fact>
    Public Sub RetrieveMessagesListsVoicemailsAndGetWaveFileReturnsTheWav()
        Dim folder As String = AddVoicemailBox("301", "3010", "5550001111", "5551234567")
        Dim messages() As ImapMailbox.NBXImapMessage = New ImapMailbox(NewUser("alice", "alicepw", "301", "3010"), Settings()).RetrieveMessages()
        Assert.Equal(2, messages.Length)
        Assert.Equal("5550001111", messages(0).MsgFrom)
        Assert.Equal(New DateTime(2026, 12, 1, 9, 30, 0, DateTimeKind.Utc), messages(0).MsgDate.ToUniversalTime())
        Assert.False(messages(0).Read)
        Assert.False(messages(0).Synced)
        Dim wav As ImapMailbox.ImapAttachment = messages(1).GetWaveFile()
        Assert.Equal(File.ReadAllBytes(Path.Combine(folder, "5551234567.wav")), wav.data)
    End Sub

    <Fact>
    Public Sub MarkAsSyncedUpdateReadStatusesAndDeleteMessagesChangeTheNbx()
        Dim folder As String = AddVoicemailBox("302", "3020", "5551230001", "5551230002")
        Dim mailbox As New ImapMailbox(NewUser("alice", "alicepw", "302", "3020"), Settings())
        Dim messages() As ImapMailbox.NBXImapMessage = mailbox.RetrieveMessages()
        messages(0).Read = True
        mailbox.MarkAsSynced(messages)
        Assert.Equal("\Seen \Flagged", NbxFlags("302")("5551230001.wav"))
        Assert.Equal("\Flagged", NbxFlags("302")("5551230002.wav"))
        messages = mailbox.RetrieveMessages()
        Assert.True(messages(0).Synced AndAlso messages(0).Read)
        messages(0).Read = False
        messages(1).Read = True
        mailbox.UpdateReadStatuses(messages)
        Assert.DoesNotContain("\Seen", NbxFlags("302")("5551230001.wav"))
        Assert.Contains("\Seen", NbxFlags("302")("5551230002.wav"))
        mailbox.DeleteMessages(New ImapMailbox.NBXImapMessage() {messages(0)})
        Assert.False(File.Exists(Path.Combine(folder, "5551230001.wav")))
        Assert.Single(mailbox.RetrieveMessages())
    End Sub

    <Fact>
    Public Sub WrongPasswordAndReadOnlyMailboxRaiseTheirErrors()
        Dim wrong As New ImapMailbox(NewUser("alice", "alicepw", "101", "9999"), Settings())
        Assert.Equal(ImapMailbox.IMAPERROR.IMAP_ERROR_BADCREDENTIALS, Assert.Throws(Of ImapMailbox.ImapException)(Sub() wrong.RetrieveMessages()).ErrorCode)
        Dim folder As String = Path.Combine(DataFolder, "nbx", "103")
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(DataFolder, "nbx", "101", "5559876543.wav"), Path.Combine(folder, "5559876543.wav"), True)
        Dim readOnlyBox As New ImapMailbox(NewUser("carol", "carolpw", "103", "1111"), Settings())
        Dim messages() As ImapMailbox.NBXImapMessage = readOnlyBox.RetrieveMessages()
        Assert.Equal(ImapMailbox.IMAPERROR.IMAP_ERROR_MAILBOXREADONLY, Assert.Throws(Of ImapMailbox.ImapException)(Sub() readOnlyBox.MarkAsSynced(messages)).ErrorCode)
    End Sub

    <Fact>
    Public Sub TelnetSendsWithoutAPromptAndStopsWaitingWhenTheServerCloses()
        Dim server As New Sockets.TcpListener(IPAddress.Loopback, 0)
        server.Start()
        Dim conn As New Telnet("127.0.0.1", CType(server.LocalEndpoint, IPEndPoint).Port)
        Dim peer As Sockets.TcpClient = server.AcceptTcpClient()
        ' No prompt asked for and no output pending: the command goes out at once.
        Dim sent As Threading.Tasks.Task(Of Boolean) = Threading.Tasks.Task.Run(Function() conn.QuickSend("", "? NOOP"))
        Assert.True(sent.Wait(10000) AndAlso sent.Result)
        Assert.Equal("? NOOP", New StreamReader(peer.GetStream()).ReadLine())
        ' The server closes before the awaited text came: the wait ends unanswered.
        peer.Close()
        Dim waited As Threading.Tasks.Task(Of Boolean) = Threading.Tasks.Task.Run(Function() conn.WaitForAll(0, "completed"))
        Assert.True(waited.Wait(10000))
        Assert.False(waited.Result)
        server.Stop()
    End Sub

    <Fact>
    Public Sub WouldUserBeValidChecksTheNbxThenTheDirectory()
        Dim check As QuarelorResponseHandler = Handler(Settings())
        Assert.Equal(WUBV_RESPONSE.WUBV_RESPONSE_OK, check.WouldUserBeValid(NewUser("bob", "bobpw", "102", "4321")))
        Assert.Equal(WUBV_RESPONSE.WUBV_RESPONSE_BAD_VM_CREDS, check.WouldUserBeValid(NewUser("bob", "bobpw", "102", "0000")))
        ' A blank login binds anonymously and reads nothing; a wrong password fails the bind.
        Assert.Equal(WUBV_RESPONSE.WUBV_RESPONSE_BAD_AD_CREDS, check.WouldUserBeValid(NewUser("", "", "102", "4321")))
        Assert.Equal(WUBV_RESPONSE.WUBV_RESPONSE_SYSTEM_ERROR, check.WouldUserBeValid(NewUser("bob", "wrong", "102", "4321")))
    End Sub

    <Fact>
    Public Sub CheckGlobalSettingsNeedsAllThreeHosts()
        Assert.Equal(CGS_RESPONSE.CGS_RESPONSE_OK, Handler(Settings()).CheckGlobalSettings(Settings()))
        Assert.Equal(CGS_RESPONSE.CGS_RESPONSE_CANNOT_CONNECT_TO_NBX, Handler(Settings()).CheckGlobalSettings(Settings("127.0.0.2")))
        Dim noDirectory As GlobalSettings = Settings()
        noDirectory.DomainName = "127.0.0.2"
        Assert.Equal(CGS_RESPONSE.CGS_RESPONSE_BAD_GC, Handler(Settings()).CheckGlobalSettings(noDirectory))
    End Sub

    <Fact>
    Public Sub SettingsPageSavesAndSecondSignupNeedsBothPasswords()
        Dim admin As Browser = fixture.ResetWithAdmin()
        Assert.Contains("Nominal.", admin.Post("OwaFQDN=localhost&DomainName=localhost&NBXAddress=127.0.0.1&postSubmit=Update+Settings"))
        ' Only an admin changes them.
        Call New Browser().Post("OwaFQDN=elsewhere&DomainName=localhost&NBXAddress=127.0.0.1&postSubmit=Update+Settings")
        Dim saved As GlobalSettings = Nothing
        fixture.Service.GlobalData.GetGlobalSettings(saved)
        Assert.Equal("localhost", saved.OwaFQDN)
        Assert.Contains("Quarelor Status Overview", admin.Get("?getSubmit=Home"))
        Dim signup As String = "adname=bob&email=bob%40example.com&exten=102&postSubmit=Signup"
        Assert.Contains("check your voicemail extension", New Browser().Post(signup & "&adminPass=bobpw&vmPass=0000"))
        Assert.Contains("Could not process request", New Browser().Post(signup & "&adminPass=nope&vmPass=4321"))
        Dim bob As New Browser
        Assert.Contains("Manage Profile", bob.Post(signup & "&adminPass=bobpw&vmPass=4321"))
        Assert.Equal(2, fixture.Service.GlobalData.UserCount)
    End Sub

    <Fact>
    Public Sub RegistrationShowsTheUniqueIdAndRefusesAMalformedKey()
        Dim admin As Browser = fixture.ResetWithAdmin()
        Assert.Matches("\[..\]:[0-9A-Z*#$%?]+", admin.Get("?getSubmit=Registration"))
        Assert.Contains("Invalid License", admin.Post("LicenseKey=NOT-A-KEY&postSubmit=Update+License"))
        Assert.Equal(0, fixture.Service.GlobalData.LicenseDaysLeft)
    End Sub
End Class
