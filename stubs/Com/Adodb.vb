' Stand-in for the COM class ADODB.Stream (ActiveX Data Objects): there is no COM here.
' It holds the bytes CDO.Message.GetStream hands back and reads them out in order.
Namespace ADODB

    Public Enum StreamTypeEnum
        adTypeBinary = 1
        adTypeText = 2
    End Enum

    Public Class Stream
        Public Type As StreamTypeEnum = StreamTypeEnum.adTypeText
        Private ReadOnly _data() As Byte
        Private _position As Integer

        Public Sub New(ByVal data() As Byte)
            _data = data
        End Sub

        Public ReadOnly Property Size() As Integer
            Get
                Return _data.Length
            End Get
        End Property

        ' Returns up to NumBytes bytes from the current position as a Byte array.
        Public Function Read(ByVal NumBytes As Integer) As Object
            Dim count As Integer = Math.Min(NumBytes, _data.Length - _position)
            Dim result(count - 1) As Byte
            Array.Copy(_data, _position, result, 0, count)
            _position += count
            Return result
        End Function
    End Class

End Namespace
