''' <summary>
''' Tests the account side of AccountController end to end: each test adds an account with
''' AddAccount, reloads it with GetAccountById, and checks lookups, paying-customer searches and
''' UpdateAccount against what was stored. The tests share no fields; each builds its own service
''' and account. Within a test, later asserts read the state left by earlier UpdateAccount or
''' UpdateContact calls, so the steps cannot be reordered.
''' </summary>
Public Class AccountTests

    <Fact>
    Public Sub AnAddedAccountIsReadBackAndUpdated()
        Dim service As Service = NewService()
        Dim account As Account = NewAccount(service)
        AccountController.AddAccount(account)

        Dim loaded As Account = AccountController.GetAccountById(account.Id)
        Assert.Equal(account.CompanyName, loaded.CompanyName)
        Assert.Equal(account.UserName, loaded.UserName)
        Assert.True(loaded.GatewayCustomerId > 0)
        Assert.Equal({"Pat", "Doe", "pat@example.com", "5551234567"}, {loaded.CompanyContact.FirstName, loaded.CompanyContact.LastName, loaded.CompanyContact.EmailAddress, loaded.CompanyContact.PrimaryPhone})
        Assert.Equal({"1 Main St", "Springfield", "IL", "62701", "US"}, {loaded.CompanyAddress.Line1, loaded.CompanyAddress.City, loaded.CompanyAddress.State, loaded.CompanyAddress.ZipCode, loaded.CompanyAddress.Country})
        Dim accountService As AccountService = Assert.Single(loaded.AccountServices)
        Assert.Equal(service.Id, accountService.Service.Id)
        Assert.Equal(ServiceStatus.Active, accountService.ServiceStatus)
        ' Card numbers read back masked, as twelve asterisks and the last four digits, so the
        ' stored copy never returns the full number.
        Assert.Equal("************1111", accountService.PaymentMethod.CreditCard.CardNumber)
        Assert.True(accountService.PaymentMethod.GatewayPayerId > 0)

        Assert.Equal(account.CompanyName, AccountController.GetCompanyNameByAccountId(account.Id))
        ' Lookups that find nothing return a neutral value instead of throwing: an empty name for
        ' an unknown account id, and 0 for an unknown login token.
        Assert.Equal(String.Empty, AccountController.GetCompanyNameByAccountId(-1))
        Assert.Equal(account.Id, AccountController.GetAccountId(loaded.LoginToken))
        Assert.Equal(0, AccountController.GetAccountId(Guid.NewGuid()))
        ' CheckUserName answers whether a name is still free, so a taken name and a blank one both
        ' give False.
        Assert.False(AccountController.CheckUserName(account.UserName))
        Assert.False(AccountController.CheckUserName("  "))
        Assert.True(AccountController.CheckUserName(Unique("free")))
        ' The new service has only this account as an active customer, so searching by its Id
        ' yields exactly that account.
        Assert.Equal(account.Id, Assert.Single(AccountController.GetPayingCustomers(service.Id)).Id)

        ' A contact posted back by the web site is a new object that carries the id of its row.
        AccountController.UpdateContact(New Contact With {.Id = loaded.CompanyContact.Id, .FirstName = "Pat", .LastName = "Roe"})
        Assert.Equal("Roe", AccountController.GetContactById(loaded.CompanyContact.Id).LastName)

        loaded.CompanyName = Unique("Renamed")
        loaded.CompanyAddress.City = "Shelbyville"
        ' The reloaded object is sent back, so child rows keep their ids; afterwards the single
        ' service must be the same row, not a re-inserted one.
        AccountController.UpdateAccount(loaded)
        Dim updated As Account = AccountController.GetAccountById(account.Id)
        Assert.Equal(loaded.CompanyName, updated.CompanyName)
        Assert.Equal("Shelbyville", updated.CompanyAddress.City)
        Assert.Equal(accountService.Id, Assert.Single(updated.AccountServices).Id)
    End Sub

    ''' <summary>
    ''' The service kinds of GetPayingCustomers: every service, Dispatch Anywhere by display text,
    ''' TowMagic by name; a Connected service does not make a paying customer.
    ''' </summary>
    <Fact>
    Public Sub PayingCustomersAreFoundByServiceKind()
        Dim service As New Service With {.ServiceName = Unique("TowMagic"), .DisplayText = Unique("Dispatch Anywhere")}
        AccountController.AddService(service)
        Dim paying As Account = NewAccount(service)
        AccountController.AddAccount(paying)
        Dim connected As Account = NewAccount(service)
        ' The status is set before AddAccount, so this account is stored as Connected. It uses the
        ' same service, so only the status filter can exclude it.
        connected.AccountServices(0).ServiceStatus = ServiceStatus.Connected
        AccountController.AddAccount(connected)

        For Each kind In {Enums.Services.trackVia, Enums.Services.DispatchAnywhere, Enums.Services.TowMagic}
            Dim customers As List(Of Account) = AccountController.GetPayingCustomers(kind)
            Assert.Contains(customers, Function(a) a.Id = paying.Id)
            Assert.DoesNotContain(customers, Function(a) a.Id = connected.Id)
            ' Comparing id sequences checks order as well as membership: results must already be
            ' sorted by company name, ignoring case under the current culture.
            Assert.Equal(customers.OrderBy(Function(a) a.CompanyName, StringComparer.CurrentCultureIgnoreCase).Select(Function(a) a.Id), customers.Select(Function(a) a.Id))
        Next
    End Sub

    ''' <summary>
    ''' UpdateAccount adds a new payment method to the gateway, sends a changed card number to it,
    ''' and leaves an unchanged one alone; each is stored masked. A card shared by two services is
    ''' one payment method, so a change made through either service is kept.
    ''' </summary>
    <Fact>
    Public Sub UpdateAccountSavesNewChangedAndSharedPaymentMethods()
        Dim service As Service = NewService()
        Dim account As Account = NewAccount(service)
        AccountController.AddAccount(account)
        Dim loaded As Account = AccountController.GetAccountById(account.Id)
        Dim card As PaymentMethod = loaded.AccountServices(0).PaymentMethod
        Dim gateway As New SagePaymentsController(AccountController.GetMerchantId(), AccountController.GetMerchantKey())

        ' A new service with a new card, and one paid by the stored card.
        loaded.AccountServices.Add(New AccountService With {.Service = service, .InitialBillDate = Date.Today, .PaymentMethod = NewCard("4012888888881881")})
        ' The freshly loaded card is a different object with the same Id, so the count of two
        ' payment methods below holds only if the shared card is recognised by Id.
        loaded.AccountServices.Add(New AccountService With {.Service = service, .InitialBillDate = Date.Today, .PaymentMethod = AccountController.GetPaymentMethodById(card.Id)})
        AccountController.UpdateAccount(loaded)
        Dim updated As Account = AccountController.GetAccountById(account.Id)
        Assert.Equal(3, updated.AccountServices.Count)
        ' Exactly one of the three services pays with something other than the original card, and
        ' that new card got its own gateway payer.
        Dim added As PaymentMethod = Assert.Single(updated.AccountServices, Function(a) a.PaymentMethod.Id <> card.Id).PaymentMethod
        Assert.NotEqual(card.GatewayPayerId, added.GatewayPayerId)
        Assert.Equal("************1881", added.CreditCard.CardNumber)
        Dim sharing = updated.AccountServices.Where(Function(a) a.PaymentMethod.Id = card.Id).ToList()
        Assert.Equal({"************1111", "************1111"}, sharing.Select(Function(a) a.PaymentMethod.CreditCard.CardNumber))
        Assert.Equal(2, AccountController.GetPaymentMethodsByAccount(account.Id).Count)

        ' The shared card changed through the first service.
        sharing(0).PaymentMethod.CreditCard.CardNumber = "5500000000000004"
        sharing(0).PaymentMethod.CreditCard.ExpirationMonth = 6
        ' Only sharing(0) carries the new number while sharing(1) still holds the masked old one;
        ' the stored result shows the change is kept, not overwritten by the untouched copy.
        AccountController.UpdateAccount(updated)
        Dim stored As PaymentMethod = AccountController.GetPaymentMethodById(card.Id)
        Assert.Equal({"************0004", "6"}, {stored.CreditCard.CardNumber, stored.CreditCard.ExpirationMonth.ToString()})
        ' The change updates the existing gateway payer: its id stays the same, while the gateway
        ' now returns the new masked number.
        Assert.Equal(card.GatewayPayerId, stored.GatewayPayerId)
        Assert.Equal("************0004", CStr(gateway.GetCreditCardNumber(account.GatewayCustomerId, card.GatewayPayerId)))
        Assert.Equal("************1881", AccountController.GetPaymentMethodById(added.Id).CreditCard.CardNumber)
    End Sub

End Class
