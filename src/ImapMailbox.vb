Option Strict On

Imports System.Text.RegularExpressions
Imports System.Text

Public Class ImapMailbox

#Region " Enums "
    ''' <summary>
    ''' Codes carried by ImapException.ErrorCode so callers can tell a connection or login failure
    ''' from a read-only mailbox or a parse failure without reading the message text.
    ''' </summary>
    Public Enum IMAPERROR
        IMAP_ERROR_OK = 0
        IMAP_ERROR_BADCREDENTIALS = 1
        IMAP_ERROR_CANTCONNECT = 2
        IMAP_ERROR_BADMSG = 3
        IMAP_ERROR_PANIC = 4
        IMAP_ERROR_DISPOSED = 5
        IMAP_ERROR_MAILBOXREADONLY = 6
        IMAP_ERROR_CANNOTDECODE = 7
    End Enum
#End Region

#Region " Exceptions "
    Public Class ImapException
        Inherits System.Exception
        Public ErrorCode As IMAPERROR
        ''' <summary>
        ''' With no message given, the exception text is the enum member name, for example
        ''' "IMAP_ERROR_CANTCONNECT".
        ''' </summary>
        Public Sub New(ByVal what As IMAPERROR)
            MyBase.New(what.ToString())
            ErrorCode = what
        End Sub
        Public Sub New(ByVal what As IMAPERROR, ByVal message As String)
            MyBase.New(message)
            ErrorCode = what
        End Sub
    End Class
#End Region

#Region " Structures "
    ''' <summary>
    ''' Host and login values shared by the mailbox and by every NBXImapMessage it creates; being a
    ''' Structure, each holder keeps its own copy.
    ''' </summary>
    Public Structure ImapConnectionInfo
        Dim Username As String
        Dim Password As String
        Dim Address As String
    End Structure

    Public Structure ImapAttachment
        Dim name As String
        Dim data As Byte()
    End Structure
#End Region

#Region " Private Declarations "
    Private _ConnectionSettings As ImapConnectionInfo
#End Region

#Region " Public Properties "
    Public Property Address() As String
        Get
            Return Me._ConnectionSettings.Address
        End Get
        Set(ByVal value As String)
            Me._ConnectionSettings.Address = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the Username field used in the LOGIN command.
    ''' </summary>
    Public Property Extension() As String
        Get
            Return Me._ConnectionSettings.Username
        End Get
        Set(ByVal value As String)
            Me._ConnectionSettings.Username = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return Me._ConnectionSettings.Password
        End Get
        Set(ByVal value As String)
            Me._ConnectionSettings.Password = value
        End Set
    End Property
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Fills the same three settings from the two passed objects; nothing is contacted until a
    ''' public method runs.
    ''' </summary>
    Public Sub New(ByVal who As Global.Quarelor.Quarelor.SyncUser, ByVal GlobalInfo As Global.Quarelor.Quarelor.GlobalSettings)
        Me._ConnectionSettings.Address = GlobalInfo.NBXAddress
        Me._ConnectionSettings.Username = who.VMExtension
        Me._ConnectionSettings.Password = who.VMPassword
    End Sub

    ''' <summary>
    ''' Leaves all settings Nothing, so Address, Extension and Password must be set before any
    ''' method that connects.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal ConnectionInfo As ImapConnectionInfo)
        Me._ConnectionSettings = ConnectionInfo
    End Sub
#End Region

#Region " Private Functions "
    ''' <summary>
    ''' Opens port 143, logs in, selects INBOX and hands back the open connection plus, through the
    ''' ByRef arguments, the EXISTS count and whether the mailbox is writable. Every public method
    ''' on the mailbox calls this first and then owns the returned connection.
    ''' </summary>
    Private Function EstablishConnection(ByRef msgCount As Integer, ByRef Writable As Boolean) As Telnet

        'ENSURE THAT ANY ERRORS TRICKLE DOWN TO THE FUNCTION CONTAINING
        'ESTABLISH CONNECTION. ALL CONTAINING FUNCTIONS MUST 
        'DISPOSE OF THE CONNECTION IF ERRORS ARE TRAPPED

        Dim conn As New Telnet(Me._ConnectionSettings.Address, 143, False)
        If (conn.isConnected() = False) Then
            Throw New ImapException(IMAPERROR.IMAP_ERROR_CANTCONNECT)
        End If

        ' The login command joins the username and password with single spaces, so values
        ' containing spaces would split into extra arguments.
        conn.QuickSend("ready" & vbCrLf, "? LOGIN " & Me._ConnectionSettings.Username & " " & Me._ConnectionSettings.Password)
        conn.WaitForAll(750, "")

        ' Any "NO" substring in the reply is treated as a rejected login, checked before the
        ' "completed" test below.
        If (conn.GetLastResponse().Contains("NO")) Then
            conn.Dispose()
            Throw New ImapException(IMAPERROR.IMAP_ERROR_BADCREDENTIALS)
        End If

        ' Only a reply containing "completed" lets the INBOX selection go ahead; anything else is
        ' reported as a connection failure.
        If (conn.GetLastResponse().Contains("completed")) Then
            conn.Send("? Select INBOX")
        Else
            conn.Dispose()
            Throw New ImapException(IMAPERROR.IMAP_ERROR_CANTCONNECT)
        End If

        ' The timeout is raised before waiting for the SELECT reply.
        conn.Timeout = 120
        conn.WaitFor("SELECT completed", False)
        Dim response As String = conn.GetLastResponse()
        If (response = "") Then
            conn.Dispose()
            Throw New ImapException(IMAPERROR.IMAP_ERROR_BADMSG, "Login never completed.")
        End If

        ' Takes the count from the untagged EXISTS line, for example "* 12 EXISTS" gives 12; if no
        ' such line matches, the empty group makes CInt throw.
        msgCount = CInt(Regex.Match(response, "\*\s*(\d+)\s+EXISTS").Groups(1).Value)

        ' The check ignores case, so "Access is READONLY" also makes the mailbox non-writable.
        If (response.ToLower.Contains("access is readonly") = True) Then
            Writable = False
        Else
            Writable = True
        End If

        Return conn

    End Function
#End Region

#Region " Public Functions "

    ''' <summary>
    ''' Lists every message in INBOX as an NBXImapMessage carrying UID, date, sender, seen state and
    ''' flagged state, using one connection that is logged out afterwards.
    ''' </summary>
    Public Function RetrieveMessages() As NBXImapMessage()

        Dim messages() As NBXImapMessage
        Dim i As Integer = 0
        Dim RawResponse As String
        Dim responses() As String
        Dim singleResponse As String
        Dim IsSeen, IsFlagged As Boolean
        Dim MsgDate As DateTime
        Dim MsgFrom As String
        Dim MsgID As Integer
        Dim msgCount As Integer
        Dim msgWriteable As Boolean

        Dim conn As Telnet = EstablishConnection(msgCount, msgWriteable)
        Try
            ' With msgCount 0 this becomes ReDim messages(-1), a zero-length array, which is what
            ' the method returns for an empty inbox.
            ReDim messages(msgCount - 1)

            If (msgCount > 0) Then
                ' Fetches the whole range in one command, for example "1:5" when EXISTS reported
                ' 5.
                conn.Send("? FETCH 1:" & msgCount & " (UID FLAGS ENVELOPE)")
                conn.WaitForAll(0, "FETCH completed" & vbCrLf)
                RawResponse = conn.GetLastResponse()

                'PARSE OUT MESSAGE DETAILS
                responses = RawResponse.Trim.Split(CChar(vbCr))


                ' Splitting on CR leaves the LF at the start of each piece, which the Trim below
                ' removes before the "*" test.
                For Each singleResponse In responses
                    singleResponse = singleResponse.Trim()

                    ' Only untagged lines become messages; the tagged "FETCH completed" line does
                    ' not start with "*".
                    If (singleResponse.StartsWith("*") = True) Then

                        MsgID = CInt(Regex.Match(singleResponse, "UID (\d+)").Groups(1).Value)
                        IsFlagged = Regex.IsMatch(singleResponse, "\\Flagged")
                        IsSeen = Regex.IsMatch(singleResponse, "\\Seen")
                        ' Parses the text between ENVELOPE (" and the next "(" as the date; a line
                        ' where that text does not parse throws and ends in the PANIC handler.
                        MsgDate = DateTime.Parse(Regex.Match(singleResponse, "ENVELOPE \(""(.*?)\(").Groups(1).Value)
                        ' The sender is the text after the slash following "Call Answering Message
                        ' from" up to the closing quote; it is empty when the subject has another
                        ' form.
                        MsgFrom = Regex.Match(singleResponse, "Call Answering Message from.+?\/(.+?)""").Groups(1).Value

                        ' The Flagged state goes into the Synced argument, which is the flag
                        ' MarkAsSynced sets.
                        messages(i) = New NBXImapMessage( _
                                                        Me._ConnectionSettings, _
                                                        MsgID, _
                                                        MsgDate, _
                                                        MsgFrom, _
                                                        IsSeen, _
                                                        IsFlagged _
                                                        )

                        ' i counts only untagged lines, so more of them than msgCount overruns the
                        ' array and is reported as PANIC.
                        i += 1
                    End If
                Next

            End If
        Catch ex As Exception
            ' Logs out and disposes before wrapping the failure, so the caller never receives an
            ' open connection.
            conn.Send("? LOGOUT")
            conn.Dispose()
            Throw New ImapException(IMAPERROR.IMAP_ERROR_PANIC, "An unexpected communications error occured. Details: " & vbCrLf & vbTab & ex.Message)
        End Try

        ' Cleanup failures are ignored here so the parsed messages are still returned.
        Try
            conn.Send("? LOGOUT")
            conn.Dispose()
        Catch
        End Try

        Return messages

    End Function

    ''' <summary>
    ''' Marks each given message deleted and then expunges INBOX, removing them from the server; a
    ''' read-only mailbox raises IMAP_ERROR_MAILBOXREADONLY.
    ''' </summary>
    Public Sub DeleteMessages(ByRef Messages() As NBXImapMessage)

        ' A Nothing or empty array returns without connecting.
        If IsNothing(Messages) = True Then Exit Sub
        If Messages.GetLength(0) = 0 Then Exit Sub

        Dim conn As Telnet
        Dim mc As Integer
        Dim wr As Boolean
        conn = EstablishConnection(mc, wr)

        If wr = False Then
            conn.Dispose()
            Throw New ImapException(IMAPERROR.IMAP_ERROR_MAILBOXREADONLY)
        End If

        Dim msg As NBXImapMessage
        Try
            For Each msg In Messages
                ' The range n:n addresses a single message by UID, and FLAGS replaces its whole
                ' flag set with Deleted and Seen.
                conn.Send("? UID STORE " & msg.UniqueID & ":" & msg.UniqueID & " FLAGS (\Deleted \Seen)")
                conn.WaitFor(vbCrLf, False)
            Next
            ' EXPUNGE must follow all the STORE commands, since only messages already carrying
            ' Deleted are removed.
            conn.Send("? EXPUNGE")
            conn.WaitForAll(0, "messages" & vbCrLf)
        Catch ex As Exception
            conn.Dispose()
            Throw New ImapException(IMAPERROR.IMAP_ERROR_PANIC, "An error occurred while marking messages for deletion. Details: " & vbCrLf & vbTab & ex.Message)
        End Try
        Try
            conn.Send("? LOGOUT")
            conn.Dispose()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Makes the server's Seen flags match each message's Read property: it first marks every
    ''' message seen, then clears Seen only for the messages passed with Read False.
    ''' </summary>
    Public Sub UpdateReadStatuses(ByRef Messages() As NBXImapMessage)

        If IsNothing(Messages) = True Then Exit Sub
        If Messages.GetLength(0) = 0 Then Exit Sub

        Dim conn As Telnet
        Dim mc As Integer
        Dim wr As Boolean
        conn = EstablishConnection(mc, wr)

        If wr = False Then
            conn.Dispose()
            Throw New ImapException(IMAPERROR.IMAP_ERROR_MAILBOXREADONLY)
        End If

        Try
            ' The range uses the EXISTS count from this connection, for example 1:3, so messages
            ' not in the array stay marked seen.
            conn.Send("? STORE 1:" & mc & " +FLAGS (\Seen)")
            conn.WaitForAll(0, "STORE")

            Dim msg As NBXImapMessage
            For Each msg In Messages
                If msg.Read = False Then
                    ' Must come after the bulk STORE above, or that command would set Seen again
                    ' on these messages.
                    conn.Send("? UID STORE " & msg.UniqueID & " -FLAGS (\Seen)")
                    conn.WaitForAll(0, "UID STORE")
                End If
            Next
        Catch
            ' The original exception is rethrown unchanged rather than wrapped in an
            ' ImapException.
            conn.Dispose()
            Throw
        End Try
        Try
            conn.Send("? LOGOUT")
            conn.Dispose()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Replaces each message's flags with Flagged, plus Seen when Read is True, so a later
    ''' RetrieveMessages reports Synced True for it.
    ''' </summary>
    Public Sub MarkAsSynced(ByRef Messages() As NBXImapMessage)

        If IsNothing(Messages) = True Then Exit Sub
        If Messages.GetLength(0) = 0 Then Exit Sub

        Dim conn As Telnet
        Dim mc As Integer
        Dim wr As Boolean
        conn = EstablishConnection(mc, wr)

        If wr = False Then
            ' Unlike the other writers, this one sends LOGOUT before disposing on a read-only
            ' mailbox.
            conn.Send("? LOGOUT")
            conn.Dispose()
            Throw New ImapException(IMAPERROR.IMAP_ERROR_MAILBOXREADONLY)
        End If

        Dim msg As NBXImapMessage
        Try
            For Each msg In Messages

                If msg.Read = True Then
                    ' FLAGS replaces rather than adds, so any other flags on the message are
                    ' cleared.
                    conn.Send("? UID STORE " & msg.UniqueID & " FLAGS (\Seen \Flagged)")
                Else
                    conn.Send("? UID STORE " & msg.UniqueID & " FLAGS (\Flagged)")
                End If
                conn.WaitForAll(0, "UID STORE")

            Next
        Catch
            conn.Dispose()
            Throw
        End Try
        Try
            conn.Send("? LOGOUT")
            conn.Dispose()
        Catch
        End Try


    End Sub

#End Region

#Region " NBX Message Class "
    ''' <summary>
    ''' One INBOX message; it keeps its own copy of the connection settings so attachments can be
    ''' fetched later without the mailbox object.
    ''' </summary>
    Public Class NBXImapMessage

        Private _ConnectionSettings As ImapConnectionInfo
        Private _Date As DateTime
        Private _From As String
        Private _Read As Boolean
        ''' <summary>
        ''' Kept as text for building the FETCH command and converted back to Integer by UniqueID.
        ''' </summary>
        Private _UniqueID As String
        Private _Synced As Boolean
        Public Sub New(ByVal ConnectionSettings As ImapConnectionInfo, _
                        ByVal UID As Integer, _
                        ByVal MsgDate As DateTime, _
                        ByVal MsgFrom As String, _
                        ByVal Read As Boolean, _
                        ByVal Synced As Boolean _
                        )
            Me._ConnectionSettings = ConnectionSettings
            Me._UniqueID = CStr(UID)
            Me._Date = MsgDate
            Me._From = MsgFrom
            Me._Read = Read
            Me._Synced = Synced
        End Sub

        Public ReadOnly Property MsgDate() As DateTime
            Get
                Return _Date
            End Get
        End Property

        Public ReadOnly Property MsgFrom() As String
            Get
                Return _From
            End Get
        End Property

        ''' <summary>
        ''' The only writable property; callers change it and then pass the array to
        ''' UpdateReadStatuses or MarkAsSynced.
        ''' </summary>
        Public Property Read() As Boolean
            Get
                Return _Read
            End Get
            Set(ByVal value As Boolean)
                Me._Read = value
            End Set
        End Property

        Public ReadOnly Property UniqueID() As Integer
            Get
                Return CInt(_UniqueID)
            End Get
        End Property

        Public ReadOnly Property Synced() As Boolean
            Get
                Return _Synced
            End Get
        End Property

        ''' <summary>
        ''' Opens its own connection, fetches the whole message by UID and splits it on the last
        ''' MIME boundary, returning one ImapAttachment per part that is not inline.
        ''' </summary>
        Public Function GetAttachments() As ImapAttachment()

            Dim conn As New Telnet(Me._ConnectionSettings.Address, 143, False)
            Dim attachments As New List(Of ImapAttachment)
            Dim Response As String

            If (conn.isConnected() = False) Then
                Throw New ImapException(IMAPERROR.IMAP_ERROR_CANTCONNECT)
            End If

            conn.QuickSend("ready" & vbCrLf, "? LOGIN " & Me._ConnectionSettings.Username & " " & Me._ConnectionSettings.Password)
            ' A False result from the INBOX selection step is reported as bad credentials.
            If (conn.QuickSend("completed" & vbCrLf, "? Select INBOX") = False) Then
                conn.Dispose()
                Throw New ImapException(IMAPERROR.IMAP_ERROR_BADCREDENTIALS)
            End If

            conn.WaitForAll(0, "completed" & vbCrLf)

            Response = conn.GetLastResponse()
            If (Response = "") Then
                conn.Dispose()
                Throw New ImapException(IMAPERROR.IMAP_ERROR_BADMSG, "Login never completed.")
            End If

            ' BODY.PEEK fetches the message without setting its Seen flag.
            conn.Send("? UID FETCH " & Me._UniqueID & " BODY.PEEK[]")
            conn.WaitForAll(0, "FETCH completed" & vbCrLf)

            Response = conn.GetLastResponse()

            Dim mpb As String
            Dim mps() As String
            Dim mp As Integer
            Dim mpbmatches As MatchCollection
            Dim att_end_i, att_start_i As Integer
            Dim att As ImapAttachment
            Dim fn As String
            Dim enc As String
            Dim disp As String
            Dim raw As String
            Dim encMode As String

            Try

                ' The last boundary parameter in the message is used, which for nested multiparts
                ' is the innermost one; with none present, indexing at Count - 1 throws and is
                ' reported as CANNOTDECODE.
                mpbmatches = Regex.Matches(Response, "boundary=""(.*?)""")
                ' Regex.Escape keeps boundary characters literal, and the "--" prefix forms the
                ' MIME delimiter line.
                mpb = "--" & Regex.Escape(mpbmatches(mpbmatches.Count - 1).Groups(1).Value)
                ' The last part ends at the closing delimiter; the FETCH trailer after it is no part.
                mps = Regex.Split(Regex.Split(Response, mpb & "--")(0), mpb)

                ' Starts at 1 because element 0 holds the text before the first delimiter.
                For mp = 1 To mps.GetUpperBound(0)

                    encMode = Regex.Match(mps(mp), "Content-Type:(.*?);").Groups(1).Value.Trim()
                    fn = Regex.Match(mps(mp), "name=""(.*?)""").Groups(1).Value.Trim()
                    enc = Regex.Match(mps(mp), "Content-Transfer-Encoding:(.*)").Groups(1).Value.Trim().ToLower()
                    disp = Regex.Match(mps(mp), "Content-Disposition:([^;\r\n]*)").Groups(1).Value.Trim().ToLower()

                    ' The part body lies after the first blank line and before the final CRLF. For
                    ' "\r\nhdr\r\n\r\nQUJD\r\n" the start is 5 + 4 = 9 and the end is 13 - 1 = 12,
                    ' giving Substring(9, 4) = "QUJD".
                    att_start_i = mps(mp).IndexOf(vbCrLf & vbCrLf) + 4
                    att_end_i = mps(mp).LastIndexOf(vbCrLf) - 1

                    raw = mps(mp).Substring(att_start_i, att_end_i - att_start_i + 1)

                    ' Inline parts, such as a text body, are skipped and only other dispositions
                    ' become attachments.
                    Select Case disp
                        Case "inline"
                            Continue For
                        Case Else
                            Select Case enc
                                Case "base64"
                                    att = New ImapAttachment()
                                    att.name = fn
                                    ' FromBase64String skips the line breaks inside the encoded
                                    ' block.
                                    att.data = System.Convert.FromBase64String(raw)
                                    attachments.Add(att)
                                Case "7bit"
                                    att = New ImapAttachment()
                                    att.name = fn
                                    att.data = System.Text.Encoding.ASCII.GetBytes(raw)
                                    attachments.Add(att)
                                Case Else
                                    att = New ImapAttachment()
                                    att.name = fn
                                    ' Any other encoding is kept as the raw ASCII text without
                                    ' decoding.
                                    att.data = System.Text.Encoding.ASCII.GetBytes(raw)
                                    attachments.Add(att)
                            End Select
                    End Select

                Next

            Catch ex As Exception
                ' Any split or decode failure logs out, disposes and is reported as CANNOTDECODE.
                conn.Send("? LOGOUT")
                conn.Dispose()
                Throw New ImapException(IMAPERROR.IMAP_ERROR_CANNOTDECODE, "There was an error during the attachment docode process. Details:" & vbCrLf & vbTab & ex.Message)
            End Try


            conn.Send("? LOGOUT")
            conn.Dispose()

            Return attachments.ToArray()

        End Function

        ''' <summary>
        ''' Runs GetAttachments again, a full server fetch on each call, and returns the first
        ''' attachment whose name ends in ".wav" in any case, boxed as Object, or Nothing when none
        ''' matches.
        ''' </summary>
        Public Function GetWaveFile() As Object
            Dim atts() As ImapAttachment = Me.GetAttachments
            Dim att As ImapAttachment

            For Each att In atts
                If att.name.ToLower.EndsWith(".wav") Then
                    Return att
                End If
            Next
            Return Nothing
        End Function

    End Class
#End Region

End Class
