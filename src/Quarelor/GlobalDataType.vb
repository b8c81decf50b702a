Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Security
Imports System.Security.Cryptography
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading

Imports System.Reflection

Imports System.IO

Imports Microsoft.VisualBasic


Namespace Quarelor

Public Class GlobalDataType

  Private _UserList As New Dictionary(Of String, SyncUser)
  Private _GlobalSettings As New GlobalSettings
  Private _ShuttingDown As Boolean = False


  Private _Licensing As New Licensing
  Private _RegistrationKey As New Licensing.RegistrationKey


  ' Write the text to a file: file 'path', text 'text',
  ' Key 'key' and initialization vector 'IV'.
  Private Sub EncryptTextToFile(ByVal Data As String, ByVal FileName As String, _
                 ByVal Key() As Byte, ByVal IV() As Byte)
    Try
      ' Create or overwrite the specified file.
      Dim fStream As FileStream = _
          File.Open(FileName, FileMode.Create)

      ' Create a new Rijndael object.
      Dim RijndaelAlg As Rijndael = Rijndael.Create()

      ' Create a CryptoStream using the FileStream and the passed key 
      'and initialization vector (IV).
      Dim cStream As New CryptoStream(fStream, _
          RijndaelAlg.CreateEncryptor(Key, IV), _
          CryptoStreamMode.Write)

      ' Create a StreamWriter using the CryptoStream.
      Dim sWriter As New StreamWriter(cStream)

      Try
        ' Write the data to the stream
        ' to encrypt it.
        sWriter.WriteLine(Data)
      Catch e As Exception
        ' Inform the user that an exception was raised.
        Console.WriteLine("An error occurred: {0}", e.Message)
      Finally
        ' Close the streams.
        sWriter.Close()
        cStream.Close()
        fStream.Close()
      End Try
    Catch e As CryptographicException
      Console.WriteLine("A Cryptographic error occurred: {0}", e.Message)
    Catch e As UnauthorizedAccessException
      Console.WriteLine("A file error occurred: {0}", e.Message)
    End Try
  End Sub

  ' Read text from a file: file 'path', 
  ' key 'key' and initialization vector 'IV'.
  Private Function DecryptTextFromFile(ByVal FileName As String, _
                ByVal Key() As Byte, _
                ByVal IV() As Byte) As String
    Try
      ' Open the specified file.
      Dim fStream As FileStream = File.Open(FileName, FileMode.Open)

      ' Create a new Rijndael object.
      Dim RijndaelAlg As Rijndael = Rijndael.Create()

      ' Create a CryptoStream using the FileStream and the passed key 
      'and initialization vector (IV).
      Dim cStream As New CryptoStream(fStream, _
                            RijndaelAlg.CreateDecryptor(Key, IV), _
                            CryptoStreamMode.Read)

      ' Create a StreamReader using the CryptoStream.
      Dim sReader As New StreamReader(cStream)

      ' Read the stream to decrypt it.
      Dim Val As String = Nothing
      Try
        Val = sReader.ReadToEnd()
      Catch e As Exception
        ' Inform the user that an exception was raised.
        Console.WriteLine("An Cerror occurred: {0}", e.Message)
      Finally
        ' Close the streams.
        sReader.Close()
        cStream.Close()
        fStream.Close()
      End Try
      Return Val
    Catch e As CryptographicException
      Console.WriteLine("A Cryptographic error occurred: {0}", e.Message)
      Return Nothing
    Catch e As UnauthorizedAccessException
      Console.WriteLine("A file error occurred: {0}", e.Message)
      Return Nothing
    End Try
  End Function

  Public Function SaveSettings()
    Dim ms As System.IO.MemoryStream
    Dim tosave As String = String.Empty

    Dim bf As New BinaryFormatter

    Dim bOK As Boolean = False
    Monitor.Enter(Me)
    Try
      ' First save the users
      For Each kvp As KeyValuePair(Of String, SyncUser) In _UserList
        ms = New System.IO.MemoryStream

        bf.Serialize(ms, kvp.Value)
        Dim ln = kvp.Key + ":" + Convert.ToBase64String(ms.GetBuffer()) + vbNewLine
        tosave += ln
      Next

      ' then save the global settings
      ms = New System.IO.MemoryStream
      bf.Serialize(ms, _GlobalSettings)
      tosave += Convert.ToBase64String(ms.GetBuffer())

      Try
        Dim Key As [Byte]() = Convert.FromBase64String("zOOb33+vEwm8vaColmYeaSzbED5OfbjYVC1SjRhCOQI=")
        Dim IV As [Byte]() = Convert.FromBase64String("gLfpLhXhJEWuzih7oXr68Q==")

        ' write the settings object to it

        EncryptTextToFile(tosave, System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\Settings", Key, IV)
        bOK = True
      Catch
        bOK = False
      End Try

    Finally
      Monitor.Exit(Me)
    End Try


    Return bOK

  End Function

  Public Function LoadSettings() As Boolean
    Dim bOK As Boolean = False

    Dim bf As BinaryFormatter

    Monitor.Enter(Me)
    Try
      Try
        Dim Key As [Byte]() = Convert.FromBase64String("zOOb33+vEwm8vaColmYeaSzbED5OfbjYVC1SjRhCOQI=")
        Dim IV As [Byte]() = Convert.FromBase64String("gLfpLhXhJEWuzih7oXr68Q==")
        ' get the binary formatter, in case we need it
        bf = New BinaryFormatter

        ' get the settings
        Dim vals As String = DecryptTextFromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\Settings", Key, IV).Trim

        ' split it along the carriage return character
        Dim arr() As String = vals.Split(New Char() {Chr(13)})


        ' clear internal list
        _UserList.Clear()

        ' now get the pieces, and see if we find them in the settings
        For Each targ As String In arr
          targ = targ.Trim
          If (targ.Contains(":")) Then
            ' these are user ids
            Dim split() = targ.Split(New Char() {":"})
            Dim ms As New System.IO.MemoryStream(Convert.FromBase64String(split(1)))
            Dim usr As SyncUser = bf.Deserialize(ms)
            _UserList.Add(split(0), usr)
          Else
            Dim ms As New System.IO.MemoryStream(Convert.FromBase64String(targ))
            _GlobalSettings = bf.Deserialize(ms)
          End If
        Next

        bOK = True
      Catch

        ' If we get an error, we return the defaults
        bOK = False
      End Try

      _RegistrationKey.KeyAsString = _GlobalSettings.LicenseKey
    Finally
      Monitor.Exit(Me)
    End Try

    Return bOK
  End Function


  '==============================================================
  ' Global Settings Functions
  '==============================================================
  Public Sub GetGlobalSettings(ByRef GlobalSettingsClone As GlobalSettings)
    Monitor.Enter(Me)
    Try
      ' return a cloned instance of the settings
      ' make the caller unable to make changes behind our back
      GlobalSettingsClone = _GlobalSettings.Clone
    Finally
      Monitor.Exit(Me)
    End Try
  End Sub

  Public Sub SetGlobalSettings(ByVal NewGlobalSettings As GlobalSettings)
    Monitor.Enter(Me)
    Try
      ' Before we change the domain name we have to walk through
      ' all of the user accounts and determine if any of them
      ' have a sync status of AD. If there are any then we
      ' set the status of those users to "TEMPORARILY NOT SYNCING"
      ' because they will no longer be able to authenticate with AD.
      If NewGlobalSettings.DomainName <> _GlobalSettings.DomainName Then
        For Each nKeyValuePair As KeyValuePair(Of String, SyncUser) In _UserList
          If nKeyValuePair.Value.Status = SyncStatus.SyncStatus_BAD_CREDS_AD Then
            ' Set the status to TEMPORARILY_NOT SYNCING
            nKeyValuePair.Value.StopSyncingUntilChanged(False)
          End If
        Next
      End If

      _GlobalSettings = NewGlobalSettings
      _RegistrationKey.KeyAsString = _GlobalSettings.LicenseKey
    Finally
      Monitor.Exit(Me)
    End Try
  End Sub


  '==============================================================
  ' User List Functions
  '==============================================================
  Public Sub GetUserByID(ByVal UserId As String, ByRef SyncUserClone As SyncUser)
    Monitor.Enter(Me)
    Try
      ' return a cloned instance of the user so that the user
      ' cannot make changes behind our back
      SyncUserClone = _UserList.Item(UserId).Clone
    Finally
      Monitor.Exit(Me)
    End Try
  End Sub

  Public Sub UpdateUserByID(ByRef UserId As String, ByVal SyncUser As SyncUser)
    Monitor.Enter(Me)
    Try
      _UserList.Item(UserId) = SyncUser
    Finally
      Monitor.Exit(Me)
    End Try
  End Sub

  Public Sub AddUser(ByVal UserId As String, ByVal SyncUserToAdd As SyncUser)
    Monitor.Enter(Me)
    Try
      _UserList.Add(UserId, SyncUserToAdd)
    Finally
      Monitor.Exit(Me)
    End Try
  End Sub

  Public Sub RemoveUserByID(ByRef UserId As String)
    Monitor.Enter(Me)
    Try
      _UserList.Remove(UserId)
    Finally
      Monitor.Exit(Me)
    End Try
  End Sub

  Public Sub GetUserDictionary(ByRef UserList As Dictionary(Of String, SyncUser))
    UserList = New Dictionary(Of String, SyncUser)
    Monitor.Enter(Me)
    Try
      For Each nKeyValuePair As KeyValuePair(Of String, SyncUser) In _UserList
        UserList.Add(nKeyValuePair.Key, nKeyValuePair.Value.Clone)
      Next

    Finally
      Monitor.Exit(Me)
    End Try
  End Sub

  Public Sub MergeChangesIntoGlobalDictionary(ByRef UserListToMerge As Dictionary(Of String, SyncUser))
    Dim nUserToReplace As SyncUser
    Monitor.Enter(Me)
    Try
      For Each nKeyValuePair As KeyValuePair(Of String, SyncUser) In UserListToMerge
        If _UserList.ContainsKey(nKeyValuePair.Key) = True Then
          nUserToReplace = _UserList.Item(nKeyValuePair.Key).Clone
          With nUserToReplace
            .Status = nKeyValuePair.Value.Status
            .LastReadChangeStates = nKeyValuePair.Value.LastReadChangeStates
            ._preventSyncUntil = nKeyValuePair.Value._preventSyncUntil
            .Notify = nKeyValuePair.Value.Notify
            ._gooberToken = nKeyValuePair.Value._gooberToken
          End With
          _UserList.Item(nKeyValuePair.Key) = nUserToReplace
        End If
      Next
    Finally
      Monitor.Exit(Me)
    End Try
  End Sub
  '==============================================================

  Public Property ShuttingDown() As Boolean
    Get
      Return _ShuttingDown
    End Get
    Set(ByVal Value As Boolean)
      _ShuttingDown = Value
    End Set
  End Property

  Public Function IsValidLicense(ByVal key As String) As Boolean
    Return Licensing.IsKeyValid(key, 10006)
  End Function

  Public ReadOnly Property LicenseDaysLeft()
    Get
      Return _RegistrationKey.DaysLeft
    End Get
  End Property

  Public ReadOnly Property RegistrationUniqueId()
    Get
      Return _Licensing.GenerateCustomerID()
    End Get
  End Property

  Public ReadOnly Property UserCount() As Integer
    Get
      Return _UserList.Count
    End Get
  End Property

End Class

End Namespace
