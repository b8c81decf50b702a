' Stand-in for Active Directory's LDAP service on port 389 (LDAP v3, BER over TCP). It answers
' a simple bind from accounts.txt (an anonymous bind succeeds, a wrong password gets
' invalidCredentials), lists every account of the directory as the result of a search by a bound
' account (an anonymous session, as in Active Directory, reads no entries), and closes on an
' unbind.
Public Module Ldap

    Public Sub Serve(ByVal client As TcpClient, ByVal data As DataFolder)
        Dim stream As NetworkStream = client.GetStream()
        Dim bound As DataFolder.Account = Nothing
        Do
            Dim message As Ber = Ber.Read(stream)
            If message Is Nothing Then Exit Do
            Dim id As Ber = message.Children(0)
            Dim op As Ber = message.Children(1)
            Select Case op.Tag
                Case &H60 ' BindRequest: version, name, simple [0] password
                    Dim name As String = Encoding.UTF8.GetString(op.Children(1).Value)
                    Dim password As String = Encoding.UTF8.GetString(op.Children(2).Value)
                    bound = data.CheckPassword(name, password)
                    Dim ok As Boolean = (name = "" AndAlso password = "") OrElse bound IsNot Nothing
                    Reply(stream, id, Result(&H61, If(ok, 0, 49), If(ok, "", "invalid credentials")))
                Case &H63 ' SearchRequest: one entry per account, then done
                    For Each account As DataFolder.Account In If(bound Is Nothing, New List(Of DataFolder.Account), data.Accounts())
                        Reply(stream, id, New Ber(&H64, Ber.Text("cn=" & account.Name & ",cn=Users"), New Ber(&H30,
                            Attribute("objectClass", "user"), Attribute("sAMAccountName", account.Name),
                            Attribute("displayName", account.DisplayName), Attribute("mail", account.Email))))
                    Next
                    Reply(stream, id, Result(&H65, 0, ""))
                Case &H42 ' UnbindRequest
                    Exit Do
                Case Else
                    Reply(stream, id, Result(op.Tag + 1, 53, "unwilling to perform"))
            End Select
        Loop
    End Sub

    Private Function Result(ByVal tag As Integer, ByVal code As Integer, ByVal text As String) As Ber
        Return New Ber(tag, New Ber(&HA, {CByte(code)}), Ber.Text(""), Ber.Text(text))
    End Function

    Private Function Attribute(ByVal type As String, ByVal value As String) As Ber
        Return New Ber(&H30, Ber.Text(type), New Ber(&H31, Ber.Text(value)))
    End Function

    Private Sub Reply(ByVal stream As Stream, ByVal id As Ber, ByVal op As Ber)
        Dim bytes() As Byte = New Ber(&H30, id, op).Encode()
        stream.Write(bytes, 0, bytes.Length)
    End Sub

    ' One BER element: its tag and either its content bytes or, when constructed, its children.
    Public Class Ber
        Public Tag As Integer
        Public Value() As Byte
        Public Children As New List(Of Ber)

        Public Sub New(ByVal tag As Integer, ByVal value() As Byte)
            Me.Tag = tag
            Me.Value = value
        End Sub

        Public Sub New(ByVal tag As Integer, ByVal ParamArray children() As Ber)
            Me.Tag = tag
            Me.Children.AddRange(children)
        End Sub

        Public Shared Function Text(ByVal s As String) As Ber
            Return New Ber(4, Encoding.UTF8.GetBytes(If(s, "")))
        End Function

        Private ReadOnly Property Constructed() As Boolean
            Get
                Return (Tag And &H20) <> 0
            End Get
        End Property

        ' Reads one element; Nothing at the end of the stream.
        Public Shared Function Read(ByVal stream As Stream) As Ber
            Dim tag As Integer = stream.ReadByte()
            If tag < 0 Then Return Nothing
            Dim length As Integer = stream.ReadByte()
            If length And &H80 Then
                Dim count As Integer = length And &H7F
                length = 0
                For i As Integer = 1 To count
                    length = (length << 8) Or stream.ReadByte()
                Next
            End If
            Dim content(length - 1) As Byte
            Dim got As Integer = 0
            While got < length
                Dim n As Integer = stream.Read(content, got, length - got)
                If n <= 0 Then Return Nothing
                got += n
            End While
            Dim element As New Ber(tag, content)
            If element.Constructed Then
                Using inner As New MemoryStream(content)
                    While inner.Position < inner.Length
                        element.Children.Add(Read(inner))
                    End While
                End Using
            End If
            Return element
        End Function

        Public Function Encode() As Byte()
            Dim content() As Byte = Value
            If Constructed Then content = Children.SelectMany(Function(c) c.Encode()).ToArray()
            Dim result As New List(Of Byte) From {CByte(Tag)}
            If content.Length < &H80 Then
                result.Add(CByte(content.Length))
            Else
                Dim size() As Byte = BitConverter.GetBytes(content.Length).Reverse().SkipWhile(Function(b) b = 0).ToArray()
                result.Add(CByte(&H80 Or size.Length))
                result.AddRange(size)
            End If
            result.AddRange(content)
            Return result.ToArray()
        End Function
    End Class

End Module
