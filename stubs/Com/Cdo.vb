' Stand-in for the COM class CDO.Message (Collaboration Data Objects): there is no COM here.
' It builds the real MIME message with MimeKit and hands its bytes back as an ADODB.Stream.
Namespace CDO

    Public Class Message
        Public Subject As String
        Public HTMLBody As String
        Private ReadOnly _attachments As New List(Of String)

        ' Takes a file:// URL, as CDO does, and attaches the file under its own name.
        Public Function AddAttachment(ByVal URL As String) As Object
            _attachments.Add(New Uri(URL).LocalPath)
            Return Nothing
        End Function

        ' The whole message as MIME, headers included.
        Public Function GetStream() As ADODB.Stream
            Dim builder As New MimeKit.BodyBuilder()
            builder.HtmlBody = HTMLBody
            For Each file As String In _attachments
                builder.Attachments.Add(file)
            Next
            Dim mime As New MimeKit.MimeMessage()
            mime.Subject = Subject
            mime.Body = builder.ToMessageBody()
            Using ms As New MemoryStream()
                mime.WriteTo(ms)
                Return New ADODB.Stream(ms.ToArray())
            End Using
        End Function
    End Class

End Namespace
