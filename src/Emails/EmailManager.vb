Imports System.Configuration
Imports System.Net.Configuration
Imports System.Net.Mail

Namespace Emails
    Public Class EmailManager

        ''' <summary>
        ''' Sends the message through SmtpClient as system.net/mailSettings configures it; a message
        ''' without a From gets the mailSettings from address.
        ''' </summary>
        Public Shared Sub SendEmail(ByVal message As MailMessage)
            Dim smtp = CType(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), SmtpSection)
            If message.From Is Nothing Then message.From = New MailAddress(smtp.From)
            Using client As New SmtpClient()
                ' Mono's SmtpClient takes only the network settings from mailSettings, so the
                ' delivery method and pickup folder are copied here.
                client.DeliveryMethod = smtp.DeliveryMethod
                client.PickupDirectoryLocation = smtp.SpecifiedPickupDirectory.PickupDirectoryLocation
                client.Send(message)
            End Using
        End Sub

    End Class
End Namespace
