Imports System.Text.RegularExpressions

' Stand-in for the NBX phone system's voicemail, served over IMAP on port 143 in the dialect
' Quarelor's ImapMailbox speaks (tag "?"): LOGIN, SELECT, FETCH (UID FLAGS ENVELOPE),
' UID FETCH BODY.PEEK[], STORE and UID STORE on \Seen, \Flagged and \Deleted, EXPUNGE, LOGOUT.
' Each .wav file in nbx/EXTENSION/ is one voicemail; flags are kept in flags.txt beside them.
Public Module Nbx

    Public Sub Serve(ByVal client As TcpClient, ByVal data As DataFolder)
        Dim stream As NetworkStream = client.GetStream()
        Dim reader As New StreamReader(stream, Encoding.ASCII)
        Dim send = Sub(text As String)
                       Dim bytes() As Byte = Encoding.ASCII.GetBytes(text)
                       stream.Write(bytes, 0, bytes.Length)
                   End Sub
        Dim ext As DataFolder.Extension = Nothing
        send("* OK NBX voicemail IMAP4 service ready" & vbCrLf)
        Do
            Dim line As String = reader.ReadLine()
            If line Is Nothing Then Exit Do
            Dim parts() As String = line.Split({" "c}, 4)
            If parts.Length < 2 Then Continue Do
            Dim command As String = parts(1).ToUpperInvariant()
            Dim byUid As Boolean = command = "UID" AndAlso parts.Length > 2
            If byUid Then
                parts = line.Split({" "c}, 5).Skip(1).ToArray()
                command = parts(1).ToUpperInvariant()
            End If
            Dim rest As String = If(parts.Length > 2, String.Join(" ", parts.Skip(2)), "")
            Dim name As String = If(byUid, "UID ", "") & command

            If command = "LOGOUT" Then
                send("* BYE NBX voicemail signing off" & vbCrLf & "? OK LOGOUT completed" & vbCrLf)
                Exit Do
            ElseIf command = "LOGIN" Then
                Dim args() As String = rest.Split(" "c)
                Dim found As DataFolder.Extension = data.FindExtension(args(0))
                If found IsNot Nothing AndAlso args.Length > 1 AndAlso found.Password = args(1) Then
                    ext = found
                    send("? OK LOGIN completed" & vbCrLf)
                Else
                    send("? NO LOGIN failed: wrong extension or password" & vbCrLf)
                End If
            ElseIf ext Is Nothing Then
                send("? BAD log in first" & vbCrLf)
            ElseIf command = "SELECT" Then
                send("* " & data.Voicemails(ext.Number).Count & " EXISTS" & vbCrLf & "* OK [UIDVALIDITY 1]" & vbCrLf &
                     If(ext.ReadOnly, "? OK [READ-ONLY] access is readonly, SELECT completed", "? OK [READ-WRITE] SELECT completed") & vbCrLf)
            ElseIf command = "FETCH" Then
                send(Fetch(data, ext.Number, rest, byUid) & "? OK " & name & " completed" & vbCrLf)
            ElseIf command = "STORE" AndAlso Not ext.ReadOnly Then
                Store(data, ext.Number, rest, byUid)
                send("? OK " & name & " completed" & vbCrLf)
            ElseIf command = "EXPUNGE" AndAlso Not ext.ReadOnly Then
                Dim list As List(Of DataFolder.Voicemail) = data.Voicemails(ext.Number)
                Dim gone As List(Of DataFolder.Voicemail) = list.Where(Function(v) v.Flags.Contains("\Deleted")).ToList()
                For Each v As DataFolder.Voicemail In gone
                    File.Delete(Path.Combine(data.VoicemailFolder(ext.Number), v.File))
                    list.Remove(v)
                Next
                data.SaveVoicemails(ext.Number, list)
                send("? OK EXPUNGE completed, removed " & gone.Count & " messages" & vbCrLf)
            ElseIf command = "STORE" OrElse command = "EXPUNGE" Then
                send("? NO " & name & " refused: access is readonly" & vbCrLf)
            Else
                send("? BAD unknown command" & vbCrLf)
            End If
        Loop
    End Sub

    ' The voicemails a set such as "3", "1:4" or "2:*" names, by sequence number or by UID.
    Private Function Pick(ByVal list As List(Of DataFolder.Voicemail), ByVal numbers As String, ByVal byUid As Boolean) As IEnumerable(Of DataFolder.Voicemail)
        Dim bounds() As String = numbers.Split(":"c)
        Dim low As Integer = CInt(bounds(0))
        Dim high As Integer = If(bounds.Length = 1, low, If(bounds(1) = "*", Integer.MaxValue, CInt(bounds(1))))
        Return list.Where(Function(v, i) (If(byUid, v.Uid, i + 1)) >= low AndAlso (If(byUid, v.Uid, i + 1)) <= high).ToList()
    End Function

    ' The caller's number is the leading digits of the file name; the rest names the caller.
    Private Function Caller(ByVal file As String) As String()
        Dim m As Match = Regex.Match(Path.GetFileNameWithoutExtension(file), "^(\d*)[\s_-]*(.*)$")
        Return {m.Groups(1).Value, If(m.Groups(2).Value = "", "Unknown Caller", m.Groups(2).Value)}
    End Function

    Private Function Fetch(ByVal data As DataFolder, ByVal ext As String, ByVal args As String, ByVal byUid As Boolean) As String
        Dim list As List(Of DataFolder.Voicemail) = data.Voicemails(ext)
        Dim result As New StringBuilder
        For Each v As DataFolder.Voicemail In Pick(list, args.Split(" "c)(0), byUid)
            Dim file As String = Path.Combine(data.VoicemailFolder(ext), v.File)
            Dim who() As String = Caller(v.File)
            Dim subject As String = "Call Answering Message from " & who(1) & "/" & who(0)
            Dim received As String = IO.File.GetLastWriteTimeUtc(file).ToString("ddd, d MMM yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & " +0000"
            Dim head As String = "* " & (list.IndexOf(v) + 1) & " FETCH (UID " & v.Uid
            If args.ToUpperInvariant().Contains("BODY") Then
                Dim message As String = Mime(v, subject, received, IO.File.ReadAllBytes(file))
                result.Append(head & " BODY[] {" & message.Length & "}" & vbCrLf & message & ")" & vbCrLf)
            Else
                result.Append(head & " FLAGS (" & String.Join(" ", v.Flags) & ") ENVELOPE (""" & received & " (UTC)"" """ & subject &
                              """ ((""NBX Voicemail"" NIL ""voicemail"" ""nbx"")) NIL NIL NIL NIL NIL NIL NIL))" & vbCrLf)
            End If
        Next
        Return result.ToString()
    End Function

    ' The voicemail as a MIME message: a short inline text part, then the .wav as a base64
    ' attachment, the message's last part.
    Private Function Mime(ByVal v As DataFolder.Voicemail, ByVal subject As String, ByVal received As String, ByVal wav() As Byte) As String
        Dim boundary As String = "nbx-voicemail-" & v.Uid
        Dim body As New StringBuilder
        body.Append("From: NBX Voicemail <voicemail@nbx>" & vbCrLf & "Subject: " & subject & vbCrLf & "Date: " & received & vbCrLf &
                    "MIME-Version: 1.0" & vbCrLf & "Content-Type: multipart/mixed; boundary=""" & boundary & """" & vbCrLf & vbCrLf)
        body.Append("--" & boundary & vbCrLf & "Content-Type: text/plain; charset=us-ascii" & vbCrLf & "Content-Transfer-Encoding: 7bit" & vbCrLf &
                    "Content-Disposition: inline" & vbCrLf & vbCrLf & subject & vbCrLf)
        body.Append("--" & boundary & vbCrLf & "Content-Type: audio/wav; name=""msg" & v.Uid & ".wav""" & vbCrLf &
                    "Content-Transfer-Encoding: base64" & vbCrLf & "Content-Disposition: attachment; filename=""msg" & v.Uid & ".wav""" & vbCrLf & vbCrLf)
        body.Append(Convert.ToBase64String(wav, Base64FormattingOptions.InsertLineBreaks) & vbCrLf & "--" & boundary & "--" & vbCrLf)
        Return body.ToString()
    End Function

    ' "set FLAGS (...)", "+FLAGS (...)" or "-FLAGS (...)".
    Private Sub Store(ByVal data As DataFolder, ByVal ext As String, ByVal args As String, ByVal byUid As Boolean)
        Dim m As Match = Regex.Match(args, "^(\S+)\s+([+-]?)FLAGS(?:\.SILENT)?\s+\(([^)]*)\)", RegexOptions.IgnoreCase)
        Dim flags() As String = m.Groups(3).Value.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim list As List(Of DataFolder.Voicemail) = data.Voicemails(ext)
        For Each v As DataFolder.Voicemail In Pick(list, m.Groups(1).Value, byUid)
            Select Case m.Groups(2).Value
                Case "+"
                    v.Flags = v.Flags.Union(flags).ToList()
                Case "-"
                    v.Flags = v.Flags.Except(flags).ToList()
                Case Else
                    v.Flags = flags.ToList()
            End Select
        Next
        data.SaveVoicemails(ext, list)
    End Sub

End Module
