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
        
        Private itemChangesField() As ItemChangeType
        
        ''' <summary>
        ''' There is no Specified companion, so this attribute is always written. An unset field
        ''' goes out as the enum's zero value rather than being left off.
        ''' </summary>
        Private conflictResolutionField As ConflictResolutionType
        
        Private messageDispositionField As MessageDispositionType
        
        ''' <summary>
        ''' XmlSerializer writes the MessageDisposition attribute only while this flag is True.
        ''' Setting MessageDisposition alone puts nothing on the wire.
        ''' </summary>
        Private messageDispositionFieldSpecified As Boolean
        
        Private sendMeetingInvitationsOrCancellationsField As CalendarItemUpdateOperationType
        
        Private sendMeetingInvitationsOrCancellationsFieldSpecified As Boolean
        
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
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ConflictResolution() As ConflictResolutionType
            Get
                Return conflictResolutionField
            End Get
            Set
                conflictResolutionField = value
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
        
        Private savedItemFolderIdField As TargetFolderIdType
        
        Private itemsField As NonEmptyArrayOfAllItemsType
        
        Private messageDispositionField As MessageDispositionType
        
        ''' <summary>
        ''' MessageDisposition is sent only while this flag is True.
        ''' </summary>
        Private messageDispositionFieldSpecified As Boolean
        
        Private sendMeetingInvitationsField As CalendarItemCreateOrDeleteOperationType
        
        ''' <summary>
        ''' SendMeetingInvitations is sent only while this flag is True, whatever its value.
        ''' </summary>
        Private sendMeetingInvitationsFieldSpecified As Boolean
        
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
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MessageDispositionSpecified() As Boolean
            Get
                Return messageDispositionFieldSpecified
            End Get
            Set
                messageDispositionFieldSpecified = value
            End Set
        End Property
        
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
        
        Private toFolderIdField As TargetFolderIdType
        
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
        
        Private folderShapeField As FolderResponseShapeType
        
        Private itemField As BasePagingType
        
        Private restrictionField As RestrictionType
        
        Private parentFolderIdsField() As BaseFolderIdType
        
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
        
        Private securityIdentifierField As String
        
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
        
        Private userSidField As String
        
        Private groupSidsField() As SidAndAttributesType
        
        Private restrictedGroupSidsField() As SidAndAttributesType
        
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
        
        Private results() As Object
        
        ''' <summary>
        ''' Because the constructor is Friend, only code in this assembly can create these. The
        ''' results array is kept by reference, not copied.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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
End Namespace
