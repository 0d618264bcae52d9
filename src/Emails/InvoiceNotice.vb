Imports System.Net.Mail
Imports RenbeVio.Accounting.Objects

Namespace Emails
    ''' <summary>
    ''' Tells the customer that the invoice was charged.
    ''' </summary>
    Public Class InvoiceNotice
        Inherits MailMessage

        Public Sub New(ByVal invoice As Invoice)
            ' Sent to invoice.Account's company contact, so Account and its CompanyContact must
            ' both be set before the message is built.
            NoticeText.ToCustomer(Me, invoice.Account)
            Subject = "Invoice " & invoice.Id & ": payment received"
            ' The body ends with the shared invoice block: number, date, lines, total and status.
            Body = "Dear " & invoice.Account.CompanyName & "," & vbCrLf & vbCrLf & _
                "Thank you, your payment for this invoice was received." & vbCrLf & vbCrLf & _
                NoticeText.InvoiceText(invoice)
        End Sub

    End Class
End Namespace
