Imports System.Net.Mail
Imports RenbeVio.Accounting.Objects

Namespace Emails
    ''' <summary>
    ''' Lists for billing staff the open invoices charged again, with their status after payment.
    ''' </summary>
    Public Class OpenInvoiceSummary
        Inherits MailMessage

        Public Sub New(ByVal invoices As List(Of Invoice))
            NoticeText.ToBillingStaff(Me)
            Subject = "Open invoices charged again on " & NoticeText.DateText(DateTime.Now) & ": " & invoices.Count
            Body = NoticeText.InvoiceListText(invoices)
        End Sub

    End Class
End Namespace
