Imports System.Xml.Linq

Public Class QuickBooksTests

    ''' <summary>
    ''' The QuickBooks company, kept by the stand-in in a file of the run folder. All tests share it, as
    ''' they share the billing database whose invoices every sync may take up.
    ''' </summary>
    Private Const Company As String = "/tmp/renbevio/quickbooks-company.xml"

    ''' <summary>
    ''' Syncs with the QuickBooks company and returns its XML.
    ''' </summary>
    Private Shared Function Sync() As XElement
        AccountController.SyncInvoicesWithQuickBooks("", Company)
        Return XElement.Load(Company)
    End Function

    <Fact>
    Public Sub NewInvoicesAreAddedToQuickBooks()
        Dim ip As String = "10.0.0." & New Random().Next(2, 250)
        AccountController.UpdateQuickBooksIp(ip)
        Assert.Equal(ip, AccountController.GetQuickBooksIp())

        Dim invoice As Invoice = ChargingTests.NewInvoice("QB-ITEM-7")
        Assert.True(AccountController.IsSyncDataAvailable())
        Dim qb As XElement = Sync()
        Dim synced As Invoice = AccountController.GetInvoiceById(invoice.Id)
        Assert.NotEqual("", synced.QuickBooksInvoiceNumber)
        Dim qbInvoice As XElement = Assert.Single(qb.<Invoice>, Function(i) i.@RefNumber = synced.QuickBooksInvoiceNumber)
        Assert.Equal(invoice.Account.QuickBooksAccountId, qbInvoice.@CustomerId)
        Assert.Equal({"QB-ITEM-7:1250"}, qbInvoice.<Item>.Select(Function(i) i.@ItemId & ":" & i.@Amount))
        Assert.False(synced.QuickBooksPaymentRecorded)
        Assert.InRange(AccountController.GetLastSyncDate(), DateTime.Now.AddMinutes(-1), DateTime.Now)
        ' A server whose culture puts the day first reads back the date it stored.
        InCulture("en-GB", Sub()
                               Sync()
                               Assert.InRange(AccountController.GetLastSyncDate(), DateTime.Now.AddMinutes(-1), DateTime.Now)
                           End Sub)
        ' Once synced, only invoices QuickBooks never takes (void ones) can be left without a number.
        Assert.Equal(CLng(Sql("accountdb", "SELECT count(*) FROM ""Invoices"" WHERE ""QBInvoiceNumber"" = ''")) > 0, AccountController.IsSyncDataAvailable())
    End Sub

    <Fact>
    Public Sub APaidInvoiceHasItsPaymentRecordedOnce()
        Dim invoice As Invoice = ChargingTests.Charge(True, ChargingTests.NewInvoice())(0)
        Sync()
        invoice = AccountController.GetInvoiceById(invoice.Id)
        Assert.True(invoice.QuickBooksPaymentRecorded)
        ' Synced again after a change, and after losing the recorded flag: QuickBooks already has it.
        AccountController.SaveInvoice(invoice)
        Sync()
        Sql("accountdb", "UPDATE ""Invoices"" SET ""QBPaymentRecord"" = false WHERE ""InvoiceId"" = @p0", invoice.Id)
        Dim payment As XElement = Assert.Single(Sync().<Payment>, Function(p) p.@RefNumber = invoice.QuickBooksInvoiceNumber)
        Assert.Equal(invoice.Account.QuickBooksAccountId, payment.@CustomerId)
        Assert.Equal("1250", payment.@Amount)
        Assert.Equal("VISA", payment.@PaymentMethodName)
        Assert.Equal(invoice.Transactions(0).TransactionDate.ToString("MM/dd/yyyy"), payment.@TransactionDate)
        Assert.True(AccountController.GetInvoiceById(invoice.Id).QuickBooksPaymentRecorded)
    End Sub

    <Fact>
    Public Sub TransactionsWithoutAQuickBooksNumberAreExported()
        Dim invoice As Invoice = ChargingTests.Charge(False, ChargingTests.NewInvoice())(0)
        Dim trxId As Integer = invoice.Transactions(0).Id
        Assert.Contains(AccountController.ExportTransactions(), Function(t) t.TransactionId = trxId AndAlso t.TransactionAmount = 12.5D)

        AccountController.UpdateTransaction(trxId, "QB-" & trxId)
        Assert.DoesNotContain(AccountController.ExportTransactions(), Function(t) t.TransactionId = trxId)
        Assert.Equal("QB-" & trxId, Sql("accountdb", "SELECT ""QBInvoiceNumber"" FROM ""Transactions"" WHERE ""TransactionId"" = @p0", trxId))
    End Sub

End Class
