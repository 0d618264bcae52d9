''' <summary>
''' Uses the library as the web site does: sets up a priced service and an account with a card,
''' computes the service's recurring charge and finds the account again through the search.
''' Run it with the services started (see README.md).
''' </summary>
Module Program

    Sub Main()
        ' Comes before AddAccount, which reaches the payment gateway through CreateGatewayCustomer
        ' and SetPaymentMethod.
        AccountController.InsertMerchantCredentials("example-merchant", "example-key")

        Dim service As New Service With {.ServiceName = "Dispatch Anywhere Basic", .DisplayText = "Dispatch Anywhere Basic (monthly)"}
        service.ServicePricing.Add(New ServicePricing With {.Count = 1, .PricingOperator = "=", .Price = 49.95D})
        AccountController.AddService(service)

        ' The time of day and the tick count vary the names between runs, so the search below
        ' targets this run's account.
        Dim account As New Account With {.CompanyName = "Example Towing " & DateTime.Now.ToString("HHmmss"), .UserName = "example" & DateTime.Now.Ticks}
        account.CompanyContact = New Contact With {.FirstName = "Ann", .LastName = "Lee", .EmailAddress = "ann@example.test", .PrimaryPhone = "5551234567"}
        account.CompanyAddress = New Address With {.Line1 = "1 Main St", .City = "Springfield", .State = "IL", .ZipCode = "62701", .Country = "US"}
        Dim card As New PaymentMethod With {.PaymentMethodType = PaymentMethodType.VISA, .BillingContact = account.CompanyContact, .BillingAddress = account.CompanyAddress}
        ' An expiry year two years ahead keeps CreateInvoices from marking the invoice Expired and
        ' suspending the service.
        card.CreditCard = New CreditCard With {.CardNumber = "4111111111111111", .ExpirationMonth = 12, .ExpirationYear = DateTime.Now.Year + 2}
        ' Billing selects services by this date's day of month, and due processing throws unless
        ' that day is listed in ScheduledBillDates.
        account.AccountServices.Add(New AccountService With {.Service = service, .PaymentMethod = card, .InitialBillDate = DateTime.Today})
        ' AddAccount saves only new accounts, creating the gateway customer and payer before the
        ' insert.
        AccountController.AddAccount(account)

        ' Reads the account back from storage. First throws if the account has no services.
        Dim accountService As AccountService = AccountController.GetAccountById(account.Id).AccountServices.First()
        Console.WriteLine("Account {0} ({1}), card {2}", account.Id, account.CompanyName, accountService.PaymentMethod.CreditCard.CardNumber)
        Console.WriteLine("Recurring charge of {0}: {1:0.00}", accountService.DisplayText, AccountController.CalculateRecurringCharge(accountService))

        Dim criteria As New SearchCriteria(SearchProviderType.Account)
        criteria.SetSearchType(Of SearchType.AccountSearchType)(SearchType.AccountSearchType.CompanyName)
        criteria.SearchValue = account.CompanyName
        ' Each result is cast to AccountSearchResult, which matches the Account provider chosen
        ' above.
        For Each result As AccountSearchResult In SearchProvider.Search(criteria)
            Console.WriteLine("Found account {0}: {1}, {2} {3} {4}, {5}", result.AccountId, result.CompanyName, result.City, result.State, result.PostalCode, result.PrimaryPhone)
        Next
    End Sub

End Module
