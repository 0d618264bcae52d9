''' <summary>
''' Exercises payment methods against both the database and the Sage payments gateway: adding and
''' updating cards and checks, how card and account numbers are masked in each, and when a method
''' counts as in use or as having a failed last invoice. Each test adds its own account from
''' NewAccount, whose service already carries a card. The gateway side is read through a
''' SagePaymentsController built from the stored merchant credentials. NewInvoice builds the unsaved
''' invoices that the last test saves in date order.
''' </summary>
Public Class PaymentMethodTests

    <Fact>
    Public Sub PaymentMethodsAreAddedReadAndUpdatedWithTheGateway()
        Dim account As Account = NewAccount(NewService())
        AccountController.AddAccount(account)
        Dim gateway As New SagePaymentsController(AccountController.GetMerchantId(), AccountController.GetMerchantKey())

        Dim card As PaymentMethod = NewCard("5500000000000004")
        card.PaymentMethodType = PaymentMethodType.MasterCard
        AccountController.AddPaymentMethod(account.Id, card)
        ' Two, since the account's service from NewAccount already brings one.
        Assert.Equal(2, AccountController.GetPaymentMethodsByAccount(account.Id).Count)
        Dim loaded As PaymentMethod = AccountController.GetPaymentMethodById(card.Id)
        Assert.Equal(PaymentMethodType.MasterCard, loaded.PaymentMethodType)
        ' Only the last four digits stay readable, in the database and at the gateway alike.
        Assert.Equal("************0004", loaded.CreditCard.CardNumber)
        ' December of next year is the expiry NewCard gives.
        Assert.Equal({12, Date.Today.Year + 1}, {loaded.CreditCard.ExpirationMonth, loaded.CreditCard.ExpirationYear})
        Assert.Equal({"Pat", "Springfield"}, {loaded.BillingContact.FirstName, loaded.BillingAddress.City})
        Assert.Equal("************0004", CStr(gateway.GetCreditCardNumber(account.GatewayCustomerId, loaded.GatewayPayerId)))

        ' A full number goes to the gateway and is stored masked.
        loaded.CreditCard.CardNumber = "4222222222222"
        loaded.CreditCard.ExpirationMonth = 3
        AccountController.UpdatePaymentMethod(account.Id, loaded)
        Dim updated As PaymentMethod = AccountController.GetPaymentMethodById(card.Id)
        ' The full 13-digit number is sent to the gateway and stored as nine stars followed by its
        ' last four.
        Assert.Equal({"*********2222", "3"}, {updated.CreditCard.CardNumber, updated.CreditCard.ExpirationMonth.ToString()})
        Assert.Equal("*********2222", CStr(gateway.GetCreditCardNumber(account.GatewayCustomerId, updated.GatewayPayerId)))

        ' The account-service overload only updates the gateway payer.
        Dim accountService As AccountService = AccountController.GetAccountById(account.Id).AccountServices(0)
        accountService.PaymentMethod.CreditCard.CardNumber = "4012888888881881"
        AccountController.UpdatePaymentMethod(account, accountService)
        Assert.EndsWith("1881", CStr(gateway.GetCreditCardNumber(account.GatewayCustomerId, accountService.PaymentMethod.GatewayPayerId)))
    End Sub

    ''' <summary>
    ''' A masked number is neither sent nor stored again; a full check account number is masked.
    ''' </summary>
    <Fact>
    Public Sub MaskedNumbersStayAndFullOnesAreMasked()
        Dim account As Account = NewAccount(NewService())
        ' The account gets a newly created gateway group before it is added.
        account.GateWayGroupId = AccountController.CreateGatewayGroup(Unique("Group")).ToString()
        AccountController.AddAccount(account)
        Dim gateway As New SagePaymentsController(AccountController.GetMerchantId(), AccountController.GetMerchantKey())

        Dim card As PaymentMethod = AccountController.GetAccountById(account.Id).AccountServices(0).PaymentMethod
        card.BillingContact.LastName = "Roe"
        AccountController.UpdatePaymentMethod(account.Id, card)
        Dim loaded As PaymentMethod = AccountController.GetPaymentMethodById(card.Id)
        Assert.Equal({"Roe", "************1111"}, {loaded.BillingContact.LastName, loaded.CreditCard.CardNumber})
        ' The gateway still holds the original card, shown by its last four, so the masked number
        ' did not replace it.
        Assert.Equal("************1111", CStr(gateway.GetCreditCardNumber(account.GatewayCustomerId, card.GatewayPayerId)))

        Dim check As New PaymentMethod With {.PaymentMethodType = PaymentMethodType.EFT, .BillingContact = New Contact With {.FirstName = "Pat", .LastName = "Doe"},
            .VirtualCheck = New VirtualCheck With {.RoutingNumber = "011000015", .AccountNumber = "123456789", .AccountType = "DDA"}}
        AccountController.AddPaymentMethod(account.Id, check)
        ' Adding the check registers it as a payer with the gateway, which sets GatewayPayerId.
        Assert.True(check.GatewayPayerId > 0)
        check = AccountController.GetPaymentMethodById(check.Id)
        check.VirtualCheck.AccountNumber = "987654321"
        AccountController.UpdatePaymentMethod(account.Id, check)
        Dim stored As VirtualCheck = AccountController.GetPaymentMethodById(check.Id).VirtualCheck
        ' Routing number and account type stay whole; only the account number is masked to its
        ' last four.
        Assert.Equal({"011000015", "*****4321", "DDA"}, {stored.RoutingNumber, stored.AccountNumber, stored.AccountType})
    End Sub

    ''' <summary>
    ''' In use means used by a service that is not cancelled; the last invoice failed unless its
    ''' status is 2 (paid).
    ''' </summary>
    <Fact>
    Public Sub InUseAndLastTransactionFollowServicesAndInvoices()
        Dim account As Account = NewAccount(NewService())
        AccountController.AddAccount(account)
        Dim accountService As AccountService = AccountController.GetAccountById(account.Id).AccountServices(0)
        Dim used As Integer = accountService.PaymentMethod.Id
        Dim spare As PaymentMethod = NewCard("5500000000000004")
        ' spare belongs to the account but to no service.
        AccountController.AddPaymentMethod(account.Id, spare)

        Assert.True(AccountController.IsPaymentMethodInUse(used))
        Assert.False(AccountController.IsPaymentMethodInUse(spare.Id))
        ' No invoice exists yet, so nothing has failed.
        Assert.False(AccountController.LastTransactionFailed(used))

        ' PaymentReceived is saved as Paid, so this older invoice does not count as failed.
        AccountController.SaveInvoice(NewInvoice(account, accountService, -2, InvoiceStatus.PaymentReceived))
        Assert.False(AccountController.LastTransactionFailed(used))
        Dim latest As Invoice = NewInvoice(account, accountService, -1, InvoiceStatus.Open)
        AccountController.SaveInvoice(latest)
        ' The newer invoice, one day back, is now the last, and Open is not paid.
        Assert.True(AccountController.LastTransactionFailed(used))
        latest.InvoiceStatus = InvoiceStatus.Expired
        AccountController.SaveInvoice(latest)
        ' Expired counts as failed too; only Paid clears it.
        Assert.True(AccountController.LastTransactionFailed(used))
        latest.InvoiceStatus = InvoiceStatus.Paid
        AccountController.SaveInvoice(latest)
        Assert.False(AccountController.LastTransactionFailed(used))
        ' The spare method has no invoices, so it has no failed one.
        Assert.False(AccountController.LastTransactionFailed(spare.Id))

        accountService.ServiceStatus = ServiceStatus.Cancelled
        AccountController.UpdateAccountService(accountService)
        ' Cancelling the only service that uses the method frees it.
        Assert.False(AccountController.IsPaymentMethodInUse(used))
    End Sub

    ''' <summary>
    ''' Builds an unsaved invoice of 10 with one line item for the service's payment method, dated
    ''' days from now, so a smaller days value makes an older invoice.
    ''' </summary>
    Private Function NewInvoice(ByVal account As Account, ByVal accountService As AccountService, ByVal days As Integer, ByVal status As InvoiceStatus) As Invoice
        Dim invoice As New Invoice With {.Account = account, .PaymentMethod = accountService.PaymentMethod, .InvoiceDate = DateTime.Now.AddDays(days), .InvoiceStatus = status, .InvoiceTotal = 10D}
        invoice.LineItems.Add(New LineItem With {.AccountService = accountService, .Price = 10D})
        Return invoice
    End Function

End Class
