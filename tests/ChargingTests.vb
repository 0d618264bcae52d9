''' <summary>
''' Covers the payment path. NewInvoice saves a 12.50 invoice on a new account and service, and
''' Charge runs AccountController.ProcessInvoices with sales approved or declined, then reloads the
''' invoices. The tests check statuses, stored transactions, customer mails and the OrderNumber
''' counter in AccountDictionary. Charge sets sales back to declined in a Finally, so an approving
''' test never leaves later charges approved. The counter is shared database state, read and
''' restored directly through SQL.
''' </summary>
Public Class ChargingTests

    ''' <summary>
    ''' A saved open invoice of 12.50 for a new account (with a card on the gateway) whose one
    ''' service has the given QuickBooks product id, made the way the web site makes them.
    ''' </summary>
    Friend Shared Function NewInvoice(Optional ByVal qbProductId As String = "QB-ITEM") As Invoice
        Dim service As New Service With {.ServiceName = Unique("Service"), .DisplayText = Unique("Display"), .QuickBooksProductId = qbProductId}
        AccountController.AddService(service)
        Dim account As Account = NewAccount(service)
        ' A unique customer id and a GUID-based e-mail address let MailTo find exactly one mail
        ' for this invoice.
        account.QuickBooksAccountId = Unique("QBC")
        account.CompanyContact.EmailAddress = Guid.NewGuid().ToString("N") & "@example.com"
        AccountController.AddAccount(account)

        ' Reloaded so the invoice points at the stored account service and payment method rather
        ' than the objects given to AddAccount.
        account = AccountController.GetAccountById(account.Id)
        Dim accountService As AccountService = account.AccountServices(0)
        Dim invoice As New Invoice With {.Account = account, .PaymentMethod = accountService.PaymentMethod, .InvoiceDate = DateTime.Now, .InvoiceTotal = 12.5D}
        invoice.LineItems.Add(New LineItem With {.AccountService = accountService, .Price = 12.5D, .Comments = "Monthly"})
        AccountController.SaveInvoice(invoice)
        Return invoice
    End Function

    ''' <summary>
    ''' Charges the invoices through ProcessInvoices, with sales approved or declined, and reloads them.
    ''' </summary>
    Friend Shared Function Charge(ByVal approve As Boolean, ByVal ParamArray invoices() As Invoice) As List(Of Invoice)
        ApproveSales(approve)
        Try
            ' Each invoice is then reloaded by Id, so callers see the stored status and
            ' transactions rather than the objects passed in.
            AccountController.ProcessInvoices(invoices.ToList())
        Finally
            ApproveSales(False)
        End Try
        Return invoices.Select(Function(i) AccountController.GetInvoiceById(i.Id)).ToList()
    End Function

    Private Shared Function MailTo(ByVal invoice As Invoice) As String
        Return Assert.Single(Mails(), Function(m) m.Contains("To: " & invoice.Account.CompanyContact.EmailAddress))
    End Function

    <Fact>
    Public Sub AnApprovedSaleMarksTheInvoicePaidAndMailsTheCustomer()
        ClearMail()
        Dim invoice As Invoice = Charge(True, NewInvoice())(0)

        Assert.Equal(InvoiceStatus.PaymentReceived, invoice.InvoiceStatus)
        Dim tran As Transaction = Assert.Single(invoice.Transactions)
        Assert.True(tran.IsSuccessful)
        Assert.Equal("APPROVED", tran.Description)
        Assert.Equal(12.5D, tran.TransactionAmount)
        Dim mail As String = MailTo(invoice)
        Assert.Contains("payment received", mail)
        Assert.Contains("Invoice number: " & invoice.Id, mail)
        Assert.Contains("Total: 12.50", mail)
    End Sub

    <Fact>
    Public Sub DeclinedAndExpiredInvoicesStayUnpaidAndOnlySalesUseOrderNumbers()
        ClearMail()
        Dim expired As Invoice = NewInvoice()
        expired.InvoiceStatus = InvoiceStatus.Expired
        ' Saved as Expired first, so it is left out of the declined run and charged alone later
        ' with sales approved.
        AccountController.SaveInvoice(expired)
        Dim invoices As List(Of Invoice) = Charge(False, NewInvoice(), NewInvoice())

        ' Each sale takes the next order number, which becomes the gateway transaction id; the
        ' expired invoice never reaches the gateway, even with sales approved.
        Dim first As Transaction = Assert.Single(invoices(0).Transactions)
        Dim last As Transaction = Assert.Single(invoices(1).Transactions)
        ' Consecutive sales take consecutive order numbers, and the stored counter ends one past
        ' the last one used.
        Assert.Equal(first.GatewayTransactionId + 1, last.GatewayTransactionId)
        Assert.Equal((last.GatewayTransactionId + 1).ToString(), CStr(Sql("accountdb", "SELECT ""Value"" FROM ""AccountDictionary"" WHERE ""Name"" = 'OrderNumber'")))
        For Each declined In invoices
            Assert.Equal(InvoiceStatus.Open, declined.InvoiceStatus)
            Assert.False(declined.Transactions(0).IsSuccessful)
            Assert.Equal("Payment Rejected: DECLINED", declined.Transactions(0).Description)
            Dim mail As String = MailTo(declined)
            Assert.Contains("payment not received", mail)
            Assert.Contains("Invoice number: " & declined.Id, mail)
        Next

        invoices = Charge(True, expired)
        Assert.Equal(InvoiceStatus.Expired, invoices(0).InvoiceStatus)
        Dim tran As Transaction = Assert.Single(invoices(0).Transactions)
        Assert.False(tran.IsSuccessful)
        ' An expired invoice takes no order number: the attempt has gateway id 0 and the counter
        ' is unchanged.
        Assert.Equal(0, tran.GatewayTransactionId)
        Assert.Equal("Not Processed Because of Expired Credit Card.", tran.Description)
        Assert.Equal((last.GatewayTransactionId + 1).ToString(), CStr(Sql("accountdb", "SELECT ""Value"" FROM ""AccountDictionary"" WHERE ""Name"" = 'OrderNumber'")))
        Assert.Contains("Invoice number: " & expired.Id, MailTo(expired))

        ' A payment that fails before it takes an order number still stores the invoice with its
        ' failed transaction; an internal error mails the customer nothing.
        Sql("accountdb", "UPDATE ""AccountDictionary"" SET ""Value"" = 'none' WHERE ""Name"" = 'OrderNumber'")
        ' With the counter set to a non-numeric value, no order number can be taken; the Finally
        ' restores the counter even if the charge throws.
        Try
            ClearMail()
            invoices = Charge(True, NewInvoice())
        Finally
            Sql("accountdb", "UPDATE ""AccountDictionary"" SET ""Value"" = @p0 WHERE ""Name"" = 'OrderNumber'", (last.GatewayTransactionId + 1).ToString())
        End Try
        Assert.Equal(InvoiceStatus.Open, invoices(0).InvoiceStatus)
        tran = Assert.Single(invoices(0).Transactions)
        Assert.False(tran.IsSuccessful)
        Assert.Equal(0, tran.GatewayTransactionId)
        ' The error is stored as a failed transaction with this prefix, the invoice stays Open,
        ' and the customer gets no mail.
        Assert.StartsWith("Internal System Error: ", tran.Description)
        Assert.DoesNotContain(Mails(), Function(m) m.Contains("To: " & invoices(0).Account.CompanyContact.EmailAddress))
    End Sub

    <Fact>
    Public Sub PaymentsMadeAtTheSameTimeTakeDifferentOrderNumbers()
        Dim invoice As Invoice = NewInvoice()
        ' Twelve slots, indexes 0 to 11, one per payment.
        Dim orderNumbers(11) As String
        Parallel.For(0, orderNumbers.Length, New ParallelOptions With {.MaxDegreeOfParallelism = 4},
            Sub(i)
                ' A declined sale throws SagePaymentsException, which is ignored; only the order
                ' numbers written back are checked.
                Try
                    ' The order number comes back through the last argument, and each parallel
                    ' call writes only its own slot.
                    AccountController.ProcessPayment(invoice.Account, invoice.PaymentMethod, 1D, orderNumbers(i))
                Catch declined As SagePaymentsException
                End Try
            End Sub)
        ' Twelve distinct values show that no two concurrent payments took the same order number.
        Assert.Equal(orderNumbers.Length, orderNumbers.Distinct().Count())
    End Sub

End Class
