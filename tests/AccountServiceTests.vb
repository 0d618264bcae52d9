''' <summary>
''' Adds a manager and an account with services, then checks that the by-service, by-manager and
''' by-status lookups return them. It then cancels the second service with a discount and confirms
''' that it leaves the by-service and Active results. The test also confirms that the service keeps
''' its BSC id, discount and company name and shows its card number masked to the last four digits.
''' </summary>
Public Class AccountServiceTests

    <Fact>
    Public Sub AccountServicesAreFoundByServiceStatusAndManager()
        Dim manager As New Contact With {.FirstName = "Max", .LastName = Unique("Manager").Replace(" ", "")}
        AccountController.AddAdmin(manager, Unique("login"), "pw", True)
        ' Single throws unless exactly one manager matches, so the test stops here if AddAdmin did
        ' not store the contact under manager.Id.
        Dim userId As Guid = AccountController.GetAllAccountManagers().Single(Function(m) m.Contact.Id = manager.Id).UserId

        Dim service As Service = NewService()
        Dim account As Account = NewAccount(service)
        account.AccountServices.Add(New AccountService With {.Service = service, .InitialBillDate = Date.Today, .PaymentMethod = NewCard("4012888888881881"), .BSCId = 42})
        account.AccountManagers.Add(New AccountManager With {.UserId = userId})
        AccountController.AddAccount(account)
        Dim ids = account.AccountServices.Select(Function(a) a.Id).ToList()

        ' Assert.Equal compares the sequences in order, so the lookup results are sorted by id to
        ' match the order of ids.
        Assert.Equal(ids, AccountController.GetAccountServicesByService(service.Id).Select(Function(a) a.Id).OrderBy(Function(i) i))
        Assert.Equal(ids, AccountController.GetAccountServicesByAccountManager(userId).Select(Function(a) a.Id).OrderBy(Function(i) i))

        ' Cancelling the second one, with a discount, moves it out of the by-service list.
        Dim cancelled As AccountService = AccountController.GetAccountById(account.Id).AccountServices(1)
        cancelled.ServiceStatus = ServiceStatus.Cancelled
        cancelled.DiscountAmount = 5D
        cancelled.DiscountExpireDate = Date.Today.AddMonths(1)
        AccountController.UpdateAccountService(cancelled)

        Assert.Equal(ids(0), Assert.Single(AccountController.GetAccountServicesByService(service.Id)).Id)
        Dim stored As AccountService = Assert.Single(AccountController.GetAccountServicesByStatus(ServiceStatus.Cancelled), Function(a) a.Id = ids(1))
        ' CDec turns BSCId into a Decimal so that both values fit one Decimal array and are
        ' compared in a single assert.
        Assert.Equal({42D, 5D}, {CDec(stored.BSCId), stored.DiscountAmount})
        Assert.Equal(Date.Today.AddMonths(1), stored.DiscountExpireDate.Value)
        Assert.Equal(account.CompanyName, stored.CompanyName)
        Assert.Equal("************1881", stored.PaymentMethod.CreditCard.CardNumber)
        Assert.DoesNotContain(AccountController.GetAccountServicesByStatus(ServiceStatus.Active), Function(a) a.Id = ids(1))
    End Sub

End Class
