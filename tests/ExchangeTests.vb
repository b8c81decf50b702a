''' <summary>
''' ExchangeMailbox as SyncUsers calls it, against the Exchange stand-in (EWS over HTTPS).
''' </summary>
Public Class ExchangeTests
    Private ReadOnly mailbox As New ExchangeMailbox(NewUser("bob", "bobpw", "102", "4321"), Settings())

    Private Function Create(ByVal imapId As String, ByVal read As Boolean) As ExchangeMailbox.ExchangeMessage
        Dim attachment As String = Path.Combine(Path.GetTempPath(), "quarelor-test-" & imapId & ".wav")
        File.WriteAllBytes(attachment, Text.Encoding.ASCII.GetBytes("RIFF fake audio " & imapId))
        Return mailbox.CreateExchangeMessage(attachment, imapId, "<b>voicemail " & imapId & "</b>", read)
    End Function

    Private Function Find(ByVal imapId As String) As ExchangeMailbox.ExchangeMessage
        For Each message As ExchangeMailbox.ExchangeMessage In mailbox.GetExchangeMessagesForUser()
            If message.ImapId = imapId Then Return message
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub CreatedMessageIsFoundByImapIdWithItsReadStateAndMime()
        Dim created As ExchangeMailbox.ExchangeMessage = Create("9001", True)
        Assert.Contains("@", created.ID)
        Dim found As ExchangeMailbox.ExchangeMessage = Find("9001")
        Assert.True(found.Read)
        Assert.Equal(created.ID, found.ID)
        Dim eml As String = File.ReadAllText(Path.Combine(MailboxFolder("bob"), found.ID.Split("@"c)(0) & ".eml"))
        Assert.Contains("Subject: Quarelor VM for 102", eml)
        Assert.Contains("text/html", eml)
        Assert.Contains("filename=quarelor-test-9001.wav", eml.Replace("""", ""))
    End Sub

    <Fact>
    Public Sub UpdateReadStatusesAndDeleteChangeTheMailbox()
        Create("9002", False)
        Dim message As ExchangeMailbox.ExchangeMessage = Find("9002")
        Assert.False(message.Read)
        message.Read = True
        mailbox.UpdateReadStatuses(New ExchangeMailbox.ExchangeMessage() {message})
        Assert.True(Find("9002").Read)
        mailbox.DeleteExchangeMessages(New ExchangeMailbox.ExchangeMessage() {message})
        Assert.Null(Find("9002"))
    End Sub

    <Fact>
    Public Sub UpdateAndDeleteReportAMessageAfterTheFirstThatFails()
        ' The second message was deleted in Exchange meanwhile, so the server answers it with an error.
        Dim kept As ExchangeMailbox.ExchangeMessage = Create("9003", False)
        Dim gone As ExchangeMailbox.ExchangeMessage = Create("9004", False)
        mailbox.DeleteExchangeMessages(New ExchangeMailbox.ExchangeMessage() {gone})
        Assert.Throws(Of Exception)(Sub() mailbox.UpdateReadStatuses(New ExchangeMailbox.ExchangeMessage() {kept, gone}))
        Assert.Throws(Of Exception)(Sub() mailbox.DeleteExchangeMessages(New ExchangeMailbox.ExchangeMessage() {kept, gone}))
    End Sub

    <Fact>
    Public Sub ContactWithoutAddressIsResolvedByName()
        Dim contacts() As EWS.ContactItemType = New ExchangeMailbox(NewUser("alice", "alicepw", "101", "1234"), Settings()).GetUserContacts()
        Assert.Equal(2, contacts.Length)
        Assert.Equal("dave@example.net", contacts(0).EmailAddresses(0).Value)
        Assert.Equal("Bob Baker", contacts(1).DisplayName)
        Assert.Equal("bob@example.com", contacts(1).EmailAddresses(0).Value)
    End Sub

    <Fact>
    Public Sub WrongWindowsPasswordIsA401()
        Dim wrong As New ExchangeMailbox(NewUser("bob", "nope", "102", "4321"), Settings())
        Dim ex As WebException = Assert.Throws(Of WebException)(Sub() wrong.GetExchangeMessagesForUser())
        Assert.Contains("401", ex.Message)
    End Sub
End Class
