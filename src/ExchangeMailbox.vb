' Reads and writes items in one user's Exchange mailbox through Exchange Web Services, signing in
' with that user's domain credentials and building the service URL from the host in the global
' settings. Voicemail items live in the user's inbox with a subject naming the user's extension
' and a sender name ending in an IMAP id: the creation method writes that form and the find method
' reads it back. Callers hold each item as an "Id@ChangeKey" string in ExchangeMessage.ID, which
' the delete and read-status methods split apart again. Contacts come from the contacts folder,
' with missing addresses filled in by name resolution. Each public method builds its own service
' binding, so no connection is shared between calls.
Imports System.Text.RegularExpressions
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.IO
Imports System.Net
Imports Quarelor.EWS

''' <summary>
''' Every instance method reads both fields, so the constructor or both properties must set them
''' before any call.
''' </summary>
Public Class ExchangeMailbox

    Private _GlobalInfo As Quarelor.GlobalSettings
    Private _UserInfo As Quarelor.SyncUser


    Property Who() As Quarelor.SyncUser
        Get
            Return _UserInfo
        End Get
        Set(ByVal value As Quarelor.SyncUser)
            _UserInfo = value
        End Set
    End Property

    Property GlobalInfo() As Quarelor.GlobalSettings
        Get
            Return _GlobalInfo
        End Get
        Set(ByVal value As Quarelor.GlobalSettings)
            _GlobalInfo = value
        End Set
    End Property

    Public Sub New(ByVal who As Quarelor.SyncUser, ByVal GlobalInfo As Quarelor.GlobalSettings)
        _UserInfo = who
        _GlobalInfo = GlobalInfo
    End Sub

    ''' <summary>
    ''' Asks the server to resolve free text and returns the matching contacts as a List(Of
    ''' ContactItemType) behind an untyped return. A blank or whitespace-only name returns an empty
    ''' list without a server call. Only the first response message is read.
    ''' </summary>
    Public Shared Function ResolveNames(ByVal binding As EWS.ExchangeServiceBinding, ByVal name As String, ByVal returnFullContactData As Boolean)

        Dim rNames As New EWS.ResolveNamesType()
        Dim bContacts As List(Of EWS.ContactItemType) = New List(Of EWS.ContactItemType)

        If name.Trim = "" Then
            Return bContacts
        End If

        rNames.ReturnFullContactData = returnFullContactData
        rNames.UnresolvedEntry = name

        Dim nameRespond As EWS.ResolveNamesResponseType = binding.ResolveNames(rNames)
        Dim rNamesMsg As EWS.ResolveNamesResponseMessageType = TryCast(nameRespond.ResponseMessages.Items(0), EWS.ResolveNamesResponseMessageType)

        ' A single match and the multiple-results code both count as success, so an ambiguous name
        ' yields every candidate; any other code gives an empty list.
        If rNamesMsg.ResponseCode = EWS.ResponseCodeType.NoError OrElse rNamesMsg.ResponseCode = EWS.ResponseCodeType.ErrorNameResolutionMultipleResults Then
            For Each res As EWS.ResolutionType In rNamesMsg.ResolutionSet.Resolution
                ' Resolutions that carry no contact data add nothing.
                If Not IsNothing(res.Contact) Then bContacts.Add(res.Contact)
            Next
        End If

        Return bContacts
    End Function


    ''' <summary>
    ''' Returns the contacts at the top level of the user's contacts folder with all properties. A
    ''' contact whose first address entry contains '@' is kept as is. Otherwise, if it has a display
    ''' name, it takes the addresses of its resolved matches and is kept. A contact with neither is
    ''' dropped.
    ''' </summary>
    Public Function GetUserContacts() As EWS.ContactItemType()

        Dim ewsClient As New EWS.ExchangeServiceBinding
        Dim ewsCreds As New NetworkCredential(_UserInfo.ADAccount, _UserInfo.ADPassword, _GlobalInfo.DomainName)

        ewsClient.Credentials = ewsCreds

        ewsClient.Url = "https://" & _GlobalInfo.OwaFQDN & "/EWS/exchange.asmx"

        Dim contactsFolder(0) As DistinguishedFolderIdType
        contactsFolder(0) = New DistinguishedFolderIdType()
        contactsFolder(0).Id = DistinguishedFolderIdNameType.contacts

        Dim fiReq As New FindItemType()
        ' Shallow traversal returns only items directly in the folder, not those in subfolders.
        fiReq.Traversal = ItemQueryTraversalType.Shallow
        Dim itemProps As New ItemResponseShapeType()
        itemProps.BaseShape = DefaultShapeNamesType.AllProperties
        fiReq.ParentFolderIds = contactsFolder
        fiReq.ItemShape = itemProps

        Dim fiRes As FindItemResponseType

        fiRes = ewsClient.FindItem(fiReq)

        Dim respMsgs As ResponseMessageType() = fiRes.ResponseMessages.Items
        Dim aContacts As New List(Of ContactItemType)

        For Each respMsg As ResponseMessageType In respMsgs
            If respMsg.ResponseClass = ResponseClassType.Success Then

                ' Failed response messages are skipped; a successful one with no items has a null
                ' Items array, which this check guards.
                If Not IsNothing(DirectCast(DirectCast(respMsg, FindItemResponseMessageType).RootFolder.Item, ArrayOfRealItemsType).Items) Then

                    For Each listItem As ItemType In DirectCast(DirectCast(respMsg, FindItemResponseMessageType).RootFolder.Item, ArrayOfRealItemsType).Items

                        Dim Item As ContactItemType = TryCast(listItem, ContactItemType)

                        If Not IsNothing(Item) Then
                            ' Only the first address entry is tested, and any value containing '@'
                            ' counts as an address.
                            If Not IsNothing(Item.EmailAddresses) AndAlso Not IsNothing(Item.EmailAddresses.GetValue(0).value) AndAlso Regex.IsMatch(Item.EmailAddresses.GetValue(0).value, "@") Then
                                aContacts.Add(Item)
                            Else
                                If Not IsNothing(Item.DisplayName) Then
                                    ' True asks for full contact data so the resolved entries
                                    ' carry their EmailAddresses.
                                    Dim contactAddy As List(Of EWS.ContactItemType) = ResolveNames(ewsClient, Item.DisplayName, True)

                                    For Each contactItem As EWS.ContactItemType In contactAddy
                                        ' Item now shares the resolved contact's array, so the
                                        ' loop below rewrites those entries in place. With several
                                        ' matches each one overwrites the last, so the last
                                        ' match's addresses win. With none, Item keeps its
                                        ' original addresses and is still added.
                                        Item.EmailAddresses = contactItem.EmailAddresses
                                        Dim i As Integer = 0
                                        For Each addy As EmailAddressDictionaryEntryType In contactItem.EmailAddresses

                                            Item.EmailAddresses(i).Value = Regex.Replace(addy.Value, "^(smtp|SMTP):", "")
                                            i += 1
                                        Next
                                    Next

                                    aContacts.Add(Item)
                                End If
                            End If
                        End If
                    Next

                End If
            End If
        Next

        Return aContacts.ToArray

    End Function

    ''' <summary>
    ''' Lists the voicemail items in the user's inbox. It first asks the server for items whose
    ''' subject equals the voicemail subject for the user's extension. It then keeps only those
    ''' whose sender name is the fixed prefix, " - " and digits. Each hit yields the Id@ChangeKey
    ''' identifier, the IMAP id taken from the sender name and the read flag.
    ''' </summary>
    Public Function GetExchangeMessagesForUser() As ExchangeMessage()
        Dim ewsClient As New EWS.ExchangeServiceBinding
        Dim ewsCreds As New NetworkCredential(_UserInfo.ADAccount, _UserInfo.ADPassword, _GlobalInfo.DomainName)
        Dim aMsgLst As New List(Of ExchangeMessage)

        ewsClient.Credentials = ewsCreds

        ewsClient.Url = "https://" & _GlobalInfo.OwaFQDN & "/EWS/exchange.asmx"

        ' Define the FindItem request.
        Dim fiReq As New FindItemType()
        fiReq.Traversal = ItemQueryTraversalType.Shallow

        Dim itemProps As New ItemResponseShapeType()
        itemProps.BaseShape = DefaultShapeNamesType.AllProperties
        fiReq.ItemShape = itemProps

        ' Identify which folders to search.
        Dim folders(0) As DistinguishedFolderIdType
        folders(0) = New DistinguishedFolderIdType()
        folders(0).Id = DistinguishedFolderIdNameType.inbox
        fiReq.ParentFolderIds = folders

        Dim message As MessageType
        Dim itemPp As PathToUnindexedFieldType
        Dim restrict As New RestrictionType()

        '*** Contains expression
        itemPp = New PathToUnindexedFieldType()
        itemPp.FieldURI = UnindexedFieldURIType.itemSubject

        ' Restrict to messages whose subject is the voicemail subject of this user.
        Dim containsFilter As New ContainsExpressionType
        containsFilter.Item = itemPp

        containsFilter.Constant = New ConstantValueType()
        containsFilter.Constant.Value = "Quarelor VM for " & _UserInfo.VMExtension
        ' Exact comparison with FullString mode makes the whole subject equal the constant, case
        ' included, so extension 12 does not match the subject for extension 123.
        containsFilter.ContainmentComparison = ContainmentComparisonType.Exact
        containsFilter.ContainmentComparisonSpecified = True
        containsFilter.ContainmentMode = ContainmentModeType.FullString
        containsFilter.ContainmentModeSpecified = True


        restrict.Item = containsFilter


        fiReq.Restriction = restrict

        ' The paged view starts at offset 0 and sets no entry limit, so the server decides how
        ' many items one call returns.
        Dim beginningView As New IndexedPageViewType
        beginningView.BasePoint = IndexBasePointType.Beginning
        beginningView.Offset = 0

        fiReq.Item = beginningView

        ' Make the findItem call to the service.
        Dim fiRes As FindItemResponseType = ewsClient.FindItem(fiReq)

        For Each respMsg As ResponseMessageType In fiRes.ResponseMessages.Items

            If respMsg.ResponseClass = ResponseClassType.Success Then

                If Not IsNothing(DirectCast(DirectCast(respMsg, FindItemResponseMessageType).RootFolder.Item, ArrayOfRealItemsType).Items) Then
                    ' Check each item.

                    For Each item As ItemType In DirectCast(DirectCast(respMsg, FindItemResponseMessageType).RootFolder.Item, ArrayOfRealItemsType).Items
                        ' The subject filter does not check item type, so a matching item that is
                        ' not a MessageType raises InvalidCastException here.
                        message = DirectCast(item, MessageType)

                        Dim aMsg As New ExchangeMessage()

                        ' The digits tail is required, so a subject match from any other sender is
                        ' skipped.
                        If Regex.IsMatch(message.From.Item.Name, "^Quarelor Unified Message System - \d+$") Then

                            With aMsg
                                ' The same Id@ChangeKey form is split apart by
                                ' DeleteExchangeMessages and UpdateReadStatuses.
                                .ID = message.ItemId.Id & "@" & message.ItemId.ChangeKey
                                ' Takes everything after the last space of the sender name, e.g.
                                ' "Quarelor Unified Message System - 1234" gives "1234"; the regex
                                ' above makes that tail digits only.
                                .ImapId = message.From.Item.Name.Substring(message.From.Item.Name.LastIndexOf(" ") + 1, message.From.Item.Name.Length - message.From.Item.Name.LastIndexOf(" ") - 1)
                                .Read = message.IsRead
                            End With

                            aMsgLst.Add(aMsg)

                        End If


                    Next
                End If

            End If

        Next

        Return aMsgLst.ToArray

    End Function


    ''' <summary>
    ''' Builds a MIME message with CDO from the extension subject, the HTML body and the attached
    ''' file. It then saves the message into the user's inbox through CreateItem without sending it.
    ''' Returns the given IMAP id and read flag with the new item's Id@ChangeKey, and throws if the
    ''' first response message is an error.
    ''' </summary>
    Public Function CreateExchangeMessage(ByVal AttachmentFile As String, ByVal ImapID As String, ByVal Body As String, Optional ByVal MsgRead As Boolean = False, Optional ByVal ReplyTo As String = "") As ExchangeMessage

        Dim cMsg As New CDO.Message
        cMsg.Subject = "Quarelor VM for " & _UserInfo.VMExtension
        cMsg.HTMLBody = Body
        ' The attachment is read from the local path, so AttachmentFile must be a full path to an
        ' existing file.
        cMsg.AddAttachment("file://" & AttachmentFile)

        Dim strm As ADODB.Stream

        strm = cMsg.GetStream
        ' Switching to binary makes Read return a Byte array, and Read(Size) takes the whole
        ' stream in one call.
        strm.Type = ADODB.StreamTypeEnum.adTypeBinary

        Dim mimeBytes As Byte() = DirectCast(strm.Read(strm.Size), Byte())

        Dim ewsClient As New EWS.ExchangeServiceBinding
        Dim ewsCreds As New NetworkCredential(_UserInfo.ADAccount, _UserInfo.ADPassword, _GlobalInfo.DomainName)

        ewsClient.Credentials = ewsCreds

        ewsClient.Url = "https://" & _GlobalInfo.OwaFQDN & "/EWS/exchange.asmx"

        Dim createItemReq As New CreateItemType()
        ' SaveOnly stores the item without sending it, so the To recipient below is only a header
        ' and no mail is delivered.
        createItemReq.MessageDisposition = MessageDispositionType.SaveOnly
        createItemReq.MessageDispositionSpecified = True


        ' Identify the target folder in which we save the item.
        createItemReq.SavedItemFolderId = New TargetFolderIdType()
        Dim targetFolderId As New DistinguishedFolderIdType()
        targetFolderId.Id = DistinguishedFolderIdNameType.inbox
        createItemReq.SavedItemFolderId.Item = targetFolderId

        ' Define the items to create.
        createItemReq.Items = New NonEmptyArrayOfAllItemsType()

        Dim mess As New MessageType()

        ' Create the MIME content.
        Dim mimeContent As New MimeContentType()
        ' EWS takes MIME content as base64 text over the raw message bytes.
        mimeContent.Value = Convert.ToBase64String(mimeBytes)
        mess.MimeContent = mimeContent

        mess.ToRecipients = New EmailAddressType(0) {}
        mess.ToRecipients(0) = New EmailAddressType()
        mess.ToRecipients(0).EmailAddress = _UserInfo.Email

        Dim fromAddy As New SingleRecipientType()
        fromAddy.Item = New EmailAddressType()

        ' The find reads the IMAP id back from a sender of this form, so the caller's address
        ' goes into the reply-to address, never into the sender.
        fromAddy.Item.EmailAddress = "Quarelor Unified Message System - " & ImapID
        If ReplyTo <> "" Then
            mess.ReplyTo = New EmailAddressType(0) {}
            mess.ReplyTo(0) = New EmailAddressType()
            mess.ReplyTo(0).EmailAddress = ReplyTo
        End If


        mess.From = fromAddy

        ' Set properties of the message item.
        mess.Sensitivity = EWS.SensitivityChoicesType.Normal
        ' IsRead is serialized only while IsReadSpecified is True, so without it the item would
        ' keep the server's default read state.
        mess.IsRead = MsgRead
        mess.IsReadSpecified = True


        ' Add the message to the array of items to be created.
        createItemReq.Items.Items = New ItemType(0) {}
        createItemReq.Items.Items(0) = mess

        ' This assignment replaces the Normal set earlier, and only with SensitivitySpecified set
        ' is Private sent.
        mess.Sensitivity = EWS.SensitivityChoicesType.Private
        mess.SensitivitySpecified = True


        Dim o_ReturnMsg As New ExchangeMessage
        With o_ReturnMsg
            .ImapId = ImapID
            .Read = MsgRead
        End With


        Dim itemInfoResp As ItemInfoResponseMessageType
        Dim createItemRes As CreateItemResponseType = ewsClient.CreateItem(createItemReq)

        Dim msg As MessageType

        ' The error text from the server becomes the exception message.
        If createItemRes.ResponseMessages.Items(0).ResponseClass = ResponseClassType.Error Then
            Throw New Exception(createItemRes.ResponseMessages.Items(0).MessageText)
        End If

        itemInfoResp = createItemRes.ResponseMessages.Items(0)
        msg = itemInfoResp.Items.Items(0)
        ' The change key is the one at creation, so any later change to the item on the server
        ' makes this ID's change key stale.
        o_ReturnMsg.ID = msg.ItemId.Id & "@" & msg.ItemId.ChangeKey

        Return o_ReturnMsg

    End Function

    ''' <summary>
    ''' Deletes all the given items in one DeleteItem call; a null or empty array does nothing.
    ''' Every ID must have the Id@ChangeKey form, and one without '@' throws
    ''' IndexOutOfRangeException when its change key is read.
    ''' </summary>
    Public Sub DeleteExchangeMessages(ByRef Messages() As ExchangeMessage)
        If IsNothing(Messages) Then

        ElseIf Messages.GetLength(0) = 0 Then

        Else
            Dim Msg As ExchangeMessage
            Dim ewsClient As New ExchangeServiceBinding()


            ewsClient.Url = "https://" & _GlobalInfo.OwaFQDN & "/EWS/exchange.asmx"
            ewsClient.Credentials = New NetworkCredential(_UserInfo.ADAccount, _UserInfo.ADPassword, _GlobalInfo.DomainName)


            ' Define the DeleteItem request.
            Dim delItem As New DeleteItemType()

            ' Identify which items to delete.
            delItem.ItemIds = New BaseItemIdType(Messages.GetUpperBound(0)) {}
            ' i counts through ItemIds, which was sized to the upper bound of Messages, so each
            ' message has exactly one slot.
            Dim i As Integer = 0

            For Each Msg In Messages
                Dim itemId As New ItemIdType()
                ' Id and ChangeKey are base64 text, which never contains '@', so the split gives
                ' exactly two parts for a well-formed ID.
                Dim ids = Msg.ID.Split(CChar("@"))
                itemId.Id = ids(0)
                itemId.ChangeKey = ids(1)
                delItem.ItemIds(i) = itemId
                i += 1
            Next

            Dim delRes As DeleteItemResponseType = ewsClient.DeleteItem(delItem)

            ' One response per message: any of them failing means not all were deleted.
            For Each delResp As ResponseMessageType In delRes.ResponseMessages.Items
                ' The server has already processed the whole batch, so on this exception some
                ' items may already be gone.
                If delResp.ResponseClass <> ResponseClassType.Success Then
                    Throw New Exception("Exchange messages not deleted.")
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Sets each item's read flag to Messages(i).Read in one UpdateItem batch; a null or empty
    ''' array does nothing. IDs follow the same Id@ChangeKey rule as in DeleteExchangeMessages.
    ''' </summary>
    Public Sub UpdateReadStatuses(ByRef Messages() As ExchangeMessage)
        Dim i As Integer


        If IsNothing(Messages) Then

        ElseIf Messages.GetLength(0) = 0 Then

        Else

            Dim ewsClient As New ExchangeServiceBinding


            ewsClient.Url = "https://" & _GlobalInfo.OwaFQDN & "/EWS/exchange.asmx"
            ewsClient.Credentials = New NetworkCredential(_UserInfo.ADAccount, _UserInfo.ADPassword, _GlobalInfo.DomainName)


            Dim updItem As New UpdateItemType()

            ' Identify the items to update.

            updItem.ItemChanges = New ItemChangeType(Messages.GetUpperBound(0)) {}

            ' A message update needs a disposition; SaveOnly changes the stored item without
            ' sending anything.
            updItem.MessageDisposition = MessageDispositionType.SaveOnly
            updItem.MessageDispositionSpecified = True

            For i = 0 To Messages.GetUpperBound(0)

                Dim ids = Messages(i).ID.Split(CChar("@"))

                Dim itemId As New ItemIdType()
                itemId.Id = ids(0)
                itemId.ChangeKey = ids(1)

                Dim mess As New MessageType()

                mess.IsRead = Messages(i).Read
                mess.IsReadSpecified = True


                Dim updField As New SetItemFieldType()

                updField.Item = New PathToUnindexedFieldType()
                ' The field path picks the property to replace, and the server reads the new value
                ' from that property of mess.
                DirectCast(updField.Item, PathToUnindexedFieldType).FieldURI = UnindexedFieldURIType.messageIsRead

                updField.Item1 = mess

                Dim updItemChange As New ItemChangeType()
                updItemChange.Item = itemId
                updItemChange.Updates = New ItemChangeDescriptionType(0) {}
                updItemChange.Updates(0) = updField
                ' ItemChanges(i) lines up with Messages(i), and each change holds exactly one
                ' field update.
                updItem.ItemChanges(i) = updItemChange

            Next

            ' Define the UpdateItem response.
            Dim updRes As UpdateItemResponseType = ewsClient.UpdateItem(updItem)
            ' Access the response messages.
            Dim msgs As ArrayOfResponseMessagesType = updRes.ResponseMessages

            ' One response per message: any of them failing means not all were updated.
            For Each updResp As ResponseMessageType In msgs.Items
                ' Any code other than NoError throws, after the server has already applied
                ' whatever changes succeeded.
                If updResp.ResponseCode <> ResponseCodeType.NoError Then
                    Throw New Exception("Could not update all messages")
                End If
            Next

        End If

    End Sub


    ''' <summary>
    ''' ID holds "Id@ChangeKey", ImapId holds the digits taken from or written into the sender name,
    ''' and Read holds the item's read flag.
    ''' </summary>
    Public Class ExchangeMessage
        Public ID As String
        Public ImapId As String
        Public Read As Boolean
    End Class

End Class
