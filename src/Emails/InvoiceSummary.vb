Imports System.Net.Mail
Imports System.Text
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
            Dim text As New StringBuilder()
            For Each invoice As Invoice In invoices
                text.AppendLine(String.Format("Invoice {0}, {1}, {2}: {3} {4}", invoice.Id, NoticeText.DateText(invoice.InvoiceDate), invoice.Account.CompanyName, NoticeText.Money(invoice.InvoiceTotal), invoice.InvoiceStatus))
            Next
            text.AppendLine("Invoices: " & invoices.Count & ", total " & NoticeText.Money(invoices.Sum(Function(i) i.InvoiceTotal)))
            Body = text.ToString()
        End Sub

    End Class
End Namespace
