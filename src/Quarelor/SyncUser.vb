' Serializable settings objects. SyncUser holds one user's identity, credentials and sync state.
' Assigning any of its five identity or credential properties lifts any sync hold and sets the
' status to verifying. StopSyncingUntilChanged puts sync on hold, and ShouldTrySync checks both
' that hold and the Disabled flag. Both classes clone shallowly with MemberwiseClone.
Namespace Quarelor
<Serializable()> _
Public Class SyncUser
    Implements ICloneable

    Public IsAdmin As Boolean
    Public Notify As Boolean
    Public Disabled As Boolean
    ''' <summary>
    ''' Reference field, so a clone made by Clone shares this same dictionary with the original.
    ''' </summary>
    Public LastReadChangeStates As New Dictionary(Of String, LastReadFlags)
    Public Status As SyncStatus
    Public ExtendedErrorInformation As String
    Private _ADAccount As String = String.Empty
    Private _ADPassword As String = String.Empty
    Private _VMExtension As String = String.Empty
    Private _VMPassword As String = String.Empty
    Private _Email As String = String.Empty
    ''' <summary>
    ''' DateTime.MinValue means no hold; Friend lets other code in the assembly set it directly.
    ''' </summary>
    Friend _preventSyncUntil As Date = DateTime.MinValue
    ' The token of the last profile-update link mailed to the user; absent from older Settings files.
    <System.Runtime.Serialization.OptionalField()> Friend _gooberToken As String

    Public Property ADAccount() As String
        Get
            Return _ADAccount
        End Get
        Set(ByVal value As String)
            ' Each of the five setters clears the hold and marks the user as verifying, even when
            ' the new value equals the old one.
            _preventSyncUntil = DateTime.MinValue
            _ADAccount = value
            Status = SyncStatus.SyncStatus_VERIFYING
        End Set
    End Property
    Public Property ADPassword() As String
        Get
            Return _ADPassword
        End Get
        Set(ByVal value As String)
            _preventSyncUntil = DateTime.MinValue
            _ADPassword = value
            Status = SyncStatus.SyncStatus_VERIFYING
        End Set
    End Property
    Public Property VMExtension() As String
        Get
            Return _VMExtension
        End Get
        Set(ByVal value As String)
            _preventSyncUntil = DateTime.MinValue
            _VMExtension = value
            Status = SyncStatus.SyncStatus_VERIFYING
        End Set
    End Property
    Public Property VMPassword() As String
        Get
            Return _VMPassword
        End Get
        Set(ByVal value As String)
            _preventSyncUntil = DateTime.MinValue
            _VMPassword = value
            Status = SyncStatus.SyncStatus_VERIFYING
        End Set
    End Property
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _preventSyncUntil = DateTime.MinValue
            _Email = value
            Status = SyncStatus.SyncStatus_VERIFYING
        End Set
    End Property

    ''' <summary>
    ''' Shallow copy: strings and value fields are independent, but LastReadChangeStates is shared.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    ''' <summary>
    ''' True holds sync for twelve hours from now, local time; False lifts the hold. Any of the five
    ''' property setters also lifts it early.
    ''' </summary>
    Public Sub StopSyncingUntilChanged(Optional ByVal yes As Boolean = True)
        If yes = True Then
            _preventSyncUntil = DateTime.Now.AddHours(12)
        Else
            _preventSyncUntil = DateTime.MinValue
        End If
    End Sub

    Public Function ShouldTrySync() As Boolean
        ' The comparison is strict, and a disabled user never syncs, whatever the hold time.
        If DateTime.Now > _preventSyncUntil And Disabled = False Then
            Return True
        Else
            Return False
        End If
    End Function

End Class

<Serializable()> _
Public Class GlobalSettings
    Implements ICloneable
    Public DomainName As String = String.Empty
    Public OwaFQDN As String = String.Empty
    Public NBXAddress As String = String.Empty
    Public LicenseKey As String = String.Empty

    ''' <summary>
    ''' Shallow copy; all fields are strings, so the clone can be changed without affecting the
    ''' original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

End Class
End Namespace
