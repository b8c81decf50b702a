Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Net

Namespace Quarelor

Public Class QuarelorResponseHandler
  Private _GlobalData As GlobalDataType

  Public Sub New(ByRef GlobalData As GlobalDataType)
    _GlobalData = GlobalData
  End Sub

  Public Sub QuarelorEvent(ByVal sender As Object, ByVal e As QuarelorEventsEventArgs)
    Select Case e.GetEventType
      Case QuarelorEventType.ADD_USER
        For Each n As KeyValuePair(Of String, SyncUser) In e.GetEventUsers
          Try
            _GlobalData.AddUser(n.Key, n.Value)
          Catch ex As Exception
            ' have to do the try catch so that we can always save our settings on the next call
          End Try
        Next

      Case QuarelorEventType.UPDATE_USER
        Dim usr As SyncUser
        Dim newUser As SyncUser
        ' This needs to succeed, wo we should just let everything die if we can't update the record
        ' to succeed, we need to override everything but internal sync status info
        For Each n As KeyValuePair(Of String, SyncUser) In e.GetEventUsers
          usr = Nothing
          _GlobalData.GetUserByID(n.Key, usr)

          newUser = n.Value

          usr.ADAccount = newUser.ADAccount
          usr.ADPassword = newUser.ADPassword
          usr.Disabled = newUser.Disabled
          usr.Email = newUser.Email
          usr.IsAdmin = newUser.IsAdmin
          usr.Notify = newUser.Notify
          usr.VMExtension = newUser.VMExtension
          usr.VMPassword = newUser.VMPassword

          newUser = Nothing

          _GlobalData.UpdateUserByID(n.Key, usr)
        Next

      Case QuarelorEventType.DELETE_USER
        ' This needs to succeed, wo we should just let everything die if we can't delete a record
        ' Still, up to this point we have been mostly ignoring checking to see 
        ' if the user exists, so we'll just throw this in with the rest of the callstack
        For Each n As KeyValuePair(Of String, SyncUser) In e.GetEventUsers
          _GlobalData.RemoveUserByID(n.Key)
        Next

      Case QuarelorEventType.UPDATE_SETTINGS
        _GlobalData.SetGlobalSettings(e.getSettings())

      Case Else
        ' the message must always be implemented one of the cases above, else we do nothing

    End Select

    ' This makes sure that if the changes are genuine they'll be saved to disk so that the
    ' changes aren't lost on shutdown, but if they are duplicates or don't change anything
    ' no big deal; they'll be better next time
    _GlobalData.SaveSettings()
  End Sub

  Public Function getSyncUsers() As Dictionary(Of String, SyncUser)
    Dim users As Dictionary(Of String, SyncUser) = Nothing
    _GlobalData.GetUserDictionary(users)
    Return users
  End Function

  ' This function determines whether a user would be valid before posting to the service
  Public Function WouldUserBeValid(ByVal newUser As SyncUser) As WUBV_RESPONSE
    ' No big security issues here.  If the NBX disconnects, new users isn't important.  Also, 
    ' no big deal if we cannot connect to the NBX at all, or the NBX has machine/internet problems.
    ' Fail fast, when the service handles this properly it will provide response about why it failed
    ' and the API can handle somekind of "ERROR" handle case.

    ' Do the NBX
    Dim gs As GlobalSettings = Nothing
    _GlobalData.GetGlobalSettings(gs)
    Dim NBX As New Telnet(gs.NBXAddress, 143, False)
    If NBX.isConnected = False Then
      Return WUBV_RESPONSE.WUBV_RESPONSE_NBX_ERROR
    End If

    ' Because we don't wait for anything, the password won't show in any logs we maintain.
    NBX.QuickSend("ready" & vbCrLf, "? LOGIN " & newUser.VMExtension & " " & newUser.VMPassword)
    NBX.WaitForAll(750, "")

    If NBX.GetLastResponse.Contains("NO") Then
      NBX.Dispose()
      Return WUBV_RESPONSE.WUBV_RESPONSE_BAD_VM_CREDS
    End If

    If NBX.GetLastResponse.Contains("completed") Then
      NBX.Send("? LOGOUT")
    Else
      NBX.Dispose()
      Return WUBV_RESPONSE.WUBV_RESPONSE_NBX_ERROR
    End If

    Try
      NBX.Dispose()
    Catch
    End Try


    Dim rootDSE As New DirectoryEntry("LDAP://" & gs.DomainName, newUser.ADAccount, newUser.ADPassword)
    Dim ds As New DirectorySearcher(rootDSE)
    ds.SearchScope = DirectoryServices.SearchScope.OneLevel
    Try
      Dim result As SearchResult = ds.FindOne()
      If Not (result Is Nothing) Then
        Return WUBV_RESPONSE.WUBV_RESPONSE_OK
      Else
        Return WUBV_RESPONSE.WUBV_RESPONSE_BAD_AD_CREDS
      End If
    Catch
      ' This may seem weird, but there are times when one get the odd exceptions
      ' but when the AD server comes back up everything is OK again (Invalid handle
      ' exception is the only one I can remember seeing -- but there are others)
      ' Runtime error somewhere should not crash this app.
      Return WUBV_RESPONSE.WUBV_RESPONSE_SYSTEM_ERROR
    End Try
  End Function

  ' This function is only here because we can get rid of it later
  Public Function CheckGlobalSettings(ByVal GS As GlobalSettings) As CGS_RESPONSE
    ' Do the NBX
    Dim NBX As New Telnet(GS.NBXAddress, 143, False)
    If NBX.isConnected = False Then
      Return CGS_RESPONSE.CGS_RESPONSE_CANNOT_CONNECT_TO_NBX
    End If
    Try
      NBX.Dispose()
    Catch
    End Try

    Dim context As DirectoryContext = _
        New DirectoryContext(DirectoryContextType.Domain, GS.DomainName)
    Try
      ' Attempt to retrieve the domain by passing the context for the domain.
      Domain.GetDomain(context)
    Catch
      ' Cannot talk to the GC, if it is not running, so anything
      ' can't connect
      Return CGS_RESPONSE.CGS_RESPONSE_BAD_GC
    End Try

    ' Do OWA
    Try
      Dim myWebClient As New  _
          System.Net.WebClient
      myWebClient.DownloadString("https://" & GS.OwaFQDN & "/exchange")
    Catch e As Exception
      ' this is BAD, the whole OWA site should not work without validating the user...
      ' however, this works just fine for our application
      If e.Message.Contains("401") = False Then
        Return CGS_RESPONSE.CGS_RESPONSE_CANNOT_CONNECT_TO_OWA
      End If
    End Try

    Return CGS_RESPONSE.CGS_RESPONSE_OK
  End Function

  Public Function GetSettings() As GlobalSettings
    Dim gs As GlobalSettings = Nothing
    _GlobalData.GetGlobalSettings(gs)
    Return gs
  End Function

  ' Determine if license has been purchased
  Public Function IsValidLicense(ByVal license As String) As Boolean
    Return _GlobalData.IsValidLicense(license)
  End Function

End Class

End Namespace
