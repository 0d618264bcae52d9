Imports System.Net.Mail
Imports RenbeVio.Accounting.Objects

Namespace Emails
    ''' <summary>
    ''' Tells the customer that a service was suspended because it could not be paid.
    ''' </summary>
    Public Class UserNonPaymentNotice
        Inherits MailMessage

        Public Sub New(ByVal account As Account, ByVal accountServiceId As Integer, ByVal message As String)
            NoticeText.ToCustomer(Me, account)
            Subject = "Notice of non-payment for service " & accountServiceId
            Body = "Dear " & account.CompanyName & "," & vbCrLf & vbCrLf & _
                "Service " & accountServiceId & " on your account is suspended: " & message & vbCrLf & _
                "Please update your payment method to restore the service."
        End Sub

    End Class
End Namespace
