Imports System.Net.Mail
Imports RenbeVio.Accounting.Objects

Namespace Emails
    ''' <summary>
    ''' Tells billing staff that a service could not be priced, so it was not invoiced.
    ''' </summary>
    Public Class NoticeOfNonPayment
        Inherits MailMessage

        Public Sub New(ByVal accountService As AccountService, ByVal message As String)
            NoticeText.ToBillingStaff(Me)
            Subject = "Service not invoiced: " & accountService.DisplayText & " for account " & accountService.AccountId
            Body = NoticeText.AccountServiceText(accountService) & vbCrLf & _
                "The service was not invoiced this cycle: " & message
        End Sub

    End Class
End Namespace
