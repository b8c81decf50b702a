Namespace Quarelor

''' <summary>
''' What a QuarelorEventsEventArgs asks QuarelorResponseHandler.QuarelorEvent to do.
''' </summary>
Public Enum QuarelorEventType
    ADD_USER
    UPDATE_USER
    DELETE_USER
    UPDATE_SETTINGS
End Enum

''' <summary>
''' Answer of QuarelorResponseHandler.WouldUserBeValid.
''' </summary>
Public Enum WUBV_RESPONSE
    WUBV_RESPONSE_OK
    WUBV_RESPONSE_BAD_VM_CREDS
    WUBV_RESPONSE_BAD_AD_CREDS
    WUBV_RESPONSE_NBX_ERROR
    WUBV_RESPONSE_SYSTEM_ERROR
End Enum

''' <summary>
''' Answer of QuarelorResponseHandler.CheckGlobalSettings.
''' </summary>
Public Enum CGS_RESPONSE
    CGS_RESPONSE_OK
    CGS_RESPONSE_CANNOT_CONNECT_TO_NBX
    CGS_RESPONSE_BAD_GC
    CGS_RESPONSE_CANNOT_CONNECT_TO_OWA
End Enum

''' <summary>
''' A user's state after the last sync pass, shown by HttpQuarelor.getStatusMessage.
''' </summary>
Public Enum SyncStatus
    SyncStatus_UNKNOWN
    SyncStatus_VERIFYING
    SyncStatus_SYNC_OK
    SyncStatus_DISABLED
    SyncStatus_BAD_CREDS_VM
    SyncStatus_BAD_CREDS_AD
    SyncStatus_NBX_READ_ONLY
    SyncStatus_CONNECTION_ERROR_NBX
    SyncStatus_CONNECTION_ERROR_EXCHANGE
End Enum

''' <summary>
''' The read state of one message last agreed by both sides, kept per NBX UID in
''' SyncUser.LastReadChangeStates.
''' </summary>
<Serializable()> _
Public Structure LastReadFlags
    Public ExchangeRead As Boolean
    Public NbxRead As Boolean
End Structure

End Namespace
