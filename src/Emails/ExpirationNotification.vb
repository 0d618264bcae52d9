Imports System.Net.Mail
Imports RenbeVio.Accounting.Objects

Namespace Emails
    ''' <summary>
    ''' Tells the customer that the card on file expires soon; monthOffset is the number of months
    ''' from now (0 this month).
    ''' </summary>
    Public Class ExpirationNotification
        Inherits MailMessage

        Public Sub New(ByVal monthOffset As Integer, ByVal paymentMethod As PaymentMethod, ByVal account As Account)
            NoticeText.ToCustomer(Me, account)
            Dim card As CreditCard = paymentMethod.CreditCard
            Dim expiry As String = card.GetTwoDigitMonth() & "/" & card.ExpirationYear
            ' Only the last four digits are shown.
            Dim number As String = If(card.CardNumber, String.Empty)
            If number.Length > 4 Then number = New String("*"c, number.Length - 4) & number.Substring(number.Length - 4)
            Subject = "Your credit card on file expires " & expiry
            Body = "Dear " & account.CompanyName & "," & vbCrLf & vbCrLf & _
                "The " & paymentMethod.PaymentMethodType.ToString() & " card " & number & " on file for your account expires " & expiry & _
                If(monthOffset = 0, " (this month)", If(monthOffset = 1, " (next month)", " (in " & monthOffset & " months)")) & "." & vbCrLf & _
                "Please update your payment method so your service is not interrupted."
        End Sub

    End Class
End Namespace
