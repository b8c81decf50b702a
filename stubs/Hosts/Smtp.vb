' Stand-in for Exchange's SMTP service on port 25: takes any message and delivers it into the
' mailbox of each recipient whose address is an account's email (else into a mailbox named by the
' address), unread, with the envelope sender as its sender.
Public Module Smtp

    Public Sub Serve(ByVal client As TcpClient, ByVal data As DataFolder)
        Dim stream As NetworkStream = client.GetStream()
        Dim reader As New StreamReader(stream, Encoding.UTF8)
        Dim writer As New StreamWriter(stream, New UTF8Encoding(False)) With {.NewLine = vbCrLf, .AutoFlush = True}
        Dim from As String = ""
        Dim recipients As New List(Of String)
        writer.WriteLine("220 localhost Exchange stand-in SMTP ready")
        Do
            Dim line As String = reader.ReadLine()
            If line Is Nothing Then Exit Do
            Dim verb As String = line.Split(" "c)(0).ToUpperInvariant()
            Select Case verb
                Case "HELO", "EHLO"
                    writer.WriteLine("250 localhost")
                Case "MAIL"
                    from = Address(line)
                    recipients.Clear()
                    writer.WriteLine("250 OK")
                Case "RCPT"
                    recipients.Add(Address(line))
                    writer.WriteLine("250 OK")
                Case "DATA"
                    writer.WriteLine("354 End data with <CR><LF>.<CR><LF>")
                    Dim message As New StringBuilder
                    Do
                        line = reader.ReadLine()
                        If line Is Nothing OrElse line = "." Then Exit Do
                        If line.StartsWith(".") Then line = line.Substring(1)
                        message.Append(line & vbCrLf)
                    Loop
                    For Each recipient As String In recipients
                        Dim account As DataFolder.Account = data.Accounts().FirstOrDefault(Function(a) String.Equals(a.Email, recipient, StringComparison.OrdinalIgnoreCase))
                        data.AddItem(If(account Is Nothing, recipient, account.Name), Encoding.UTF8.GetBytes(message.ToString()), from, "", False)
                    Next
                    writer.WriteLine("250 OK delivered")
                Case "QUIT"
                    writer.WriteLine("221 Bye")
                    Exit Do
                Case "RSET", "NOOP"
                    writer.WriteLine("250 OK")
                Case Else
                    writer.WriteLine("502 Command not implemented")
            End Select
        Loop
    End Sub

    ' The address between "<" and ">" of "MAIL FROM:<...>" or "RCPT TO:<...>".
    Private Function Address(ByVal line As String) As String
        Dim start As Integer = line.IndexOf("<"c)
        Return line.Substring(start + 1, line.IndexOf(">"c, start) - start - 1)
    End Function

End Module
