''' <summary>
''' Saves an invoice with two line items and a declined transaction, and reads it back field by
''' field. It then marks the invoice paid with a second, approved transaction and checks the update.
''' </summary>
Public Class InvoiceTests

    <Fact>
    Public Sub AnInvoiceIsSavedReadBackAndUpdated()
        Dim account As Account = NewAccount(NewService())
        AccountController.AddAccount(account)
        Dim accountService As AccountService = account.AccountServices(0)
        ' A time of 9:00 three days back lets the read-back check that the time of day survives
        ' the save.
        Dim invoiceDate As Date = Date.Today.AddDays(-3).AddHours(9)

        Dim invoice As New Invoice With {.Account = account, .PaymentMethod = accountService.PaymentMethod, .InvoiceDate = invoiceDate, .InvoiceTotal = 35.5D}
        invoice.LineItems.Add(New LineItem With {.AccountService = accountService, .Price = 30D, .Comments = "Monthly"})
        invoice.LineItems.Add(New LineItem With {.AccountService = accountService, .Price = 5.5D, .Comments = "Calls"})
        ' GatewayTransactionId 0 with IsSuccessful False stands for a charge the gateway declined.
        invoice.Transactions.Add(New Transaction With {.TransactionDate = invoiceDate, .TransactionAmount = 35.5D, .TransactionType = TransactionType.Invoice,
                                                      .GatewayTransactionId = 0, .Description = "DECLINED", .IsSuccessful = False})
        AccountController.SaveInvoice(invoice)

        Dim loaded As Invoice = AccountController.GetInvoiceById(invoice.Id)
        Assert.Equal(account.Id, loaded.Account.Id)
        Assert.Equal(accountService.PaymentMethod.Id, loaded.PaymentMethod.Id)
        Assert.Equal(invoiceDate, loaded.InvoiceDate)
        ' No status was given, yet the saved invoice reads back as Open.
        Assert.Equal(InvoiceStatus.Open, loaded.InvoiceStatus)
        Assert.Equal(35.5D, loaded.InvoiceTotal)
        ' Line items come back in the order they were added.
        Assert.Equal({"Monthly", "Calls"}, loaded.LineItems.Select(Function(l) l.Comments))
        Assert.Equal({30D, 5.5D}, loaded.LineItems.Select(Function(l) l.Price))
        Assert.All(loaded.LineItems, Sub(l) Assert.Equal(accountService.Id, l.AccountService.Id))
        Assert.Equal("DECLINED", Assert.Single(loaded.Transactions).Description)

        loaded.InvoiceStatus = InvoiceStatus.PaymentReceived
        loaded.Transactions.Add(New Transaction With {.TransactionDate = DateTime.Now, .TransactionAmount = 35.5D, .TransactionType = TransactionType.Invoice,
                                                     .GatewayTransactionId = 77, .Description = "APPROVED", .IsSuccessful = True})
        AccountController.SaveInvoice(loaded)

        Dim updated As Invoice = AccountController.GetInvoiceById(invoice.Id)
        ' The invoice was saved as PaymentReceived and reads back as Paid.
        Assert.Equal(InvoiceStatus.Paid, updated.InvoiceStatus)
        ' The second save neither repeats the line items nor drops the declined transaction; the
        ' approved one follows it.
        Assert.Equal(2, updated.LineItems.Count)
        Assert.Equal({False, True}, updated.Transactions.Select(Function(t) t.IsSuccessful))
        Assert.Equal(77, updated.Transactions(1).GatewayTransactionId)
        ' An unknown id yields Nothing rather than an exception.
        Assert.Null(AccountController.GetInvoiceById(-1))
    End Sub

End Class
