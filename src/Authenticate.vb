Imports System.Web
Imports System.Net.Mail
Imports System.Configuration

Namespace Passwordstate

    ''' <summary>
    ''' Mails one plain-text alert per failed login to the FailedLoginAlertEmail app setting, e.g.
    ''' "User 'corp\alice' failed to authenticate (Active Directory Authentication) from
    ''' 127.0.0.1.".
    ''' </summary>
    Public Class Authenticate

        ' Mails the alert address that a user failed to authenticate, and from where.
        Public Shared Sub SendFailedLoginAttemptAlert(userID As String, authenticationType As String)
            Dim message As New MailMessage()
            message.To.Add(ConfigurationManager.AppSettings("FailedLoginAlertEmail"))
            message.Subject = "Failed login attempt"
            message.Body = "User '" & userID & "' failed to authenticate (" & authenticationType & " Authentication) from " & HttpContext.Current.Request.UserHostAddress & "."

            ' With no arguments, SmtpClient takes its host and sender from the application's mail
            ' settings.
            Dim client As New SmtpClient()
            client.Send(message)
            message.Dispose()
        End Sub

    End Class

End Namespace
