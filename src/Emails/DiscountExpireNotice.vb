Imports System.Net.Mail
Imports System.Text
Imports RenbeVio.Accounting.Objects

Namespace Emails
    ''' <summary>
    ''' Lists for billing staff the account services whose discount expires today.
    ''' </summary>
    Public Class DiscountExpireNotice
        Inherits MailMessage

        Public Sub New(ByVal accountServices As List(Of AccountService))
            NoticeText.ToBillingStaff(Me)
            ' The subject's date is the current date, not one read from the services. An empty
            ' list gives a subject ending in ": 0" and an empty body.
            Subject = "Discounts expiring on " & NoticeText.DateText(DateTime.Now) & ": " & accountServices.Count
            Dim text As New StringBuilder()
            ' One line for each service, in list order.
            For Each accountService As AccountService In accountServices
                text.AppendLine(NoticeText.AccountServiceText(accountService) & ", discount " & NoticeText.Money(accountService.DiscountAmount))
            Next
            Body = text.ToString()
        End Sub

    End Class
End Namespace
