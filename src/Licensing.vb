Imports System
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.Text
Imports System.Convert
Imports System.Runtime.InteropServices
Imports System.Math

''' <summary>
''' Gathers two machine-derived 32-bit values, encrypts them with Triple DES, and writes bytes as
''' text in a base-41 alphabet. RegistrationKey runs the same encoding in reverse to read a
''' 36-character key back into its fields.
''' </summary>
Public Class Licensing
    'Placeholder key/IV: replace with the product's own values
    Private ReadOnly deskey() As Byte = {1, 2, 3, 4, _
                                         5, 6, 7, 8, _
                                         9, 10, 11, 12, _
                                         13, 14, 15, 16, _
                                         17, 18, 19, 20, _
                                         21, 22, 23, 24}
    Private ReadOnly desiv() As Byte = {1, 2, 3, 4, 5, 6, 7, 8}
    ''' <summary>
    ''' These are read through VData and VType. VData reports zero while the type is still
    ''' VTYPEUNKNOWN.
    ''' </summary>
    Private privVData As Long = 0
    Private privVType As VTYPEENUM = VTYPEENUM.VTYPEUNKNOWN
    Private des As New cTripleDES(deskey, desiv)

    ''' <summary>
    ''' Each call builds a fresh encryptor or decryptor from the fixed key and IV, so no state
    ''' carries between calls. Provider defaults apply (CBC with PKCS7 padding). Output is therefore
    ''' the input rounded up to the next multiple of 8, with a whole extra block when already
    ''' aligned: 22 bytes become 24, and 10 bytes become 16.
    ''' </summary>
    Private Class cTripleDES
        Private m_des As New TripleDESCryptoServiceProvider
        Private m_utf8 As New UTF8Encoding()

        Private ReadOnly m_key() As Byte

        Private ReadOnly m_iv() As Byte

        Public Sub New(ByVal key() As Byte, ByVal iv() As Byte)
            m_key = key
            m_iv = iv
        End Sub

        Public Function Encrypt(ByVal input() As Byte) As Byte()
            Return Transform(input, _
                m_des.CreateEncryptor(m_key, m_iv))
        End Function

        Public Function Decrypt(ByVal input() As Byte) As Byte()
            Return Transform(input, _
                m_des.CreateDecryptor(m_key, m_iv))
        End Function

        ''' <summary>
        ''' The string overloads go UTF-8 then Base64. Decrypt(String) expects that Base64 form and
        ''' throws on invalid Base64 or failed padding.
        ''' </summary>
        Public Function Encrypt(ByVal text As String) As String
            Dim input() As Byte = m_utf8.GetBytes(text)
            Dim output() As Byte = Transform(input, _
                m_des.CreateEncryptor(m_key, m_iv))
            Return Convert.ToBase64String(output)
        End Function

        Public Function Decrypt(ByVal text As String) As String
            Dim input() As Byte = Convert.FromBase64String(text)
            Dim output() As Byte = Transform(input, _
                m_des.CreateDecryptor(m_key, m_iv))
            Return m_utf8.GetString(output)
        End Function

        Private Function Transform(ByVal input() As Byte, _
        ByVal CryptoTransform As ICryptoTransform) As Byte()
            ' create the necessary streams
            Dim memStream As New MemoryStream()
            Dim cryptStream As New CryptoStream(memStream, _
                CryptoTransform, CryptoStreamMode.Write)
            ' transform the bytes as requested
            cryptStream.Write(input, 0, input.Length)
            ' FlushFinalBlock writes the padded last block; without it the final block would be
            ' missing from memStream.
            cryptStream.FlushFinalBlock()
            ' Read the memory stream and convert it back into byte array
            memStream.Position = 0
            ' VB array bounds give the last index, so Length - 1 makes result exactly as long as
            ' the stream.
            Dim result(CInt(memStream.Length - 1)) As Byte
            memStream.Read(result, 0, CInt(result.Length))

            ' close and release the streams
            memStream.Close()
            cryptStream.Close()

            ' hand back the encrypted buffer
            Return result
        End Function
    End Class

    ''' <summary>
    ''' A registration key packs 22 bytes of fields, encrypts them to 24 bytes, and shows them as 36
    ''' base-41 characters in three groups of 12.
    ''' </summary>
    Public Class RegistrationKey
        'Placeholder key/IV: replace with the product's own values
        Private ReadOnly key() As Byte = {25, 26, 27, 28, _
                                          29, 30, 31, 32, _
                                          33, 34, 35, 36, _
                                          37, 38, 39, 40, _
                                          41, 42, 43, 44, _
                                          45, 46, 47, 48}
        Private ReadOnly iv() As Byte = {9, 10, 11, 12, 13, 14, 15, 16}
        Private des As New cTripleDES(key, iv)

        ''' <summary>
        ''' expireDate holds a DateTime.ToBinary value, where Long.MaxValue means no expiry.
        ''' </summary>
        Private expireDate As Long
        Private m_appId As UInt16
        Private m_vData As Long
        Private m_vType As VTYPEENUM
        Private custAcct As UInt32

        ''' <summary>
        ''' Malformed text leaves every field at its default. Text that fails decryption or decoding
        ''' throws out of this constructor.
        ''' </summary>
        Public Sub New(ByVal theKeyString As String)
            Me.KeyAsString = theKeyString
        End Sub
        ''' <summary>
        ''' With MinValue as the expiry, DaysLeft works out to 0, so IsValid returns False for a
        ''' default key.
        ''' </summary>
        Public Sub New()
            expireDate = DateTime.MinValue.ToBinary  'Must be minvalue to indicate unregistered
            m_appId = 0
            m_vData = 0
            m_vType = VTYPEENUM.VTYPEUNKNOWN
            custAcct = 0
        End Sub


        Public Sub New(pDateToExpire As Long, pappId As UInt16, _
                       pvData As Long, pvType As VTYPEENUM, pcustAcct As UInt32)

            expireDate = pDateToExpire
            m_appId = pappId
            m_vData = pvData
            m_vType = pvType
            custAcct = pcustAcct
        End Sub


        Public Property KeyAsString() As String
            Get
                ' Plaintext layout, 22 bytes: 0-1 appId, 2-9 expireDate, 10-17 vData, 18 vType,
                ' 19-21 custAcct. Each value goes through a one-element array because
                ' Buffer.BlockCopy copies between primitive arrays, in machine byte order.
                Dim pt(21) As Byte
                Dim i16(0) As UInt16
                Dim i64(0) As Long
                Dim i64a(0) As Long
                Dim i8(0) As Byte
                Dim i32(0) As UInt32
                Dim ret As String
                i16(0) = m_appId
                i64(0) = expireDate
                i64a(0) = m_vData
                i8(0) = m_vType
                i32(0) = custAcct

                Buffer.BlockCopy(i16, 0, pt, 0, 2)
                Buffer.BlockCopy(i64, 0, pt, 2, 8)
                Buffer.BlockCopy(i64a, 0, pt, 10, 8)
                Buffer.BlockCopy(i8, 0, pt, 18, 1)
                ' Source offset 1 skips custAcct's first byte in memory, the low-order byte on
                ' little-endian machines. So 0x00123400 round-trips, but 0x00123457 comes back as
                ' 0x00123400, since the setter leaves that byte zero.
                Buffer.BlockCopy(i32, 1, pt, 19, 3)

                ' 22 bytes encrypt to 24, which Gen3String turns into 12 words of three characters
                ' each: 36 characters.
                ret = Gen3String(des.Encrypt(pt))

                ' The index 25 already counts the first inserted space, so the spaces split the
                ' text into three groups of 12.
                ret = ret.Insert(12, " ").Insert(25, " ")
                Return ret
            End Get
            Set(ByVal value As String)
                Dim pt(21) As Byte
                Dim i16(0) As UInt16
                Dim i64(0) As Long
                Dim i64a(0) As Long
                Dim i8(0) As Byte
                Dim i32(0) As UInt32

                value = value.Replace(" ", "") 'Remove spaces if needed.

                ' Only the 36-character form from the getter is accepted. Other lengths or
                ' characters return without touching any field.
                If value.Length <> 36 Then Exit Property
                If Not System.Text.RegularExpressions.Regex.IsMatch(value, _
                    "^[0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ*#$%?]*$") Then _
                    Exit Property

                ' This can throw a CryptographicException when the padding check fails, or an
                ' OverflowException from BytesFromGen3String.
                pt = des.Decrypt(BytesFromGen3String(value))

                Buffer.BlockCopy(pt, 0, i16, 0, 2)
                Buffer.BlockCopy(pt, 2, i64, 0, 8)
                Buffer.BlockCopy(pt, 10, i64a, 0, 8)
                Buffer.BlockCopy(pt, 18, i8, 0, 1)
                Buffer.BlockCopy(pt, 19, i32, 1, 3)

                m_appId = i16(0)
                expireDate = i64(0)
                m_vData = i64a(0)
                m_vType = i8(0)
                custAcct = i32(0)
            End Set
        End Property

        ''' <summary>
        ''' Returns True only for a hardware key with the matching appId whose vData matches this
        ''' machine and which has not expired.
        ''' </summary>
        Public Function IsValid(ByVal theAppId As UInt16) As Boolean
            If m_vType = VTYPEENUM.VTYPEHARDWARE AndAlso
                m_appId = theAppId Then
                Dim vals(1) As UInt32
                Dim vals2(1) As UInt32
                Dim vals64(1) As Long
                vals64(1) = m_vData
                Dim ret As Boolean
                vals(0) = geth1()
                vals2(0) = geth2()
                Buffer.BlockCopy(vals, 0, vals64, 0, 4)
                Buffer.BlockCopy(vals2, 0, vals64, 4, 4)
                ' Bytes 8-15 of vals64 are m_vData: its first four bytes in memory go to vals(1)
                ' and the next four to vals2(1), for comparison with geth1 and geth2.
                Buffer.BlockCopy(vals64, 8, vals, 4, 4)
                Buffer.BlockCopy(vals64, 12, vals2, 4, 4)
                ' Either half matching is enough, so a change of only the disk or only the network
                ' adapter still passes.
                If vals(0) = vals(1) OrElse vals2(0) = vals2(1) Then
                    ' DaysLeft converts to True when nonzero, so a positive count and -1 (no
                    ' expiry) pass while 0 fails.
                    If DaysLeft Then
                        ret = True
                    End If
                End If
                Return ret
            Else
                Return False
            End If

        End Function

        Public ReadOnly Property VData() As Long
            Get
                Return m_vData
            End Get
        End Property

        Public ReadOnly Property VType() As Global.Quarelor.Licensing.VTYPEENUM
            Get
                Return m_vType
            End Get
        End Property

        Public ReadOnly Property AppId() As UInt16
            Get
                Return m_appId
            End Get
        End Property

        ''' <summary>
        ''' Counts from the end of the expiry day: one day is added, then TimeSpan.Days truncates.
        ''' With expiry at midnight today and Now at 15:00, 9 hours remain, giving 0; expiry
        ''' tomorrow gives 33 hours, giving 1. Past dates return 0.
        ''' </summary>
        Public ReadOnly Property DaysLeft() As Integer
            Get
                If Not expireDate = Long.MaxValue Then
                    Dim expireTS As TimeSpan = System.DateTime.FromBinary(expireDate).AddDays(1) - Now
                    If expireTS.Days < 0 Then
                        Return 0
                    Else
                        Return expireTS.Days
                    End If
                Else
                    Return -1
                End If
            End Get
        End Property

    End Class

    Public Enum VTYPEENUM
        VTYPEUNKNOWN = 0
        VTYPEHARDWARE = 1
    End Enum


    ''' <summary>
    ''' Builds 10 bytes: a marker 1, then geth1 and geth2 at four bytes each. Encryption pads these
    ''' to 16 bytes, which become 24 characters. The inserts wrap the first two characters: ABCD...
    ''' becomes [AB]:CD....
    ''' </summary>
    Public Function GenerateCustomerID() As String
        Dim vals(1) As UInt32
        Dim valp(0) As Byte
        vals(0) = geth1()
        vals(1) = geth2()
        valp(0) = 1
        Dim toBeEncrypted(9) As Byte
        Buffer.BlockCopy(valp, 0, toBeEncrypted, 0, 1)
        Buffer.BlockCopy(vals, 0, toBeEncrypted, 1, 8)
        Return Gen3String(des.Encrypt(toBeEncrypted)).Insert(0, "[").Insert(3, "]:")
    End Function

    ''' <summary>
    ''' Callers get a boxed Long when the type is known and a boxed Integer 0 otherwise.
    ''' </summary>
    Public ReadOnly Property VData() As Object
        Get
            If privVType <> VTYPEENUM.VTYPEUNKNOWN Then
                Return privVData
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property VType() As Object
        Get
            Return privVType
        End Get
    End Property

    ''' <summary>
    ''' Reads the C drive's volume serial number through the COM Scripting FileSystemObject.
    ''' Non-positive values are negated and offset by 2^31 into the upper UInt32 half: -5 gives
    ''' 2147483653, and 0 gives 2147483648.
    ''' </summary>
    Private Shared Function geth1() As UInt32
        Dim fso As New Scripting.FileSystemObject
        Dim serNo As Integer = CType(CType(fso, Scripting.IFileSystem3).GetDrive("C"), Scripting.IDrive).SerialNumber
        If serNo > 0 Then Return serNo
        serNo *= -1
        Return CType(serNo, UInt32) + 2147483648
    End Function

    ''' <summary>
    ''' Hashes the PhysicalAddress of whichever interface GetAllNetworkInterfaces lists first, then
    ''' applies the same sign mapping as geth1.
    ''' </summary>
    Private Shared Function geth2() As UInt32
        Dim mac As System.Net.NetworkInformation.PhysicalAddress

        Dim allnetint() As System.Net.NetworkInformation.NetworkInterface
        allnetint = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        mac = allnetint(0).GetPhysicalAddress

        Dim macnum As Integer
        macnum = mac.GetHashCode
        If macnum > 0 Then Return macnum
        macnum *= -1
        Return CType(macnum, UInt32) + 2147483648
    End Function

    ''' <summary>
    ''' Reads the bytes as UInt16 words in machine byte order and writes each word as three base-41
    ''' digits, most significant first. Since 41^3 = 68921 exceeds 65535, every word fits, and the
    ''' first digit never passes 38. Example: word 1000 gives digits 0, 24, 16, which is "0OG".
    ''' Odd-length input, or input under 2 bytes, returns an empty string.
    ''' </summary>
    Private Shared Function Gen3String(ByVal theData() As Byte) As String
        Dim charLUT As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ*#$%?"
        If theData.GetLength(0) < 2 Then Return String.Empty
        If theData.GetLength(0) Mod 2 = 1 Then Return String.Empty
        Dim ret As String = String.Empty
        Dim words(CInt((theData.GetLength(0) / 2) - 1)) As UInt16
        Buffer.BlockCopy(theData, 0, words, 0, theData.GetLength(0))
        Dim indexOne As Integer
        Dim newVal As Integer
        For Each thisWord As UInt16 In words
            indexOne = CInt(Int(thisWord / 41 ^ 2))
            newVal = thisWord - (indexOne * (41 ^ 2))
            ret &= charLUT.Chars(indexOne)
            indexOne = CInt(Int(newVal / 41))
            newVal = newVal - indexOne * 41
            ret &= charLUT.Chars(indexOne)
            ret &= charLUT.Chars(newVal)
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Each group of three characters rebuilds one word as d0*1681 + d1*41 + d2, so "0OG" gives 0 +
    ''' 984 + 16 = 1000. Lengths that are not a positive multiple of 3 return Nothing. A triple
    ''' worth more than 65535, or a character outside the table (IndexOf gives -1), makes a UInt16
    ''' conversion or sum overflow and throw.
    ''' </summary>
    Private Shared Function BytesFromGen3String(ByVal theString As String) As Byte()
        Dim charLUT As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ*#$%?"
        If theString.Length Mod 3 <> 0 OrElse theString.Length < 3 Then Return Nothing
        Dim words(CInt((theString.Length / 3) - 1)) As UInt16
        Dim ret(CInt((words.GetLength(0) * 2) - 1)) As Byte
        Dim indexOne As Integer
        For tp As Integer = 0 To theString.Length - 1
            Select Case tp Mod 3
                Case 0
                    words(CInt(Int(tp / 3))) = CType(charLUT.IndexOf(theString.Chars(tp)) * (41 ^ 2), UInt16)
                Case 1
                    indexOne = CInt(Int(tp / 3))
                    words(indexOne) += CType(charLUT.IndexOf(theString.Chars(tp)) * 41, UInt16)
                Case 2
                    indexOne = CInt(Int(tp / 3))
                    words(indexOne) += CType(charLUT.IndexOf(theString.Chars(tp)), UInt16)
            End Select
        Next
        Buffer.BlockCopy(words, 0, ret, 0, ret.GetLength(0))
        Return ret
    End Function

    ''' <summary>
    ''' Checks only that the key decodes and carries the given appId; hardware and expiry are
    ''' checked by RegistrationKey.IsValid. Exceptions thrown while decoding become False.
    ''' </summary>
    Public Shared Function IsKeyValid(ByVal theKey As String, ByVal theAppId As UInt16) As Boolean
        Try
            Dim k As New RegistrationKey(theKey)
            If k.AppId = theAppId Then Return True
            Return False
        Catch
            Return False
        End Try
    End Function

End Class
