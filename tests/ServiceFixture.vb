Imports System.Reflection

''' <summary>
''' Starts one QuarelorService through its own OnStart (settings, web UI on port 10409, worker
''' thread) for the tests that share it, and stops it through OnStop.
''' </summary>
Public Class ServiceFixture
    Implements IDisposable

    Public ReadOnly Service As New QuarelorService

    Public Sub New()
        File.Delete(SettingsPath)
        Invoke("OnStart", New Object() {New String() {}})
    End Sub

    Public Shared ReadOnly Property SettingsPath() As String
        Get
            Return Path.Combine(Path.GetDirectoryName(GetType(QuarelorService).Assembly.Location), "Settings")
        End Get
    End Property

    Public Sub Invoke(ByVal name As String, ByVal args() As Object)
        GetType(QuarelorService).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Service, args)
    End Sub

    ''' <summary>Removes every user and setting, so each test starts from an empty service.</summary>
    Public Sub Reset()
        Service.GlobalData.SetGlobalSettings(New GlobalSettings)
        Dim users As Dictionary(Of String, SyncUser) = Nothing
        Service.GlobalData.GetUserDictionary(users)
        For Each id As String In users.Keys
            Service.GlobalData.RemoveUserByID(id)
        Next
    End Sub

    ''' <summary>Empties the service and signs up its first user, the admin alice, in a new browser.</summary>
    Public Function ResetWithAdmin() As Browser
        Reset()
        Dim admin As New Browser
        admin.Post("adname=alice&adminPass=alicepw&email=alice%40example.com&exten=101&vmPass=1234&postSubmit=Signup")
        Return admin
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Invoke("OnStop", New Object() {})
    End Sub
End Class

<CollectionDefinition("service")>
Public Class ServiceCollection
    Implements ICollectionFixture(Of ServiceFixture)
End Class

''' <summary>
''' A browser's requests to the web UI: GET or form POST, with the "User" cookie it was given.
''' </summary>
Public Class Browser
    Public Cookie As String = ""

    Public Function [Get](ByVal query As String) As String
        Return Send(query, Nothing)
    End Function

    Public Function Post(ByVal form As String) As String
        Return Send("", form)
    End Function

    Private Function Send(ByVal query As String, ByVal form As String) As String
        Dim request As HttpWebRequest = WebRequest.Create("http://localhost:10409/" & query)
        If Cookie <> "" Then request.Headers.Add("Cookie", "User=" & Cookie)
        If form IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Using body As New StreamWriter(request.GetRequestStream())
                body.Write(form)
            End Using
        End If
        Using response As HttpWebResponse = request.GetResponse()
            Dim setCookie As String = response.Headers("Set-Cookie")
            If setCookie IsNot Nothing Then
                Cookie = Text.RegularExpressions.Regex.Match(setCookie, "User=([^;,]*)").Groups(1).Value
            End If
            Using reader As New StreamReader(response.GetResponseStream())
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function
End Class
