' Small working replacement for BeaconException, the maker's exception mailer: SendEmail mails a
' handled exception through System.Net.Mail, as the caller's system.net/mailSettings set it up.
Imports System.Configuration
Imports System.Net.Configuration
Imports System.Net.Mail

Public Class HandledExceptionManager

    ''' <summary>
    ''' Mails the exception's type, message and stack trace to appSettings "ExceptionEmailAddress",
    ''' or to the mailSettings from address when that setting is missing.
    ''' </summary>
    Public Shared Sub SendEmail(ex As Exception)
        Dim smtp = CType(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), SmtpSection)
        Dim fromAddress As String = If(smtp Is Nothing, Nothing, smtp.From)
        Dim toAddress As String = ConfigurationManager.AppSettings("ExceptionEmailAddress")
        If String.IsNullOrEmpty(toAddress) Then toAddress = fromAddress

        Using mm As New MailMessage(fromAddress, toAddress)
            ' A subject may not hold line breaks.
            mm.Subject = String.Format("Handled exception {0}: {1}", ex.GetType().FullName, ex.Message).Replace(vbCr, " ").Replace(vbLf, " ")
            mm.Body = String.Format("Type: {0}{3}Message: {1}{3}Stack trace:{3}{2}", ex.GetType().FullName, ex.Message, ex.StackTrace, vbCrLf)
            Using client As New SmtpClient()
                ' Mono's SmtpClient reads only the network settings from config, so the delivery
                ' method and pickup directory are copied here.
                If smtp IsNot Nothing Then
                    client.DeliveryMethod = smtp.DeliveryMethod
                    client.PickupDirectoryLocation = smtp.SpecifiedPickupDirectory.PickupDirectoryLocation
                End If
                client.Send(mm)
            End Using
        End Using
    End Sub

End Class
