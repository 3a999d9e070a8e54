' Stand-in for the Chilkat .NET mail component (Chilkat.MailMan, Chilkat.Email) as
' PrintForm.CmdInviaMail_Click uses it. Mail goes out through System.Net.Mail. The SMTP server is
' the one of this machine named by the environment variables WA1_SMTP_HOST (default 127.0.0.1)
' and WA1_SMTP_PORT (default 25), reached without TLS or credentials; the host, port, login and TLS
' settings the program gives are kept but not used.
Imports System.IO
Imports System.Net.Mail

Namespace Chilkat

    Public Class MailMan
        Private mClient As SmtpClient

        Public Property SmtpHost As String
        Public Property SmtpUsername As String
        Public Property SmtpPassword As String
        Public Property SmtpPort As Integer = 25
        Public Property StartTLS As Boolean
        Public Property SmtpSsl As Boolean
        Public ReadOnly Property LastErrorText As String = ""

        ' Not a licence check of the program: the component is always unlocked.
        Public Function UnlockComponent(ByVal unlockCode As String) As Boolean
            Return True
        End Function

        Public Function SendEmail(ByVal email As Email) As Boolean
            Try
                If mClient Is Nothing Then
                    Dim porta As String = Environment.GetEnvironmentVariable("WA1_SMTP_PORT")
                    mClient = New SmtpClient(If(Environment.GetEnvironmentVariable("WA1_SMTP_HOST"), "127.0.0.1"), If(String.IsNullOrEmpty(porta), 25, CInt(porta)))
                End If
                Using msg As MailMessage = email.Messaggio()
                    mClient.Send(msg)
                End Using
                _LastErrorText = ""
                Return True
            Catch ex As Exception
                _LastErrorText = ex.Message & If(ex.InnerException Is Nothing, "", vbCrLf & ex.InnerException.Message)
                Return False
            End Try
        End Function

        Public Function CloseSmtpConnection() As Boolean
            If mClient IsNot Nothing Then mClient.Dispose()
            mClient = Nothing
            Return True
        End Function
    End Class

    Public Class Email
        Private ReadOnly mTo As New List(Of MailAddress)
        Private ReadOnly mCC As New List(Of MailAddress)
        Private ReadOnly mAllegati As New List(Of String)

        Public Property Subject As String = ""
        Public Property Body As String = ""
        Public Property From As String = ""
        Public ReadOnly Property LastErrorText As String = ""

        Public Function AddTo(ByVal friendlyName As String, ByVal emailAddress As String) As Boolean
            Return Aggiungi(mTo, friendlyName, emailAddress)
        End Function

        Public Function AddCC(ByVal friendlyName As String, ByVal emailAddress As String) As Boolean
            Return Aggiungi(mCC, friendlyName, emailAddress)
        End Function

        ' Returns the content type of the attachment, or Nothing when the file cannot be read. The
        ' file is opened rather than tested with File.Exists, which Mono does not map for
        ' MONO_IOMAP paths such as C:\CAT\Temp_000.pdf.
        Public Function AddFileAttachment(ByVal path As String) As String
            Try
                File.OpenRead(path).Dispose()
            Catch ex As Exception
                _LastErrorText = ex.Message
                Return Nothing
            End Try
            mAllegati.Add(path)
            Return Tipo(path)
        End Function

        Private Shared Function Tipo(ByVal file As String) As String
            Return If(Path.GetExtension(file).ToLower = ".pdf", "application/pdf", "application/octet-stream")
        End Function

        Private Function Aggiungi(ByVal lista As List(Of MailAddress), ByVal nome As String, ByVal indirizzo As String) As Boolean
            Try
                lista.Add(New MailAddress(indirizzo, nome))
                Return True
            Catch ex As FormatException
                Return False
            End Try
        End Function

        Friend Function Messaggio() As MailMessage
            Dim msg As New MailMessage With {.From = New MailAddress(From), .Subject = Subject, .Body = Body}
            For Each a As MailAddress In mTo
                msg.To.Add(a)
            Next
            For Each a As MailAddress In mCC
                msg.CC.Add(a)
            Next
            For Each f As String In mAllegati
                msg.Attachments.Add(New Attachment(f, Tipo(f)))
            Next
            Return msg
        End Function
    End Class

End Namespace
