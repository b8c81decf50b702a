''' <summary>
''' Where the stand-in servers started by tests/run keep their data, and the settings that point
''' the program at them.
''' </summary>
Public Module StandIns
    Public ReadOnly DataFolder As String = Environment.GetEnvironmentVariable("QUARELOR_HOSTDATA")

    Public Function Settings(Optional ByVal nbxAddress As String = "127.0.0.1") As GlobalSettings
        Return New GlobalSettings With {.OwaFQDN = "localhost", .DomainName = "localhost", .NBXAddress = nbxAddress}
    End Function

    Public Function NewUser(ByVal account As String, ByVal password As String, ByVal extension As String, ByVal vmPassword As String) As SyncUser
        Return New SyncUser With {.ADAccount = account, .ADPassword = password, .Email = account & "@example.com", .VMExtension = extension, .VMPassword = vmPassword}
    End Function

    ''' <summary>Adds an NBX voicemail box with one voicemail per caller number, a second apart.</summary>
    Public Function AddVoicemailBox(ByVal extension As String, ByVal password As String, ByVal ParamArray callers() As String) As String
        File.AppendAllText(Path.Combine(DataFolder, "nbx.txt"), extension & "|" & password & vbLf)
        Dim folder As String = Path.Combine(DataFolder, "nbx", extension)
        Directory.CreateDirectory(folder)
        Dim wav() As Byte = File.ReadAllBytes(Path.Combine(DataFolder, "nbx", "101", "5559876543.wav"))
        For i As Integer = 0 To callers.Length - 1
            Dim file As String = Path.Combine(folder, callers(i) & ".wav")
            IO.File.WriteAllBytes(file, wav)
            IO.File.SetLastWriteTimeUtc(file, New DateTime(2026, 12, 1, 9, 30, i, DateTimeKind.Utc))
        Next
        Return folder
    End Function

    ''' <summary>The flags the NBX stand-in keeps for each voicemail file of an extension.</summary>
    Public Function NbxFlags(ByVal extension As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        For Each line As String In File.ReadAllLines(Path.Combine(DataFolder, "nbx", extension, "flags.txt"))
            Dim fields() As String = line.Split("|"c)
            result(fields(1)) = fields(2)
        Next
        Return result
    End Function

    Public Function MailboxFolder(ByVal account As String) As String
        Return Path.Combine(DataFolder, "mailboxes", account)
    End Function
End Module
