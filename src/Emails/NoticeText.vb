Imports System.Configuration
Imports System.Globalization
Imports System.Net.Mail
Imports System.Text
Imports RenbeVio.Accounting.Objects

Namespace Emails
    ''' <summary>
    ''' Recipients and text pieces that several notices share.
    ''' </summary>
    Friend NotInheritable Class NoticeText

        ''' <summary>
        ''' Addresses the message to the billing staff, appSettings "BillingEmailAddress".
        ''' </summary>
        Public Shared Sub ToBillingStaff(ByVal message As MailMessage)
            message.To.Add(ConfigurationManager.AppSettings("BillingEmailAddress"))
        End Sub

        ''' <summary>
        ''' Addresses the message to the account's company contact.
        ''' </summary>
        Public Shared Sub ToCustomer(ByVal message As MailMessage, ByVal account As Account)
            message.To.Add(account.CompanyContact.EmailAddress)
        End Sub

        Public Shared Function Money(ByVal amount As Decimal) As String
            Return amount.ToString("0.00", CultureInfo.InvariantCulture)
        End Function

        Public Shared Function DateText(ByVal value As Date) As String
            Return value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' The invoice's number, date, lines with their comments, total and status.
        ''' </summary>
        Public Shared Function InvoiceText(ByVal invoice As Invoice) As String
            Dim text As New StringBuilder()
            text.AppendLine("Invoice number: " & invoice.Id)
            text.AppendLine("Invoice date: " & DateText(invoice.InvoiceDate))
            For Each line As LineItem In invoice.LineItems
                text.AppendLine("  " & line.AccountService.DisplayText & ": " & Money(line.Price) & If(String.IsNullOrEmpty(line.Comments), "", " (" & line.Comments & ")"))
            Next
            text.AppendLine("Total: " & Money(invoice.InvoiceTotal))
            text.AppendLine("Status: " & invoice.InvoiceStatus.ToString())
            Return text.ToString()
        End Function

        ''' <summary>
        ''' One line for each invoice (number, date, company, total, status), then their count and total.
        ''' </summary>
        Public Shared Function InvoiceListText(ByVal invoices As List(Of Invoice)) As String
            Dim text As New StringBuilder()
            For Each invoice As Invoice In invoices
                text.AppendLine(String.Format("Invoice {0}, {1}, {2}: {3} {4}", invoice.Id, DateText(invoice.InvoiceDate), invoice.Account.CompanyName, Money(invoice.InvoiceTotal), invoice.InvoiceStatus))
            Next
            text.AppendLine("Invoices: " & invoices.Count & ", total " & Money(invoices.Sum(Function(i) i.InvoiceTotal)))
            Return text.ToString()
        End Function

        ''' <summary>
        ''' One line naming the account service, its account and its service.
        ''' </summary>
        Public Shared Function AccountServiceText(ByVal accountService As AccountService) As String
            Return String.Format("Account {0} ({1}), account service {2}: {3}", accountService.AccountId, accountService.CompanyName, accountService.Id, accountService.DisplayText)
        End Function

        Public Shared Function ContractorText(ByVal contractor As Contractor) As String
            Return String.Format("User id {0}, contractor id {1}, motor club {2}, {3}", contractor.UserId, contractor.ContractorId, contractor.MotorClub, If(contractor.AccountServiceId > 0, "account service id " & contractor.AccountServiceId, "no account service"))
        End Function

    End Class
End Namespace
