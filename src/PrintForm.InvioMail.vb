' Sends a fixed test email with a PDF from a local temp folder attached, over SMTP with STARTTLS,
' when the send-mail button is clicked. The mail client is unlocked, configured, given a message
' and attachment, then sent before the connection is closed, and any failing step reports its
' error text and stops.
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Imports Chilkat

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    Private Sub CmdInviaMail_Click(sender As Object, e As EventArgs) Handles CmdInviaMail.Click

        Dim mailman As Chilkat.MailMan
        mailman = New Chilkat.MailMan()
        ' Unlocking must succeed before any other mail call; a failure is written only to the
        ' console.
        Dim success As Boolean = mailman.UnlockComponent("<CHILKAT_UNLOCK_CODE>")
        If (success <> True) Then
            Console.WriteLine(mailman.LastErrorText)
            Exit Sub
        End If

        mailman.SmtpHost = "smtp.office365.com"
        ' Set the SMTP login/password.
        mailman.SmtpUsername = "management@company.example"
        mailman.SmtpPassword = "<SMTP_PASSWORD>"
        ' Port 587 opens a plain connection that STARTTLS then upgrades, rather than using
        ' implicit SSL.
        mailman.SmtpPort = 587
        mailman.StartTLS = True
        mailman.SmtpSsl = False

        Dim email As Chilkat.Email
        email = New Chilkat.Email()

        email.Subject = "This is a test"
        email.Body = "This is a test"
        email.From = "treasury@company.example"
        success = email.AddTo("DirAmm", "management@company.example")
        success = email.AddCC("Tesoreria", "treasury@company.example")

        ' The call returns Nothing if the file cannot be attached, and then no mail is sent.
        Dim FileList As String = email.AddFileAttachment("C:\CAT\Temp_000.pdf")
        If (FileList Is Nothing) Then
            MsgBox(email.LastErrorText)
            Exit Sub
        End If

        success = mailman.SendEmail(email)
        If (success <> True) Then
            MsgBox(mailman.LastErrorText)
            Exit Sub
        End If

        ' A close failure is only logged, because the message has already been sent.
        success = mailman.CloseSmtpConnection()
        If (success <> True) Then
            Console.WriteLine("Connection to SMTP server not closed cleanly.")
        End If

        MsgBox("Mail Sent!")

    End Sub

End Class
