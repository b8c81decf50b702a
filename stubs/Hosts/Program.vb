' Stand-in servers for the hosts Quarelor talks to, all on loopback: Exchange (EWS over HTTPS on
' port 443 and SMTP on port 25), the NBX's voicemail (IMAP on port 143) and Active Directory (LDAP
' on port 389). Their data is plain text files in one folder; see DataFolder and the README.
' Usage: Hosts.exe DATA_FOLDER CERTIFICATE.pfx
Module Program

    Sub Main(ByVal args() As String)
        Dim data As New DataFolder(args(0))
        Serve(25, Sub(client) Smtp.Serve(client, data))
        Serve(143, Sub(client) Nbx.Serve(client, data))
        Serve(389, Sub(client) Ldap.Serve(client, data))
        Dim certificate As New Security.Cryptography.X509Certificates.X509Certificate2(args(1), "")
        Serve(443, Sub(client) Ews.Serve(client, data, certificate))
        Console.WriteLine("Hosts listening on 127.0.0.1: 25 (SMTP), 143 (NBX IMAP), 389 (LDAP), 443 (EWS)")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ' Accepts connections on a loopback port and serves each on a thread of its own.
    Private Sub Serve(ByVal port As Integer, ByVal handler As Action(Of TcpClient))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim accept As New Thread(
            Sub()
                Do
                    Dim client As TcpClient = listener.AcceptTcpClient()
                    Dim worker As New Thread(
                        Sub()
                            Try
                                handler(client)
                            Catch ex As Exception
                                Console.WriteLine("port " & port & ": " & ex.Message)
                            Finally
                                client.Close()
                            End Try
                        End Sub)
                    worker.IsBackground = True
                    worker.Start()
                Loop
            End Sub)
        accept.IsBackground = True
        accept.Start()
    End Sub

End Module
