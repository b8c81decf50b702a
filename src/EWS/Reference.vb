Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace EWS
    
    ''' <summary>
    ''' Request body for updating existing items. Optional attributes use the Specified pattern
    ''' below, and members left as Nothing are omitted from the XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateItemType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' When this is Nothing, the SavedItemFolderId element is left out of the request.
        ''' </summary>
        Private savedItemFolderIdField As TargetFolderIdType
        
        ''' <summary>
        ''' Backs ItemChanges. The setter stores the caller's array itself, so changing an entry
        ''' after assigning it changes what the next serialization of this request writes.
        ''' </summary>
        Private itemChangesField() As ItemChangeType
        
        ''' <summary>
        ''' There is no Specified companion, so this attribute is always written. An unset field
        ''' goes out as the enum's zero value rather than being left off.
        ''' </summary>
        Private conflictResolutionField As ConflictResolutionType
        
        ''' <summary>
        ''' Holds the MessageDisposition value. Its zero default is SaveOnly, but that value never
        ''' goes out alone, because presence depends on messageDispositionFieldSpecified. Setting
        ''' SendAndSaveCopy together with the flag True writes MessageDisposition="SendAndSaveCopy"
        ''' on the UpdateItem element.
        ''' </summary>
        Private messageDispositionField As MessageDispositionType
        
        ''' <summary>
        ''' XmlSerializer writes the MessageDisposition attribute only while this flag is True.
        ''' Setting MessageDisposition alone puts nothing on the wire.
        ''' </summary>
        Private messageDispositionFieldSpecified As Boolean
        
        ''' <summary>
        ''' Holds the calendar update choice, from a five-member enum whose zero value is
        ''' SendToNone. The value reaches the XML only through the flag that follows.
        ''' </summary>
        Private sendMeetingInvitationsOrCancellationsField As CalendarItemUpdateOperationType
        
        ''' <summary>
        ''' The serializer finds this flag through the public property named
        ''' SendMeetingInvitationsOrCancellationsSpecified, not through this field. Renaming that
        ''' property would break the pairing, and the attribute would then always be written.
        ''' </summary>
        Private sendMeetingInvitationsOrCancellationsFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written as a SavedItemFolderId element in the messages namespace. The FolderId or
        ''' DistinguishedFolderId inside it takes the types namespace from TargetFolderIdType.
        ''' </summary>
        Public Property SavedItemFolderId() As TargetFolderIdType
            Get
                Return savedItemFolderIdField
            End Get
            Set
                savedItemFolderIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each array entry is written as an ItemChange element in the types namespace, while the
        ''' request itself sits in the messages namespace. A Nothing array leaves out the
        ''' ItemChanges element entirely. An empty array writes the element with no children.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("ItemChange", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false)>  _
        Public Property ItemChanges() As ItemChangeType()
            Get
                Return itemChangesField
            End Get
            Set
                itemChangesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as an attribute whose text is the enum member name, for example
        ''' ConflictResolution="AutoResolve". A number outside the three defined members cannot be
        ''' written and makes serialization throw.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ConflictResolution() As ConflictResolutionType
            Get
                Return conflictResolutionField
            End Get
            Set
                conflictResolutionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The setter only stores the value and never touches messageDispositionFieldSpecified.
        ''' Assigning False to that flag later drops the attribute again, even though a value is
        ''' still held here.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property MessageDisposition() As MessageDispositionType
            Get
                Return messageDispositionField
            End Get
            Set
                messageDispositionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML. It only tells XmlSerializer whether
        ''' MessageDisposition is present. When XML is read back, the serializer sets it to True if
        ''' the attribute was found.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MessageDispositionSpecified() As Boolean
            Get
                Return messageDispositionFieldSpecified
            End Get
            Set
                messageDispositionFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same storage rule as MessageDisposition: the setter keeps the value, and the companion
        ''' flag decides whether it is written. The attribute text is the member name, such as
        ''' SendOnlyToChanged.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property SendMeetingInvitationsOrCancellations() As CalendarItemUpdateOperationType
            Get
                Return sendMeetingInvitationsOrCancellationsField
            End Get
            Set
                sendMeetingInvitationsOrCancellationsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This works the same way as MessageDispositionSpecified. While it is False,
        ''' SendMeetingInvitationsOrCancellations is not sent, whatever its value.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property SendMeetingInvitationsOrCancellationsSpecified() As Boolean
            Get
                Return sendMeetingInvitationsOrCancellationsFieldSpecified
            End Get
            Set
                sendMeetingInvitationsOrCancellationsFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Request body for creating items. It uses the same Specified pairing as UpdateItemType for
    ''' its optional attributes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateItemType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' When this is Nothing, no SavedItemFolderId element is written. When it is set, its Item
        ''' must be a FolderIdType or a DistinguishedFolderIdType, the only two types
        ''' TargetFolderIdType can write.
        ''' </summary>
        Private savedItemFolderIdField As TargetFolderIdType
        
        ''' <summary>
        ''' Holds the wrapper whose own Items array carries the entries. This request writes the
        ''' wrapper as an Items element in the messages namespace, and each Item, Message or Contact
        ''' child inside it takes the types namespace.
        ''' </summary>
        Private itemsField As NonEmptyArrayOfAllItemsType
        
        ''' <summary>
        ''' The zero default, SaveOnly, matters once the flag is raised. A caller who sets
        ''' MessageDispositionSpecified to True but never assigns MessageDisposition sends
        ''' MessageDisposition="SaveOnly".
        ''' </summary>
        Private messageDispositionField As MessageDispositionType
        
        ''' <summary>
        ''' MessageDisposition is sent only while this flag is True.
        ''' </summary>
        Private messageDispositionFieldSpecified As Boolean
        
        ''' <summary>
        ''' Uses the three-member create-or-delete enum, so the two SendToChanged choices of the
        ''' update enum cannot be expressed here. Its zero value is SendToNone.
        ''' </summary>
        Private sendMeetingInvitationsField As CalendarItemCreateOrDeleteOperationType
        
        ''' <summary>
        ''' SendMeetingInvitations is sent only while this flag is True, whatever its value.
        ''' </summary>
        Private sendMeetingInvitationsFieldSpecified As Boolean
        
        ''' <summary>
        ''' Same mapping as in UpdateItemType. The element name and namespace come from this
        ''' property, and the id inside comes from TargetFolderIdType.
        ''' </summary>
        Public Property SavedItemFolderId() As TargetFolderIdType
            Get
                Return savedItemFolderIdField
            End Get
            Set
                savedItemFolderIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' When this is Nothing, the Items element is not written.
        ''' </summary>
        Public Property Items() As NonEmptyArrayOfAllItemsType
            Get
                Return itemsField
            End Get
            Set
                itemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property MessageDisposition() As MessageDispositionType
            Get
                Return messageDispositionField
            End Get
            Set
                messageDispositionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this flag off the wire. The serializer pairs it with MessageDisposition
        ''' by its name and sets it to True when that attribute is read back.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MessageDispositionSpecified() As Boolean
            Get
                Return messageDispositionFieldSpecified
            End Get
            Set
                messageDispositionFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The attribute text is the member name, for example
        ''' SendMeetingInvitations="SendToAllAndSaveCopy", and it is written only after
        ''' SendMeetingInvitationsSpecified is set to True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property SendMeetingInvitations() As CalendarItemCreateOrDeleteOperationType
            Get
                Return sendMeetingInvitationsField
            End Get
            Set
                sendMeetingInvitationsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property SendMeetingInvitationsSpecified() As Boolean
            Get
                Return sendMeetingInvitationsFieldSpecified
            End Get
            Set
                sendMeetingInvitationsFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Request body for changing folders. It has no attributes, only the list of changes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateFolderType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' The setter stores the caller's array itself. Each entry is a FolderChangeType, which
        ''' declares no members of its own.
        ''' </summary>
        Private folderChangesField() As FolderChangeType
        
        ''' <summary>
        ''' Each entry is written as a FolderChange element in the types namespace. A Nothing array
        ''' omits the FolderChanges element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("FolderChange", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false)>  _
        Public Property FolderChanges() As FolderChangeType()
            Get
                Return folderChangesField
            End Get
            Set
                folderChangesField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' This is the shared shape of move and copy requests. XmlInclude names the derived types so
    ''' the serializer can write them where this base type is declared. A new subclass needs its own
    ''' XmlInclude here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(MoveFolderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CopyFolderType)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BaseMoveCopyFolderType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' Destination of the move or copy. When this is Nothing, no ToFolderId element is written.
        ''' When it is set, the runtime type of its Item picks the FolderId or DistinguishedFolderId
        ''' child.
        ''' </summary>
        Private toFolderIdField As TargetFolderIdType
        
        ''' <summary>
        ''' Source folder ids. The XmlArrayItem mapping on the property, not the field's declared
        ''' type, limits which subclasses can be written.
        ''' </summary>
        Private folderIdsField() As BaseFolderIdType
        
        Public Property ToFolderId() As TargetFolderIdType
            Get
                Return toFolderIdField
            End Get
            Set
                toFolderIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The element name picks the concrete id type: FolderIdType is written as FolderId and
        ''' DistinguishedFolderIdType as DistinguishedFolderId. Any other BaseFolderIdType subclass
        ''' placed in this array has no mapping, and serialization throws.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("FolderId", GetType(FolderIdType), [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayItemAttribute("DistinguishedFolderId", GetType(DistinguishedFolderIdType), [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false)>  _
        Public Property FolderIds() As BaseFolderIdType()
            Get
                Return folderIdsField
            End Get
            Set
                folderIdsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' It adds no members. Only its type name sets it apart from MoveFolderType when serialized.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CopyFolderType
        Inherits BaseMoveCopyFolderType
    End Class
    
    ''' <summary>
    ''' Shares every member with CopyFolderType through BaseMoveCopyFolderType. Where a
    ''' BaseMoveCopyFolderType or BaseRequestType is expected, the serializer marks an instance with
    ''' its type name, so the runtime class is the only thing that tells a move from a copy.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MoveFolderType
        Inherits BaseMoveCopyFolderType
    End Class
    
    ''' <summary>
    ''' Request body for searching folders. Shape, paging, restriction and parent ids are separate
    ''' elements, and each is omitted when Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FindFolderType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' When this is Nothing, no FolderShape element is written. Once a shape is present, its
        ''' BaseShape is always written and defaults to IdOnly.
        ''' </summary>
        Private folderShapeField As FolderResponseShapeType
        
        ''' <summary>
        ''' Paging choice. The two element mappings on the Item property decide its element name
        ''' from its runtime type.
        ''' </summary>
        Private itemField As BasePagingType
        
        ''' <summary>
        ''' Optional filter. A RestrictionType can carry only a Contains expression.
        ''' </summary>
        Private restrictionField As RestrictionType
        
        ''' <summary>
        ''' Parent folders to search. When this is Nothing, ParentFolderIds is left out. An empty
        ''' array writes the element with no children.
        ''' </summary>
        Private parentFolderIdsField() As BaseFolderIdType
        
        ''' <summary>
        ''' Because Shallow is the zero member, an unset field sends Traversal="Shallow". The other
        ''' values are Deep and SoftDeleted, each written by its name.
        ''' </summary>
        Private traversalField As FolderQueryTraversalType
        
        Public Property FolderShape() As FolderResponseShapeType
            Get
                Return folderShapeField
            End Get
            Set
                folderShapeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The runtime type of Item decides which paging element is sent. IndexedPageViewType
        ''' becomes IndexedPageFolderView and FractionalPageViewType becomes
        ''' FractionalPageFolderView. Nothing sends no paging element, and any other BasePagingType
        ''' subclass cannot be serialized here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("IndexedPageFolderView", GetType(IndexedPageViewType)),  _
         System.Xml.Serialization.XmlElementAttribute("FractionalPageFolderView", GetType(FractionalPageViewType))>  _
        Public Property Item() As BasePagingType
            Get
                Return itemField
            End Get
            Set
                itemField = value
            End Set
        End Property
        
        Public Property Restriction() As RestrictionType
            Get
                Return restrictionField
            End Get
            Set
                restrictionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The same id mapping as FolderIds applies, so only FolderIdType and
        ''' DistinguishedFolderIdType entries can be written here.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("FolderId", GetType(FolderIdType), [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayItemAttribute("DistinguishedFolderId", GetType(DistinguishedFolderIdType), [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false)>  _
        Public Property ParentFolderIds() As BaseFolderIdType()
            Get
                Return parentFolderIdsField
            End Get
            Set
                parentFolderIdsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' There is no Specified flag, so Traversal is always sent. An unset field is written as
        ''' the enum's zero value.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Traversal() As FolderQueryTraversalType
            Get
                Return traversalField
            End Get
            Set
                traversalField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One SID with its attribute flags, used as an entry in the group lists of
    ''' SerializedSecurityContextType.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SidAndAttributesType
        
        ''' <summary>
        ''' Written as a SecurityIdentifier child element, which is left out when this is Nothing.
        ''' Attributes sits beside it as an XML attribute rather than an element.
        ''' </summary>
        Private securityIdentifierField As String
        
        ''' <summary>
        ''' Holds any UInteger from 0 to 4294967295, written in decimal as the Attributes attribute.
        ''' </summary>
        Private attributesField As UInteger
        
        Public Property SecurityIdentifier() As String
            Get
                Return securityIdentifierField
            End Get
            Set
                securityIdentifierField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A UInteger attribute with no Specified flag, so 0 is written when it is left unset.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Attributes() As UInteger
            Get
                Return attributesField
            End Get
            Set
                attributesField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Identity used inside the impersonation header. Each string that is not Nothing is written as
    ''' its own element, and Nothing ones are left out. Nothing in this class stops more than one
    ''' from being set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConnectingSIDType
        
        ''' <summary>
        ''' Written as a PrincipalName child element only when it is not Nothing.
        ''' </summary>
        Private principalNameField As String
        
        Private sIDField As String
        
        Private primarySmtpAddressField As String
        
        Public Property PrincipalName() As String
            Get
                Return principalNameField
            End Get
            Set
                principalNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The property name becomes the element name exactly as spelled, SID, in the types
        ''' namespace.
        ''' </summary>
        Public Property SID() As String
            Get
                Return sIDField
            End Get
            Set
                sIDField = value
            End Set
        End Property
        
        Public Property PrimarySmtpAddress() As String
            Get
                Return primarySmtpAddressField
            End Get
            Set
                primarySmtpAddressField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Sent as a SOAP header. The element name MailboxCulture and its namespace come from XmlRoot.
    ''' They do not come from the class name or from the XmlType namespace, which is the XML Schema
    ''' namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2001/XMLSchema"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlRootAttribute("MailboxCulture", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false)>  _
    Public Class language
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Backs Text. The entries are written in array order, and the setter stores the caller's
        ''' array itself.
        ''' </summary>
        Private textField() As String
        
        ''' <summary>
        ''' XmlText writes the strings as the element's text content with nothing between them. Two
        ''' entries therefore run together into one value.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Text() As String()
            Get
                Return textField
            End Get
            Set
                textField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' SOAP header carrying a serialized security context under the root element
    ''' SerializedSecurityContext.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlRootAttribute("SerializedSecurityContext", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false)>  _
    Public Class SerializedSecurityContextType
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Written as a UserSid element when it is not Nothing. The group lists are separate
        ''' wrapped arrays.
        ''' </summary>
        Private userSidField As String
        
        Private groupSidsField() As SidAndAttributesType
        
        Private restrictedGroupSidsField() As SidAndAttributesType
        
        ''' <summary>
        ''' Written as a PrimarySmtpAddress element in the types namespace when it is not Nothing.
        ''' </summary>
        Private primarySmtpAddressField As String
        
        Public Property UserSid() As String
            Get
                Return userSidField
            End Get
            Set
                userSidField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each entry is written as a GroupIdentifier element. A Nothing array leaves out the
        ''' GroupSids element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("GroupIdentifier", IsNullable:=false)>  _
        Public Property GroupSids() As SidAndAttributesType()
            Get
                Return groupSidsField
            End Get
            Set
                groupSidsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each entry is written as a RestrictedGroupIdentifier element. This list is serialized
        ''' separately from GroupSids.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("RestrictedGroupIdentifier", IsNullable:=false)>  _
        Public Property RestrictedGroupSids() As SidAndAttributesType()
            Get
                Return restrictedGroupSidsField
            End Get
            Set
                restrictedGroupSidsField = value
            End Set
        End Property
        
        Public Property PrimarySmtpAddress() As String
            Get
                Return primarySmtpAddressField
            End Get
            Set
                primarySmtpAddressField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' SOAP header naming the account to act as. It carries only a ConnectingSID.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlRootAttribute("ExchangeImpersonation", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false)>  _
    Public Class ExchangeImpersonationType
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' When this is Nothing, the ExchangeImpersonation header is written with no ConnectingSID
        ''' child. When it is set, each non-Nothing string inside ConnectingSIDType becomes its own
        ''' child element.
        ''' </summary>
        Private connectingSIDField As ConnectingSIDType
        
        Public Property ConnectingSID() As ConnectingSIDType
            Get
                Return connectingSIDField
            End Get
            Set
                connectingSIDField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Sent as a SOAP header named ProxyRequestTypeHeader, taken from XmlRoot.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlRootAttribute("ProxyRequestTypeHeader", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false)>  _
    Public Class AvailabilityProxyRequestType
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Backs Text. The strings are stored as the caller's array and written in order, with
        ''' nothing between them.
        ''' </summary>
        Private textField() As String
        
        ''' <summary>
        ''' As with the culture header, several strings are written back to back as a single text
        ''' value.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Text() As String()
            Get
                Return textField
            End Get
            Set
                textField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for the asynchronous ResolveNames call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ResolveNamesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array from the asynchronous call. Result reads only index 0 of it.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Because the constructor is Friend, only code in this assembly can create these. The
        ''' results array is kept by reference, not copied.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' AsyncCompletedEventArgs stores the exception, the cancel flag and the user state.
            ' RaiseExceptionIfNecessary later throws a TargetInvocationException wrapping that
            ' exception when one was given, or an InvalidOperationException when the call was
            ' cancelled.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResolveNamesResponseType
            Get
                ' This throws if the call failed or was cancelled, so Result never returns a
                ' response from an unsuccessful call.
                Me.RaiseExceptionIfNecessary
                ' The response is expected at index 0. An empty or Nothing array, or an entry of
                ' another type, makes this line throw.
                Return CType(Me.results(0),ResolveNamesResponseType)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for the asynchronous ExpandDL call. It follows the same rules as
    ''' ResolveNamesCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ExpandDLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results of the asynchronous ExpandDL call. Only index 0 is read, and only by Result.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps these three values, so Error, Cancelled and UserState can be
            ' read even when Result would throw.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ExpandDLResponseType
            Get
                ' This throws on an error or a cancellation before the results are read.
                Me.RaiseExceptionIfNecessary
                ' Index 0 must hold an ExpandDLResponseType, or the cast throws.
                Return CType(Me.results(0),ExpandDLResponseType)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for the asynchronous DeleteFolder call. It follows the same rules as the
    ''' other completed-event types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteFolderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results of the asynchronous DeleteFolder call, kept as passed to the constructor.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The error, the cancel flag and the user state go to AsyncCompletedEventArgs, and
            ' Result consults them through RaiseExceptionIfNecessary before it reads the array.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DeleteFolderResponseType
            Get
                ' This throws on an error or a cancellation before the results are read.
                Me.RaiseExceptionIfNecessary
                ' Index 0 must hold a DeleteFolderResponseType, or the cast throws.
                Return CType(Me.results(0),DeleteFolderResponseType)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' SOAP 1.1 client of Exchange Web Services: document/literal, each body and response in the
    ''' messages namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ExchangeServiceBinding", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseRequestType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseResponseMessageType))>  _
    Partial Public Class ExchangeServiceBinding
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' An HTTP error other than a SOAP fault (500) is thrown as a WebException whose message
        ''' reads "The request failed with HTTP status 401: Unauthorized.", as on .NET Framework:
        ''' SyncUsers reads the status from the message. Mono's own message leaves the status out.
        ''' </summary>
        Protected Overrides Function GetWebResponse(ByVal request As System.Net.WebRequest) As System.Net.WebResponse
            ' CType assumes the base call yields an HttpWebResponse. Any other WebResponse type
            ' makes this cast throw InvalidCastException before the status is checked.
            Dim response As System.Net.HttpWebResponse = CType(MyBase.GetWebResponse(request),System.Net.HttpWebResponse)
            ' Worked cases: 200 and 302 pass through. 500 passes too, so the SOAP fault in its
            ' body is read by the protocol and raised as a SoapException. 401, 403 and 503 are
            ' thrown here. CInt turns the status into its number, so this is a plain integer
            ' comparison.
            If CInt(response.StatusCode) >= 400 AndAlso response.StatusCode <> System.Net.HttpStatusCode.InternalServerError Then
                ' The message joins the number with the server's StatusDescription, so the text
                ' after the colon is whatever reason phrase the server sent. The exception carries
                ' ProtocolError and the response, so a catcher can read WebException.Response. The
                ' response is not closed here.
                Throw New System.Net.WebException("The request failed with HTTP status " & CInt(response.StatusCode) & ": " & response.StatusDescription & ".", Nothing, System.Net.WebExceptionStatus.ProtocolError, response)
            End If
            ' Only responses below 400, or exactly 500, reach this return and go on to SOAP
            ' parsing.
            Return response
        End Function
        
        ''' <summary>
        ''' The action string is sent as the SOAPAction header. Literal use with Bare style makes
        ''' FindItem1 itself the body element FindItem, with no wrapper named after the method.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/exchange/services/2006/messages/FindItem", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function FindItem(<System.Xml.Serialization.XmlElementAttribute("FindItem", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages")> ByVal FindItem1 As FindItemType) As <System.Xml.Serialization.XmlElementAttribute("FindItemResponse", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages")> FindItemResponseType
            ' Invoke looks up this method's SOAP settings by the name passed, so the string must
            ' match the method name. It serializes the request, sends it through GetWebResponse
            ' above, and throws a SoapException when the reply is a SOAP fault.
            Dim results() As Object = Me.Invoke("FindItem", New Object() {FindItem1})
            ' Index 0 holds the deserialized return value: the FindItemResponse body, read as
            ' FindItemResponseType because that is the declared return type.
            Return CType(results(0),FindItemResponseType)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/exchange/services/2006/messages/ResolveNames", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function ResolveNames(<System.Xml.Serialization.XmlElementAttribute("ResolveNames", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages")> ByVal ResolveNames1 As ResolveNamesType) As <System.Xml.Serialization.XmlElementAttribute("ResolveNamesResponse", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages")> ResolveNamesResponseType
            ' Same flow as FindItem. The response messages for this body are mapped as
            ' ResolveNamesResponseMessage and come back as ResolveNamesResponseMessageType
            ' entries.
            Dim results() As Object = Me.Invoke("ResolveNames", New Object() {ResolveNames1})
            Return CType(results(0),ResolveNamesResponseType)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/exchange/services/2006/messages/CreateItem", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function CreateItem(<System.Xml.Serialization.XmlElementAttribute("CreateItem", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages")> ByVal CreateItem1 As CreateItemType) As <System.Xml.Serialization.XmlElementAttribute("CreateItemResponse", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages")> CreateItemResponseType
            ' Same flow as FindItem. The CreateItemType body goes out as CreateItem, and an HTTP
            ' error other than 500 surfaces from GetWebResponse as a WebException before any
            ' parsing.
            Dim results() As Object = Me.Invoke("CreateItem", New Object() {CreateItem1})
            Return CType(results(0),CreateItemResponseType)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/exchange/services/2006/messages/DeleteItem", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function DeleteItem(<System.Xml.Serialization.XmlElementAttribute("DeleteItem", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages")> ByVal DeleteItem1 As DeleteItemType) As <System.Xml.Serialization.XmlElementAttribute("DeleteItemResponse", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages")> DeleteItemResponseType
            ' DeleteType on the request has no Specified flag, so every call through here sends a
            ' disposal value, which is HardDelete when unset.
            Dim results() As Object = Me.Invoke("DeleteItem", New Object() {DeleteItem1})
            Return CType(results(0),DeleteItemResponseType)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/exchange/services/2006/messages/UpdateItem", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function UpdateItem(<System.Xml.Serialization.XmlElementAttribute("UpdateItem", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages")> ByVal UpdateItem1 As UpdateItemType) As <System.Xml.Serialization.XmlElementAttribute("UpdateItemResponse", [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages")> UpdateItemResponseType
            ' The request's ConflictResolution attribute always travels with this call and is
            ' NeverOverwrite when unset. MessageDisposition and the calendar attribute go only
            ' when their flags are True.
            Dim results() As Object = Me.Invoke("UpdateItem", New Object() {UpdateItem1})
            Return CType(results(0),UpdateItemResponseType)
        End Function
    End Class
    
    ''' <summary>
    ''' Abstract base of every request body. It declares no members. Its XmlInclude list names the
    ''' ten request classes, and ExchangeServiceBinding includes this type, which lets the
    ''' serializer handle any of them where a BaseRequestType is declared. A new request class needs
    ''' its own XmlInclude here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResolveNamesType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FindItemType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DeleteItemType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CreateItemType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdateItemType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FindFolderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdateFolderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseMoveCopyFolderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CopyFolderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(MoveFolderType)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public MustInherit Class BaseRequestType
    End Class
    
    ''' <summary>
    ''' Request body for item searches, sent by FindItem. It mirrors FindFolderType but uses
    ''' ItemShape, the item paging element names and ItemQueryTraversalType. Members that are
    ''' Nothing are left out, while Traversal has no Specified flag and is always sent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FindItemType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' When this is Nothing, no ItemShape element is written. Once a shape is set, its
        ''' BaseShape is always sent and defaults to IdOnly.
        ''' </summary>
        Private itemShapeField As ItemResponseShapeType
        
        Private itemField As BasePagingType
        
        Private restrictionField As RestrictionType
        
        Private parentFolderIdsField As BaseFolderIdType()
        
        ''' <summary>
        ''' Because Shallow is the zero member, an unset field sends Traversal="Shallow". The other
        ''' members of this enum are SoftDeleted and Associated, so Deep, which
        ''' FolderQueryTraversalType has, cannot be sent here.
        ''' </summary>
        Private traversalField As ItemQueryTraversalType
        
        Public Property ItemShape() As ItemResponseShapeType
            Get
                Return itemShapeField
            End Get
            Set
                itemShapeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The same dispatch as FindFolderType.Item, but with item element names:
        ''' IndexedPageViewType becomes IndexedPageItemView and FractionalPageViewType becomes
        ''' FractionalPageItemView. One paging object is therefore written under a different name
        ''' depending on the request that holds it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("IndexedPageItemView", GetType(IndexedPageViewType)),  _
         System.Xml.Serialization.XmlElementAttribute("FractionalPageItemView", GetType(FractionalPageViewType))>  _
        Public Property Item() As BasePagingType
            Get
                Return itemField
            End Get
            Set
                itemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' When this is Nothing, no Restriction element is written. A RestrictionType whose Item is
        ''' Nothing still writes an empty Restriction element.
        ''' </summary>
        Public Property Restriction() As RestrictionType
            Get
                Return restrictionField
            End Get
            Set
                restrictionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Only FolderIdType and DistinguishedFolderIdType entries map to elements. For example,
        ''' one DistinguishedFolderIdType with Id contacts writes a ParentFolderIds wrapper in the
        ''' messages namespace holding a DistinguishedFolderId element, in the types namespace, with
        ''' Id="contacts".
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("FolderId", GetType(FolderIdType), [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayItemAttribute("DistinguishedFolderId", GetType(DistinguishedFolderIdType), [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false)>  _
        Public Property ParentFolderIds() As BaseFolderIdType()
            Get
                Return parentFolderIdsField
            End Get
            Set
                parentFolderIdsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Traversal() As ItemQueryTraversalType
            Get
                Return traversalField
            End Get
            Set
                traversalField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Request body for ResolveNames: one string to resolve and a flag for contact data.
    ''' ReturnFullContactData has no Specified flag, so it is always sent, and an unset flag goes
    ''' out as ReturnFullContactData="false".
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ResolveNamesType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' Written as an UnresolvedEntry element only when it is not Nothing.
        ''' </summary>
        Private unresolvedEntryField As String
        
        Private returnFullContactDataField As Boolean
        
        Public Property UnresolvedEntry() As String
            Get
                Return unresolvedEntryField
            End Get
            Set
                unresolvedEntryField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as XML Schema boolean text, which is true or false in lower case.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ReturnFullContactData() As Boolean
            Get
                Return returnFullContactDataField
            End Get
            Set
                returnFullContactDataField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Request body for DeleteItem: the ids of the items and the disposal mode, which is always
    ''' sent as an attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteItemType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' Entries must be ItemIdType, the only type mapped to an ItemId element. They are written
        ''' inside an ItemIds wrapper in the messages namespace, with ItemId children in the types
        ''' namespace.
        ''' </summary>
        Private itemIdsField As BaseItemIdType()
        
        ''' <summary>
        ''' There is no Specified flag, and HardDelete is the first member of DisposalType. A
        ''' request built without setting DeleteType therefore sends DeleteType="HardDelete".
        ''' </summary>
        Private deleteTypeField As DisposalType
        
        <System.Xml.Serialization.XmlArrayItemAttribute("ItemId", GetType(ItemIdType), [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false)>  _
        Public Property ItemIds() As BaseItemIdType()
            Get
                Return itemIdsField
            End Get
            Set
                itemIdsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property DeleteType() As DisposalType
            Get
                Return deleteTypeField
            End Get
            Set
                deleteTypeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Common response body holding ResponseMessages. None of the seven subclasses adds members.
    ''' Each one lets a binding method declare its own return type and cast results(0) to it, and
    ''' XmlInclude lets the serializer handle the subclasses where this type is declared.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FindItemResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CreateItemResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdateItemResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DeleteItemResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResolveNamesResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ExpandDLResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DeleteFolderResponseType)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BaseResponseMessageType
        
        ''' <summary>
        ''' Nothing when the response had no ResponseMessages element, so callers test it before
        ''' indexing Items.
        ''' </summary>
        Private responseMessagesField As ArrayOfResponseMessagesType
        
        Public Property ResponseMessages() As ArrayOfResponseMessagesType
            Get
                Return responseMessagesField
            End Get
            Set
                responseMessagesField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Returned by FindItem. Its entries are mapped as FindItemResponseMessage and read as
    ''' FindItemResponseMessageType.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FindItemResponseType
        Inherits BaseResponseMessageType
    End Class
    
    ''' <summary>
    ''' Returned by CreateItem. Its entries are read as ItemInfoResponseMessageType under the
    ''' CreateItemResponseMessage name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateItemResponseType
        Inherits BaseResponseMessageType
    End Class
    
    ''' <summary>
    ''' Returned by UpdateItem. Its entries share ItemInfoResponseMessageType with CreateItem, and
    ''' only ItemsElementName marks them as UpdateItemResponseMessage.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateItemResponseType
        Inherits BaseResponseMessageType
    End Class
    
    ''' <summary>
    ''' Returned by DeleteItem. Its entries are mapped to the plain ResponseMessageType, with no
    ''' payload beyond code, class and text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteItemResponseType
        Inherits BaseResponseMessageType
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ResolveNamesResponseType
        Inherits BaseResponseMessageType
    End Class
    
    ''' <summary>
    ''' The type ExpandDLCompletedEventArgs.Result casts index 0 to.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ExpandDLResponseType
        Inherits BaseResponseMessageType
    End Class
    
    ''' <summary>
    ''' The type DeleteFolderCompletedEventArgs.Result casts index 0 to.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteFolderResponseType
        Inherits BaseResponseMessageType
    End Class
    
    ''' <summary>
    ''' Holds the per-item results of a response. Five child element names map onto one array, and
    ''' ItemsElementName records at the same index which name each entry has.
    ''' CreateItemResponseMessage and UpdateItemResponseMessage share ItemInfoResponseMessageType,
    ''' so the type alone cannot choose the name, and the parallel enum array does.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ArrayOfResponseMessagesType
        
        ''' <summary>
        ''' Child elements not named in the mapping on Items are skipped when reading, so they never
        ''' appear in this array.
        ''' </summary>
        Private itemsField As ResponseMessageType()
        
        ''' <summary>
        ''' Index i of this array names Items(i). To write this object, both arrays must be present
        ''' with equal length. An enum value that does not match its entry's type, such as
        ''' FindItemResponseMessage beside an ItemInfoResponseMessageType, makes serialization
        ''' throw.
        ''' </summary>
        Private itemsElementNameField() As ItemsChoiceType
        
        ''' <summary>
        ''' Example of a read: two UpdateItemResponseMessage elements give Items holding two
        ''' ItemInfoResponseMessageType objects and ItemsElementName holding two
        ''' UpdateItemResponseMessage values. A DeleteItemResponseMessage comes back as a plain
        ''' ResponseMessageType.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("FindItemResponseMessage", GetType(FindItemResponseMessageType)),  _
         System.Xml.Serialization.XmlElementAttribute("CreateItemResponseMessage", GetType(ItemInfoResponseMessageType)),  _
         System.Xml.Serialization.XmlElementAttribute("UpdateItemResponseMessage", GetType(ItemInfoResponseMessageType)),  _
         System.Xml.Serialization.XmlElementAttribute("DeleteItemResponseMessage", GetType(ResponseMessageType)),  _
         System.Xml.Serialization.XmlElementAttribute("ResolveNamesResponseMessage", GetType(ResolveNamesResponseMessageType)),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")>  _
        Public Property Items() As ResponseMessageType()
            Get
                Return itemsField
            End Get
            Set
                itemsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this array out of the XML, so the XmlElement name on it never appears.
        ''' XmlChoiceIdentifier finds it by the name ItemsElementName.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"),  _
         System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemsElementName() As ItemsChoiceType()
            Get
                Return itemsElementNameField
            End Get
            Set
                itemsElementNameField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Has one member for each element named on ArrayOfResponseMessagesType.Items. The serializer
    ''' pairs members and elements by name, so a new response element needs a member here spelled
    ''' the same and an XmlElement there. IncludeInSchema false keeps this enum out of any exported
    ''' schema.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages", IncludeInSchema:=false)>  _
    Public Enum ItemsChoiceType
        
        FindItemResponseMessage
        
        CreateItemResponseMessage
        
        UpdateItemResponseMessage
        
        DeleteItemResponseMessage
        
        ResolveNamesResponseMessage
    End Enum
    
    ''' <summary>
    ''' Result for one item in a response. The base class itself is used for
    ''' DeleteItemResponseMessage. The three included subclasses add a payload on top of the text,
    ''' code and class held here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FindItemResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ItemInfoResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResolveNamesResponseMessageType)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ResponseMessageType
        
        ''' <summary>
        ''' Nothing when no MessageText element was present.
        ''' </summary>
        Private messageTextField As String
        
        ''' <summary>
        ''' ResponseCode is a child element, not an attribute. Only six codes are declared, and an
        ''' enum value can only be read if its text matches a member, so a reply carrying any other
        ''' code fails to deserialize as a whole.
        ''' </summary>
        Private responseCodeField As ResponseCodeType
        
        ''' <summary>
        ''' True only after a read that found ResponseCode. When it is False, ResponseCode still
        ''' holds its zero value NoError although no code arrived, so test this flag before treating
        ''' NoError as reported.
        ''' </summary>
        Private responseCodeFieldSpecified As Boolean
        
        ''' <summary>
        ''' There is no Specified flag. A missing ResponseClass attribute leaves Success, the zero
        ''' value, so a message without the attribute reads as successful.
        ''' </summary>
        Private responseClassField As ResponseClassType
        
        Public Property MessageText() As String
            Get
                Return messageTextField
            End Get
            Set
                messageTextField = value
            End Set
        End Property
        
        Public Property ResponseCode() As ResponseCodeType
            Get
                Return responseCodeField
            End Get
            Set
                responseCodeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ResponseCodeSpecified() As Boolean
            Get
                Return responseCodeFieldSpecified
            End Get
            Set
                responseCodeFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ResponseClass() As ResponseClassType
            Get
                Return responseClassField
            End Get
            Set
                responseClassField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Per-folder result of FindItem. RootFolder holds the items found together with the paging
    ''' figures.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FindItemResponseMessageType
        Inherits ResponseMessageType
        
        ''' <summary>
        ''' Nothing when the message carried no RootFolder element, so check ResponseClass before
        ''' reading it.
        ''' </summary>
        Private rootFolderField As FindItemParentType
        
        Public Property RootFolder() As FindItemParentType
            Get
                Return rootFolderField
            End Get
            Set
                rootFolderField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Used for both CreateItemResponseMessage and UpdateItemResponseMessage.
    ''' ArrayOfResponseMessagesType.ItemsElementName, not this type, tells which one an entry was.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ItemInfoResponseMessageType
        Inherits ResponseMessageType
        
        ''' <summary>
        ''' Items returned by the create or update. Each child maps to ItemType, MessageType or
        ''' ContactItemType by its element name.
        ''' </summary>
        Private itemsField As ArrayOfRealItemsType
        
        Public Property Items() As ArrayOfRealItemsType
            Get
                Return itemsField
            End Get
            Set
                itemsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Result of ResolveNames. The candidate matches are in ResolutionSet.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ResolveNamesResponseMessageType
        Inherits ResponseMessageType
        
        ''' <summary>
        ''' Nothing when the message had no ResolutionSet element. Each Resolution inside pairs a
        ''' Mailbox with an optional Contact.
        ''' </summary>
        Private resolutionSetField As ArrayOfResolutionType
        
        Public Property ResolutionSet() As ArrayOfResolutionType
            Get
                Return resolutionSetField
            End Get
            Set
                resolutionSetField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Result container of FindItem: the items found plus three optional paging figures. Each
    ''' figure is paired with a Specified flag that a read sets to True only when the attribute was
    ''' present.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FindItemParentType
        
        ''' <summary>
        ''' Declared as Object but mapped only to an Items element of type ArrayOfRealItemsType, so
        ''' after a read it is either Nothing or an ArrayOfRealItemsType, and callers cast to that
        ''' type. Assigning any other object makes serialization throw.
        ''' </summary>
        Private itemField As Object
        
        ''' <summary>
        ''' Zero until read, and meaningful only when IndexedPagingOffsetSpecified is True.
        ''' </summary>
        Private indexedPagingOffsetField As Integer
        
        Private indexedPagingOffsetFieldSpecified As Boolean
        
        ''' <summary>
        ''' For example, a RootFolder with TotalItemsInView="120" reads as 120 with
        ''' TotalItemsInViewSpecified True. Without the attribute it reads as 0 with the flag False,
        ''' which does not mean the view was empty.
        ''' </summary>
        Private totalItemsInViewField As Integer
        
        Private totalItemsInViewFieldSpecified As Boolean
        
        ''' <summary>
        ''' False both when the attribute said false and when it was missing.
        ''' IncludesLastItemInRangeSpecified tells the two apart.
        ''' </summary>
        Private includesLastItemInRangeField As Boolean
        
        Private includesLastItemInRangeFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Items", GetType(ArrayOfRealItemsType), [Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
        Public Property Item() As Object
            Get
                Return itemField
            End Get
            Set
                itemField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property IndexedPagingOffset() As Integer
            Get
                Return indexedPagingOffsetField
            End Get
            Set
                indexedPagingOffsetField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IndexedPagingOffsetSpecified() As Boolean
            Get
                Return indexedPagingOffsetFieldSpecified
            End Get
            Set
                indexedPagingOffsetFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property TotalItemsInView() As Integer
            Get
                Return totalItemsInViewField
            End Get
            Set
                totalItemsInViewField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property TotalItemsInViewSpecified() As Boolean
            Get
                Return totalItemsInViewFieldSpecified
            End Get
            Set
                totalItemsInViewFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property IncludesLastItemInRange() As Boolean
            Get
                Return includesLastItemInRangeField
            End Get
            Set
                includesLastItemInRangeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IncludesLastItemInRangeSpecified() As Boolean
            Get
                Return includesLastItemInRangeFieldSpecified
            End Get
            Set
                includesLastItemInRangeFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Flattened list of items with no per-entry wrapper: each entry is itself an Item, Message or
    ''' Contact element chosen by its runtime type. A read skips child elements with other names.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ArrayOfRealItemsType
        
        Private itemsField As ItemType()
        
        ''' <summary>
        ''' Matching goes by exact runtime type, so a MessageType is written as Message, never as
        ''' Item, and any ItemType subclass other than these cannot be written. For example, an
        ''' array of a MessageType then a ContactItemType writes a Message element followed by a
        ''' Contact element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Item", GetType(ItemType)),  _
         System.Xml.Serialization.XmlElementAttribute("Message", GetType(MessageType)),  _
         System.Xml.Serialization.XmlElementAttribute("Contact", GetType(ContactItemType))>  _
        Public Property Items() As ItemType()
            Get
                Return itemsField
            End Get
            Set
                itemsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Items container for CreateItem requests, with the same three element mappings as
    ''' ArrayOfRealItemsType.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class NonEmptyArrayOfAllItemsType
        
        ''' <summary>
        ''' The count is not checked here. An empty or Nothing array writes an Items element with no
        ''' children.
        ''' </summary>
        Private itemsField As ItemType()
        
        <System.Xml.Serialization.XmlElementAttribute("Item", GetType(ItemType)),  _
         System.Xml.Serialization.XmlElementAttribute("Message", GetType(MessageType)),  _
         System.Xml.Serialization.XmlElementAttribute("Contact", GetType(ContactItemType))>  _
        Public Property Items() As ItemType()
            Get
                Return itemsField
            End Get
            Set
                itemsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds ResolveNames candidates as repeated Resolution elements placed directly inside
    ''' ResolutionSet, with no further wrapper.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ArrayOfResolutionType
        
        Private resolutionField As ResolutionType()
        
        <System.Xml.Serialization.XmlElementAttribute("Resolution")>  _
        Public Property Resolution() As ResolutionType()
            Get
                Return resolutionField
            End Get
            Set
                resolutionField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One name-resolution candidate: the mailbox address and the contact. Either element may be
    ''' absent, which leaves that property Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ResolutionType
        
        Private mailboxField As EmailAddressType
        
        Private contactField As ContactItemType
        
        Public Property Mailbox() As EmailAddressType
            Get
                Return mailboxField
            End Get
            Set
                mailboxField = value
            End Set
        End Property
        
        Public Property Contact() As ContactItemType
            Get
                Return contactField
            End Get
            Set
                contactField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Base item holding the members shared by messages and contacts. Reference members are left
    ''' out when Nothing, and Sensitivity is written only with its flag. XmlInclude lets MessageType
    ''' and ContactItemType stand wherever ItemType is declared.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(MessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ContactItemType)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ItemType
        
        ''' <summary>
        ''' The MimeContent element. Its content is carried as a string in MimeContentType.Value
        ''' beside a CharacterSet attribute.
        ''' </summary>
        Private mimeContentField As MimeContentType
        
        ''' <summary>
        ''' When this is Nothing, no ItemId element is written. When it is set, its Id and ChangeKey
        ''' become attributes of that element.
        ''' </summary>
        Private itemIdField As ItemIdType
        
        Private subjectField As String
        
        ''' <summary>
        ''' Written as a child element, not an attribute, using the member name such as
        ''' Confidential. Its zero value is Normal.
        ''' </summary>
        Private sensitivityField As SensitivityChoicesType
        
        ''' <summary>
        ''' Sensitivity is sent only while this is True. After a read, it is True only when the
        ''' Sensitivity element was present.
        ''' </summary>
        Private sensitivityFieldSpecified As Boolean
        
        Public Property MimeContent() As MimeContentType
            Get
                Return mimeContentField
            End Get
            Set
                mimeContentField = value
            End Set
        End Property
        
        Public Property ItemId() As ItemIdType
            Get
                Return itemIdField
            End Get
            Set
                itemIdField = value
            End Set
        End Property
        
        Public Property Subject() As String
            Get
                Return subjectField
            End Get
            Set
                subjectField = value
            End Set
        End Property
        
        Public Property Sensitivity() As SensitivityChoicesType
            Get
                Return sensitivityField
            End Get
            Set
                sensitivityField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property SensitivitySpecified() As Boolean
            Get
                Return sensitivityFieldSpecified
            End Get
            Set
                sensitivityFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Mail message item adding recipients, sender, read state and reply-to to ItemType. Base-class
    ''' members are written first, so Subject and the other ItemType elements come before these.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MessageType
        Inherits ItemType
        
        ''' <summary>
        ''' A wrapped list: a ToRecipients element holding one Mailbox element for each entry.
        ''' </summary>
        Private toRecipientsField As EmailAddressType()
        
        ''' <summary>
        ''' The sender, written as a From element whose single child is Mailbox.
        ''' </summary>
        Private fromField As SingleRecipientType
        
        Private isReadField As Boolean
        
        ''' <summary>
        ''' Example for marking an item read through UpdateItem: set IsRead and this flag to True on
        ''' a MessageType used as SetItemFieldType.Item1, with FieldURI messageIsRead. Without the
        ''' flag, the Message element goes out with no IsRead child.
        ''' </summary>
        Private isReadFieldSpecified As Boolean
        
        Private replyToField As EmailAddressType()
        
        <System.Xml.Serialization.XmlArrayItemAttribute("Mailbox", IsNullable:=false)>  _
        Public Property ToRecipients() As EmailAddressType()
            Get
                Return toRecipientsField
            End Get
            Set
                toRecipientsField = value
            End Set
        End Property
        
        Public Property From() As SingleRecipientType
            Get
                Return fromField
            End Get
            Set
                fromField = value
            End Set
        End Property
        
        Public Property IsRead() As Boolean
            Get
                Return isReadField
            End Get
            Set
                isReadField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IsReadSpecified() As Boolean
            Get
                Return isReadFieldSpecified
            End Get
            Set
                isReadFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same Mailbox entry mapping as ToRecipients, but under a ReplyTo wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Mailbox", IsNullable:=false)>  _
        Public Property ReplyTo() As EmailAddressType()
            Get
                Return replyToField
            End Get
            Set
                replyToField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Contact item with display and company names, three keyed lists and a job title. Each list is
    ''' wrapped, and all its entries are named Entry and told apart by their Key attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ContactItemType
        Inherits ItemType
        
        Private displayNameField As String
        
        Private companyNameField As String
        
        ''' <summary>
        ''' Entries keep array order. Two entries with the same Key are each written as their own
        ''' Entry element.
        ''' </summary>
        Private emailAddressesField As EmailAddressDictionaryEntryType()
        
        Private physicalAddressesField As PhysicalAddressDictionaryEntryType()
        
        Private phoneNumbersField As PhoneNumberDictionaryEntryType()
        
        Private jobTitleField As String
        
        Public Property DisplayName() As String
            Get
                Return displayNameField
            End Get
            Set
                displayNameField = value
            End Set
        End Property
        
        Public Property CompanyName() As String
            Get
                Return companyNameField
            End Get
            Set
                companyNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' An array with one entry whose Key is EmailAddress1 writes an EmailAddresses element
        ''' containing one Entry with Key="EmailAddress1" and the address as its text.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Entry", IsNullable:=false)>  _
        Public Property EmailAddresses() As EmailAddressDictionaryEntryType()
            Get
                Return emailAddressesField
            End Get
            Set
                emailAddressesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each entry writes an Entry element with a Key attribute, plus Street, City, State,
        ''' CountryOrRegion and PostalCode children, each left out when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Entry", IsNullable:=false)>  _
        Public Property PhysicalAddresses() As PhysicalAddressDictionaryEntryType()
            Get
                Return physicalAddressesField
            End Get
            Set
                physicalAddressesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each entry writes an Entry element with a Key attribute and the number as its text.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Entry", IsNullable:=false)>  _
        Public Property PhoneNumbers() As PhoneNumberDictionaryEntryType()
            Get
                Return phoneNumbersField
            End Get
            Set
                phoneNumbersField = value
            End Set
        End Property
        
        Public Property JobTitle() As String
            Get
                Return jobTitleField
            End Get
            Set
                jobTitleField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' An element whose text is Value and whose CharacterSet attribute names the character set.
    ''' When CharacterSet is Nothing, the attribute is left out.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MimeContentType
        
        Private characterSetField As String
        
        Private valueField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property CharacterSet() As String
            Get
                Return characterSetField
            End Get
            Set
                characterSetField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlText makes Value the element's content rather than a child element, so Nothing writes
        ''' an empty MimeContent element.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return valueField
            End Get
            Set
                valueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Address record with Name, EmailAddress and RoutingType child elements, each left out when
    ''' Nothing. It is used for recipient lists, for From and for ResolutionType.Mailbox.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class EmailAddressType
        
        Private nameField As String
        
        Private emailAddressField As String
        
        Private routingTypeField As String
        
        Public Property Name() As String
            Get
                Return nameField
            End Get
            Set
                nameField = value
            End Set
        End Property
        
        Public Property EmailAddress() As String
            Get
                Return emailAddressField
            End Get
            Set
                emailAddressField = value
            End Set
        End Property
        
        Public Property RoutingType() As String
            Get
                Return routingTypeField
            End Get
            Set
                routingTypeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Wraps one EmailAddressType as a Mailbox element. When Item is Nothing, an empty wrapper is
    ''' written.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SingleRecipientType
        
        Private itemField As EmailAddressType
        
        <System.Xml.Serialization.XmlElementAttribute("Mailbox")>  _
        Public Property Item() As EmailAddressType
            Get
                Return itemField
            End Get
            Set
                itemField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Key attribute plus address text. Key has no Specified flag, so it is always written, and
    ''' EmailAddress1 is written when it is left unset.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class EmailAddressDictionaryEntryType
        
        Private keyField As EmailAddressKeyType
        
        Private valueField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Key() As EmailAddressKeyType
            Get
                Return keyField
            End Get
            Set
                keyField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return valueField
            End Get
            Set
                valueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Same shape as the email entry, with the number as text. Key defaults to AssistantPhone, the
    ''' first member of PhoneNumberKeyType.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PhoneNumberDictionaryEntryType
        
        Private keyField As PhoneNumberKeyType
        
        Private valueField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Key() As PhoneNumberKeyType
            Get
                Return keyField
            End Get
            Set
                keyField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return valueField
            End Get
            Set
                valueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Keyed postal address. Unlike the other two entry types, its value is split across child
    ''' elements rather than held as text. Key is always written, and its zero value is Home.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PhysicalAddressDictionaryEntryType
        
        Private streetField As String
        
        Private cityField As String
        
        Private stateField As String
        
        Private countryOrRegionField As String
        
        Private postalCodeField As String
        
        Private keyField As PhysicalAddressKeyType
        
        Public Property Street() As String
            Get
                Return streetField
            End Get
            Set
                streetField = value
            End Set
        End Property
        
        Public Property City() As String
            Get
                Return cityField
            End Get
            Set
                cityField = value
            End Set
        End Property
        
        Public Property State() As String
            Get
                Return stateField
            End Get
            Set
                stateField = value
            End Set
        End Property
        
        Public Property CountryOrRegion() As String
            Get
                Return countryOrRegionField
            End Get
            Set
                countryOrRegionField = value
            End Set
        End Property
        
        Public Property PostalCode() As String
            Get
                Return postalCodeField
            End Get
            Set
                postalCodeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Key() As PhysicalAddressKeyType
            Get
                Return keyField
            End Get
            Set
                keyField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Abstract base for item ids. ItemIdType is the only subclass named in XmlInclude, and the
    ''' ItemIds and ItemChange mappings accept only ItemIdType.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ItemIdType)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public MustInherit Class BaseItemIdType
    End Class
    
    ''' <summary>
    ''' Id and ChangeKey are attributes on an ItemId element, each left out when Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ItemIdType
        Inherits BaseItemIdType
        
        Private idField As String
        
        Private changeKeyField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Id() As String
            Get
                Return idField
            End Get
            Set
                idField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ChangeKey() As String
            Get
                Return changeKeyField
            End Get
            Set
                changeKeyField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Abstract base for folder ids. Its two included subclasses are the only ones the folder-id
    ''' arrays and TargetFolderIdType can write.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FolderIdType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DistinguishedFolderIdType)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public MustInherit Class BaseFolderIdType
    End Class
    
    ''' <summary>
    ''' Folder id given by string. It has the same attribute pair as ItemIdType but is written under
    ''' the FolderId element name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FolderIdType
        Inherits BaseFolderIdType
        
        Private idField As String
        
        Private changeKeyField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Id() As String
            Get
                Return idField
            End Get
            Set
                idField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ChangeKey() As String
            Get
                Return changeKeyField
            End Get
            Set
                changeKeyField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Folder id given by a well-known name. Id is an attribute with no Specified flag, so it is
    ''' always written, and an unset Id sends Id="inbox", the zero member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DistinguishedFolderIdType
        Inherits BaseFolderIdType
        
        Private idField As DistinguishedFolderIdNameType
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Id() As DistinguishedFolderIdNameType
            Get
                Return idField
            End Get
            Set
                idField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Wrapper for a single folder. The runtime type of Item chooses between DistinguishedFolderId
    ''' and FolderId. When Item is Nothing, the wrapper is written with no child.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TargetFolderIdType
        
        Private itemField As BaseFolderIdType
        
        <System.Xml.Serialization.XmlElementAttribute("DistinguishedFolderId", GetType(DistinguishedFolderIdType)),  _
         System.Xml.Serialization.XmlElementAttribute("FolderId", GetType(FolderIdType))>  _
        Public Property Item() As BaseFolderIdType
            Get
                Return itemField
            End Get
            Set
                itemField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' BaseShape is a child element with no Specified flag. An ItemShape built without setting it
    ''' sends BaseShape with the text IdOnly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ItemResponseShapeType
        
        Private baseShapeField As DefaultShapeNamesType
        
        Public Property BaseShape() As DefaultShapeNamesType
            Get
                Return baseShapeField
            End Get
            Set
                baseShapeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Same single-member shape as ItemResponseShapeType, used as FindFolderType.FolderShape.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FolderResponseShapeType
        
        Private baseShapeField As DefaultShapeNamesType
        
        Public Property BaseShape() As DefaultShapeNamesType
            Get
                Return baseShapeField
            End Get
            Set
                baseShapeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Paging fields shared by both view kinds, placed in the messages namespace.
    ''' MaxEntriesReturned is written only with its flag. XmlInclude names the two subclasses.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(IndexedPageViewType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FractionalPageViewType)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public MustInherit Class BasePagingType
        
        ''' <summary>
        ''' Example: 25 with MaxEntriesReturnedSpecified True adds MaxEntriesReturned="25" to the
        ''' paging element. With the flag False, no limit attribute is sent, whatever the number
        ''' here.
        ''' </summary>
        Private maxEntriesReturnedField As Integer
        
        Private maxEntriesReturnedFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property MaxEntriesReturned() As Integer
            Get
                Return maxEntriesReturnedField
            End Get
            Set
                maxEntriesReturnedField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MaxEntriesReturnedSpecified() As Boolean
            Get
                Return maxEntriesReturnedFieldSpecified
            End Get
            Set
                maxEntriesReturnedFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Offset-based paging. Offset and BasePoint have no Specified flags, so a new instance sends
    ''' Offset="0" and BasePoint="Beginning". Offset 50 with BasePoint End is written as Offset="50"
    ''' and BasePoint="End".
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class IndexedPageViewType
        Inherits BasePagingType
        
        Private offsetField As Integer
        
        Private basePointField As IndexBasePointType
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Offset() As Integer
            Get
                Return offsetField
            End Get
            Set
                offsetField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property BasePoint() As IndexBasePointType
            Get
                Return basePointField
            End Get
            Set
                basePointField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Position given as a fraction. Numerator and Denominator are always written, and both default
    ''' to 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FractionalPageViewType
        Inherits BasePagingType
        
        Private numeratorField As Integer
        
        Private denominatorField As Integer
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Numerator() As Integer
            Get
                Return numeratorField
            End Get
            Set
                numeratorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Denominator() As Integer
            Get
                Return denominatorField
            End Get
            Set
                denominatorField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Wrapper for one search expression. Only ContainsExpressionType maps to an element, Contains.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RestrictionType
        
        Private itemField As SearchExpressionType
        
        <System.Xml.Serialization.XmlElementAttribute("Contains", GetType(ContainsExpressionType))>  _
        Public Property Item() As SearchExpressionType
            Get
                Return itemField
            End Get
            Set
                itemField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Abstract base for search expressions. XmlInclude names ContainsExpressionType as its only
    ''' subclass.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ContainsExpressionType)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public MustInherit Class SearchExpressionType
    End Class
    
    ''' <summary>
    ''' Example for a case-insensitive subject search: Item set to a PathToUnindexedFieldType with
    ''' itemSubject, Constant with Value "report", ContainmentMode Substring and
    ''' ContainmentComparison IgnoreCase, both flags True. This writes a Contains element carrying
    ''' those two attributes, with FieldURI and Constant children.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ContainsExpressionType
        Inherits SearchExpressionType
        
        ''' <summary>
        ''' The field to search. Only PathToUnindexedFieldType maps here, written as a FieldURI
        ''' element.
        ''' </summary>
        Private itemField As BasePathToElementType
        
        Private constantField As ConstantValueType
        
        ''' <summary>
        ''' Zero value FullString. It is not sent unless ContainmentModeSpecified is True.
        ''' </summary>
        Private containmentModeField As ContainmentModeType
        
        Private containmentModeFieldSpecified As Boolean
        
        ''' <summary>
        ''' Zero value Exact. It is not sent unless ContainmentComparisonSpecified is True.
        ''' </summary>
        Private containmentComparisonField As ContainmentComparisonType
        
        Private containmentComparisonFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("FieldURI", GetType(PathToUnindexedFieldType))>  _
        Public Property Item() As BasePathToElementType
            Get
                Return itemField
            End Get
            Set
                itemField = value
            End Set
        End Property
        
        Public Property Constant() As ConstantValueType
            Get
                Return constantField
            End Get
            Set
                constantField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ContainmentMode() As ContainmentModeType
            Get
                Return containmentModeField
            End Get
            Set
                containmentModeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ContainmentModeSpecified() As Boolean
            Get
                Return containmentModeFieldSpecified
            End Get
            Set
                containmentModeFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ContainmentComparison() As ContainmentComparisonType
            Get
                Return containmentComparisonField
            End Get
            Set
                containmentComparisonField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ContainmentComparisonSpecified() As Boolean
            Get
                Return containmentComparisonFieldSpecified
            End Get
            Set
                containmentComparisonFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Literal to compare against, carried in a Value attribute rather than as text. When it is
    ''' Nothing, the attribute is left out and an empty Constant element remains.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConstantValueType
        
        Private valueField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Value() As String
            Get
                Return valueField
            End Get
            Set
                valueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Abstract base for field paths, with one included subclass.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PathToUnindexedFieldType)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public MustInherit Class BasePathToElementType
    End Class
    
    ''' <summary>
    ''' FieldURI is an attribute with no Specified flag, written using the XmlEnum text of
    ''' UnindexedFieldURIType. An unset value therefore sends FieldURI="item:Subject".
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PathToUnindexedFieldType
        Inherits BasePathToElementType
        
        Private fieldURIField As UnindexedFieldURIType
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property FieldURI() As UnindexedFieldURIType
            Get
                Return fieldURIField
            End Get
            Set
                fieldURIField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One entry of UpdateItemType.ItemChanges: which item to change and what to set. Item must be
    ''' an ItemIdType, written as ItemId, and Updates is a wrapped list of SetItemField elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ItemChangeType
        
        Private itemField As BaseItemIdType
        
        Private updatesField As ItemChangeDescriptionType()
        
        <System.Xml.Serialization.XmlElementAttribute("ItemId", GetType(ItemIdType))>  _
        Public Property Item() As BaseItemIdType
            Get
                Return itemField
            End Get
            Set
                itemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Only SetItemFieldType maps to an element here, so each update entry must be a
        ''' SetItemFieldType.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("SetItemField", GetType(SetItemFieldType), IsNullable:=false)>  _
        Public Property Updates() As ItemChangeDescriptionType()
            Get
                Return updatesField
            End Get
            Set
                updatesField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Abstract root of change descriptions. It holds the FieldURI path naming the property being
    ''' changed, and XmlInclude names both of its descendants.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ItemChangeDescriptionType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SetItemFieldType)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public MustInherit Class ChangeDescriptionType
        
        Private itemField As BasePathToElementType
        
        <System.Xml.Serialization.XmlElementAttribute("FieldURI", GetType(PathToUnindexedFieldType))>  _
        Public Property Item() As BasePathToElementType
            Get
                Return itemField
            End Get
            Set
                itemField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Abstract layer between ChangeDescriptionType and SetItemFieldType that adds no members.
    ''' ItemChangeType.Updates is typed with it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SetItemFieldType)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public MustInherit Class ItemChangeDescriptionType
        Inherits ChangeDescriptionType
    End Class
    
    ''' <summary>
    ''' Sets one field: the inherited FieldURI names it, and Item1 carries an item holding the new
    ''' value. Base-class members are written first, so FieldURI comes before the Item, Message or
    ''' Contact element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SetItemFieldType
        Inherits ItemChangeDescriptionType
        
        ''' <summary>
        ''' Named Item1 because the base class already has Item. Example: FieldURI itemSubject with
        ''' Item1 set to an ItemType whose Subject is set writes FieldURI="item:Subject", then an
        ''' Item element with a Subject child.
        ''' </summary>
        Private item1Field As ItemType
        
        <System.Xml.Serialization.XmlElementAttribute("Item", GetType(ItemType)),  _
         System.Xml.Serialization.XmlElementAttribute("Message", GetType(MessageType)),  _
         System.Xml.Serialization.XmlElementAttribute("Contact", GetType(ContactItemType))>  _
        Public Property Item1() As ItemType
            Get
                Return item1Field
            End Get
            Set
                item1Field = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FolderChangeType
    End Class
    
    ''' <summary>
    ''' Values of the ResponseClass attribute, read by member name. Brackets around Error only
    ''' escape a Visual Basic keyword, so the XML text is Error, and the same holds for Default, End
    ''' and Private below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum ResponseClassType
        
        Success
        
        Warning
        
        [Error]
    End Enum
    
    ''' <summary>
    ''' The ResponseCode values this code can read. The text must match a member name exactly,
    ''' including case.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/messages")>  _
    Public Enum ResponseCodeType
        
        NoError
        
        ErrorAccessDenied
        
        ErrorInvalidRequest
        
        ErrorItemNotFound
        
        ErrorNameResolutionMultipleResults
        
        ErrorNameResolutionNoResults
    End Enum
    
    ''' <summary>
    ''' The lower-case member names are the XML text, so Id is written and read as inbox or
    ''' contacts, and any other name fails to read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum DistinguishedFolderIdNameType
        
        inbox
        
        contacts
    End Enum
    
    ''' <summary>
    ''' IdOnly is the zero member, so it is what an unset BaseShape sends.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum DefaultShapeNamesType
        
        IdOnly
        
        [Default]
        
        AllProperties
    End Enum
    
    ''' <summary>
    ''' Traversal values for FindItem. Shallow is first, so it is the unset default.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum ItemQueryTraversalType
        
        Shallow
        
        SoftDeleted
        
        Associated
    End Enum
    
    ''' <summary>
    ''' Traversal values for FindFolder. Only this enum has Deep.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum FolderQueryTraversalType
        
        Shallow
        
        Deep
        
        SoftDeleted
    End Enum
    
    ''' <summary>
    ''' The base point for IndexedPageViewType.Offset. Beginning is the zero member and the unset
    ''' default.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum IndexBasePointType
        
        Beginning
        
        [End]
    End Enum
    
    ''' <summary>
    ''' Five containment modes. FullString, the zero member, is sent only when
    ''' ContainmentModeSpecified is True.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum ContainmentModeType
        
        FullString
        
        Prefixed
        
        Substring
        
        PrefixOnWords
        
        ExactPhrase
    End Enum
    
    ''' <summary>
    ''' Eight comparison modes, written by name. Exact is the zero member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum ContainmentComparisonType
        
        Exact
        
        IgnoreCase
        
        IgnoreNonSpacingCharacters
        
        Loose
        
        IgnoreCaseAndNonSpacingCharacters
        
        LooseAndIgnoreCase
        
        LooseAndIgnoreNonSpace
        
        LooseAndIgnoreCaseAndIgnoreNonSpace
    End Enum
    
    ''' <summary>
    ''' XmlEnum gives each member its XML text: itemSubject is written and read as item:Subject, and
    ''' messageIsRead as message:IsRead. Reading any other FieldURI text throws.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum UnindexedFieldURIType
        
        <System.Xml.Serialization.XmlEnumAttribute("item:Subject")>  _
        itemSubject
        
        <System.Xml.Serialization.XmlEnumAttribute("message:IsRead")>  _
        messageIsRead
    End Enum
    
    ''' <summary>
    ''' Values of MessageDisposition on create and update requests. SaveOnly is the zero member and
    ''' is used whenever the flag is raised without a value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum MessageDispositionType
        
        SaveOnly
        
        SendOnly
        
        SendAndSaveCopy
    End Enum
    
    ''' <summary>
    ''' NeverOverwrite is the first member, so an UpdateItemType whose ConflictResolution is never
    ''' set sends ConflictResolution="NeverOverwrite".
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum ConflictResolutionType
        
        NeverOverwrite
        
        AutoResolve
        
        AlwaysOverwrite
    End Enum
    
    ''' <summary>
    ''' Three choices for SendMeetingInvitations on create requests. SendToNone is the zero member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum CalendarItemCreateOrDeleteOperationType
        
        SendToNone
        
        SendOnlyToAll
        
        SendToAllAndSaveCopy
    End Enum
    
    ''' <summary>
    ''' Five choices for SendMeetingInvitationsOrCancellations on updates, adding the two
    ''' SendToChanged values.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum CalendarItemUpdateOperationType
        
        SendToNone
        
        SendOnlyToAll
        
        SendOnlyToChanged
        
        SendToAllAndSaveCopy
        
        SendToChangedAndSaveCopy
    End Enum
    
    ''' <summary>
    ''' Member order sets the zero value, so HardDelete is what an unset DeleteType sends. Moving
    ''' another member to the top would change that default.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum DisposalType
        
        HardDelete
        
        SoftDelete
        
        MoveToDeletedItems
    End Enum
    
    ''' <summary>
    ''' Values of the Sensitivity element. Normal is the zero member but is sent only with
    ''' SensitivitySpecified.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum SensitivityChoicesType
        
        Normal
        
        Personal
        
        [Private]
        
        Confidential
    End Enum
    
    ''' <summary>
    ''' Keys for contact email entries. EmailAddress1 is used when Key is never set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum EmailAddressKeyType
        
        EmailAddress1
        
        EmailAddress2
        
        EmailAddress3
    End Enum
    
    ''' <summary>
    ''' Keys for postal address entries. Home is used when Key is never set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum PhysicalAddressKeyType
        
        Home
        
        Business
        
        Other
    End Enum
    
    ''' <summary>
    ''' Keys for phone entries, written by member name. AssistantPhone is the zero member and the
    ''' unset default.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Enum PhoneNumberKeyType
        
        AssistantPhone
        
        BusinessFax
        
        BusinessPhone
        
        BusinessPhone2
        
        Callback
        
        CarPhone
        
        CompanyMainPhone
        
        HomeFax
        
        HomePhone
        
        HomePhone2
        
        Isdn
        
        MobilePhone
        
        OtherFax
        
        OtherTelephone
        
        Pager
        
        PrimaryPhone
        
        RadioPhone
        
        Telex
        
        TtyTddPhone
    End Enum
End Namespace
