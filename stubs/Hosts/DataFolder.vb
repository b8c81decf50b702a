' The stand-ins' data: plain text files in one folder that a tester edits, and the mailboxes and
' voicemail flags the stand-ins write there. Lines are fields split by "|"; blank lines and lines
' starting with "#" are skipped.
'   accounts.txt            account|password|display name|email      (directory, EWS, LDAP, SMTP)
'   contacts/ACCOUNT.txt    display name|phone,phone|email|street|city|state|postal code
'   mailboxes/ACCOUNT/ID.eml and ID.txt (IsRead:, From:, ReplyTo:, Subject: lines)   (Exchange inboxes)
'   nbx.txt                 extension|voicemail password|readonly (third field optional)
'   nbx/EXTENSION/*.wav     one voicemail each: caller number first in the name, date = file time
'   nbx/EXTENSION/flags.txt uid|file name|flags   (kept by the NBX stand-in)
Public Class DataFolder
    Public ReadOnly Root As String

    Public Sub New(ByVal root As String)
        Me.Root = Path.GetFullPath(root)
    End Sub

    Public Shared Function Rows(ByVal file As String) As List(Of String())
        Dim result As New List(Of String())
        If Not IO.File.Exists(file) Then Return result
        For Each line As String In IO.File.ReadAllLines(file)
            If line.Trim() = "" OrElse line.TrimStart().StartsWith("#") Then Continue For
            result.Add(line.Split("|"c).Select(Function(f) f.Trim()).ToArray())
        Next
        Return result
    End Function

    Private Shared Function Field(ByVal row() As String, ByVal index As Integer) As String
        If index < row.Length Then Return row(index)
        Return ""
    End Function

    ' ---- Directory ----
    Public Class Account
        Public Name, Password, DisplayName, Email As String
    End Class

    Public Function Accounts() As List(Of Account)
        Return Rows(Path.Combine(Root, "accounts.txt")).Select(Function(r) New Account With {
            .Name = r(0), .Password = Field(r, 1), .DisplayName = Field(r, 2), .Email = Field(r, 3)}).ToList()
    End Function

    ' Finds an account by its name, also written as DOMAIN\name or name@domain.
    Public Function FindAccount(ByVal name As String) As Account
        name = name.Substring(name.LastIndexOf("\"c) + 1)
        If name.Contains("@") Then name = name.Substring(0, name.IndexOf("@"c))
        Return Accounts().FirstOrDefault(Function(a) String.Equals(a.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function CheckPassword(ByVal name As String, ByVal password As String) As Account
        Dim account As Account = FindAccount(name)
        If account IsNot Nothing AndAlso account.Password = password Then Return account
        Return Nothing
    End Function

    Public Class Contact
        Public DisplayName, Email, Street, City, State, PostalCode As String
        Public Phones() As String
    End Class

    Public Function Contacts(ByVal account As String) As List(Of Contact)
        Return Rows(Path.Combine(Root, "contacts", account & ".txt")).Select(Function(r) New Contact With {
            .DisplayName = r(0), .Phones = Field(r, 1).Split(","c).Select(Function(p) p.Trim()).Where(Function(p) p <> "").ToArray(),
            .Email = Field(r, 2), .Street = Field(r, 3), .City = Field(r, 4), .State = Field(r, 5), .PostalCode = Field(r, 6)}).ToList()
    End Function

    ' ---- Exchange mailboxes ----
    Public Class MailItem
        Public Id, Subject, From, ReplyTo As String
        Public IsRead As Boolean
    End Class

    Private Function MailboxFolder(ByVal account As String) As String
        Dim folder As String = Path.Combine(Root, "mailboxes", account.ToLowerInvariant())
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Public Function Items(ByVal account As String) As List(Of MailItem)
        SyncLock Me
            Dim result As New List(Of MailItem)
            For Each info As String In Directory.GetFiles(MailboxFolder(account), "*.txt").OrderBy(Function(f) IO.File.GetCreationTimeUtc(f)).ThenBy(Function(f) f)
                Dim values As New Dictionary(Of String, String)
                For Each line As String In IO.File.ReadAllLines(info)
                    Dim colon As Integer = line.IndexOf(":"c)
                    If colon > 0 Then values(line.Substring(0, colon)) = line.Substring(colon + 1).Trim()
                Next
                result.Add(New MailItem With {.Id = Path.GetFileNameWithoutExtension(info), .IsRead = values.ContainsKey("IsRead") AndAlso Boolean.Parse(values("IsRead")),
                    .From = If(values.ContainsKey("From"), values("From"), ""), .ReplyTo = If(values.ContainsKey("ReplyTo"), values("ReplyTo"), ""), .Subject = If(values.ContainsKey("Subject"), values("Subject"), "")})
            Next
            Return result
        End SyncLock
    End Function

    ' Stores a message as ID.eml beside ID.txt and returns the new item.
    Public Function AddItem(ByVal account As String, ByVal mime() As Byte, ByVal from As String, ByVal replyTo As String, ByVal isRead As Boolean) As MailItem
        SyncLock Me
            Dim item As New MailItem With {.Id = Guid.NewGuid().ToString("N"), .From = from, .ReplyTo = replyTo, .IsRead = isRead}
            Using stream As New MemoryStream(mime)
                item.Subject = If(MimeKit.MimeMessage.Load(stream).Subject, "")
            End Using
            IO.File.WriteAllBytes(Path.Combine(MailboxFolder(account), item.Id & ".eml"), mime)
            WriteItem(account, item)
            Return item
        End SyncLock
    End Function

    Public Sub WriteItem(ByVal account As String, ByVal item As MailItem)
        SyncLock Me
            IO.File.WriteAllText(Path.Combine(MailboxFolder(account), item.Id & ".txt"),
                "IsRead: " & item.IsRead & vbLf & "From: " & item.From & vbLf & "ReplyTo: " & item.ReplyTo & vbLf & "Subject: " & item.Subject & vbLf)
        End SyncLock
    End Sub

    Public Function RemoveItem(ByVal account As String, ByVal id As String) As Boolean
        SyncLock Me
            Dim info As String = Path.Combine(MailboxFolder(account), Path.GetFileName(id) & ".txt")
            If Not IO.File.Exists(info) Then Return False
            IO.File.Delete(info)
            IO.File.Delete(Path.ChangeExtension(info, ".eml"))
            Return True
        End SyncLock
    End Function

    ' ---- NBX voicemail ----
    Public Class Extension
        Public Number, Password As String
        Public [ReadOnly] As Boolean
    End Class

    Public Function FindExtension(ByVal number As String) As Extension
        Return Rows(Path.Combine(Root, "nbx.txt")).Where(Function(r) r(0) = number).Select(Function(r) New Extension With {
            .Number = r(0), .Password = Field(r, 1), .[ReadOnly] = Field(r, 2).ToLowerInvariant() = "readonly"}).FirstOrDefault()
    End Function

    Public Class Voicemail
        Public Uid As Integer
        Public File As String
        Public Flags As New List(Of String)
    End Class

    Public Function VoicemailFolder(ByVal extension As String) As String
        Dim folder As String = Path.Combine(Root, "nbx", extension)
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ' The extension's voicemails in UID order: those in flags.txt whose file is still there, then
    ' new .wav files with the next UIDs.
    Public Function Voicemails(ByVal extension As String) As List(Of Voicemail)
        SyncLock Me
            Dim folder As String = VoicemailFolder(extension)
            Dim list As List(Of Voicemail) = Rows(Path.Combine(folder, "flags.txt")).Select(Function(r) New Voicemail With {
                .Uid = CInt(r(0)), .File = Field(r, 1), .Flags = Field(r, 2).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).ToList()}).
                Where(Function(v) IO.File.Exists(Path.Combine(folder, v.File))).ToList()
            Dim nextUid As Integer = If(list.Count = 0, 1, list.Max(Function(v) v.Uid) + 1)
            For Each wav As String In Directory.GetFiles(folder, "*.wav").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f)
                If Not list.Any(Function(v) v.File = wav) Then
                    list.Add(New Voicemail With {.Uid = nextUid, .File = wav})
                    nextUid += 1
                End If
            Next
            SaveVoicemails(extension, list)
            Return list
        End SyncLock
    End Function

    Public Sub SaveVoicemails(ByVal extension As String, ByVal list As List(Of Voicemail))
        SyncLock Me
            IO.File.WriteAllLines(Path.Combine(VoicemailFolder(extension), "flags.txt"),
                list.Select(Function(v) v.Uid & "|" & v.File & "|" & String.Join(" ", v.Flags)).ToArray())
        End SyncLock
    End Sub
End Class
