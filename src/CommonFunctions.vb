' Shared helpers: a certificate-validation callback, linear lookups of message arrays by unique
' ID, an HTML formatter for caller-ID contact details, and a phone-number formatter.
' GrabFormattedCallLookupData makes two passes over the contacts. The first counts matches, and
' that count picks the layout; the second builds the markup. The helpers keep no state of their
' own, so they work only on their arguments, apart from filling Nothing contact fields and the
' optional ByRef reply address.
Imports System.Text.RegularExpressions

Module CommonFunctions
    'Remember that code in this module associated with objects in this namespace must be thread-safe.

    Public Function X509Auth(ByVal obj As Object, ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal errors As System.Net.Security.SslPolicyErrors) As Boolean
        Return errors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Linear scan that returns True on the first message whose UniqueID equals UID; an empty array
    ''' gives False.
    ''' </summary>
    Public Function CheckNBXMessagesForUID(ByVal NBXMessages() As ImapMailbox.NBXImapMessage, ByVal UID As Integer) As Boolean
        Dim m As ImapMailbox.NBXImapMessage


        For Each m In NBXMessages
            If m.UniqueID = UID Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Same scan as the NBX version, but it matches on the string ImapId using ordinary VB string
    ''' equality.
    ''' </summary>
    Public Function CheckExchMessagesForUID(ExchMessages() As ExchangeMailbox.ExchangeMessage, UID As String) As Boolean
        Dim m As ExchangeMailbox.ExchangeMessage


        For Each m In ExchMessages
            If m.ImapId = UID Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns the first message with a matching ImapId, or Nothing; the array is ByRef but is
    ''' never reassigned.
    ''' </summary>
    Public Function GrabExchangeMessageWithUID(ByRef ExchMessages() As ExchangeMailbox.ExchangeMessage, UID As String) As ExchangeMailbox.ExchangeMessage
        Dim m As ExchangeMailbox.ExchangeMessage

        For Each m In ExchMessages
            If m.ImapId = UID Then
                Return m
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Number must already be digits only, because it is compared unchanged against contact numbers
    ''' with every non-digit stripped; it is trimmed only for the empty check.
    ''' </summary>
    Public Function GrabFormattedCallLookupData(ByRef userContacts() As EWS.ContactItemType, Number As String, Optional ByRef ReplyToEmailAddress As String = "") As String
        If Trim(Number) = "" Then Return ""
        Dim oneEmailAddressTemp As EWS.EmailAddressDictionaryEntryType
        Dim onePhysicalAddressTemp As EWS.PhysicalAddressDictionaryEntryType
        Dim onePhoneTemp As EWS.PhoneNumberDictionaryEntryType
        Dim listedPhoneTemp As EWS.PhoneNumberDictionaryEntryType
        Dim oneContactTemp As EWS.ContactItemType
        Dim totalcontacts As Integer
        Dim cellCount As Integer
        Dim formattedData As String
        Dim contactPhone As String
        Dim maxColumnContacts As Integer
        Dim maxContacts As Integer
        formattedData = ""
        totalcontacts = 0

        Dim CleanedPhoneNumber As String
        ' First pass counts matching phone entries, not contacts, so a contact listing the same
        ' number twice counts twice.
        For Each oneContactTemp In userContacts
            If Not IsNothing(oneContactTemp.PhoneNumbers) Then
                For Each onePhoneTemp In oneContactTemp.PhoneNumbers
                    CleanedPhoneNumber = ""
                    If Not IsNothing(onePhoneTemp.Value) Then
                        ' Removes every run of non-digits, so "(555) 123-4567" becomes
                        ' "5551234567".
                        CleanedPhoneNumber = Regex.Replace(onePhoneTemp.Value, "(\D+)+", "")
                    End If
                    If Number = CleanedPhoneNumber Then
                        totalcontacts += 1
                    End If
                Next
            End If
        Next

        cellCount = 0
        maxContacts = 6
        maxColumnContacts = 4
        ' Above five matches the column break moves to half the count, rounded by CInt to even.
        ' For example, 7 gives 3.5, which rounds to 4, so the rows split 4 then 3. A count of 5
        ' keeps 6, so all five rows share one column.
        If totalcontacts > 0 And totalcontacts > 5 Then
            maxContacts = CInt(totalcontacts / 2)
        End If

        ' At most four matches, each contact gets its own full-detail cell. Above four, each
        ' contact is one row (name and first email) inside column tables.
        If totalcontacts > maxColumnContacts Then
            formattedData = "<td><table>"
        End If

        For Each oneContactTemp In userContacts
            If Not IsNothing(oneContactTemp.PhoneNumbers) Then
                For Each onePhoneTemp In oneContactTemp.PhoneNumbers
                    contactPhone = ""
                    If Not IsNothing(onePhoneTemp.Value) Then
                        contactPhone = Regex.Replace(onePhoneTemp.Value, "(\D+)+", "")
                    End If
                    If Number = contactPhone Then
                        With oneContactTemp
                            ' Fills Nothing fields with empty strings so the concatenations and
                            ' "<>" tests below need no null checks.
                            If IsNothing(.DisplayName) Then .DisplayName = String.Empty
                            If IsNothing(.JobTitle) Then .JobTitle = String.Empty
                            If IsNothing(.CompanyName) Then .CompanyName = String.Empty
                        End With

                        If Not totalcontacts > maxColumnContacts Then 'if there is one contact, or a small amount.
                            formattedData += "<td><font face='tahoma' size='1'>"
                            formattedData += oneContactTemp.DisplayName.ToString() & "<br />"
                            If oneContactTemp.JobTitle <> "" Then formattedData += oneContactTemp.JobTitle & "<br />"
                            If oneContactTemp.CompanyName <> "" Then formattedData += oneContactTemp.CompanyName & "<br />"

                            If Not IsNothing(oneContactTemp.PhysicalAddresses) Then
                                ' Only the first physical address is shown.
                                onePhysicalAddressTemp = oneContactTemp.PhysicalAddresses(0)
                                With onePhysicalAddressTemp
                                    If IsNothing(.City) Then .City = ""
                                    If IsNothing(.PostalCode) Then .PostalCode = ""
                                    If IsNothing(.State) Then .State = String.Empty
                                    If IsNothing(.Street) Then .Street = String.Empty
                                End With

                                If onePhysicalAddressTemp.Street <> "" Then formattedData += onePhysicalAddressTemp.Street & "<br />"
                                ' With both city and state the line reads "City, State". Otherwise
                                ' city and state are run together, followed by a space and the
                                ' postal code if there is one. For example, "Austin" plus "78701"
                                ' gives "Austin 78701".
                                If onePhysicalAddressTemp.City <> "" And onePhysicalAddressTemp.State <> "" Then
                                    formattedData += onePhysicalAddressTemp.City & ", " & onePhysicalAddressTemp.State
                                ElseIf onePhysicalAddressTemp.PostalCode <> "" Then
                                    formattedData += onePhysicalAddressTemp.City & onePhysicalAddressTemp.State & " " & onePhysicalAddressTemp.PostalCode
                                Else
                                    formattedData += onePhysicalAddressTemp.City & onePhysicalAddressTemp.State
                                End If
                                formattedData += "<br />"
                            End If
                            If Not IsNothing(oneContactTemp.EmailAddresses) Then
                                For Each oneEmailAddressTemp In oneContactTemp.EmailAddresses
                                    ' Shows only the first address containing "@". A caller that
                                    ' passes Nothing for ReplyToEmailAddress never receives one,
                                    ' and it is written back only when there is exactly one match.
                                    If Not IsNothing(oneEmailAddressTemp.Value) AndAlso Regex.IsMatch(oneEmailAddressTemp.Value, "@") Then
                                        formattedData += "Email:" & oneEmailAddressTemp.Value
                                        If totalcontacts = 1 And Not IsNothing(ReplyToEmailAddress) Then
                                            ReplyToEmailAddress = oneEmailAddressTemp.Value
                                        End If
                                        Exit For
                                    End If
                                Next
                            End If

                            For Each listedPhoneTemp In oneContactTemp.PhoneNumbers
                                ' In VB a Nothing string equals "", so empty and missing numbers
                                ' are both skipped.
                                If (listedPhoneTemp.Value <> "") Then
                                    formattedData += "<br />" & listedPhoneTemp.Key.ToString & ": " & listedPhoneTemp.Value
                                End If
                            Next

                            formattedData += "</font></td>"
                            ' Leaves this contact's phone loop, so each contact is rendered at
                            ' most once even if several of its numbers match.
                            Exit For
                        Else
                            If Not IsNothing(oneContactTemp.DisplayName) Then
                                ' Equality is tested once per row, so the break happens a single
                                ' time and the output has at most two columns.
                                If cellCount = maxContacts Then
                                    formattedData += "</table></td><td><table>"
                                End If
                                formattedData += "<tr><td><font face='tahoma' size='1'>" & oneContactTemp.DisplayName.ToString & "</font>"
                                ' This branch checks only the first email entry, unlike the
                                ' full-detail branch, which searches for the first entry
                                ' containing "@".
                                If IsNothing(oneContactTemp.EmailAddresses) = False AndAlso IsNothing(oneContactTemp.EmailAddresses.GetValue(0).value) = False AndAlso Regex.IsMatch(oneContactTemp.EmailAddresses.GetValue(0).value, "@") Then
                                    formattedData += ":  <font face='tahoma' size='1'>" & oneContactTemp.EmailAddresses.GetValue(0).Value & "</font>"
                                End If
                                formattedData += "</td></tr>"
                                cellCount += 1
                            End If
                            Exit For
                        End If
                    End If
                Next
            End If
        Next

        If totalcontacts > maxColumnContacts Then
            formattedData += "</table></td>"
        End If

        ' No match leaves formattedData empty, so an empty string is returned instead of an empty
        ' table.
        If formattedData <> "" Then
            formattedData = "<table><tr valign='top'>" & formattedData & "</tr></table>"
            Return formattedData
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Ten characters, such as "5551234567", give "(555) 123-4567"; seven give "123-4567"; any
    ''' other length is returned unchanged.
    ''' </summary>
    Public Function PrettyNumber(ByVal PhoneNumber As String) As String
        Select Case PhoneNumber.Length
            Case 10
                Return "(" & PhoneNumber.Substring(0, 3) & ") " & PhoneNumber.Substring(3, 3) & "-" & PhoneNumber.Substring(6, 4)
            Case 7
                Return PhoneNumber.Substring(0, 3) & "-" & PhoneNumber.Substring(3, 4)
            Case Else
                Return PhoneNumber
        End Select
    End Function

End Module
