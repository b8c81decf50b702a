#Region "Imports"
Imports System.ServiceProcess
Imports System
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.DirectoryServices
Imports System.Security.Cryptography
#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class QuarelorService
    Inherits System.ServiceProcess.ServiceBase
#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        ' This call is required by the Component Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call

    End Sub

    'UserService overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' The main entry point for the process
    <System.Diagnostics.DebuggerNonUserCode()> _
    <MTAThread()> _
    Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' More than one NT Service may run within the same process. To add
        ' another service to this process, change the following line to
        ' create a second service object. For example,
        '
        '   ServicesToRun = New System.ServiceProcess.ServiceBase() {New NewUserService1, New MySecondUserService}
        '
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New QuarelorService}

        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '
        'QuarelorService
        '
        Me.AutoLog = False
        Me.ServiceName = "Quarelor"

    End Sub

#End Region

#Region "Global Storage"
    Public GlobalData As New Quarelor.GlobalDataType
    Private WorkerThread As Threading.Thread
#End Region

#Region "Service Events"
    ''' <summary>
    ''' Settings are loaded before the worker thread starts, because the first sync pass reads the
    ''' global settings and the user dictionary from GlobalData.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        ' This callback is process-wide, so it must be set before any mailbox connection is
        ' opened.
        Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf CommonFunctions.X509Auth
        GlobalData.LoadSettings()
        Dim vmHandler As New Quarelor.QuarelorResponseHandler(GlobalData)
        Dim hc As New HttpQuarelor(vmHandler, GlobalData)
        AddHandler hc.quarelorEvents.QuarelorEvent, AddressOf vmHandler.QuarelorEvent
        WorkerThread = New Threading.Thread(AddressOf SyncThread)
        ' As a background thread it cannot keep the process alive on its own, and OnStart returns
        ' at once instead of waiting for a sync pass.
        WorkerThread.IsBackground = True

        WorkerThread.Start()

        Dim temps As String
        If GlobalData.UserCount = 1 Then
            temps = GlobalData.UserCount & " user, "
        Else
            temps = GlobalData.UserCount & " users, "
        End If

        Dim servicestartloglevel As System.Diagnostics.EventLogEntryType = EventLogEntryType.Information
        ' LicenseDaysLeft of 0 means unlicensed and is logged as a warning. -1 means a permanent
        ' license. Any other value is a day count.
        If GlobalData.LicenseDaysLeft = 0 Then
            temps &= "UNLICENSED."
            servicestartloglevel = EventLogEntryType.Warning
        ElseIf GlobalData.LicenseDaysLeft = -1 Then
            temps &= " permanent license."
        ElseIf GlobalData.LicenseDaysLeft = 1 Then
            temps &= GlobalData.LicenseDaysLeft & " day left of the license."
        Else
            temps &= GlobalData.LicenseDaysLeft & " days left of the license."
        End If
        Quarelor.QuarelorErrorReporter.ReportGlobalErrorOrEvent("Quarelor started." & vbCrLf & temps, servicestartloglevel)
    End Sub

    Protected Overrides Sub OnStop()
        ' The worker loop and the per-user loop both poll this flag, so it must be set before the
        ' join.
        GlobalData.ShuttingDown = True
        ' The thread gets 30000 ms (30 s) to finish its current user before it is aborted.
        If WorkerThread.Join(30000) = False Then
            WorkerThread.Abort()
        End If

        ' Saved only after the worker has stopped or been aborted, so the last merged pass is
        ' included.
        GlobalData.SaveSettings()
        Quarelor.QuarelorErrorReporter.ReportGlobalErrorOrEvent("Quarelor stopped.", EventLogEntryType.Warning)
    End Sub

#End Region

#Region "Worker Thread"
    ''' <summary>
    ''' The flag is checked only after a full pass, so shutdown waits for SyncUsers to return. That
    ''' loop exits early between users.
    ''' </summary>
    Public Sub SyncThread()
        Do
            Threading.Thread.Sleep(2000)
            SyncUsers()
        Loop Until GlobalData.ShuttingDown = True
    End Sub
#End Region

#Region "User Sync Functions"

    ''' <summary>
    ''' Works on copies from GetUserDictionary and collects results in tempdictionary. The shared
    ''' dictionary is changed only through the merge at the end.
    ''' </summary>
    Public Sub SyncUsers()
        Dim hm As Dictionary(Of String, Quarelor.SyncUser) = Nothing
        Dim gs As Quarelor.GlobalSettings = Nothing
        Dim tempdictionary As New Dictionary(Of String, Quarelor.SyncUser)

        '/Checks if the license has expired, and returns nothing if it has.
        If GlobalData.LicenseDaysLeft = 0 Then
            ' When unlicensed, nothing is synced and nothing is merged back.
            Exit Sub
        End If

        GlobalData.GetGlobalSettings(gs)
        GlobalData.GetUserDictionary(hm)

        For Each kvp As KeyValuePair(Of String, Quarelor.SyncUser) In hm
            '/First, check to see if we have to shut down.
            If GlobalData.ShuttingDown = True Then
                Exit For
            End If

            '/Get the SyncUser from the KVP.
            Dim su As Quarelor.SyncUser = kvp.Value

            '/Check on the user's notification flag.
            If su.Notify = True Then
                '/User needs to be notified, so send that notification.
                SendProfileUpdateNotification(kvp.Key, su)
            End If

            '/If the user is disabled, then don't sync.
            If su.Disabled = True Then
                ' The profile notification above is still sent to disabled users. They are not
                ' added to tempdictionary.
                Continue For
            End If

            '/Check that the user should be synced.
            If su.ShouldTrySync = False Then
                '/User should not sync at this time.
                '/Push to the new dict and continue
                tempdictionary.Add(kvp.Key, su)
                ' Users not due for a sync are still carried over unchanged.
                Continue For
            End If

            '/Ok; time to try a sync operation...
            Dim imbox As ImapMailbox = New ImapMailbox(su, gs)
            Dim exbox As ExchangeMailbox = New ExchangeMailbox(su, gs)
            ' Each user has its own Try, so one failing mailbox leaves the status of the others
            ' untouched.
            Try

                '/Grab all of the information from both Exchange and NBX.
                Dim ExchangeMessages() As ExchangeMailbox.ExchangeMessage = exbox.GetExchangeMessagesForUser()
                Dim ImapMessages() As ImapMailbox.NBXImapMessage = imbox.RetrieveMessages()

                '/Generate a list of messages from NBX that we will mark as synced.
                Dim SyncedMessages As New List(Of ImapMailbox.NBXImapMessage)
                Dim tim As ImapMailbox.NBXImapMessage
                For Each tim In ImapMessages
                    If tim.Synced = True Then
                        Continue For
                    End If

                    '/ Skip already here messages or moved messages
                    If CommonFunctions.CheckExchMessagesForUID(ExchangeMessages, tim.UniqueID) = True Then
                        SyncedMessages.Add(tim)
                        Continue For
                    End If
                    '/Ok; the message is not found in Exchange yet, so write to disk and add to Exchange.
                    Dim messageBody As String

                    '/Create and send the email
                    Dim _wavFile As ImapMailbox.ImapAttachment = tim.GetWaveFile()
                    '/Write out the file to disk for the MP3.exe to run.
                    Dim _wavPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Path.GetFileName(Replace(_wavFile.name, """", "")))

                    ' The temp name depends on the user's extension, so users with different
                    ' extensions do not share a temp file.
                    Dim tempWavePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, su.VMExtension & "tmp.wav")
                    Dim bw As New BinaryWriter(New FileStream(tempWavePath, FileMode.Create))
                    bw.Write(_wavFile.data)

                    bw.Close()

                    Dim mp3exe As New Process
                    mp3exe.StartInfo.FileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "nx.mpk")
                    mp3exe.StartInfo.UseShellExecute = False
                    mp3exe.StartInfo.Arguments = "-v 5 """ & tempWavePath & """ -g """ & _wavPath & """"
                    mp3exe.StartInfo.CreateNoWindow = True
                    mp3exe.StartInfo.RedirectStandardOutput = True
                    mp3exe.Start()
                    ' Standard output is read to the end before WaitForExit, so the child cannot
                    ' block on a full output pipe.
                    Console.WriteLine(mp3exe.StandardOutput.ReadToEnd())
                    mp3exe.WaitForExit()
                    mp3exe.Dispose()

                    '/The file is now encoded. Remove the temp wav file.
                    File.Delete(tempWavePath)

                    '/Try to retrieve a lookup string for this number.

                    ' Pull the ContactList of the user
                    Dim replyToAddress As String = ""
                    Dim contactList() As EWS.ContactItemType = exbox.GetUserContacts()

                    Dim CallDataLookupString As String = CommonFunctions.GrabFormattedCallLookupData(contactList, tim.MsgFrom, replyToAddress)

                    Dim formattedphonenumber As String = CommonFunctions.PrettyNumber(tim.MsgFrom)

                    ' With no contact match the body has no address table. Otherwise the lookup
                    ' text goes into a table under the message.
                    If CallDataLookupString = String.Empty Then
                        messageBody = "<font face='tahoma' size='2'>On " & tim.MsgDate.ToShortDateString & " at " & tim.MsgDate.ToShortTimeString & _
                        ", you received a voicemail from " & formattedphonenumber & "; it is attached to this message.</b>" & _
                            "<br><br><br><br><br><br><br><hr><font color='#666666' size='1'>Quarelor on <a href=""http://" & _
                                System.Net.Dns.GetHostName() & ":10409/"">" & System.Net.Dns.GetHostName & "</a> <br>&copy; 2007 Braronia Software. All rights reserved.</font>"
                    Else
                        messageBody = "<font face='tahoma' size='2'>On " & tim.MsgDate.ToShortDateString & " at " & tim.MsgDate.ToShortTimeString & _
                        ", you received a voicemail from " & formattedphonenumber & "; it is attached to this message.</b></font><br><hr>" & _
                            "<table border=0 padding=0><tr><td colspan='2'><font color='#666666' size='1'>Address Information:</font></td></tr>" & _
                                "<tr><td>&nbsp;&nbsp;&nbsp;&nbsp;</td><td><font type='tahoma' size='2'>" & _
                                    CallDataLookupString & "</font></td></tr></table><hr><font color='#666666' size='1'>Quarelor on <a href=""http://" & _
                                        System.Net.Dns.GetHostName() & ":10409/"">" & System.Net.Dns.GetHostName & "</a><br>&copy; 2007 Braronia Software. All rights reserved.</font>"

                    End If

                    ' If this throws, the message is not added to SyncedMessages and is retried next
                    ' pass. The check at the top of the loop then stops a second copy if Exchange
                    ' already has it.
                    exbox.CreateExchangeMessage(_wavPath, tim.UniqueID, messageBody, tim.Read, replyToAddress)
                    File.Delete(_wavPath)
                    SyncedMessages.Add(tim)
                Next

                '/Mark all added messages as synced.
                imbox.MarkAsSynced(SyncedMessages.ToArray)

                '/Handle updating read statuses.
                Dim tem As ExchangeMailbox.ExchangeMessage
                Dim tnm As ImapMailbox.NBXImapMessage
                Dim changesmadeinexchange As Boolean = False
                Dim changesmadeinnbx As Boolean = False

                ' LastReadChangeStates holds the read state last agreed by both sides. A side that
                ' differs from it has changed since. NBX is checked first, so NBX wins when both
                ' sides changed. Example: stored False/False, NBX now True, Exchange still False;
                ' Exchange is set True and True/True is stored.
                For i As Integer = 0 To ImapMessages.GetLength(0) - 1
                    tem = CommonFunctions.GrabExchangeMessageWithUID(ExchangeMessages, ImapMessages(i).UniqueID)
                    '/If the tem retrieved is nothing then the message has likely been moved, so skip net read stuff
                    If IsNothing(tem) Then
                        '/MOVED MESSAGE; remove dictionary entry
                        If su.LastReadChangeStates.ContainsKey(ImapMessages(i).UniqueID) Then
                            su.LastReadChangeStates.Remove(ImapMessages(i).UniqueID)
                        End If
                        Continue For
                    End If

                    tnm = ImapMessages(i)

                    '/The dev here said shouldn't try processing so if key does not exist it should do nothing
                    '/One should exist and be up top mostly certainly.

                    '/Check to see if the LastReadChangeStates flag contains the key.
                    If su.LastReadChangeStates.ContainsKey(tnm.UniqueID) = True Then

                        If su.LastReadChangeStates(tnm.UniqueID).NbxRead <> tnm.Read Then
                            '/This means that the change was sent from Nbx, so we should update Exchange.
                            changesmadeinexchange = True

                            Dim newstate As Quarelor.LastReadFlags
                            newstate.ExchangeRead = tnm.Read
                            newstate.NbxRead = tnm.Read

                            '/Update the item in Exchange.
                            tem.Read = tnm.Read

                            '/Update the dictionary.
                            su.LastReadChangeStates(tnm.UniqueID) = newstate

                        Else
                            '/The change was not sent from Nbx, so it was Exchange that is different.
                            If su.LastReadChangeStates(tnm.UniqueID).ExchangeRead <> tem.Read Then
                                changesmadeinnbx = True

                                tnm.Read = tem.Read

                                Dim newstate As Quarelor.LastReadFlags
                                newstate.ExchangeRead = tnm.Read
                                newstate.NbxRead = tnm.Read

                                su.LastReadChangeStates(tnm.UniqueID) = newstate
                            End If
                        End If
                    Else  '/If above fails, then need to add the key to the structure. Obviously, changes were not made because this is the first sync for this message.
                        ' This is the first time the message is seen: Exchange's state is copied
                        ' to NBX. The flag is set even when both sides already agree.
                        changesmadeinnbx = True

                        tnm.Read = tem.Read

                        Dim newstate As Quarelor.LastReadFlags
                        newstate.ExchangeRead = tnm.Read
                        newstate.NbxRead = tnm.Read

                        '/Add item to flag structure
                        su.LastReadChangeStates.Add(tnm.UniqueID, newstate)

                    End If

                    '/All of the read changes have been made and it is time to clean house.
                    tnm = Nothing

                Next

                '/Changes should have been posted back to NBX, if necessary. We just want to update Exchange at this point.
                If changesmadeinnbx = True Then
                    imbox.UpdateReadStatuses(ImapMessages)
                End If


                If changesmadeinexchange = True Then
                    exbox.UpdateReadStatuses(ExchangeMessages)
                End If

                '/Do some cleanup on the last read flag structure.

                '/First, cycle through it and remove any LastReadChangeStates entries that do not exist.
                Dim lst As New List(Of String)
                ' Keys are collected first and removed afterwards, because removing from a
                ' Dictionary while enumerating it throws InvalidOperationException.
                For Each stateKvp As KeyValuePair(Of String, Quarelor.LastReadFlags) In su.LastReadChangeStates
                    If CommonFunctions.CheckNBXMessagesForUID(ImapMessages, stateKvp.Key) = False Then
                        lst.Add(stateKvp.Key)
                    End If
                Next
                '/Now, remove all offending entries.
                For Each staleKey As String In lst
                    su.LastReadChangeStates.Remove(staleKey)
                Next
                '/NOTE: Scope limited (using a local value for lst).
                lst.Clear()

                '/Now that all the changes have been made, it is time to look and clean "first order" stuff up.

                '/First, get rid of any Exchange mesages that do not have a cooresponding NBX version.
                Dim DeletionList As New List(Of ExchangeMailbox.ExchangeMessage)
                Dim tnem As ExchangeMailbox.ExchangeMessage
                ' An Exchange message whose ImapId is gone from NBX was deleted on the phone side,
                ' so the deletion is carried to Exchange.
                For Each tnem In ExchangeMessages
                    If CommonFunctions.CheckNBXMessagesForUID(ImapMessages, tnem.ImapId) = False Then
                        '/The Exchange message is no longer present in Nbx, so delete it.
                        DeletionList.Add(tnem)
                    End If
                Next
                '/Do the actual deletion.
                exbox.DeleteExchangeMessages(DeletionList.ToArray)

                '/Okay, now might need to delete synced messages in NBX if proper
                Dim NbxDeletionList As New List(Of ImapMailbox.NBXImapMessage)
                ' A synced NBX message with no Exchange copy was deleted in Exchange, so the
                ' deletion is carried to NBX. Unsynced messages are never removed here.
                For Each tim In ImapMessages
                    If tim.Synced = True Then
                        '/Check for a cooresponding Exchange item.
                        If CommonFunctions.CheckExchMessagesForUID(ExchangeMessages, tim.UniqueID) = False Then


                            '/This NBX message has been synced, but has no cooresponding Exchange message, and must be deleted.

                            NbxDeletionList.Add(tim)
                        End If
                    End If
                Next

                imbox.DeleteMessages(NbxDeletionList.ToArray)

                '/K, we are done with the sync; set the flags appropriately.
                su.Status = Quarelor.SyncStatus.SyncStatus_SYNC_OK
                su.ExtendedErrorInformation = String.Empty

            Catch ex As ImapMailbox.ImapException
                Select Case ex.ErrorCode
                    ' Bad credentials stop syncing until the profile changes. Notify makes the
                    ' next pass send the update email.
                    Case ImapMailbox.IMAPERROR.IMAP_ERROR_BADCREDENTIALS
                        su.Status = Quarelor.SyncStatus.SyncStatus_BAD_CREDS_VM
                        su.StopSyncingUntilChanged(True)
                        su.Notify = True
                    Case ImapMailbox.IMAPERROR.IMAP_ERROR_MAILBOXREADONLY
                        su.Status = Quarelor.SyncStatus.SyncStatus_NBX_READ_ONLY
                    Case ImapMailbox.IMAPERROR.IMAP_ERROR_CANTCONNECT
                        su.Status = Quarelor.SyncStatus.SyncStatus_CONNECTION_ERROR_NBX
                    Case ImapMailbox.IMAPERROR.IMAP_ERROR_BADMSG
                        su.Status = Quarelor.SyncStatus.SyncStatus_CONNECTION_ERROR_NBX
                        su.ExtendedErrorInformation = ex.Message
                    Case Else
                        su.Status = Quarelor.SyncStatus.SyncStatus_CONNECTION_ERROR_NBX
                        su.ExtendedErrorInformation = ex.Message
                End Select
            Catch ex As Net.WebException
                ' A 401 is detected by the exception text, not by a status code.
                If ex.Message.Contains("401") Then
                    su.Status = Quarelor.SyncStatus.SyncStatus_BAD_CREDS_AD
                    su.StopSyncingUntilChanged(True)
                    su.Notify = True
                Else
                    su.Status = Quarelor.SyncStatus.SyncStatus_CONNECTION_ERROR_EXCHANGE
                    su.ExtendedErrorInformation = ex.Message
                End If
            Catch ex As Exception
                su.Status = Quarelor.SyncStatus.SyncStatus_UNKNOWN
                su.ExtendedErrorInformation = ex.Message
            End Try


            '/Place su into the new dict
            tempdictionary.Add(kvp.Key, su)

        Next

        '/Debug dump HM
        For Each kvp As KeyValuePair(Of String, Quarelor.SyncUser) In tempdictionary
            Console.WriteLine(kvp.Value.ADAccount & " : " & kvp.Value.Status.ToString & " : " & kvp.Value.ExtendedErrorInformation)
        Next

        '/Merge changes back into shared structure
        GlobalData.MergeChangesIntoGlobalDictionary(tempdictionary)


    End Sub

    ''' <summary>
    ''' whom is passed ByRef so the Notify change and the link's token reach the caller's copy, which
    ''' is then placed in tempdictionary.
    ''' </summary>
    Public Sub SendProfileUpdateNotification(ByVal theKey As String, ByRef whom As Quarelor.SyncUser)
        '/Sends a notification about changing the login information, but only if we don't know we can't access
        '/because of escalating or expiring creds.

        Dim gs As Quarelor.GlobalSettings = Nothing
        GlobalData.GetGlobalSettings(gs)



        Try
            Dim tokenBytes(31) As Byte

            ' The link token is 32 random bytes written as lowercase hex (64 characters), new with
            ' every mail; the web UI finds the user by the token last mailed.
            RandomNumberGenerator.Create().GetBytes(tokenBytes)

            Dim token As String = String.Empty

            For Each b As Byte In tokenBytes
                token &= b.ToString("x2")
            Next


            Dim smtpClient As New System.Net.Mail.SmtpClient(gs.OwaFQDN)
            ' The sender is built as the lowercased domain name plus ".com".
            Dim mail As New System.Net.Mail.MailMessage("Quarelor@" & gs.DomainName.ToLower & ".com", whom.Email)

            mail.IsBodyHtml = True
            mail.Body = "<font face='tahoma' size='2'>Quarelor cannot synchronize your voicemail at extension " & whom.VMExtension & _
                " with your inbox. Please <a href=""http://" & System.Net.Dns.GetHostName() & ":10409/?goober=" & token & """>login</a> and update your profile.</b>" & _
                "<br><br><br><br><br><br><br><hr><font color='#666666' size='1'>Quarelor on <a href=""http://" & _
                System.Net.Dns.GetHostName() & ":10409/"">" & System.Net.Dns.GetHostName & "</a> <br>&copy; 2007 Braronia Software. All rights reserved.</font>"
            mail.Subject = "Please update your Quarelor profile"
            smtpClient.Send(mail)
            ' Cleared only after Send succeeds.
            whom.Notify = False
            whom._gooberToken = token


        Catch ex As Exception
            ' On any failure Notify stays set, so the email is tried again on every pass until it
            ' is sent.
            whom.Notify = True
        End Try

    End Sub

#End Region

End Class
