Imports System.Reflection
Imports System.Net.Mail
Imports System.Net

Namespace Remote
Public Module Email
    Public Sub SendMail(to_address As String, from_address As String, pass As String, text As String, subject As String)

        Dim SmtpMail As New MailMessage()
        SmtpMail.Sender = New System.Net.Mail.MailAddress("report@instrument-reports.example")
        SmtpMail.From = New System.Net.Mail.MailAddress("report@instrument-reports.example")
        SmtpMail.To.Add(New System.Net.Mail.MailAddress(to_address))
        SmtpMail.Subject = subject
        SmtpMail.Body = text
        Dim SmtpServer As New SmtpClient()
        SmtpServer.Host = "Smtp.gmail.com"
        SmtpServer.Port = 587
        SmtpServer.EnableSsl = True

        SmtpServer.Credentials = New NetworkCredential(from_address, pass)
        SmtpServer.Send(SmtpMail)

    End Sub
End Module
End Namespace
