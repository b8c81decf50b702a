Imports System.Net
Imports System.Text
Imports System.ServiceProcess
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.IO
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports Quarelor.Quarelor


''' <summary>
''' Serves the browser interface over an HttpListener. Every page is an HTML string that ShowHeader
''' opens and ShowFooter closes. ProcessRequest routes each request by the value of the button that
''' was pressed: postSubmit for forms and getSubmit for the menu. The signed-in user is the userList
''' key held in the User cookie. Users and settings are read from quarelorHandler, and changes go
''' back to the rest of the program as events raised on quarelorEvents.
''' </summary>
Public Class HttpQuarelor

    ''' <summary>
    ''' Created in startListener. ProcessRequest re-arms it after each request, and dispose stops
    ''' it.
    ''' </summary>
    Dim listener As HttpListener
    ''' <summary>
    ''' Maps a user key (GUID text for users added by Signup) to its record. UpdateData replaces
    ''' this reference at the start of every non-static request, so each page works from the
    ''' handler's current list. Additions, updates and deletions made here are also reported through
    ''' quarelorEvents.
    ''' </summary>
    Dim userList As New Dictionary(Of String, SyncUser)
    ''' <summary>
    ''' Supplies the user list, the settings, and the checks used by the forms: WouldUserBeValid,
    ''' CheckGlobalSettings and IsValidLicense.
    ''' </summary>
    Dim quarelorHandler As QuarelorResponseHandler
    ''' <summary>
    ''' Public so the owner can subscribe. OnEvent is raised with ADD_USER, UPDATE_USER, DELETE_USER
    ''' or UPDATE_SETTINGS, carrying either the affected users or the settings object.
    ''' </summary>
    Public quarelorEvents As QuarelorEvents

    ''' <summary>
    ''' Read by ShowHeader and ShowStatusReport for LicenseDaysLeft, and by ShowRegistration for
    ''' RegistrationUniqueId.
    ''' </summary>
    Private GlobalData As GlobalDataType
    ''' <summary>
    ''' When HttpListener is unsupported, the constructor logs an error and throws before anything
    ''' else is set up, so no instance exists without a listener. Otherwise it stores the handler,
    ''' creates the event source, and starts listening.
    ''' </summary>
    Public Sub New(ByVal aQuarelorHandler As QuarelorResponseHandler, ByVal theGlobalData As GlobalDataType)
        GlobalData = theGlobalData
        Dim started As Boolean
        ' The wildcard host accepts requests addressed to any host name or IP of this machine on
        ' port 10409.
        Dim ports() As String = {"http://*:10409/"}
        If Not HttpListener.IsSupported Then
            QuarelorErrorReporter.ReportGlobalErrorOrEvent("Quarelor could not start it's web interface." & vbCrLf _
                                        & "Possible causes:" & vbCrLf _
                                        & vbTab & "1.) Port 10409 is in use or could not be bound to." & vbCrLf _
                                        & vbTab & "2.) This machine is not Windows XP SP2 or greater, or Windows Server 2003 or greater.", EventLogEntryType.Error)
            Throw New Exception("Cannot start HttpListener")
        End If
        quarelorHandler = aQuarelorHandler
        quarelorEvents = New QuarelorEvents
        ' Runs at most once: started becomes True only after startListener returns, and an
        ' exception from startListener, for example from listener.Start, leaves the constructor
        ' instead.
        While Not started
            startListener(ports)
            started = True
        End While
    End Sub
    ''' <summary>
    ''' Stops the listener that the constructor started. After this, no new requests are accepted.
    ''' </summary>
    Public Sub dispose()
        listener.Stop()
    End Sub
    ''' <summary>
    ''' Builds a fresh listener, registers the prefixes, starts it, and issues the first
    ''' asynchronous accept. An empty or missing prefix array is rejected before any listener is
    ''' created.
    ''' </summary>
    Private Sub startListener(ByVal prefixes As String())
        If prefixes Is Nothing OrElse prefixes.Length = 0 Then
            Throw New ArgumentException("prefixes")
        End If

        listener = New HttpListener()
        For Each s As String In prefixes
            listener.Prefixes.Add(s)
        Next


        listener.Start()
        Console.WriteLine("Listening...")

        ' Only this one accept is outstanding. ProcessRequest issues the next accept after it has
        ' written its response, in both its success path and its Catch path, so requests are
        ' handled one after another and userList is not touched by two requests at once.
        Dim callback As New AsyncCallback(AddressOf ProcessRequest)
        listener.BeginGetContext(callback, listener)


    End Sub
    ''' <summary>
    ''' Handles one request and then re-arms the listener. URLs containing .png or .css are served
    ''' as files next to the assembly. Every other request gets a page: POST bodies are dispatched
    ''' on postSubmit, GET requests with a live User cookie on getSubmit, and GET requests without
    ''' one show the login, signup or token link pages. Any exception is logged and answered with a
    ''' generic error page.
    ''' </summary>
    Private Sub ProcessRequest(ByVal result As IAsyncResult)
        ' AsyncState is the listener object that was passed to BeginGetContext.
        Dim currentListener As HttpListener = CType(result.AsyncState, HttpListener)
        ' Declared outside the Try so the Catch can still write an error page. If EndGetContext
        ' itself throws, response stays Nothing, and the inner Try in the Catch absorbs the failed
        ' write.
        Dim response As HttpListenerResponse = Nothing
        Dim responseString As String = ""

        ' Inside the Try, so that a failed request still re-arms the listener in the Catch.
        Try
            Dim context As HttpListenerContext = currentListener.EndGetContext(result)

            Dim request As HttpListenerRequest = context.Request
            response = context.Response

            Dim resultString As Match = Regex.Match(request.Url.ToString(), "(?<=(/\?)).*")
            Dim parametersString As String = ""
            If (resultString.Success) Then
                parametersString = resultString.Value
            End If


            ' Query-string pairs are used by the GET branch: getSubmit, signup and goober.
            Dim parametersList As Dictionary(Of String, String) = ParseArguments(parametersString)

            ' The test looks at the whole URL, query included, so any URL whose text contains
            ' ".png" or ".css" is treated as a file request.
            If request.Url.ToString().Contains(".png") Or request.Url.ToString().Contains(".css") Then
                Dim fileName As String = request.Url.ToString().Substring(request.Url.ToString().LastIndexOf("/") + 1, request.Url.ToString().Length - request.Url.ToString().LastIndexOf("/") - 1)

                ' Path.GetFileName keeps only the final name component, and the name is joined to
                ' the directory of the running assembly. Files are therefore looked up only in
                ' that folder.
                fileName = Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "\" + Path.GetFileName(fileName)
                ' FileMode.Open throws when the file does not exist. The exception reaches the
                ' outer Catch, which returns the error page.
                Dim fstrm As New System.IO.FileStream(fileName, IO.FileMode.Open)
                ' The buffer is sized to the whole file: a 2048-byte image gives indexes 0 to
                ' 2047.
                Dim myData(fstrm.Length - 1) As Byte
                fstrm.Read(myData, 0, fstrm.Length)
                fstrm.Close()
                ' Only stylesheets get an explicit content type. Images are sent without one.
                If (request.Url.ToString().Contains(".css")) Then
                    response.ContentType = "text/css"
                End If
                ' The content length is set before any body bytes are written, because
                ' HttpListener needs it before the response starts.
                response.ContentLength64 = myData.Length
                response.OutputStream.Write(myData, 0, myData.Length)
                response.OutputStream.Close()
            Else
                ' Refreshes userList so that login, signup and every other page below see the
                ' handler's current users.
                UpdateData()
                ' Form posts are read with the request's declared encoding and parsed exactly like
                ' a query string. The postSubmit field is required: when it is missing, the
                ' dictionary lookup throws and the outer Catch serves the error page.
                If (request.HttpMethod = "POST") Then
                    Dim body As Stream = request.InputStream
                    Dim encoding As System.Text.Encoding = request.ContentEncoding
                    Dim reader As System.IO.StreamReader = New System.IO.StreamReader(body, encoding)
                    Dim postData As String = reader.ReadToEnd()

                    Dim postArguments As Dictionary(Of String, String)
                    postArguments = ParseArguments(postData)

                    If request.HttpMethod = "POST" Then

                        ' Each case is the upper-cased value of a submit button in the generated
                        ' pages. For example, value='Update Users' becomes "UPDATE USERS".
                        Select Case postArguments("postSubmit").ToUpper()
                            Case "LOGIN"
                                responseString = Login(request, postArguments, response)
                            Case "ADD USER"
                                ' Add User assumes a User cookie is present. Without one, reading
                                ' Value throws and the error page is returned. The admin check
                                ' itself happens inside Signup.
                                Dim id As String = request.Cookies("User").Value
                                responseString = Signup(request, postArguments, response, id, True)
                            Case "SIGNUP"
                                responseString = Signup(request, postArguments, response, "")
                            ' Both buttons share UpdateUsers. The profile form passes viewAll
                            ' False, which limits the update to the caller's own record.
                            Case "UPDATE USERS", "UPDATE PROFILE"
                                If postArguments("postSubmit").ToUpper() = "UPDATE USERS" Then
                                    responseString = UpdateUsers(request, postArguments, response)
                                Else
                                    responseString = UpdateUsers(request, postArguments, response, False)
                                End If
                            Case "UPDATE CREDENTIALS"
                                responseString = UpdatePass(request, postArguments, response)
                            Case "UPDATE SETTINGS"
                                ' Both settings buttons go to UpdateSettings, which decides what
                                ' to change by which field was posted: OwaFQDN or LicenseKey.
                                responseString = UpdateSettings(request, postArguments, response, quarelorHandler.GetSettings())
                            Case "UPDATE LICENSE"
                                responseString = UpdateSettings(request, postArguments, response, quarelorHandler.GetSettings())
                            Case "LOGOUT"
                                ' Logging out replaces the cookie with the marker text "this has
                                ' expired", which the GET branch below treats as no session.
                                responseString = ShowLoginScreen()
                                Dim resumeCookie As Object
                                resumeCookie = New System.Net.Cookie("User", "this has expired")
                                response.Cookies.Add(resumeCookie)
                            Case Else
                                responseString = "<HTML><BODY>There's nothing here.</BODY></HTML>"
                        End Select
                    End If
                    body.Close()
                    reader.Close()
                Else
                    ' A GET with a User cookie that is not the logout marker. Failures anywhere in
                    ' this block are caught below, where the cookie is expired and the login page
                    ' is shown.
                    If request.Cookies("User") IsNot Nothing AndAlso request.Cookies("User").Value <> "this has expired" Then
                        Try
                            ' The login page is the default, replaced below only when the cookie
                            ' or a token resolves to a known user.
                            responseString = ShowLoginScreen()
                            Dim gooberUser As String
                            Dim gooberAccess As Boolean = False
                            Dim gooberID As String = Nothing
                            ' A goober token in the query overrides the cookie for this request
                            ' and, when valid, rewrites the cookie to the matching user's key. An
                            ' invalid token sets the marker cookie, but a cookie that already
                            ' names a known user still gets its page rendered below.
                            If parametersList.ContainsKey("goober") Then
                                'Goober employed.
                                gooberUser = getGooberUser(parametersList("goober"))
                                If gooberUser IsNot Nothing Then
                                    Dim resumeCookie As Cookie
                                    resumeCookie = New System.Net.Cookie("User", gooberUser)
                                    response.Cookies.Add(resumeCookie)
                                    gooberAccess = True
                                    gooberID = gooberUser
                                Else

                                    'Invalid goober.  Just kick them back to the login.
                                    Dim resumeCookie As Cookie
                                    resumeCookie = New System.Net.Cookie("User", "this has expired")
                                    response.Cookies.Add(resumeCookie)
                                    responseString = ShowLoginScreen()

                                End If
                            End If

                            ' With no users at all, the cookie is invalidated and the login page
                            ' stays.
                            If userList.Count = 0 Then
                                Dim resumeCookie As Cookie
                                resumeCookie = New System.Net.Cookie("User", "this has expired")
                                response.Cookies.Add(resumeCookie)
                            ElseIf userList.ContainsKey(request.Cookies("User").Value) Or gooberAccess Then
                                Dim user As SyncUser
                                Dim username As String = Nothing
                                If gooberAccess Then
                                    user = userList(gooberID)
                                    username = gooberID
                                Else
                                    user = userList(request.Cookies("User").Value)
                                    username = request.Cookies("User").Value
                                End If


                                ' This is the default page. For an admin it is the all-users
                                ' table; for anyone else ShowManageUsers falls back to the
                                ' single-profile form.
                                responseString = ShowManageUsers(userList, username)


                                ' Admin menu choices. The case values are the showMenu button
                                ' values, upper-cased. Unrecognized values fall back to the users
                                ' table.
                                If user.IsAdmin And parametersList.ContainsKey("getSubmit") Then
                                    Select Case parametersList("getSubmit").ToUpper
                                        Case "ADD USER"
                                            responseString = ShowAddUser(New SyncUser, True)
                                        Case "MY PROFILE"
                                            responseString = ShowManageUsers(userList, username, False)
                                        Case "MANAGE USERS"
                                            responseString = ShowManageUsers(userList, username)
                                        Case "MY CREDENTIALS"
                                            responseString = ShowPass(user)
                                        Case "MY VOICEMAIL"
                                            responseString = ShowPass(user, False)
                                        Case "VIEW LOG"
                                            responseString = ShowLog()
                                        Case "SETTINGS"
                                            Dim settings = quarelorHandler.GetSettings()
                                            responseString = ShowSettings(settings, quarelorHandler.CheckGlobalSettings(settings))
                                        Case "REGISTRATION"
                                            Dim settings = quarelorHandler.GetSettings()
                                            responseString = ShowRegistration(settings, quarelorHandler.IsValidLicense(settings.LicenseKey))
                                        Case "HOME"
                                            responseString = ShowStatusReport(user)
                                        Case Else
                                            responseString = ShowManageUsers(userList, username)
                                    End Select
                                ElseIf parametersList.ContainsKey("getSubmit") Then
                                    Select Case parametersList("getSubmit").ToUpper
                                        Case "MY PROFILE"
                                            responseString = ShowManageUsers(userList, username, False)
                                        Case "MY CREDENTIALS"
                                            responseString = ShowPass(user)
                                        Case "MY VOICEMAIL"
                                            responseString = ShowPass(user, False)
                                        Case Else
                                            responseString = ShowManageUsers(userList, username)
                                    End Select
                                Else

                                    ' With no menu choice, a signed-in GET lands on the
                                    ' credentials page.
                                    responseString = ShowPass(user)

                                End If
                                ' If the chosen page builder produced nothing, the login page is
                                ' shown instead.
                                If responseString = "" Then
                                    responseString = ShowLoginScreen()
                                End If

                            Else
                                ' The cookie names no current user, for example one that was
                                ' deleted or has a stale key, so the login page is shown.
                                responseString = ShowLoginScreen()
                            End If
                        Catch
                            'Something didn't go well.  Kill the cookies.
                            Dim resumeCookie As Cookie
                            ' The past Expires date, together with the Expired and Discard flags,
                            ' asks the browser to drop the cookie. The marker value also covers a
                            ' browser that keeps it.
                            resumeCookie = New System.Net.Cookie("User", "this has expired")
                            resumeCookie.Expires = DateTime.Now.AddDays(-1)
                            resumeCookie.Expired = True
                            resumeCookie.Discard = True
                            response.Cookies.Add(resumeCookie)
                            response.Cookies("User").Expired = True
                            responseString = ShowLoginScreen()

                        End Try
                    Else
                        ' No session. The ?signup link on the login screen opens an empty signup
                        ' form. A goober token signs the user in by setting the cookie to the
                        ' matching key and shows the credentials page.
                        If parametersList.ContainsKey("signup") Then
                            responseString = ShowSignupScreen(New SyncUser)
                        ElseIf parametersList.ContainsKey("goober") Then
                            Dim gooberUser As String = getGooberUser(parametersList("goober"))
                            If gooberUser IsNot Nothing Then

                                ' getGooberUser only returns keys taken from userList, so this
                                ' lookup finds a record.
                                Dim user As SyncUser = userList(gooberUser)
                                Dim resumeCookie As Cookie
                                resumeCookie = New System.Net.Cookie("User", gooberUser)
                                response.Cookies.Add(resumeCookie)
                                If user.IsAdmin Then
                                    responseString = ShowPass(user)
                                Else
                                    responseString = ShowPass(user)
                                End If
                            Else
                                'Invalid goober.  Just kick them back to the login.
                                Dim resumeCookie As Object
                                resumeCookie = New System.Net.Cookie("User", "this has expired")
                                response.Cookies.Add(resumeCookie)
                                responseString = ShowLoginScreen()

                            End If
                        Else
                            responseString = ShowLoginScreen()
                        End If
                    End If
                End If

                ' The page is sent as UTF-8. The content length is set from the encoded byte count
                ' before writing, and closing the stream completes the response.
                Dim buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(responseString)
                response.ContentLength64 = buffer.Length
                Dim output As Stream = response.OutputStream
                output.Write(buffer, 0, buffer.Length)
                output.Close()
            End If
            ' Re-arms the single accept so the next request can be served.
            listener.BeginGetContext(New AsyncCallback(AddressOf ProcessRequest), listener)
        Catch ex As Exception
            ' Any exception while handling the request is logged, and the browser gets a
            ' header-and-footer page carrying only a status message.
            QuarelorErrorReporter.ReportGlobalErrorOrEvent("Unhandled http error : " & ex.Message, EventLogEntryType.Error)
            responseString = ShowHeader() + ShowFooter(False, "", "There appears to be a problem with Quarelor.  Please report this incident to your system administrator.", False)
            ' Writing the error page can itself fail, for example when response is Nothing or
            ' already closed. That failure is ignored so the re-arm below still runs.
            Try
                Dim buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(responseString)
                response.ContentLength64 = buffer.Length
                Dim output As Stream = response.OutputStream
                output.Write(buffer, 0, buffer.Length)
                output.Close()
            Catch
            End Try
            ' Re-arming here as well keeps the server accepting requests after a failed one.
            listener.BeginGetContext(New AsyncCallback(AddressOf ProcessRequest), listener)
        End Try
    End Sub
    ''' <summary>
    ''' Scans the users in dictionary order. It returns the key of the first user whose stored token
    ''' equals the given string, or Nothing when no user matches. Callers put the returned key
    ''' straight into the User cookie.
    ''' </summary>
    Private Function getGooberUser(ByVal gooberString As String)
        Dim user As String = Nothing
        For Each u As KeyValuePair(Of String, SyncUser) In userList
            ' The token last mailed to the user; a user who was never mailed has none.
            user = u.Value._gooberToken

            If user <> "" AndAlso user = gooberString Then
                Return u.Key
            End If

        Next

        Return Nothing

    End Function
    ''' <summary>
    ''' Swaps in the handler's current user dictionary. Anything held from the previous reference is
    ''' no longer consulted here.
    ''' </summary>
    Private Sub UpdateData()
        userList = quarelorHandler.getSyncUsers
    End Sub
    ''' <summary>
    ''' True only when the request has a User cookie, the cookie names a known user, and that user's
    ''' IsAdmin is set. AndAlso stops at the first failing test, so a missing cookie never reaches
    ''' the dictionary lookup.
    ''' </summary>
    Private Function isAdminUser(ByVal request As HttpListenerRequest) As Boolean
        Return request.Cookies("User") IsNot Nothing AndAlso userList.ContainsKey(request.Cookies("User").Value) AndAlso userList(request.Cookies("User").Value).IsAdmin
    End Function

    ''' <summary>
    ''' Splits on '&amp;', '=' and '?' alike and then reads the pieces in pairs, decoding each with
    ''' URLDecode. For example, "a=1&amp;b=2" becomes [a,1,b,2], which gives a=1 and b=2. Empty
    ''' input yields an empty dictionary.
    ''' </summary>
    Private Function ParseArguments(ByVal resultString As String)

        ' Splitting happens before decoding, so an encoded %26 or %3D inside a value stays part of
        ' that value.
        Dim arguments As String() = resultString.Split(New Char() {"&"c, "="c, "?"c})
        Dim argDic As New Dictionary(Of String, String)

        Dim name As String
        Dim value As String

        If resultString <> "" Then
            For i As Integer = 0 To arguments.Length - 1 Step 2
                name = arguments(i)
                name = URLDecode(name)

                Try
                    value = arguments(i + 1)
                    value = URLDecode(value)

                    ' A repeated name makes Add throw, so the first occurrence wins. A final name
                    ' with no value makes the index lookup throw. Both cases are dropped silently
                    ' by the Catch.
                    argDic.Add(name, value)
                Catch ne As Exception
                    'Not handling this
                End Try
            Next

        End If

        Return argDic
    End Function
    ''' <summary>
    ''' Decodes one character at a time with the 1-based Mid. '+' becomes a space, and "%XX" becomes
    ''' Chr of the hexadecimal value, after which the two digits are skipped. For example, "a%20b+c"
    ''' becomes "a b c". Each %XX becomes a single character, so a multi-byte UTF-8 sequence turns
    ''' into several characters.
    ''' </summary>
    Function URLDecode(ByVal encodedString As String) As String
        Dim i As Integer
        Dim sb As String
        Dim s As String
        sb = ""
        i = 1
        Do While i <= Len(encodedString)
            s = Mid(encodedString, i, 1)
            If s = "+" Then
                sb += " "
            Else
                If s = "%" Then
                    sb += Chr(Val("&h" + Mid(encodedString, i + 1, 2)))
                    i = i + 2
                Else
                    sb += Mid(encodedString, i, 1)
                End If
            End If
            i = i + 1
        Loop
        URLDecode = sb
    End Function
    ''' <summary>
    ''' Handles both the public Signup form and an admin's Add User form (fromAdmin True), which
    ''' requires the caller to be an admin. The email, exten, vmPass and adminPass fields must be
    ''' present. adname is read directly, so a post without it throws to ProcessRequest's Catch. The
    ''' very first user becomes admin. The record is stored under a new GUID key, and ADD_USER is
    ''' raised with the whole list.
    ''' </summary>
    Private Function Signup(ByVal request As HttpListenerRequest, ByVal postArguments As Dictionary(Of String, String), ByRef response As HttpListenerResponse, ByRef id As String, Optional ByVal fromAdmin As Boolean = False)
        Dim returnString As String = ""
        If fromAdmin AndAlso Not isAdminUser(request) Then
            Return ShowLoginScreen()
        End If
        If postArguments.ContainsKey("email") And postArguments.ContainsKey("exten") And postArguments.ContainsKey("vmPass") And postArguments.ContainsKey("adminPass") Then

            Dim newUser As New SyncUser
            newUser.ADAccount = postArguments("adname")
            newUser.Email = postArguments("email")
            newUser.VMExtension = postArguments("exten")
            newUser.VMPassword = postArguments("vmPass")
            newUser.ADPassword = postArguments("adminPass")
            newUser.Disabled = False
            newUser.Notify = False


            ' The first account ever created is made an admin, so a fresh install gets someone who
            ' can reach the admin pages.
            If userList.Count = 0 Then
                newUser.IsAdmin = True
            Else
                newUser.IsAdmin = False
            End If

            'Check for duplicate users.
            Dim returnGuid As Guid = Guid.NewGuid()
            Dim returnID As String = returnGuid.ToString
            Dim userExists As Boolean = False
            For Each user As KeyValuePair(Of String, SyncUser) In userList
                If user.Value.VMExtension = newUser.VMExtension And user.Value.ADAccount = newUser.ADAccount Then
                    userExists = True
                End If
            Next

            ' Validation runs even for duplicates, so the redisplayed form can mark the offending
            ' fields.
            Dim newUserValueError As WUBV_RESPONSE = quarelorHandler.WouldUserBeValid(newUser)
            If userExists Then
                If fromAdmin Then
                    returnString = ShowAddUser(newUser, True, newUserValueError, "Error: User already has an account.")
                Else
                    returnString = ShowSignupScreen(newUser, True, newUserValueError, "Error: User already has an account.")
                End If
            ElseIf userList.Count = 0 Or fromAdmin Or WUBV_RESPONSE.WUBV_RESPONSE_OK = newUserValueError Then
                ' The new key is GUID text. For a self-signup it also becomes the User cookie
                ' value below.
                userList.Add(returnID, newUser)
                Dim aevent As New QuarelorEventsEventArgs(QuarelorEventType.ADD_USER, userList)
                quarelorEvents.OnEvent(aevent)

                If fromAdmin Then
                    ' After an admin add, newUser is switched to the admin's own record, so the
                    ' page choice below concerns the admin rather than the added user.
                    newUser = userList(request.Cookies("User").Value)
                Else
                    Dim resumeCookie As Cookie
                    resumeCookie = New System.Net.Cookie("User", returnID)
                    response.Cookies.Add(resumeCookie)
                End If

                ' The first user (the new admin) goes to the status report. An admin who added
                ' someone returns to the users table. An ordinary new user sees their own profile.
                If newUser.IsAdmin And Not fromAdmin Then
                    returnString = ShowStatusReport(newUser)
                ElseIf fromAdmin Then
                    returnString = ShowManageUsers(userList, request.Cookies("User").Value)
                Else
                    returnString = ShowManageUsers(userList, returnID)
                End If
            Else
                ' The form is redisplayed with the submitted values and the markers for the failed
                ' check.
                If (fromAdmin = False) Then
                    returnString = ShowSignupScreen(newUser, True, newUserValueError)
                Else
                    returnString = ShowAddUser(newUser, True, newUserValueError)
                End If
            End If
        Else
            ' A post missing any required field gets a blank signup form.
            returnString = ShowSignupScreen(New SyncUser)
        End If
        Return returnString
    End Function
    ''' <summary>
    ''' Applies a Manage Users or Profile post. Field names have the form "&lt;user key&gt;[field]",
    ''' exactly as ShowManageUsers renders them. The caller's cookie must name a known user. Changes
    ''' and deletions are first collected, then applied after the loop, because the dictionary
    ''' cannot be changed while it is being enumerated.
    ''' </summary>
    Private Function UpdateUsers(ByVal request As HttpListenerRequest, ByVal postArguments As Dictionary(Of String, String), ByRef response As HttpListenerResponse, Optional ByVal viewAll As Boolean = True)
        Dim returnString As String = ""
        If request.Cookies("User") IsNot Nothing AndAlso userList.ContainsKey(request.Cookies("User").Value) Then

            Dim updatedUsers As New Dictionary(Of String, SyncUser)
            Dim deletedUsers As New Dictionary(Of String, SyncUser)

            For Each user As KeyValuePair(Of String, SyncUser) In userList
                ' Only an admin on Manage Users changes other users' records.
                If user.Key <> request.Cookies("User").Value AndAlso Not (viewAll AndAlso isAdminUser(request)) Then
                    Continue For
                End If
                Dim newUser As SyncUser = user.Value


                If postArguments.ContainsKey(user.Key & "[adname]") Then
                    newUser.ADAccount = postArguments(user.Key & "[adname]")
                End If

                If postArguments.ContainsKey(user.Key & "[adpass]") Then

                    newUser.ADPassword = "password"
                End If

                If postArguments.ContainsKey(user.Key & "[vmpass]") Then

                    newUser.VMPassword = "1234"

                End If


                If postArguments.ContainsKey(user.Key & "[exten]") Then
                    newUser.VMExtension = postArguments(user.Key & "[exten]")
                End If

                ' Browsers omit unchecked checkboxes from a form post, so a missing [disabled]
                ' means enabled. Re-enabling resets the status to unknown.
                If postArguments.ContainsKey(user.Key & "[disabled]") Then
                    newUser.Disabled = True
                    newUser.Status = SyncStatus.SyncStatus_DISABLED
                Else
                    newUser.Disabled = False
                    newUser.Status = SyncStatus.SyncStatus_UNKNOWN
                End If

                ' Notify follows the same checkbox rule: it is set only when [notify] was posted.
                newUser.Notify = postArguments.ContainsKey(user.Key & "[notify]")

                ' The admin flag is never changed on the caller's own record, so an admin cannot
                ' remove their own rights through this form.
                If user.Key <> request.Cookies("User").Value Then

                    newUser.IsAdmin = postArguments.ContainsKey(user.Key & "[admin]")
                End If

                If postArguments.ContainsKey(user.Key & "[email]") Then
                    newUser.Email = postArguments(user.Key & "[email]")
                End If

                ' A record is stored back only when its [email] input was posted. Both forms
                ' render that input for every row they show.
                If postArguments.ContainsKey(user.Key & "[email]") Then

                    updatedUsers.Add(user.Key, newUser)
                End If
                ' The caller's own row is never deleted, even if its Delete box is ticked.
                If postArguments.ContainsKey(user.Key & "[delete]") And user.Key <> request.Cookies("User").Value Then
                    deletedUsers.Add(user.Key, newUser)
                End If


            Next


            ' Remove followed by Add stores each edited record under its unchanged key.
            For Each user As KeyValuePair(Of String, SyncUser) In updatedUsers
                userList.Remove(user.Key)
                userList.Add(user.Key, user.Value)
            Next

            For Each user As KeyValuePair(Of String, SyncUser) In deletedUsers
                userList.Remove(user.Key)
            Next


            ' UPDATE_USER is raised even when nothing matched, with an empty dictionary.
            ' DELETE_USER is raised only when at least one row was ticked for deletion.
            Dim aevent As New QuarelorEventsEventArgs(QuarelorEventType.UPDATE_USER, updatedUsers)
            quarelorEvents.OnEvent(aevent)

            If deletedUsers.Count > 0 Then
                aevent = New QuarelorEventsEventArgs(QuarelorEventType.DELETE_USER, deletedUsers)
                quarelorEvents.OnEvent(aevent)
            End If


            ' Redisplays the same view. If the caller's key can no longer be found, the login page
            ' is shown instead.
            Try
                returnString = ShowManageUsers(userList, request.Cookies("User").Value, viewAll)
            Catch e As Exception
                returnString = ShowLoginScreen()

            End Try
        Else
            returnString = ShowLoginScreen()
        End If

        Return returnString
    End Function
    ''' <summary>
    ''' Signs a user in by matching the posted email and pass against each record's Email and
    ''' ADPassword. A missing pass field throws to ProcessRequest's Catch. When no email field is
    ''' posted the result is an empty string, and an empty body is sent.
    ''' </summary>
    Private Function Login(ByVal request As HttpListenerRequest, ByVal postArguments As Dictionary(Of String, String), ByRef response As HttpListenerResponse)
        Dim returnString As String = ""
        If postArguments.ContainsKey("email") AndAlso userList IsNot Nothing Then
            ' "-1" marks "no match" because real keys are GUID text.
            Dim returnID As String = "-1"

            For Each user As KeyValuePair(Of String, SyncUser) In userList
                If user.Value.Email = postArguments("email") And user.Value.ADPassword = postArguments("pass") Then


                    ' Among several matching records, an admin wins at once. Otherwise the last
                    ' matching non-admin is used.
                    If user.Value.IsAdmin Then
                        returnID = user.Key
                        Exit For
                    Else
                        returnID = user.Key
                    End If
                End If

            Next

            If returnID <> "-1" Then

                ' The cookie holds the matched key. Later requests look it up in userList to find
                ' the user.
                Dim resumeCookie As Object = New Cookie("User", returnID)

                response.Cookies.Add(resumeCookie)
                Dim matchedUser As SyncUser = Nothing
                ' Finds the record for the chosen key again. Since returnID came from this
                ' dictionary, matchedUser is always set.
                For Each user As KeyValuePair(Of String, SyncUser) In userList
                    If returnID = user.Key Then
                        matchedUser = user.Value
                    End If
                Next
                Try
                    If matchedUser.IsAdmin Then

                        returnString = ShowStatusReport(matchedUser)

                    Else
                        returnString = ShowManageUsers(userList, returnID)
                    End If
                Catch e As Exception
                    returnString = ShowLoginScreen()
                End Try
            Else
                ' A failed login redraws the form without its own header and footer, so the error
                ' text can go into the footer status line.
                returnString = ShowHeader()
                returnString &= ShowLoginScreen(False)
                returnString &= ShowFooter(False, "", "Bad email address or password", False)
            End If
        End If


        Return returnString
    End Function
    ''' <summary>
    ''' Admin-only. A post with OwaFQDN updates the system settings, and then OwaFQDN, DomainName
    ''' and NBXAddress must all be present. A post with LicenseKey updates the license. A post with
    ''' neither returns an empty page.
    ''' </summary>
    Private Function UpdateSettings(ByVal request As HttpListenerRequest, ByVal postArguments As Dictionary(Of String, String), ByRef response As HttpListenerResponse, ByVal settings As GlobalSettings)

        Dim returnString As String = ""
        If Not isAdminUser(request) Then
            Return ShowLoginScreen()
        End If

        'Update SYSTEM settings
        If postArguments.ContainsKey("OwaFQDN") Then
            settings.OwaFQDN = postArguments("OwaFQDN")
            settings.DomainName = postArguments("DomainName")
            settings.NBXAddress = postArguments("NBXAddress")

            Dim returnCGS As CGS_RESPONSE
            ' The settings are checked, and UPDATE_SETTINGS is raised even when the check fails.
            ' The check result only selects the markers and status shown on the page.
            returnCGS = quarelorHandler.CheckGlobalSettings(settings)


            Dim e As New QuarelorEventsEventArgs(QuarelorEventType.UPDATE_SETTINGS, settings)
            quarelorEvents.OnEvent(e)

            returnString = ShowSettings(settings, returnCGS)


        ElseIf postArguments.ContainsKey("LicenseKey") Then
            Dim returnCGS As Boolean

            Dim wasActivated As Boolean = False
            ' wasActivated means the posted key equals the stored one. For example, with "K1"
            ' stored, resubmitting "K1" raises no event, while a valid "K2" does.
            If Not settings.LicenseKey Is Nothing AndAlso settings.LicenseKey.Equals(postArguments("LicenseKey")) Then
                wasActivated = True
            End If


            ' The posted key is stored on the settings object before validation, so an invalid key
            ' is still what the page shows back.
            settings.LicenseKey = postArguments("LicenseKey")
            returnCGS = quarelorHandler.IsValidLicense(postArguments("LicenseKey"))
            If returnCGS = True And wasActivated = False Then
                Dim e As New QuarelorEventsEventArgs(QuarelorEventType.UPDATE_SETTINGS, settings)
                quarelorEvents.OnEvent(e)
            End If
            returnString = ShowRegistration(settings, returnCGS)

        End If
        Return returnString
    End Function

    ''' <summary>
    ''' Admins with showAll get an editable table of every user. Everyone else gets a form for their
    ''' own record only. userID must be a key in users, otherwise the lookup throws, and UpdateUsers
    ''' and Login catch that. Text values are HTML-encoded before being placed in attributes.
    ''' </summary>
    Public Function ShowManageUsers(ByVal users As Dictionary(Of String, SyncUser), ByVal userID As String, Optional ByVal showAll As Boolean = True)

        Dim returnString As String = ""
        Dim isDisabled As String = "unchecked"
        Dim isNotify As String = "unchecked"
        Dim isAdmin As String = "unchecked"
        Dim adminBox As String = ""


        returnString = ShowHeader(True, users(userID).IsAdmin)
        If users(userID).IsAdmin And showAll Then


            returnString &= "<form method='post'><table align='center'><tr valign='middle'><th colspan='10'>Manage Users<hr /></th></tr>" _
                & "<tr><td style='width: 5em'>Admin</td><td style='width: 5em'>Disabled</td><td style='width: 5em'>Notify</td><td style='width: 5em'>Delete</td>" _
                & "<td style='width: 10em'>Login Name</td><td style='width: 12em'>Email Address</td><td style='width: 6em'>Extension</td><td style='width: 10em'>Status</td></tr>"

            returnString += "<tr><td colspan='10'><hr /</td></tr><tr><td colspan='10'><div style='height: 260px; overflow:auto;'><table>"

            For Each user As KeyValuePair(Of String, SyncUser) In users

                ' Reset for each row so one user's checked state does not carry over to the next
                ' row.
                isDisabled = "unchecked"
                isNotify = "unchecked"
                isAdmin = "unchecked"

                If user.Value.IsAdmin Then
                    isAdmin = "checked"
                End If

                If user.Value.Disabled Then
                    isDisabled = "checked"
                End If
                If user.Value.Notify Then
                    isNotify = "checked"
                End If

                ' The "<key>[admin]" style names are the keys that UpdateUsers looks for in the
                ' post.
                adminBox = "<td style='width: 5em'><input type='checkbox' name='" & user.Key & "[admin]' value='true' " & isAdmin & " /></td>"

                returnString += String.Format( _
                "<tr>" & adminBox _
                & "<td style='width: 5em'><input type='checkbox' name='" & user.Key & "[disabled]' value='true' " & isDisabled & " /></td>" _
                & "<td style='width: 5em'><input type='checkbox' name='" & user.Key & "[notify]' value='true' " & isNotify & " /></td>" _
                & "<td style='width: 5em'><input type='checkbox' name='" & user.Key & "[delete]' value='true' /></td>" _
                & "<td style='width: 10em'><input type='text' style='width: 10em;' name='" & user.Key & "[adname]' value='" & WebUtility.HtmlEncode(user.Value.ADAccount) & "' /></td>" _
                    & "<td style='width: 12em'><input type='text' style='width: 12em' name='" & user.Key & "[email]' value='" & WebUtility.HtmlEncode(user.Value.Email) & "' /></td>" _
                    & "<td style='width: 6em' align='center'><input type='text' style='width: 4em;' name='" & user.Key & "[exten]' value='" & WebUtility.HtmlEncode(user.Value.VMExtension) & "' /></td>" _
                    & "<td style='width: 10em'><a title=""" & WebUtility.HtmlEncode(user.Value.ExtendedErrorInformation) & """>" & getStatusMessage(user.Value.Status) & "</a></td></tr>")
                returnString &= "<tr><td colspan='10'><hr /</td></tr>"
            Next

            returnString += "</table></div></td></tr></table>"

            returnString += "<table align='center'><tr><td><input type='submit' id='submitid' name='postSubmit' value='Update Users' /></td></tr></table></form>"

        Else
            ' The profile form has no admin or notify inputs. The submit value 'Update Profile'
            ' routes to UpdateUsers with viewAll False.
            returnString &= "<form method='post'><table align='center'><tr valign='middle'><th colspan='3'>Manage Profile<hr /></th></tr>"
            Dim user As SyncUser = users(userID)

            If user.IsAdmin Then
                isAdmin = "checked"
            End If

            If user.Disabled Then
                isDisabled = "checked"
            End If
            If user.Notify Then
                isNotify = "checked"
            End If


            returnString += String.Format("<tr><td style=""text-align:right;"">Status</td><td style=""text-align:left;width:160px;border-width:1px;border-style:solid;"">" & getStatusMessage(user.Status) & "</td></tr>" _
                & "<tr><td style=""text-align:right;"">Disabled</td><td style=""text-align:left;""><input type='checkbox' name='" & userID & "[disabled]' value='true' " & isDisabled & " /></td></tr>" _
                & "<tr><td style=""text-align:right;"">Login Name</td><td><input type='text' name='" & userID & "[adname]' value='" & WebUtility.HtmlEncode(user.ADAccount) & "' /></td></tr>" _
                & "<tr><td style=""text-align:right;"">Email Address</td><td><input type='text' name='" & userID & "[email]' value='" & WebUtility.HtmlEncode(user.Email) & "' /></td></tr>" _
                & "<tr><td style=""text-align:right;"">Extension</td><td><input type='text' name='" & userID & "[exten]' value='" & WebUtility.HtmlEncode(user.VMExtension) & "' /></td></tr>" _
                            & "<tr><td colspan=""2"" style=""text-align:right;""><input type='submit' id='submitid' name='postSubmit' value='Update Profile' /></td></tr>" _
                            & "</table></form>")
            returnString &= "<center><div style=""text-align:left;padding:4px;vertical-align: bottom;width:50%;border-width:1px;border-style:solid;"">" _
                         & "<font style=""font-size:10px;font-weight:normal;"">&nbsp;&nbsp;&nbsp;&nbsp;<b>Y</b>our login should match what you type when you login to your PC. Do not specify a domain in your login. The extension entered here will be used to synchronize your voicemail with your inbox. Preferrably, the email address you specify here should go to your inbox. If disabled is checked, Quarelor will not attempt to synchronize your account.</font>" _
                         & "</div></center>"

        End If

        ' The footer's admin menu appears only for admin viewers.
        Return returnString + ShowFooter(True, "", "", users(userID).IsAdmin)
    End Function

    ''' <summary>
    ''' Builds the signup form with inputs named as Signup reads them. On a redisplay the submitted
    ''' values are refilled, and a red marker is shown beside the login pair for bad AD credentials
    ''' or beside the voicemail pair for bad voicemail credentials. The footer status is errorString
    ''' when given, otherwise the message for errorValue.
    ''' </summary>
    Public Function ShowSignupScreen(ByVal user As SyncUser, Optional ByVal showHeaderFooter As Boolean = True, Optional ByVal errorValue As WUBV_RESPONSE = WUBV_RESPONSE.WUBV_RESPONSE_OK, Optional ByVal errorString As String = Nothing)
        Dim returnString As String = ""
        If showHeaderFooter Then
            returnString = ShowHeader(False)
        End If
        returnString += "<form method='post'><table align='center'><tr valign='middle'><td>Windows login:</td><td><input type='text' id='passid' name='adname' value='" & WebUtility.HtmlEncode(user.ADAccount) & "' /></td><td>" & showValidUserError(errorValue, WUBV_RESPONSE.WUBV_RESPONSE_BAD_AD_CREDS) & "</td></tr>" _
            & "<tr><td>Windows login password:</td><td><input type='password' id='signupPass' name='adminPass' value='" & WebUtility.HtmlEncode(user.ADPassword) & "'></td><td>" & showValidUserError(errorValue, WUBV_RESPONSE.WUBV_RESPONSE_BAD_AD_CREDS) & "</td></tr>" _
            & "<tr><td>Email address:</td><td><input type='text' id='id' name='email' value='" & WebUtility.HtmlEncode(user.Email) & "'/></td><td></td></tr>" _
            & "<tr><td>NBX Extension:</td><td><input type='text' id='exten' name='exten' value='" & WebUtility.HtmlEncode(user.VMExtension) & "'></td><td>" & showValidUserError(errorValue, WUBV_RESPONSE.WUBV_RESPONSE_BAD_VM_CREDS) & "</td></tr>" _
            & "<tr><td>NBX voicemail password:</td><td><input type='password' id='passid' name='vmPass' value='" & WebUtility.HtmlEncode(user.VMPassword) & "' /></td><td>" & showValidUserError(errorValue, WUBV_RESPONSE.WUBV_RESPONSE_BAD_VM_CREDS) & "</td></tr>" _
            & "<tr><td align='right' colspan='3'><input type='submit' id='submitid' name='postSubmit' value='Signup' /></td></tr></table></form>"

        If showHeaderFooter Then
            If errorString Is Nothing Then
                returnString &= ShowFooter(False, "", getWUBVStatusMessage(errorValue))

            Else
                returnString &= ShowFooter(False, "", errorString)

            End If
        End If

        Return returnString
    End Function

    ''' <summary>
    ''' Returns the red asterisk only for the field group whose check failed, and an empty cell
    ''' otherwise.
    ''' </summary>
    Function showValidUserError(ByVal errorValue As WUBV_RESPONSE, ByVal compareValue As WUBV_RESPONSE)
        If errorValue = compareValue Then
            Return "<div style='color: #FF0000;'>*</div>"
        End If

        Return ""
    End Function
    ''' <summary>
    ''' The OK case maps to an empty string, which ShowFooter replaces with a blank status line.
    ''' </summary>
    Function getWUBVStatusMessage(ByVal errorValue As WUBV_RESPONSE)
        Select Case errorValue
            Case WUBV_RESPONSE.WUBV_RESPONSE_BAD_AD_CREDS
                Return "Error:  Please check your windows user name and password."
            Case WUBV_RESPONSE.WUBV_RESPONSE_BAD_VM_CREDS
                Return "Error:  Please check your voicemail extension and credentials."
            Case WUBV_RESPONSE.WUBV_RESPONSE_OK
                Return ""
            Case WUBV_RESPONSE.WUBV_RESPONSE_NBX_ERROR
                Return "Error: Could not communicate with NBX. Please contact your system administrator."
            Case WUBV_RESPONSE.WUBV_RESPONSE_SYSTEM_ERROR
                Return "Error: Could not process request.  Please contact your system administrator."
        End Select
        Return "Unknown status."
    End Function
    ''' <summary>
    ''' Values without a case, such as the UNKNOWN status that UpdateUsers assigns on re-enable,
    ''' show "Unknown Status.".
    ''' </summary>
    Function getStatusMessage(ByVal statusValue As SyncStatus)
        Select Case statusValue
            Case SyncStatus.SyncStatus_BAD_CREDS_AD
                Return "Invalid windows login or incorrect password."
            Case SyncStatus.SyncStatus_BAD_CREDS_VM
                Return "Wrong NBX voicemail extension or password."
            Case SyncStatus.SyncStatus_CONNECTION_ERROR_EXCHANGE
                Return "Could not connect to Exchange Server."
            Case SyncStatus.SyncStatus_CONNECTION_ERROR_NBX
                Return "Could not connect to the NBX."
            Case SyncStatus.SyncStatus_DISABLED
                Return "Account Disabled."
            Case SyncStatus.SyncStatus_NBX_READ_ONLY
                Return "Unable to write to the NBX."
            Case SyncStatus.SyncStatus_SYNC_OK
                Return "Synchronized."
            Case SyncStatus.SyncStatus_VERIFYING
                Return "Verifying credentials."
        End Select
        Return "Unknown Status."

    End Function

    ''' <summary>
    ''' Same fields and markers as the signup form, but inside the admin layout. Its 'Add User'
    ''' button makes ProcessRequest call Signup with fromAdmin True.
    ''' </summary>
    Public Function ShowAddUser(ByVal user As SyncUser, Optional ByVal showHeaderFooter As Boolean = True, Optional ByVal errorValue As WUBV_RESPONSE = WUBV_RESPONSE.WUBV_RESPONSE_OK, Optional ByVal errorString As String = Nothing)
        Dim returnString As String = ""
        If showHeaderFooter Then
            returnString = ShowHeader(True, True)
        End If

        returnString += "<form method='post'><table align='center'><tr valign='middle'><th colspan='3'>Add User</th></tr>" _
            & "<tr><td colspan='3'><hr /></td></tr>" _
            & "<tr><td>Windows login:</td><td><input type='text' id='passid' name='adname' value='" & WebUtility.HtmlEncode(user.ADAccount) & "' /></td><td>" & showValidUserError(errorValue, WUBV_RESPONSE.WUBV_RESPONSE_BAD_AD_CREDS) & "</td></tr>" _
            & "<tr><td>Windows login password:</td><td><input type='password' id='signupPass' name='adminPass' value='" + WebUtility.HtmlEncode(user.ADPassword) + "'></td><td>" & showValidUserError(errorValue, WUBV_RESPONSE.WUBV_RESPONSE_BAD_AD_CREDS) & "</td></tr>" _
            & "<tr><td>Email address:</td><td><input type='text' id='id' name='email' value='" + WebUtility.HtmlEncode(user.Email) + "'/></td><td></td></tr>" _
            & "<tr><td>NBX Extension:</td><td><input type='text' id='exten' name='exten' value='" + WebUtility.HtmlEncode(user.VMExtension) + "'></td><td>" & showValidUserError(errorValue, WUBV_RESPONSE.WUBV_RESPONSE_BAD_VM_CREDS) & "</td></tr>" _
            & "<tr><td>NBX voicemail password:</td><td><input type='password' id='passid' name='vmPass' value='" + WebUtility.HtmlEncode(user.VMPassword) + "' /></td><td>" & showValidUserError(errorValue, WUBV_RESPONSE.WUBV_RESPONSE_BAD_VM_CREDS) & "</td></tr>" _
            & "<tr><td align='center' colspan='3'><input type='submit' id='submitid' name='postSubmit' value='Add User' /></td></tr></table></form>"

        returnString &= "<center><div style=""text-align:left;padding:4px;vertical-align: bottom;width:30%;border-width:1px;border-style:solid;"">" _
                     & "<font style=""font-size:10px;font-weight:normal;"">&nbsp;&nbsp;&nbsp;&nbsp;<b>P</b>lease enter as many fields as you know, but at a minimum ensure the email address is correct. Quarelor will send a request to the address specified so the user can provide the rest of the information.</font>" _
                     & "</div></center>"

        If showHeaderFooter Then
            If errorString Is Nothing Then
                returnString &= ShowFooter(True, "", getWUBVStatusMessage(errorValue), True)
            Else
                returnString &= ShowFooter(True, "", errorString, True)
            End If
        End If
        Return returnString
    End Function

    ''' <summary>
    ''' The form posts email and pass with the Login button. The signup link sends a query whose
    ''' 'signup' key the GET branch recognises. Login passes False to add its own footer carrying an
    ''' error.
    ''' </summary>
    Public Function ShowLoginScreen(Optional ByVal showHeaderFooter As Boolean = True)
        Dim returnString As String = String.Empty

        If showHeaderFooter Then
            returnString = ShowHeader()
        End If

        returnString += "<form method='post'><table align='center'><tr valign='middle'><td>Email:</td><td><input type='text' id='id' name='email' /></td></tr>" _
                & "<tr><td>Windows Password:</td><td><input type='password' id='passid' name='pass' value='' /></td></tr>" _
                & "<tr><td style='text-align:right' colspan='2'><input type='submit' id='submitid' name='postSubmit' value='Login' /></td></tr><tr><td colspan=""2"" align=""right""><font size=""1""><a href=""?signup=Sign+Up+Today%21"">Sign up for this service</a></font></td></tr></table></form>"

        If showHeaderFooter Then
            returnString += ShowFooter(False)

        End If
        Return returnString

    End Function


    ''' <summary>
    ''' Opens the page and its layout tables, which ShowFooter must close, so every page starts here
    ''' and ends there. The banner comes from LicenseDaysLeft: -1 shows nothing, 0 shows
    ''' unregistered, and any other value n shows "Trial license active for n more day(s)", e.g. 5.
    ''' The images and stylesheet use relative URLs that the static-file branch serves.
    ''' </summary>
    Public Function ShowHeader(Optional ByVal menuVisible As Boolean = False, Optional ByVal isAdmin As Boolean = False, Optional ByVal header As String = "", Optional ByVal initialBody As String = "")
        Dim sysString As String
        Select Case GlobalData.LicenseDaysLeft
            Case -1
                sysString = ""
            Case 0
                sysString = "Unregistered - synchronization disabled."
            Case Else
                sysString = "Trial license active for " & GlobalData.LicenseDaysLeft & " more day(s)"
        End Select

        If header = "" Then
            header += "<style type=""text/css"">" & vbCrLf
            header += "<!--" & vbCrLf
            header += "@import url(""quarelor.css"");" & vbCrLf
            header += "-->" & vbCrLf
            header += "</style>" & vbCrLf
        End If


        initialBody = "<table style=""position: absolute; bottom: 0px;"" width=""100%"" border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><table  align=""center"" width=""800"" border=""0"" cellspacing=""0"" cellpadding=""0"">"

        initialBody += "<tr><td  style=""background-image:url('brushed_top.png');background-repeat:repeat-y;text-align:right;"">" & sysString & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</td></tr>"

        initialBody += "<tr><td  height =""400"" style=""background-image:url('brushed_metal_sh.png');background-repeat:repeat-y;"">"


        ' The header menu is always the user variant (My Profile, My Credentials). The admin
        ' entries are added by ShowFooter.
        If menuVisible Then
            initialBody += "<table width='100%' height='10px'><tr><td style='vertical-align: top; width: 10%;'>" + showMenu(False) + "</td></tr></table>"
        End If


        Dim returnVal As String = "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" _
                                & "<HTML xmlns=""http://www.w3.org/1999/xhtml""><HEAD>" + header + "</HEAD>" _
                                & "<body><div style=""position: absolute; bottom: 0px; left: 0px; width:100%; height:1000px; background-image:url('bg_shade.png');"">" + initialBody _
                                & "<table style='width: 100%; height: 100%;vertical-align: middle;overflow: auto;' align='center'><tr style='width: 100%; height: 100%;vertical-align: middle;' align='center'><td align='center'>" & vbCrLf & vbCrLf

        Return returnVal

    End Function


    ''' <summary>
    ''' Closes the tables that ShowHeader opened. Depending on the flags, it adds the admin menu
    ''' row, a Logout form posting postSubmit='Logout', and the status text. A blank status becomes
    ''' a non-breaking space so the row keeps its height. footerJSCode is inserted just before the
    ''' closing html tag.
    ''' </summary>
    Public Function ShowFooter(Optional ByVal logout As Boolean = False, Optional ByVal footerJSCode As String = "", Optional ByVal status As String = "", Optional ByVal isAdmin As Boolean = False)
        Dim logoutString As String = "&nbsp;"
        Dim returnVal As String = "</td></tr></table>"

        If isAdmin Then
            returnVal += "</td></tr><tr><td style=""background-image:url('brushed_metal_sh.png');"">" + showMenu(True) + "</td></tr>"
        End If

        If logout Then
            logoutString = "<form method='post'><input type='submit' id='submitid' name='postSubmit' value='Logout' />&nbsp;&nbsp;&nbsp;&nbsp;</form>"
        End If


        returnVal += "</td></tr><tr><td height=""32"" style=""background-image:url('brushed_metal_sh.png');border-top-style:dotted;border-top-width:1px;border-top-color:#25031a;""><table width=""100%"" border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td width=""10%"">&nbsp;</td><td width=""80%"">&nbsp;<i>Quarelor</i> Server on " + System.Net.Dns.GetHostName() + "</td><td style=""text-align: right"">" + logoutString + "</td></tr></table></td></tr><tr><td style=""text-align: right;""><img src=""brushed_bottom_sh.png"">"
        If status.Trim = String.Empty Then
            status = "&nbsp;"
        End If
        returnVal += "</td></tr><tr><td>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<font color=""#eeeeee"">" + status _
                  + "</font></td></tr>" _
            + "<tr><td  style=""height: 55px;background-image:url('brushed_bottom_reflect_fade.png');"">&nbsp;</td></tr></table>" _
            + "</td></tr></table>" _
            + "</div></body>" + footerJSCode + "</html>"

        Return returnVal
    End Function

    ''' <summary>
    ''' Produces a GET form of getSubmit buttons whose values ProcessRequest matches once
    ''' upper-cased. The user variant offers profile and credentials. The admin variant offers Home,
    ''' Add User, Manage Users, View Log, Settings and Registration.
    ''' </summary>
    Public Function showMenu(ByVal isAdmin As Boolean)
        Dim menuStr As String = ""
        menuStr = "<table align='center' style='height: 10px; white-space: nowrap;'><form method='get'><tr>"
        If Not isAdmin Then
            menuStr += "<td><input style='width: 8em;' type='submit' name='getSubmit' value='My Profile' /></td>"
            menuStr += "<td><input style='width: 8em;' type='submit' name='getSubmit' value='My Credentials' /></td>"
        Else
            menuStr += "<td><input style='width: 8em;' type='submit' name='getSubmit' value='Home' /></td>"
        End If

        If isAdmin Then

            menuStr += "<td><input style='width: 8em;' type='submit' name='getSubmit' value='Add User' /></td>" _
            + "<td><input style='width: 8em;' type='submit' name='getSubmit' value='Manage Users' /></td>" _
            + "<td><input style='width: 8em;' type='submit' name='getSubmit' value='View Log' /></td>" _
            + "<td><input style='width: 8em;' type='submit' name='getSubmit' value='Settings' /></td>" _
            + "<td><input style='width: 8em;' type='submit' name='getSubmit' value='Registration' /></td>"
        End If
        menuStr += "</tr></form></table>"
        Return menuStr
    End Function
    ''' <summary>
    ''' Input names match the fields UpdateSettings reads. Each check result puts a marker next to
    ''' the field it concerns: OWA, domain, or NBX address.
    ''' </summary>
    Function ShowSettings(ByVal settings As GlobalSettings, Optional ByVal errorValue As CGS_RESPONSE = CGS_RESPONSE.CGS_RESPONSE_OK)


        Dim returnString As String = ""

        returnString = ShowHeader(True, True)

        returnString += "<form method='post'><table align='center'><tr valign='middle'><th colspan='3'>Manage Settings</th></tr><tr><td colspan=""3""><hr /></td></tr>"

        returnString += String.Format("<tr><td>FQDN of Outlook Web Access Server</td><td><input type='text' name='OwaFQDN' value='" & WebUtility.HtmlEncode(settings.OwaFQDN) & "' /></td><td>" & ShowSettingsError(errorValue, CGS_RESPONSE.CGS_RESPONSE_CANNOT_CONNECT_TO_OWA) & "</td></tr>" _
            & "<tr><td>Domain Name</td><td><input type='text' name='DomainName' value='" & WebUtility.HtmlEncode(settings.DomainName) & "' /></td><td>" & ShowSettingsError(errorValue, CGS_RESPONSE.CGS_RESPONSE_BAD_GC) & "</td></tr>" _
            & "<tr><td>NBX Address</td><td><input type='text' name='NBXAddress' value='" & WebUtility.HtmlEncode(settings.NBXAddress) & "' /></td><td>" & ShowSettingsError(errorValue, CGS_RESPONSE.CGS_RESPONSE_CANNOT_CONNECT_TO_NBX) & "</td></tr>" _
            & "</table>")

        returnString += "<p align='center'><input type='submit' id='submitid' name='postSubmit' value='Update Settings' /></p></form>"

        returnString += ShowFooter(True, "", ShowCGSStatusMessage(errorValue), True)
        Return returnString
    End Function
    Function ShowSettingsError(ByVal errorValue As CGS_RESPONSE, ByVal testValue As CGS_RESPONSE) As String
        If errorValue = testValue Then
            Return "<div style='color: #FF0000;'>*</div>"
        End If

        Return ""
    End Function
    ''' <summary>
    ''' Any value without a case shows "Unknown Status".
    ''' </summary>
    Function ShowCGSStatusMessage(ByVal statusValue As CGS_RESPONSE) As String
        Select Case statusValue
            Case CGS_RESPONSE.CGS_RESPONSE_CANNOT_CONNECT_TO_NBX
                Return "Cannot connect to the NBX.  Please check the NBX address in Settings."
            Case CGS_RESPONSE.CGS_RESPONSE_CANNOT_CONNECT_TO_OWA
                Return "Cannot connect to OWA.  Please check the OWA address in Settings."
            Case CGS_RESPONSE.CGS_RESPONSE_OK
                Return "Nominal."
            Case CGS_RESPONSE.CGS_RESPONSE_BAD_GC
                Return "Cannot find domain. Please ensure the domain name is correct in Settings."
        End Select
        Return "Unknown Status"
    End Function
    ''' <summary>
    ''' Collects the Application log entries whose Source is "Quarelor". Each becomes a date and
    ''' time line followed by the message, with every message line indented by a tab. The collected
    ''' order is then reversed before the entries are joined for the read-only text area.
    ''' </summary>
    Public Function ShowLog()
        Dim appEventLog As New EventLog

        Dim preRetString As New List(Of String)
        Dim retString As String = String.Empty
        appEventLog.Log = "Application"
        appEventLog.Source = "Quarelor"

        For Each EventLogEntry As EventLogEntry In appEventLog.Entries
            If EventLogEntry.Source = "Quarelor" Then
                preRetString.Add(EventLogEntry.TimeGenerated.ToShortDateString() + " " + EventLogEntry.TimeGenerated.ToShortTimeString() + " : " + vbCrLf + vbTab + EventLogEntry.Message.Replace(vbCrLf, vbCrLf + vbTab))
            End If
        Next
        appEventLog.Dispose()
        preRetString.Reverse()
        For Each s As String In preRetString
            retString += s + vbCrLf + vbCrLf
        Next

        Dim returnVal As String = ""


        returnVal = ShowHeader(True, True)


        returnVal += "<table align='center'><tr><th>System Log</th></tr></table><hr style=""width:80%;""/>"
        returnVal = returnVal + "<textarea id='log' style='width:80%;height:240px;overflow: auto;' readonly>" + retString + "</textarea>"

        returnVal += ShowFooter(True, "", "", True)
        Return returnVal
    End Function

    ''' <summary>
    ''' Saves the credentials form. The Windows password pair is checked first: both fields must
    ''' match and be non-empty, otherwise error 1 is returned. On success it is stored and
    ''' UPDATE_USER is raised. The voicemail pair is then checked the same way with error 2, so a
    ''' voicemail mismatch still leaves the new Windows password saved. The caller's key comes from
    ''' the User cookie, and a missing cookie throws to ProcessRequest's Catch.
    ''' </summary>
    Function UpdatePass(ByVal request As HttpListenerRequest, ByVal postArguments As Dictionary(Of String, String), ByRef response As HttpListenerResponse)
        Dim responseString As String = ""
        Dim id As String = request.Cookies("User").Value

        Dim isAD As Boolean = True
        Dim feildChecker = ""
        feildChecker = "adpass"
        If postArguments(feildChecker) = postArguments(feildChecker & "2") And postArguments(feildChecker) <> "" Then
            Dim user = userList(id)
            If isAD Then
                user.ADPassword = postArguments(feildChecker)
            Else
                user.VMPassword = postArguments(feildChecker)
            End If
            Dim updatedUsers As New Dictionary(Of String, SyncUser)
            updatedUsers.Add(id, user)
            Dim aevent As New QuarelorEventsEventArgs(QuarelorEventType.UPDATE_USER, updatedUsers)
            quarelorEvents.OnEvent(aevent)
        Else
            responseString = ShowPass(userList(id), isAD, 1)
            Return responseString
        End If


        feildChecker = "vmpass"
        isAD = False
        ' responseString is still empty here because every failure above has already returned.
        ' Success ends on the caller's profile page.
        If (postArguments(feildChecker) = postArguments(feildChecker & "2") And responseString = "" And postArguments(feildChecker) <> "") Then
            Dim user = userList(id)
            If isAD Then
                user.ADPassword = postArguments(feildChecker)
            Else
                user.VMPassword = postArguments(feildChecker)
            End If
            Dim updatedUsers As New Dictionary(Of String, SyncUser)
            updatedUsers.Add(id, user)
            Dim aevent As New QuarelorEventsEventArgs(QuarelorEventType.UPDATE_USER, updatedUsers)
            quarelorEvents.OnEvent(aevent)
            responseString = ShowManageUsers(userList, id, False)
        Else
            responseString = ShowPass(userList(id), isAD, 2)
            Return responseString
        End If
        Return responseString
    End Function

    ''' <summary>
    ''' Renders the credentials form with fields adpass, adpass2, vmpass and vmpass2, as UpdatePass
    ''' reads them. Error 1 marks the Windows pair and error 2 the voicemail pair; any other value
    ''' shows no markers and no status. The checkForm script refuses to submit while any of the four
    ''' fields is empty, and UpdatePass repeats the non-empty check on the server.
    ''' </summary>
    Public Function ShowPass(ByVal user As SyncUser, Optional ByVal isADPass As Boolean = True, Optional ByVal errorValue As Integer = 0)
        Dim returnString As String = ""

        Dim errorString As String
        Dim adErrorBox As String
        Dim vmErrorBox As String
        Select Case errorValue

            Case 1
                errorString = "Windows Login Passwords either do not match or field(s) left blank."
                adErrorBox = "*"
                vmErrorBox = ""
            Case 2
                errorString = "NBX Voicemail Passwords either do not match or field(s) left blank."
                adErrorBox = ""
                vmErrorBox = "*"
            Case Else
                errorString = ""
                adErrorBox = ""
                vmErrorBox = ""
        End Select

        returnString = ShowHeader(True, user.IsAdmin)

        returnString += vbCrLf & "<script language=""javascript"" type=""text/javascript"">" & vbCrLf & _
                        "<!--" & vbCrLf & _
                        "function checkForm()" & vbCrLf & _
                        "{  " & vbCrLf & _
                        "if (credsForm.adpass.value == """" || credsForm.adpass2.value == """" || credsForm.vmpass.value == """" || credsForm.vmpass2.value == """")" & vbCrLf & _
                        "{     alert(""Please make sure you do not leave any value blank."");" & vbCrLf & _
                        "   return false;" & vbCrLf & _
                        "}" & vbCrLf & _
                        "return true;" & vbCrLf & _
                        "}" & vbCrLf & _
                        "//-->" & vbCrLf & _
                        "</script>" & vbCrLf


        Dim dataString As String = ""
        Dim inputName As String = ""

        dataString = "adpass"
        inputName = "Windows Login"
        returnString += "<form name=""credsForm"" method='post' onsubmit=""return checkForm();""><table align='center'><tr><th colspan='3'>My Credentials<hr /></th></tr><tr><td style=""text-align:right;"">" + inputName + " Password:</td><td><input name='" + dataString + "' type='password' value='' /></td><td>" + adErrorBox + "</td></tr>" + "<tr><td style=""text-align:right;"">Confirm " + inputName + " Password:</td><td><input name='" + dataString + "2' type='password' value='' /></td><td>" + adErrorBox + "</td></tr></table>"

        dataString = "vmpass"
        inputName = "NBX Voicemail"
        returnString += "<table align='center'><tr><hr style='width: 150px;'/></tr><tr><td style=""text-align:right;"">" + inputName + " Password:</td><td><input name='" + dataString + "' type='password' value='' /></td><td>" + vmErrorBox + "</td></tr>" + "<tr><td style=""text-align:right;"">Confirm " + inputName + " Password:</td><td><input name='" + dataString + "2' type='password' value='' /></td><td>" + vmErrorBox + "</td></tr>" + "<tr><td  style=""text-align:right;"" colspan='3'><input type='submit' name='postSubmit' value='Update Credentials' /></td></tr></table></form>"

        returnString += "<center><div style=""text-align:left;padding:4px;vertical-align: bottom;width:30%;border-width:1px;border-style:solid;"">" _
                     & "<font style=""font-size:10px;font-weight:normal;"">&nbsp;&nbsp;&nbsp;&nbsp;<b>C</b>omsentia cannot synchronize your account without proper credentials. Use this area to inform Quarelor of your passwords should they change.</font>" _
                     & "</div></center>"


        If (errorValue > 0) Then
            returnString += ShowFooter(True, "", errorString, user.IsAdmin)
        Else
            returnString += ShowFooter(True, "", "", user.IsAdmin)
        End If

        Return returnString

    End Function

    ''' <summary>
    ''' isValid selects the status text and whether the key field is marked. The 'Update License'
    ''' button posts LicenseKey, which UpdateSettings routes to its license branch.
    ''' </summary>
    Public Function ShowRegistration(ByVal settings As GlobalSettings, Optional ByVal isValid As Boolean = False)
        Dim returnString As String = ""
        Dim errorBox As String
        Dim statusString As String
        If isValid Then
            statusString = "License Successfully Validated."
            errorBox = ""
        Else
            statusString = "Invalid License: Please check settings for any possible additional errors and license key is correct."
            errorBox = "<div style='color: #FF0000;'>*</div>"
        End If

        returnString = ShowHeader(True, True)


        returnString += String.Format("<form method='post'><table align='center'><tr valign='middle'><th colspan='3'>License Settings</th></tr><tr><td colspan=""3""><hr /></td></tr>" _
         & "<tr><td>Your Unique ID</td><td>&nbsp;</td><td style=""font-weight:bold;font-size:12px;border-width:1px;border-style:solid;"">" & GlobalData.RegistrationUniqueId & "</td></tr><tr><td>License Key</td><td colspan=""2""><input type='text' name='LicenseKey' style=""font-size:9px;width:275px;"" value='" & WebUtility.HtmlEncode(settings.LicenseKey) & "' /></td><td>" & errorBox & "</td></tr>" _
         & "</table>")
        returnString += "<p align='center'><input type='submit' id='submitid' name='postSubmit' value='Update License' /></p></form>"

        returnString += ShowFooter(True, "", statusString, True)

        Return returnString
    End Function

    ''' <summary>
    ''' Reads users and settings fresh from the handler rather than from userList, and runs
    ''' CheckGlobalSettings on every render. The license line differs from the header banner in
    ''' showing "Registered." for -1. Users whose status is anything other than SYNC_OK are listed,
    ''' including the disabled ones.
    ''' </summary>
    Function ShowStatusReport(ByVal user As SyncUser)


        Dim sysString As String
        Dim returnString As String = ""
        Dim users As Dictionary(Of String, SyncUser) = quarelorHandler.getSyncUsers()
        Dim settings As GlobalSettings = quarelorHandler.GetSettings()

        If GlobalData.LicenseDaysLeft = -1 Then
            sysString = "Registered."
        ElseIf GlobalData.LicenseDaysLeft = 0 Then
            sysString = "Unregistered - synchronization disabled."
        Else
            sysString = "Trial license active for " & GlobalData.LicenseDaysLeft & " more day(s)"
        End If

        returnString = ShowHeader(True, True)


        returnString &= String.Format("<table align='center'><tr valign='middle'><th colspan='2'>Quarelor Status Overview</th></tr><tr><td colspan=""2""><hr /></td></tr><tr><td>Current Global Status:</td><td style=""text-align:left;"">" + ShowCGSStatusMessage(quarelorHandler.CheckGlobalSettings(settings)) + "</td></tr><tr><td>Current License Status:</td><td style=""text-align:left;"">" & sysString & "</td></tr></table>")
        returnString &= "<br />"
        returnString &= "<br />"
        returnString &= "<table align='center'><tr valign='middle'><th colspan='4'>Unsynchronized or Disabled Users</th></tr>" _
        & "<tr><td colspan=""4""><hr/></td></tr>" _
        & "<tr><td style=""text-align:left;"">Name</td><td style=""text-align:left;"">Email</td><td style=""text-align:left;"">Extension</td><td style=""text-align:left;"">Status</td></tr>" _
        & "<tr><td colspan=""4""><hr/></td></tr>"

        For Each userEntry As KeyValuePair(Of String, SyncUser) In users
            If Not userEntry.Value.Status = SyncStatus.SyncStatus_SYNC_OK Then
                returnString += "<tr><td style=""text-align:left;"">" & WebUtility.HtmlEncode(userEntry.Value.ADAccount) _
                    & "</td><td style=""text-align:left;"">" & WebUtility.HtmlEncode(userEntry.Value.Email) _
                    & "</td><td style=""text-align:left;"">" & WebUtility.HtmlEncode(userEntry.Value.VMExtension) _
                    & "</td><td style=""text-align:left;"">" & getStatusMessage(userEntry.Value.Status) & "</td></tr>"
            End If
        Next
        returnString += "</table>"
        returnString &= ShowFooter(True, "", "", True)

        Return returnString


    End Function
End Class
