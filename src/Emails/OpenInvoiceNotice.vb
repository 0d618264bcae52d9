Imports System.Net.Mail
Imports RenbeVio.Accounting.Objects

Namespace Emails
    ''' <summary>
    ''' Tells the customer that the invoice could not be charged and stays open.
    ''' </summary>
    Public Class OpenInvoiceNotice
        Inherits MailMessage

        Public Sub New(ByVal invoice As Invoice)
            NoticeText.ToCustomer(Me, invoice.Account)
            Subject = "Invoice " & invoice.Id & ": payment not received"
            Body = "Dear " & invoice.Account.CompanyName & "," & vbCrLf & vbCrLf & _
                "We could not charge your payment method for this invoice, so it is still open. Please update your payment method." & vbCrLf & vbCrLf & _
                NoticeText.InvoiceText(invoice)
        End Sub

    End Class
End Namespace
