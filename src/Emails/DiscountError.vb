Imports System.Net.Mail
Imports RenbeVio.Accounting.Objects

Namespace Emails
    ''' <summary>
    ''' Tells billing staff that a service's discount left nothing to charge, so it was not invoiced.
    ''' </summary>
    Public Class DiscountError
        Inherits MailMessage

        Public Sub New(ByVal accountService As AccountService)
            NoticeText.ToBillingStaff(Me)
            Subject = "Discount error: " & accountService.DisplayText & " for account " & accountService.AccountId
            Body = NoticeText.AccountServiceText(accountService) & vbCrLf & _
                "The discount of " & NoticeText.Money(accountService.DiscountAmount) & _
                If(accountService.DiscountExpireDate.HasValue, " (expires " & NoticeText.DateText(accountService.DiscountExpireDate.Value) & ")", "") & _
                " leaves a total of 0 or less, so the service was not invoiced this cycle."
        End Sub

    End Class
End Namespace
