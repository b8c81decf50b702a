Imports System.Diagnostics
Namespace Quarelor

Public Class QuarelorErrorReporter
  Public Shared Sub ReportGlobalErrorOrEvent(ByVal What As String, ByVal Severity As EventLogEntryType)


    If Not EventLog.SourceExists("Quarelor") Then
      EventLog.CreateEventSource( _
          "Quarelor", Nothing)
    End If

    EventLog.WriteEntry("Quarelor", What, Severity)

  End Sub
End Class

End Namespace
