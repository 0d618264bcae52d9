Imports System.Net.Mail
Imports RenbeVio.Accounting.Objects

Namespace Emails
    ''' <summary>
    ''' Lists for billing staff the invoices of a billing run for due services, with their status after payment.
    ''' </summary>
    Public Class InvoiceSummary
        Inherits MailMessage

        Public Sub New(ByVal invoices As List(Of Invoice))
            NoticeText.ToBillingStaff(Me)
            Subject = "Invoices created and charged on " & NoticeText.DateText(DateTime.Now) & ": " & invoices.Count
            Body = NoticeText.InvoiceListText(invoices)
        End Sub

    End Class
End Namespace
