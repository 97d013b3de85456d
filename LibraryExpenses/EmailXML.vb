' Sends budget.xml as an attachment in a plain-text email to one recipient, over SMTP with SSL and
' fixed sender credentials. EmailXMLToUser builds the client and the message, shows the outcome in
' message boxes, and leaves progress or error text in the public statusmsg field for callers to
' read. The file is read from the working directory, so CreateXML.ReportXML must have written it
' before this runs.
Imports System.Net
Imports System.Net.Mail
Imports System.Windows

Public NotInheritable Class EmailXML
    Private Const port As Integer = 587
    Private Const Host As String = "smtp.1and1.com"
    Private Const email As String = "noreply@financialoutlook.example"
    Private Const password As String = "<SMTP_PASSWORD>"
    Private Const body As String = "Automatic message generated. PLEASE DON'T REPLY" & vbCrLf & vbCrLf & "Financial Outlook"
    Public statusmsg As String
    Public Sub New()
        statusmsg = Nothing
    End Sub
    Public Sub EmailXMLToUser(ByVal recepient As String)
        Dim sc As New SmtpClient(Host, port)
        Dim attach As New Mail.Attachment("budget.xml")
        Dim message As New MailMessage
        sc.UseDefaultCredentials = False
        sc.Credentials = New NetworkCredential(email, password)
        sc.EnableSsl = True
        message.From = New MailAddress(email)
        message.Attachments.Add(attach)
        Try

            ' An address that can't be parsed throws FormatException here, which the first catch
            ' handles.
            message.To.Add(recepient)

            message.Subject = "Monthly Budget generated"
            message.IsBodyHtml = False
            message.Body = body
            sc.Send(message)
            ' statusmsg changes only after Send returns. It ends as "Sending email completed" once
            ' the user closes the confirmation box.
            statusmsg = "Sending...."
            MessageBox.Show("Email sent successfully. If it is not in your inbox, please check your junk-mail.", "Email confirmation", MessageBoxButton.OK, MessageBoxImage.Information)
            statusmsg = "Sending email completed"
        Catch ex As System.FormatException
            statusmsg = "Error sending message"
            MessageBox.Show("Incorrect recipient email. A correct email address should be email@domain.com", "Recipient Email Failure", MessageBoxButton.OK, MessageBoxImage.Error)
        Catch ex As System.Net.Mail.SmtpException
            statusmsg = "Error sending message"
            MessageBox.Show("Your network blocks Financial Outlook to send an email to your recepient.", "Sending Email Failure", MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            ' Disposing the message also disposes its attachment, which releases budget.xml.
            message.Dispose()
            sc.Dispose()
        End Try

    End Sub

End Class
