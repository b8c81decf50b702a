Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class Telnet
    Implements IDisposable

    ' Define private variables for internal use.
    Private endpoint As IPEndPoint                 ' Host/port combo of host.
    Private tcpClient As TcpClient                 ' Actual TCP/IP connection to host.
    Private tcpStream As NetworkStream             ' Stream for reading and writing to host.
    Private thePort As Integer                     ' The port to use to communicate with the host.
    Private theServerString As String              ' The name or IP address of the host.
    Private doEcho As Boolean                      ' Echo against the telnet spec?
    Private connectionTimeout As Integer           ' Approximately how many seconds to wait for something to happen.
    Private useEnter As Boolean                    ' Append a carriage return to input strings?
    Private goDebug As Boolean                     ' Send debug strings to the console.
    Private timedOut As Boolean                    ' A WaitFor event has timed out - used to tell other functions not to pause.
    Private valid As Boolean                       ' The class has been properly initialized.
    Private lastResponse As String                 ' used to store the response from quickwaits etc so that GetLastResponse is accurate
    Private doProgress As Boolean                  ' whether to fire an event when waiting for a match and a new character is received

    ' Special characters
    ' IAC changes the meaning of other special characters and introduces the telnet commands.
    Private Const tlntIAC As Byte = 255

    ' Some commands refer to the state of who's doing what.
    Private Const tlntDO As Byte = 253
    Private Const tlntWILL As Byte = 251
    Private Const tlntWONT As Byte = 252

    Private Const tlntAUTHENTICATION As Byte = 37

    ' Suppress GoAhead.
    Private Const tlntSGA As Byte = 3

    ' ECHO tells one side to print all received characters back to the sender so that
    ' the sender can see which characters were received at the other end.
    Private Const tlntECHO As Byte = 1

    Private Const tlntXDISPLOC As Byte = 37

    ' End of subnegotiation
    Private Const tlntSE As Byte = 240

    ''' <summary>
    ''' Implements the progress event.
    ''' </summary>
    ''' <param name="downloaded">How many bytes have been downloaded so far. A negative number indicates end-of-page.</param>
    Public Event progress(ByVal downloaded As Long)


    ''' <summary>
    ''' Disconnects from the server (if necesary) and releases resources.
    ''' </summary>
    ''' 
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' valid is cleared first, so every other member becomes a no-op after Dispose and a second
        ' Dispose does nothing. Close(1000) allows up to 1000 ms for pending data to be sent.
        If valid Then
            valid = False
            tcpStream.Close(1000)
            tcpClient.Close()
        End If
    End Sub


    ''' <summary>
    ''' Initailizes a connection based on the server name/address and port number. Default port is 23.
    ''' </summary>
    ''' <param name="server">The name or IP address of the server.</param>
    ''' <param name="port">The port to use for communication. Default port is 23.</param>
    ''' <remarks>
    ''' Connects to the server straight away. If the server name is empty or the 
    ''' connection fails, the class stays invalid.
    ''' </remarks>
    Public Sub New(ByVal server As String, Optional ByVal port As Integer = 23, Optional ByVal doDebug As Boolean = False)

        ' The class is invalid until we can prove otherwise
        valid = False

        ' We have not timed out (yet).
        timedOut = False

        ' Put plausibe values in for defaults
        Me.Timeout = 15

        thePort = port
        theServerString = server
        doEcho = False

        ' By Default, we append a carriage return when transmitting back to the server.
        useEnter = True

        ' Sending back progress events while WaitFor is happening is turned off for now.
        ' Call CaptureProgress = True to turn it on, then look for the progress event.
        doProgress = False

        ' set debug state
        goDebug = doDebug

        ' if the server name is an empty string then don't bother connecting as it will take a long time to fail
        ' Trim(" ") strips spaces only, so a name made only of tabs still attempts a connection. A
        ' server of Nothing throws here rather than leaving the class invalid.
        If server.Trim(" ") = "" Then
            valid = False
            Exit Sub
        End If

        ' establish the telnet connection
        Try
            ' On any failure tcpClient and tcpStream stay Nothing, and valid stays False. Every
            ' member checks valid before touching them.
            tcpClient = New TcpClient(server, port)
        Catch ex As Exception
            ' the connection failed, so the class stays invalid
            Exit Sub
        End Try

        ' assign the stream
        tcpStream = tcpClient.GetStream()
        ' 120000 ms is two minutes, and it bounds the blocking Read in WaitForAll. readch only
        ' reads after DataAvailable, so this timeout does not govern it.
        tcpStream.ReadTimeout = 120000

        ' and we get this far OK we are valid
        valid = True

    End Sub


    ''' <summary>
    ''' Subroutine used to attempt to meet the "expected" capabilities of a host by telnet.
    ''' </summary>
    ''' <remarks>
    ''' The theory for how I go about working these out is that a "DO" means the other side
    ''' asks if we have the ability to do something, a "WILL" means the other side claims it
    ''' has the ability to do something. "DONT" and "WONT" are the opposite. We have a choice
    ''' in how we respond. We can choose to act (through DO, DONT, WILL or WONT). Typically
    ''' we "DO" things we can do, and all other commands signify things we have chosen NOT to 
    ''' do so that the other end knows our capabilities (including choices) and can avoid 
    ''' requesting our help with them.
    ''' </remarks>
    Private Sub Negotiate()

        ' don't do anything if the connectio is not valid
        If Not valid Then Exit Sub

        ' Read the second character
        Dim theSecondChar As Byte = Asc(readch)

        ' If the response is the end of a subnegotiation then we are done.
        If theSecondChar = tlntSE Then Exit Sub 'RFC854 note says this is allowed, but apparently there are telnet servers that do this

        ' Otherwise get the third character and 
        Dim theThirdChar As Byte = Asc(readch)

        ' Each byte after IAC comes from readch, which yields Chr(0) for a byte that has not
        ' arrived yet. A sequence split across packets is therefore read with zeros in place of
        ' the missing bytes. Str puts a leading space before each number.
        debugPrint(Str(theSecondChar) & " " & Str(theThirdChar) & vbCrLf)

        ' This is a list of known items.
        Select Case theThirdChar

            Case 0 ' binary
                If theSecondChar = tlntWILL Then
                    debugPrint("IAC DONT BINARY" & vbCrLf)
                    ' Byte 254 is DONT, which declines an option the server offered with WILL.
                    ' WONT is used instead when the server sent DO.
                    sendstr(Chr(tlntIAC) & Chr(254) & "" & Chr(0))
                ElseIf theSecondChar = tlntDO Then
                    debugPrint("IAC WONT BINARY" & vbCrLf)
                    sendstr(Chr(tlntIAC) & Chr(tlntWONT) & "" & Chr(0))
                    doEcho = False
                End If
                ' Every listed option ends in Exit Sub, so the fallback below only answers
                ' options not in this list. A verb that no branch inside a case handles gets no
                ' reply at all.
                Exit Sub

            Case tlntECHO
                If theSecondChar = tlntWILL Then
                    debugPrint("IAC DONT ECHO" & vbCrLf)
                    sendstr(Chr(tlntIAC) & Chr(254) & "" & Chr(tlntECHO))
                ElseIf theSecondChar = tlntWONT Then
                    sendstr(Chr(tlntIAC) & Chr(254) & "" & Chr(tlntECHO))
                    doEcho = True
                ElseIf theSecondChar = tlntDO Then
                    sendstr(Chr(tlntIAC) & Chr(tlntWILL) & "" & Chr(tlntECHO))
                    doEcho = False
                End If
                Exit Sub

            ' DO SGA is sent whatever verb came with the option.
            Case tlntSGA
                debugPrint("IAC DO SGA")
                sendstr(Chr(tlntIAC) & Chr(tlntDO) & "" & Chr(tlntSGA))
                Exit Sub

            Case 32 ' terminal speed
                debugPrint("IAC WONT TERMSPEED")
                ' " " is Chr(32), "#" is Chr(35) and "!" is Chr(33). These three replies are
                ' therefore IAC WONT followed by the option number just matched, whatever verb the
                ' server sent.
                sendstr(Chr(tlntIAC) & Chr(tlntWONT) & " ")
                Exit Sub

            Case 35 ' x display location
                debugPrint("IAC WONT XDISPLOC")
                sendstr(Chr(tlntIAC) & Chr(tlntWONT) & "#")
                Exit Sub

            Case 33
                sendstr(Chr(tlntIAC) & Chr(tlntWONT) & "!")
                Exit Sub

            Case 31 ' do we want to do the window size
                ' Byte 254 is DONT, and it is the only verb answered with WONT here. Any other
                ' verb for option 31 gets WILL, followed at once by the window size.
                If theSecondChar = 254 Then
                    debugPrint("IAC WONT NAWS")
                    sendstr(Chr(tlntIAC) & Chr(tlntWONT) & "" & Chr(31))
                Else
                    debugPrint("IAC WILL NAWS SB NAWS 0x00 0x50 0x00 0x19 IAC SE")
                    ' The subnegotiation is IAC SB(250) 31, then width and height as two-byte
                    ' big-endian numbers, closed by IAC SE. For example, 0,80 gives 0*256+80 = 80
                    ' columns and 0,25 gives 25 rows.
                    sendstr(Chr(tlntIAC) & Chr(tlntWILL) & "" & Chr(31) & Chr(tlntIAC) & Chr(250) & "" & Chr(31) & Chr(0) & Chr(80) & Chr(0) & Chr(25) & Chr(tlntIAC) & Chr(tlntSE))
                End If
                Exit Sub

            Case 38 ' encryption
                If theSecondChar = tlntWILL Then
                    debugPrint("IAC DONT ENCRYPT")
                    sendstr(Chr(tlntIAC) & Chr(254) & "" & Chr(38))
                ElseIf theSecondChar = tlntDO Then
                    debugPrint("IAC WONT ENCRYPT")
                    sendstr(Chr(tlntIAC) & Chr(tlntWONT) & "" & Chr(38))
                End If
                Exit Sub

            Case 39 ' do we want to do new environment option
                debugPrint("IAC WONT NEWENVIRON")
                sendstr(Chr(tlntIAC) & Chr(tlntWONT) & "" & Chr(39))
                Exit Sub

            Case 36
                debugPrint("IAC WONT NEWENVIRON")
                sendstr(Chr(tlntIAC) & Chr(tlntWONT) & "" & Chr(36))
                Exit Sub

            Case 24 ' terminal type
                If theSecondChar = tlntDO Then
                    debugPrint("IAC WILL TERMTYPE")
                    sendstr(Chr(tlntIAC) & Chr(tlntWILL) & "" & Chr(24))
                ElseIf theSecondChar = 250 Then
                    ' we have interogated the terminal type
                    ' get the next three characters and ignore them
                    readch()
                    ' The three bytes after the option are consumed so they do not end up in the
                    ' response text. The reply is framed IAC SB 24 ... IAC SE and carries a 0
                    ' byte, then "ANSI".
                    readch()
                    readch()
                    sendstr(Chr(tlntIAC) & Chr(250) & "" & Chr(24) & Chr(0) & "ANSI" & Chr(tlntIAC) & Chr(tlntSE))
                End If
                Exit Sub

            Case tlntAUTHENTICATION
                If theSecondChar = 250 Then
                    ' tell the server that authentication is supported that we do not support
                    debugPrint("IAC SB AUTH NULL")
                    sendstr(Chr(tlntIAC) & Chr(250) & "" & Chr(tlntAUTHENTICATION) & Chr(0) & Chr(0) & Chr(0) & Chr(tlntIAC) & Chr(tlntSE))
                ElseIf theSecondChar = tlntDO Then
                    ' tell the server that authentication is not to be expected
                    debugPrint("IAC WILL AUTH")
                    sendstr(Chr(tlntIAC) & Chr(tlntWILL) & "" & Chr(tlntAUTHENTICATION))
                End If
                Exit Sub

        End Select ' they are telling us to do something we don't know about - 
        ' "WON'T" seems to be a safe answer

        debugPrint("IAC WONT [UNKNOWN] - " & Str(theThirdChar))
        ' An option the server offers with WILL is refused with DONT (254); any other verb gets WONT.
        If theSecondChar = tlntWILL Then
            sendstr(Chr(tlntIAC) & Chr(254) & Chr(theThirdChar))
        Else
            sendstr(Chr(tlntIAC) & Chr(tlntWONT) & Chr(theThirdChar))
        End If

    End Sub


    ''' <summary>
    ''' Used to send a string, represented internally as an array of bytes, to the connected host.
    ''' </summary>
    ''' <param name="theString">The string to send.</param>
    Private Sub sendstr(ByVal theString As String)

        If Not valid Then Exit Sub

        ' Send a string of characters to the remote host.
        ' We are only interested in the low ASCII chars of these.
        ' They are converted from a series of MSB length unicode
        ' chars to a series of MSB length single byte characters

        Dim theBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(theString)
        Dim thePos As Integer

        ' Loop through the characters pick only those which are useful for this
        ' purpose and convert them to single byte characters
        For thePos = 0 To theString.Length - 1
            ' This loop overwrites what the ASCII encoder produced. Encoding.ASCII turns every
            ' char above 127 into '?' (63), which would change IAC (255), DONT (254) and SB (250)
            ' into ordinary text. Each char must map to exactly one byte.
            theBytes(thePos) = Asc(theString.Chars(thePos))
        Next

        ' Send the array to the server
        tcpStream.Write(theBytes, 0, theBytes.Length)

    End Sub


    ''' <summary>
    ''' Send a single character to the other end of the stream.
    ''' </summary>
    ''' <param name="theChar">The character to send.</param>
    Private Sub sendch(ByVal theChar As Char)

        ' don't do anything of the connection is not valid
        If Not valid Then Exit Sub

        ' Send a single character to the remote host.
        Dim theBytes(1) As Byte

        ' Convert and send
        theBytes(0) = Asc(theChar)
        debugPrint(Str(theBytes(0)))

        tcpStream.WriteByte(theBytes(0))

    End Sub


    ''' <summary>
    ''' Read a single character from the stream
    ''' </summary>
    ''' <returns>A value of type Char.</returns>
    Private Function readch() As Char

        ' don't do anything if the connectio is not valid
        If Not valid Then Exit Function

        Dim theBytes(1) As Byte


        If tcpStream.DataAvailable Then

            ' Data is available, so let's read some of it.
            Dim theByte As Integer

            ' Return the character read.
            theByte = tcpStream.ReadByte
            ' ReadByte returns -1 at end of stream. That, a real zero byte, and no data at all all
            ' come back as Chr(0), so callers cannot tell them apart.
            If theByte > 0 Then
                readch = Chr(theByte)
            Else
                readch = Chr(0)
            End If

        Else

            ' No data currently available, so send back a null character.
            readch = Chr(0)

        End If

    End Function


    ''' <summary>
    ''' Print a string to the console.
    ''' </summary>
    ''' <param name="theString">The string to print.</param>
    Private Sub debugPrint(ByVal theString As String)
        If goDebug Then
            Console.Write(theString)
        End If
    End Sub


    ''' <summary>
    ''' Reads all data from the server until no more arrives and, if given, the MustHave text has been seen.
    ''' </summary>
    ''' <param name="delay">Milliseconds to wait for more data after the stream runs dry.</param>
    ''' <param name="MustHave">Text that must appear in the response before reading stops. Ignored when empty.</param>
    ''' <returns>False if reading from the stream failed, otherwise True.</returns>
    Public Function WaitForAll(Optional ByVal delay As Integer = 750, Optional ByVal MustHave As String = "") As Boolean

        ' don't do anything of the connectio is not valid
        If Not valid Then Exit Function

        ' this function will sit and wait, reading all/any data from the tcp stream until a point is reached where another read yields no data
        ' and it is safe to say that the results have all been retrieved.
        ' MustHave - fed by the 'QuickSend' function - the 'must have' caption is watched for in any respoosne that comes back, if it is seen, that
        ' is taken as a good response. This is handy for environments with multiple prompt types or where a command that is sent gives a different
        ' command line prompt in return.
        ' when 'Must Have' is an empty string, then the existence or otherwise of the text in the buffer is ignored.

        ' by testing on WinXP and Linux telnetServers the most reasonable time to wait 
        ' seems to be between 250 and 1000 milliseconds. When setting the delay above
        ' 1000 milliseconds, it gets too slow. Setting it between 250 and 500 gives
        ' the most reliable results.


        ' wait for something to come in
        Dim inputstringbuilder As StringBuilder = New StringBuilder
        ' If the stream cannot be read, the method still returns True, with lastResponse empty.
        If tcpStream.CanRead Then

            ' loop around until we have no data and we get a valid MustHave condition
            Dim bytd(2048) As Byte
            Dim nobytes As Integer = 0
            ' True means the stop condition is met. It starts False only when MustHave is given,
            ' and each read sets it again from whether the accumulated text contains MustHave.
            Dim CaptionRequired As Boolean = True
            If MustHave <> "" Then CaptionRequired = False
            Do
                Try
                    ' Read blocks for up to ReadTimeout (120 s, set in New) while nothing arrives.
                    ' An exception on expiry or on a closed connection is caught here; it clears
                    ' lastResponse and returns False.
                    nobytes = tcpStream.Read(bytd, 0, bytd.Length())
                Catch
                    lastResponse = ""
                    Return False
                End Try
                ' No bytes means the server has closed the connection, so MustHave can no longer come.
                If nobytes = 0 And Not CaptionRequired Then
                    lastResponse = ""
                    Return False
                End If

                ' ASCII decoding turns bytes above 127 into '?'. No option negotiation happens in
                ' this method, so any telnet commands that arrive end up in lastResponse.
                inputstringbuilder.AppendFormat("{0}", Encoding.ASCII.GetString(bytd, 0, nobytes))
                ' relay text bytes recieved to console if debugging is turned on
                If goDebug Then Console.Write(Encoding.ASCII.GetString(bytd, 0, nobytes))
                If MustHave <> "" Then
                    If inputstringbuilder.ToString.Contains(MustHave) Then
                        CaptionRequired = True
                    Else
                        CaptionRequired = False
                    End If
                End If
                ' With delay 0, as QuickSend passes, there is no pause. The loop then ends the
                ' moment the buffer is empty, as long as the caption condition holds.
                If Not tcpStream.DataAvailable Then System.Threading.Thread.Sleep(delay)
            Loop Until tcpStream.DataAvailable = False And CaptionRequired = True ' loop around until we have no data coming along and we have seen the caption we want
        End If
        lastResponse = inputstringbuilder.ToString
        Return True
    End Function


    ''' <summary>
    ''' Sits and listens for a match on the string received from the server.
    ''' </summary>
    ''' <param name="expected">The string to look for.</param>
    ''' <returns>A boolean value indicating whether "expected" was received from the server.</returns>
    Public Function WaitFor(ByVal expected As String, Optional ByVal quickTimeOut As Boolean = False) As Boolean
        ' don't do anything if the connection is not valid - conform type
        If Not valid Then Exit Function

        Dim tempChar As Char
        Dim counter As Integer = 0 ' used to implement a timeout countdown as the socket read for some reason refuses to observe the tcpStream and tcpClient properties
        Dim pointer As Long = 0 ' used for firing the scrolling event - was Integer - changed to long for better throughput
        lastResponse = String.Empty

        ' This is a loop which waits for a string of the form "ABCDEF[expected]" to come 
        ' back through the connection
        Do While (counter < Timeout) And (Not timedOut)
            Do While dataReady()
                If quickTimeOut Then
                    ' With quickTimeOut, every received byte sets counter two short of Timeout, so
                    ' once data stops only two one-second sleeps remain. With Timeout 15 the
                    ' counter goes 13, 14, then the loop exits. Before the first byte arrives the
                    ' full Timeout still applies.
                    counter = Timeout - 2
                Else
                    ' Resetting on each byte makes Timeout a count of idle seconds, not a limit on
                    ' total time. A server that keeps sending never times out.
                    counter = 0
                End If
                tempChar = readch()
                debugPrint(tempChar)
                If Asc(tempChar) = tlntIAC Then
                    ' IAC received - negotiate the option with the server.
                    Negotiate()
                Else
                    pointer = pointer + 1
                    ' pointer counts only text bytes, not negotiation bytes. A progress event
                    ' fires every 2000 of them, and on a match once more with the count negated to
                    ' mark the end.
                    If pointer Mod 2000 = 0 AndAlso doProgress Then
                        RaiseEvent progress(pointer)
                    End If
                    lastResponse = lastResponse & tempChar
                End If
                ' we NEED expected to be an empty string if we are not requiring this

                If lastResponse.Contains(expected) Then
                    If doProgress Then RaiseEvent progress(-pointer)
                    Return (True)
                End If
            Loop

            ' Each pass here adds one second to the idle count, since nothing else advances
            ' counter.
            System.Threading.Thread.Sleep(1000) ' wait for the read timeout to expire rather than creating another object and using a server corrupting workaround

            counter = counter + 1
        Loop

        timedOut = True 'because connection probably wasn't made successfully
        Return (False)

    End Function


    ''' <summary>
    ''' Determine whether or not a connection is made to the telnet server.
    ''' </summary>
    ''' <returns>Whether or not a connection has been made to the sserver.</returns>
    ''' <remarks>
    ''' This is a read-only value. The class will connect automatically when 
    ''' the server name is specified on the constructor.
    ''' </remarks>
    Public Function isConnected() As Boolean
        ' An invalid instance returns False. CanWrite only reflects whether the local stream is
        ' still open for writing.
        If Not valid Then Exit Function
        Return (tcpStream.CanWrite)
    End Function


    ''' <summary>
    ''' Determine whether or not data is ready at the server.
    ''' </summary>
    ''' <returns>Whether or not data is ready at the server.</returns>
    Public Function dataReady() As Boolean
        If Not valid Then Exit Function
        Return (tcpStream.DataAvailable)
    End Function


    ''' <summary>
    ''' Send a string of characters to the server.
    ''' </summary>
    ''' <param name="theString">The string to send.</param>
    ''' <remarks>
    ''' If AppendCR is set to TRUE (the default) then a carriage
    ''' return and a line feed is appended to
    ''' the end of the string.
    ''' If the class is NOT connected to the server then this function sends 
    ''' no data to the connected server and false
    ''' is returned.
    ''' </remarks>
    Public Function Send(ByVal theString As String) As Boolean
        ' Exit Function in a Boolean function returns False, the same result as a failed send.
        If Not valid Then Exit Function

        ' First check that we have a connection.
        If useEnter Then theString = theString & vbCrLf

        If isConnected() Then
            debugPrint(theString)
            sendstr(theString)
            Return (True)
        Else
            Return (False)
        End If
    End Function


    ''' <summary>
    ''' Wait for a prompt and then send a string.
    ''' </summary>
    ''' <param name="expectPrompt">What prompt to watch for before sending a string.</param>
    ''' <param name="theString">The string to send after obtaining a prompt.</param>
    ''' <returns></returns>
    Public Function Send(ByVal expectPrompt As String, ByVal theString As String) As Boolean
        If Not valid Then Exit Function
        ' Send a string of characters to the server.
        ' First check that we have a connection.
        If useEnter Then theString = theString & vbCrLf

        ' And evaluates both sides, so WaitFor runs even when isConnected is False. On success
        ' lastResponse holds the text up to and including the prompt.
        If isConnected() And WaitFor(expectPrompt) Then
            debugPrint(theString)
            sendstr(theString)
            Return (True)
        Else
            Return (False)
        End If
    End Function


    ''' <summary>
    ''' Quickly retrieve data off, useful for non-prompt driven devices such as writing output to a hardcoded file 
    ''' </summary>
    ''' <param name="expectPrompt">Prompt to be embedded in output to be watched for as a good end of output
    ''' If the promt is omitted, then a quick "end of stream" check is used as 'success' trigger</param>
    ''' <param name="theString"></param>
    ''' <returns></returns>
    Public Function QuickSend(ByVal expectPrompt As String, ByVal theString As String) As Boolean
        'similar to WaitFor above, but much shorter timeout.
        If Not valid Then Exit Function

        ' Send a string of characters to the server.
        ' First check that we have a connection.
        If useEnter Then theString = theString & vbCrLf

        ' And evaluates both sides, so WaitForAll runs even when isConnected is False. It drains
        ' output that has already arrived before theString is sent, so lastResponse holds that
        ' earlier output rather than the reply. With no prompt and no output pending there is
        ' nothing to wait for, and theString is sent at once.
        If isConnected() And ((expectPrompt = "" AndAlso Not dataReady()) OrElse WaitForAll(0, expectPrompt)) Then
            debugPrint(theString)
            sendstr(theString)
            Return (True)
        Else
            Return (False)
        End If
    End Function


    ''' <summary>
    ''' Retrieves the results from the last WaitFor or QuickSend command
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLastResponse() As String

        Return lastResponse

    End Function


    ''' <summary>
    ''' Allows the caller to specify the connection timeout.
    ''' </summary>
    ''' <value>The timeout in seconds.</value>
    Public Property Timeout() As Integer
        Get
            Return (connectionTimeout)
        End Get
        Set(ByVal Value As Integer)
            ' Zero and negative values are ignored, so Timeout keeps its previous value, 15 by
            ' default. WaitFor reads it as a number of one-second idle sleeps.
            If Value > 0 Then connectionTimeout = Value
        End Set
    End Property


    ''' <summary>
    ''' Determnines whether we append a line-return to every line sent to the telnet server.
    ''' </summary>
    ''' <value>Whether a line return is appended.</value>
    Public Property AppendEnter() As Boolean
        Get
            Return (useEnter)
        End Get
        Set(ByVal Value As Boolean)
            useEnter = Value
        End Set
    End Property


    ''' <summary>
    ''' Determnines whether we will output debug infromation to the console or not
    ''' </summary>
    ''' <value>Whether debug output is written to the console.</value>
    Public Property Debugging() As Boolean
        Get
            Return (goDebug)
        End Get
        Set(ByVal Value As Boolean)
            goDebug = Value
        End Set
    End Property


    ''' <summary>
    ''' Determines if something timed out. Only takes effect if the class is valid.
    ''' </summary>
    ''' <value>Whether something timed out.</value>
    Public Property HasTimedOut()
        Get
            ' An invalid instance always reports a timeout, and setting the flag on it has no
            ' effect. Setting False after a timeout lets WaitFor read again.
            If Not valid Then
                Return (True)
            Else
                Return (timedOut)
            End If
        End Get
        Set(ByVal Value)
            If valid Then timedOut = Value
        End Set
    End Property


    ''' <summary>
    ''' Allows the user to decide if "progress" events should be captured during 
    ''' references to the "WaitFor()" method while connected to a host.
    ''' </summary>
    ''' <value>Whether or not to capture progress.</value>
    ''' <remarks>
    ''' Progress must be captured before a progress event - the HasTimedOut property can be used to break
    ''' out of a wait - should the user need to escape from a wait. The time-out period for this wait 
    ''' is defined by the Timeout property. 
    ''' </remarks>
    Public Property CaptureProgress() As Object
        Get
            Return (doProgress)
        End Get
        Set(ByVal Value As Object)
            ' The value is converted to Boolean on assignment, so a value that cannot convert
            ' throws here.
            doProgress = Value
        End Set
    End Property


End Class
