Imports System.Net.Security
Imports System.Security.Authentication
Imports System.Security.Cryptography.X509Certificates

' Stand-in for Exchange Web Services at https://localhost/EWS/exchange.asmx on port 443 (SOAP 1.1
' over TLS, HTTP Basic against accounts.txt) with the operations Quarelor calls: FindItem on the
' inbox (Contains restriction on item:Subject, paging from the beginning) and on the contacts,
' CreateItem from MIME content, DeleteItem, UpdateItem (message:IsRead) and ResolveNames. Any
' other path, such as OWA's /exchange, answers 401 until the credentials are right.
Public Module Ews
    Private ReadOnly m As XNamespace = "http://schemas.microsoft.com/exchange/services/2006/messages"
    Private ReadOnly t As XNamespace = "http://schemas.microsoft.com/exchange/services/2006/types"
    Private ReadOnly soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"

    Public Sub Serve(ByVal client As TcpClient, ByVal data As DataFolder, ByVal certificate As X509Certificate2)
        Using tls As New SslStream(client.GetStream(), False)
            tls.AuthenticateAsServer(certificate, False, SslProtocols.Tls12, False)
            ' Request line and headers, up to the blank line.
            Dim head As New List(Of Byte)
            While head.Count < 4 OrElse Not (head(head.Count - 4) = 13 AndAlso head(head.Count - 3) = 10 AndAlso head(head.Count - 2) = 13 AndAlso head(head.Count - 1) = 10)
                Dim b As Integer = tls.ReadByte()
                If b < 0 Then Exit Sub
                head.Add(CByte(b))
            End While
            Dim lines() As String = Encoding.ASCII.GetString(head.ToArray()).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each line As String In lines.Skip(1)
                headers(line.Substring(0, line.IndexOf(":"c))) = line.Substring(line.IndexOf(":"c) + 1).Trim()
            Next
            If headers.ContainsKey("Expect") Then Write(tls, "HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
            Dim body(If(headers.ContainsKey("Content-Length"), CInt(headers("Content-Length")), 0) - 1) As Byte
            Dim got As Integer = 0
            While got < body.Length
                Dim n As Integer = tls.Read(body, got, body.Length - got)
                If n <= 0 Then Exit Sub
                got += n
            End While

            Dim account As DataFolder.Account = Nothing
            If headers.ContainsKey("Authorization") AndAlso headers("Authorization").StartsWith("Basic ") Then
                Dim pair As String = Encoding.UTF8.GetString(Convert.FromBase64String(headers("Authorization").Substring(6)))
                account = data.CheckPassword(pair.Substring(0, pair.IndexOf(":"c)), pair.Substring(pair.IndexOf(":"c) + 1))
            End If
            Dim target As String = lines(0).Split(" "c)(1)
            If account Is Nothing Then
                Respond(tls, "401 Unauthorized", "text/plain", "Unauthorized", "WWW-Authenticate: Basic realm=""localhost""" & vbCrLf)
            ElseIf target.Equals("/EWS/exchange.asmx", StringComparison.OrdinalIgnoreCase) AndAlso lines(0).StartsWith("POST") Then
                Dim request As XElement = XDocument.Parse(Encoding.UTF8.GetString(body)).Root.Element(soap + "Body").Elements().First()
                Dim envelope As New XElement(soap + "Envelope", New XAttribute(XNamespace.Xmlns + "s", soap), New XElement(soap + "Body", Operation(request, data, account)))
                Respond(tls, "200 OK", "text/xml; charset=utf-8", envelope.ToString(SaveOptions.DisableFormatting), "")
            Else
                Respond(tls, "404 Not Found", "text/plain", "Not found", "")
            End If
        End Using
    End Sub

    Private Sub Write(ByVal stream As Stream, ByVal text As String)
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(text)
        stream.Write(bytes, 0, bytes.Length)
    End Sub

    Private Sub Respond(ByVal stream As Stream, ByVal status As String, ByVal type As String, ByVal content As String, ByVal extra As String)
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(content)
        Write(stream, "HTTP/1.1 " & status & vbCrLf & "Content-Type: " & type & vbCrLf & "Content-Length: " & bytes.Length & vbCrLf & extra & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(bytes, 0, bytes.Length)
    End Sub

    ' The response element of one operation, with one response message per thing it was asked.
    Private Function Operation(ByVal request As XElement, ByVal data As DataFolder, ByVal account As DataFolder.Account) As XElement
        Dim name As String = request.Name.LocalName
        Dim messages As New List(Of XElement)
        Select Case name
            Case "FindItem"
                messages.Add(FindItem(request, data, account))
            Case "CreateItem"
                For Each item As XElement In request.Element(m + "Items").Elements(t + "Message")
                    Dim from As XElement = item.Elements(t + "From").Elements(t + "Mailbox").FirstOrDefault()
                    Dim sender As String = If(from Is Nothing, "", If(from.Element(t + "Name"), from.Element(t + "EmailAddress")).Value)
                    Dim replyTo As String = String.Join(", ", item.Elements(t + "ReplyTo").Elements(t + "Mailbox").Elements(t + "EmailAddress").Select(Function(e) e.Value))
                    Dim created As DataFolder.MailItem = data.AddItem(account.Name, Convert.FromBase64String(item.Element(t + "MimeContent").Value), sender, replyTo, CStr(item.Element(t + "IsRead")) = "true")
                    messages.Add(Message("CreateItem", "NoError", "", New XElement(m + "Items", New XElement(t + "Message", ItemId(created.Id)))))
                Next
            Case "DeleteItem"
                For Each id As XElement In request.Descendants(t + "ItemId")
                    If data.RemoveItem(account.Name, id.Attribute("Id").Value) Then
                        messages.Add(Message("DeleteItem", "NoError", ""))
                    Else
                        messages.Add(Message("DeleteItem", "ErrorItemNotFound", "The specified object was not found in the store."))
                    End If
                Next
            Case "UpdateItem"
                For Each change As XElement In request.Descendants(t + "ItemChange")
                    Dim id As String = change.Element(t + "ItemId").Attribute("Id").Value
                    Dim item As DataFolder.MailItem = data.Items(account.Name).FirstOrDefault(Function(i) i.Id = id)
                    If item Is Nothing Then
                        messages.Add(Message("UpdateItem", "ErrorItemNotFound", "The specified object was not found in the store."))
                        Continue For
                    End If
                    For Each field As XElement In change.Descendants(t + "SetItemField")
                        If field.Element(t + "FieldURI").Attribute("FieldURI").Value = "message:IsRead" Then
                            item.IsRead = field.Descendants(t + "IsRead").First().Value = "true"
                        End If
                    Next
                    data.WriteItem(account.Name, item)
                    messages.Add(Message("UpdateItem", "NoError", "", New XElement(m + "Items", New XElement(t + "Message", ItemId(item.Id)))))
                Next
            Case "ResolveNames"
                messages.Add(ResolveNames(CStr(request.Element(m + "UnresolvedEntry")), data))
            Case Else
                messages.Add(Message(name, "ErrorInvalidRequest", "The stand-in does not serve " & name & "."))
        End Select
        Return New XElement(m + (name & "Response"), New XAttribute(XNamespace.Xmlns + "m", m), New XAttribute(XNamespace.Xmlns + "t", t),
                            New XElement(m + "ResponseMessages", messages))
    End Function

    Private Function Message(ByVal operation As String, ByVal code As String, ByVal text As String, ByVal ParamArray content() As Object) As XElement
        Dim responseClass As String = If(code = "NoError", "Success", If(code = "ErrorNameResolutionMultipleResults", "Warning", "Error"))
        Return New XElement(m + (operation & "ResponseMessage"), New XAttribute("ResponseClass", responseClass),
                            If(text = "", Nothing, New XElement(m + "MessageText", text)), New XElement(m + "ResponseCode", code), content)
    End Function

    Private Function ItemId(ByVal id As String) As XElement
        Return New XElement(t + "ItemId", New XAttribute("Id", id), New XAttribute("ChangeKey", "CQAAAA"))
    End Function

    Private Function FindItem(ByVal request As XElement, ByVal data As DataFolder, ByVal account As DataFolder.Account) As XElement
        Dim folder As String = request.Descendants(t + "DistinguishedFolderId").First().Attribute("Id").Value
        Dim found As New List(Of XElement)
        If folder = "contacts" Then
            Dim number As Integer = 0
            For Each c As DataFolder.Contact In data.Contacts(account.Name)
                number += 1
                Dim phoneKeys() As String = {"BusinessPhone", "HomePhone", "MobilePhone", "OtherTelephone"}
                found.Add(New XElement(t + "Contact", ItemId("contact-" & number), New XElement(t + "Subject", c.DisplayName), New XElement(t + "DisplayName", c.DisplayName),
                    If(c.Email = "", Nothing, New XElement(t + "EmailAddresses", New XElement(t + "Entry", New XAttribute("Key", "EmailAddress1"), c.Email))),
                    If(c.Street & c.City & c.State & c.PostalCode = "", Nothing, New XElement(t + "PhysicalAddresses", New XElement(t + "Entry", New XAttribute("Key", "Business"),
                        New XElement(t + "Street", c.Street), New XElement(t + "City", c.City), New XElement(t + "State", c.State), New XElement(t + "PostalCode", c.PostalCode)))),
                    If(c.Phones.Length = 0, Nothing, New XElement(t + "PhoneNumbers", c.Phones.Take(phoneKeys.Length).Select(Function(p, i) New XElement(t + "Entry", New XAttribute("Key", phoneKeys(i)), p))))))
            Next
        ElseIf folder = "inbox" Then
            Dim items As IEnumerable(Of DataFolder.MailItem) = data.Items(account.Name)
            Dim contains As XElement = request.Descendants(t + "Contains").FirstOrDefault()
            If contains IsNot Nothing Then
                If contains.Element(t + "FieldURI").Attribute("FieldURI").Value <> "item:Subject" Then
                    Return Message("FindItem", "ErrorInvalidRequest", "The stand-in restricts on item:Subject only.")
                End If
                Dim wanted As String = contains.Element(t + "Constant").Attribute("Value").Value
                Dim mode As String = If(CStr(contains.Attribute("ContainmentMode")), "Substring")
                Dim comparison As StringComparison = If(CStr(contains.Attribute("ContainmentComparison")) = "Exact", StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
                items = items.Where(Function(i) If(mode = "FullString", String.Equals(i.Subject, wanted, comparison),
                                                   If(mode = "Prefixed", i.Subject.StartsWith(wanted, comparison), i.Subject.IndexOf(wanted, comparison) >= 0)))
            End If
            For Each i As DataFolder.MailItem In items
                found.Add(New XElement(t + "Message", ItemId(i.Id), New XElement(t + "Subject", i.Subject),
                    New XElement(t + "From", New XElement(t + "Mailbox", New XElement(t + "Name", i.From), New XElement(t + "EmailAddress", i.From))),
                    New XElement(t + "IsRead", i.IsRead.ToString().ToLowerInvariant())))
            Next
        Else
            Return Message("FindItem", "ErrorInvalidRequest", "The stand-in has the folders inbox and contacts only.")
        End If
        Dim view As XElement = request.Element(m + "IndexedPageItemView")
        Dim offset As Integer = If(view Is Nothing, 0, CInt(view.Attribute("Offset")))
        Dim page As List(Of XElement) = found.Skip(offset).Take(If(view?.Attribute("MaxEntriesReturned") Is Nothing, Integer.MaxValue, CInt(view.Attribute("MaxEntriesReturned")))).ToList()
        Return Message("FindItem", "NoError", "", New XElement(m + "RootFolder", New XAttribute("IndexedPagingOffset", offset + page.Count),
            New XAttribute("TotalItemsInView", found.Count), New XAttribute("IncludesLastItemInRange", (offset + page.Count >= found.Count).ToString().ToLowerInvariant()),
            New XElement(t + "Items", page)))
    End Function

    ' The directory's accounts whose display name holds the name, as contacts with SMTP: addresses.
    Private Function ResolveNames(ByVal name As String, ByVal data As DataFolder) As XElement
        Dim matches As List(Of DataFolder.Account) = data.Accounts().Where(Function(a) a.DisplayName.IndexOf(name, StringComparison.OrdinalIgnoreCase) >= 0 OrElse
                                                                               String.Equals(a.Name, name, StringComparison.OrdinalIgnoreCase)).ToList()
        If matches.Count = 0 Then Return Message("ResolveNames", "ErrorNameResolutionNoResults", "No results were found.")
        Return Message("ResolveNames", If(matches.Count = 1, "NoError", "ErrorNameResolutionMultipleResults"), If(matches.Count = 1, "", "Multiple results were found."),
            New XElement(m + "ResolutionSet", New XAttribute("TotalItemsInView", matches.Count), New XAttribute("IncludesLastItemInRange", "true"),
                matches.Select(Function(a) New XElement(t + "Resolution",
                    New XElement(t + "Mailbox", New XElement(t + "Name", a.DisplayName), New XElement(t + "EmailAddress", a.Email), New XElement(t + "RoutingType", "SMTP")),
                    New XElement(t + "Contact", New XElement(t + "DisplayName", a.DisplayName),
                        New XElement(t + "EmailAddresses", New XElement(t + "Entry", New XAttribute("Key", "EmailAddress1"), "SMTP:" & a.Email)))))))
    End Function

End Module
