Public Class QuarelorEventsEventArgs
  Inherits System.EventArgs

  Private eventType As Quarelor.QuarelorEventType
  Private users As Dictionary(Of String, Quarelor.SyncUser)
  Private settings As Quarelor.GlobalSettings


  Public Sub New()
    MyBase.New()

  End Sub


  Public Sub New(ByVal anEvent As Quarelor.QuarelorEventType, ByVal someUsers As Dictionary(Of String, Quarelor.SyncUser))
    eventType = anEvent
    users = someUsers
  End Sub

  Public Sub New(ByVal anEvent As Quarelor.QuarelorEventType, ByVal newSettings As Quarelor.GlobalSettings)
    eventType = anEvent
    settings = newSettings
  End Sub

  Public ReadOnly Property GetEventType() As Quarelor.QuarelorEventType
    Get
      Return eventType
    End Get
  End Property

  Public ReadOnly Property GetEventUsers() As Dictionary(Of String, Quarelor.SyncUser)
    Get
      Return users
    End Get
  End Property

  Public ReadOnly Property getSettings() As Quarelor.GlobalSettings
    Get
      Return settings
    End Get
  End Property

End Class


Public Delegate Sub QuarelorEventsEventHandler(ByVal sender As Object, ByVal e As QuarelorEventsEventArgs)

Public Class QuarelorEvents

  Public Event QuarelorEvent As QuarelorEventsEventHandler


  Public Overridable Sub OnEvent(ByVal e As QuarelorEventsEventArgs)
    RaiseEvent QuarelorEvent(Me, e)
  End Sub

End Class
