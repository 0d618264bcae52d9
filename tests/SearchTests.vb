Imports RenbeVio.Accounting.Search
Imports RenbeVio.Accounting.Search.SearchType
Imports RenbeVio.Accounting.Search.SearchOptions

''' <summary>
''' SearchProvider.Search with Account, Company, Invoice and PaymentMethod criteria, on rows
''' made through AccountController (billing database) and by SQL (TowMagic and DA databases).
''' </summary>
Public Class SearchTests

    ''' <summary>
    ''' Shared, so all tests draw from one generator. It supplies the company ids and the invoice
    ''' day, so runs on the shared databases are unlikely to meet rows left by earlier runs.
    ''' </summary>
    Private Shared ReadOnly Rnd As New Random()

#Region " Data "

    Private Function NewService(ByVal name As String, ByVal displayText As String) As Service
        ' Several tests pass the same service name, so the display text gets a unique suffix and
        ' differs from any earlier call's.
        Dim service As New Service With {.ServiceName = name, .DisplayText = Unique(displayText)}
        AccountController.AddService(service)
        Return service
    End Function

    ''' <summary>A VISA card expiring monthsAhead months from this month.</summary>
    Private Function Card(ByVal monthsAhead As Integer, Optional ByVal email As String = Nothing, Optional ByVal lastName As String = "Payer") As PaymentMethod
        ' Expiry counts from this month, so Card(0) expires this month and Card(-1) last month.
        ' AddMonths crosses years: on 15 January, Card(-2) gives month 11 of the year before. With
        ' email left as Nothing, the billing contact has no e-mail to be found by.
        Dim expires As Date = Date.Today.AddMonths(monthsAhead)
        Return New PaymentMethod With {.PaymentMethodType = PaymentMethodType.VISA,
            .BillingContact = New Contact With {.FirstName = "Pat", .LastName = lastName, .EmailAddress = email},
            .BillingAddress = New Address With {.Line1 = "1 Main St", .City = "Springfield", .State = "IL", .ZipCode = "62701", .Country = "US"},
            .CreditCard = New CreditCard With {.CardNumber = "4111111111111111", .ExpirationMonth = expires.Month, .ExpirationYear = expires.Year}}
    End Function

    ''' <summary>
    ''' The same BSCId reads as a DA company id on a DAPro service and as a TowMagic id on a
    ''' TowMagicPerCall service, as the first account test shows. A Cancelled status makes the card
    ''' count as not in use in the payment method test.
    ''' </summary>
    Private Function Uses(ByVal service As Service, ByVal paymentMethod As PaymentMethod, Optional ByVal bscId As Integer = 0, Optional ByVal status As ServiceStatus = ServiceStatus.Active) As AccountService
        Return New AccountService With {.Service = service, .PaymentMethod = paymentMethod, .BSCId = bscId, .ServiceStatus = status, .InitialBillDate = Date.Today}
    End Function

    ''' <summary>An account added the way the web site adds one.</summary>
    Private Function NewAccount(ByVal companyName As String, ByVal manager As AccountManager, ByVal ParamArray services() As AccountService) As Account
        ' The merchant credentials are stored before AddAccount, as AccountFixtures.NewAccount
        ' also does.
        AccountController.InsertMerchantCredentials("123456789012", "ABCDEFGHIJKL")
        ' User name, QuickBooks id and contact e-mail differ on each call, so searches on those
        ' fields find just this account.
        Dim account As New Account With {.CompanyName = companyName, .UserName = Unique("user"), .QuickBooksAccountId = Unique("QB"),
            .CompanyContact = New Contact With {.FirstName = "Chris", .LastName = "Owner", .EmailAddress = Guid.NewGuid().ToString("N") & "@example.com", .PrimaryPhone = "5551234567"},
            .CompanyAddress = New Address With {.Line1 = "9 Depot Rd", .City = "Peoria", .State = "IL", .ZipCode = "61602", .Country = "US"}}
        ' With no manager, no AccountManager search on a test login finds the account.
        If manager IsNot Nothing Then account.AccountManagers.Add(manager)
        ' The services may be empty, but NewInvoice reads index 0 and needs at least one.
        account.AccountServices.AddRange(services)
        ' The tests that follow read Id, GatewayPayerId and the payment method ids from these same
        ' objects after this call.
        AccountController.AddAccount(account)
        Return account
    End Function

    ''' <summary>An invoice of the account's first service, saved through SaveInvoice.</summary>
    Private Function NewInvoice(ByVal account As Account, ByVal invoiceDate As Date, ByVal status As InvoiceStatus, Optional ByVal qbNumber As String = "") As Integer
        ' Only the first service is used: its card pays the invoice and it is the single line
        ' item.
        Dim accountService As AccountService = account.AccountServices(0)
        ' The total equals the one line item's price of 25, which the invoice search test reads
        ' back as "25".
        Dim invoice As New Invoice With {.Account = account, .PaymentMethod = accountService.PaymentMethod, .InvoiceDate = invoiceDate,
                                         .InvoiceStatus = status, .InvoiceTotal = 25D, .QuickBooksInvoiceNumber = qbNumber}
        invoice.LineItems.Add(New LineItem With {.AccountService = accountService, .Price = 25D})
        AccountController.SaveInvoice(invoice)
        Return invoice.Id
    End Function

    ''' <summary>A row whose id is above every id in the table, so it is the newest.</summary>
    Private Function NewRow(ByVal database As String, ByVal table As String, ByVal idColumn As String, ByVal nameColumn As String, ByVal name As String) As Integer
        ' The new id is MAX+1000, above every existing id. If the table's highest id is 5000, the
        ' row gets 6000 and the next call 7000. An empty table gives 1000 through COALESCE. Table
        ' and column names are formatted into the text; the name goes in as @p0, and RETURNING
        ' hands the id back as the scalar.
        Return CInt(Sql(database, String.Format("INSERT INTO ""{0}"" (""{1}"", ""{2}"") SELECT COALESCE(MAX(""{1}""), 0) + 1000, @p0 FROM ""{0}"" RETURNING ""{1}""", table, idColumn, nameColumn), name))
    End Function

    Private Function Sorted(ByVal ParamArray ids() As Integer) As Integer()
        ' Ascending, to match PaymentMethodIds, which sorts its result the same way.
        Return ids.OrderBy(Function(i) i).ToArray()
    End Function

#End Region

#Region " Searches "

    ''' <summary>
    ''' Builds the criteria without searching; callers pass them to SearchProvider.Search. The enum
    ''' goes through Object because a value of unconstrained type T cannot be converted to Integer
    ''' directly.
    ''' </summary>
    Private Function Run(Of T)(ByVal provider As SearchProviderType, ByVal searchType As T, ByVal value As String) As SearchCriteria
        Dim criteria As New SearchCriteria(provider)
        criteria.SetSearchType(Of T)(CInt(CObj(searchType)))
        criteria.SearchValue = value
        Return criteria
    End Function

    Private Function Accounts(ByVal searchType As AccountSearchType, ByVal value As String) As List(Of AccountSearchResult)
        ' Cast throws if the provider returns any item that is not an AccountSearchResult. The
        ' provider's order is kept.
        Return CType(SearchProvider.Search(Run(SearchProviderType.Account, searchType, value)), List(Of SearchResult)).Cast(Of AccountSearchResult)().ToList()
    End Function

    Private Function AccountIds(ByVal searchType As AccountSearchType, ByVal value As String) As Integer()
        ' Order is kept, so Assert.Equal on these arrays also checks the order the provider
        ' returns.
        Return Accounts(searchType, value).Select(Function(r) r.AccountId).ToArray()
    End Function

    ''' <summary>"ProductId CompanyName" of each company found.</summary>
    Private Function Companies(ByVal searchType As CompanySearchType, ByVal value As String, Optional ByVal searchOption As CompanySearchOptions = CompanySearchOptions.NoneSpecified,
                               Optional ByVal resultCount As Integer = 0, Optional ByVal accountId As Integer = 0) As String()
        ' ResultCount defaults to 0 here. The default-results test passes 2, and AccountId matters
        ' to MotorclubBillingSearch.
        Dim criteria = Run(SearchProviderType.Company, searchType, value)
        criteria.SetSearchOption(Of CompanySearchOptions)(searchOption)
        criteria.ResultCount = resultCount
        criteria.AccountId = accountId
        ' Joining id and name into one string lets a single comparison check both.
        Return CType(SearchProvider.Search(criteria), List(Of SearchResult)).Cast(Of CompanySearchResult)().Select(Function(r) r.ProductId & " " & r.CompanyName).ToArray()
    End Function

    ''' <summary>
    ''' Unlike Companies, ResultCount defaults to 100, and no dates means no date range.
    ''' </summary>
    Private Function Invoices(ByVal searchType As InvoiceSearchType, ByVal value As String, Optional ByVal searchOption As InvoiceSearchOptions = InvoiceSearchOptions.NoneSpecified,
                              Optional ByVal resultCount As Integer = 100, Optional ByVal startDate As Date? = Nothing, Optional ByVal endDate As Date? = Nothing) As List(Of InvoiceSearchResult)
        Dim criteria = Run(SearchProviderType.Invoice, searchType, value)
        criteria.SetSearchOption(Of InvoiceSearchOptions)(searchOption)
        criteria.ResultCount = resultCount
        criteria.StartDate = startDate
        criteria.EndDate = endDate
        Return CType(SearchProvider.Search(criteria), List(Of SearchResult)).Cast(Of InvoiceSearchResult)().ToList()
    End Function

    Private Function InvoiceIds(ByVal searchType As InvoiceSearchType, ByVal value As String, Optional ByVal searchOption As InvoiceSearchOptions = InvoiceSearchOptions.NoneSpecified,
                                Optional ByVal resultCount As Integer = 100, Optional ByVal startDate As Date? = Nothing, Optional ByVal endDate As Date? = Nothing) As Integer()
        Return Invoices(searchType, value, searchOption, resultCount, startDate, endDate).Select(Function(r) r.InvoiceId).ToArray()
    End Function

    ''' <summary>The ids of the account's payment methods found, in ascending order.</summary>
    Private Function PaymentMethodIds(ByVal searchType As PaymentMethodSearchType, ByVal value As String, ByVal account As Account) As Integer()
        ' The search covers every account, so results are cut to this account to keep other tests'
        ' cards out. They are sorted so that order does not count.
        Return CType(SearchProvider.Search(Run(SearchProviderType.PaymentMethod, searchType, value)), List(Of SearchResult)).Cast(Of PaymentMethodSearchResult)() _
            .Where(Function(r) r.AccountId = account.Id).Select(Function(r) r.PaymentMethodId).OrderBy(Function(i) i).ToArray()
    End Function

#End Region

#Region " Accounts "

    ''' <summary>
    ''' One pair of accounts answers each account search type. Alpha uses companyId as its DA
    ''' company and companyId+1 as its TowMagic company.
    ''' </summary>
    <Fact>
    Public Sub AccountSearchFindsTheAccountByEachSearchType()
        Dim tag = Unique("AcctSearch")
        Dim da = NewService("DAPro", "Dispatch Anywhere Pro"), tm = NewService("TowMagicPerCall", "TowMagic Per Call")
        ' The upper bound 2000000000 keeps companyId+1 below Integer.MaxValue (2147483647), even
        ' at the highest draw of 1999999999.
        Dim companyId As Integer = Rnd.Next(100000000, 2000000000)
        Dim managerContact As New Contact With {.FirstName = "Morgan", .LastName = "Manager"}
        Dim login = Unique("mgr")
        AccountController.AddAdmin(managerContact, login, "secret", True)
        ' Finds the manager through the contact id held by managerContact after AddAdmin. Single
        ' fails unless exactly one manager has it.
        Dim manager = AccountController.GetAllAccountManagers().Single(Function(m) m.Contact.Id = managerContact.Id)
        Dim alpha = NewAccount(tag & " Alpha Towing", manager, Uses(da, Card(12), companyId), Uses(tm, Card(12), companyId + 1))
        ' Beta's TowMagic company has Alpha's DA company id, and its card is billed to Alpha's e-mail.
        Dim beta = NewAccount(tag & " Beta Towing", Nothing, Uses(tm, Card(12, alpha.CompanyContact.EmailAddress), companyId))

        Assert.Equal({alpha.Id}, AccountIds(AccountSearchType.AccountId, alpha.Id.ToString()))
        ' An upper-cased part of the name still finds alpha, so the name search ignores case and
        ' need not match the whole name.
        Assert.Equal({alpha.Id}, AccountIds(AccountSearchType.CompanyName, (tag & " alpha").ToUpper()))
        ' The tag matches both accounts; alpha, added first, is expected before beta.
        Assert.Equal({alpha.Id, beta.Id}, AccountIds(AccountSearchType.CompanyName, tag))
        Assert.Equal({alpha.Id}, AccountIds(AccountSearchType.QuickBooksAccountId, alpha.QuickBooksAccountId))
        Assert.Equal({beta.Id}, AccountIds(AccountSearchType.GatewayPayerId, beta.AccountServices(0).PaymentMethod.GatewayPayerId.ToString()))
        ' One number, two answers: as a DA id it finds only alpha, as a TowMagic id only beta. The
        ' search type decides which kind of service's BSCId is checked.
        Assert.Equal({alpha.Id}, AccountIds(AccountSearchType.DispatchAnywhereId, companyId.ToString()))
        Assert.Equal({beta.Id}, AccountIds(AccountSearchType.TowmagicId, companyId.ToString()))
        Assert.Equal({alpha.Id}, AccountIds(AccountSearchType.TowmagicId, (companyId + 1).ToString()))
        Assert.Equal({alpha.Id}, AccountIds(AccountSearchType.AccountManager, login))
        ' Alpha's own contact and beta's card contact share the e-mail, so both accounts come
        ' back.
        Assert.Equal({alpha.Id, beta.Id}, AccountIds(AccountSearchType.EmailAddress, alpha.CompanyContact.EmailAddress))
        ' All takes no value and also returns other tests' accounts, hence Contains.
        Dim all = AccountIds(AccountSearchType.All, Nothing)
        Assert.Contains(alpha.Id, all)
        Assert.Contains(beta.Id, all)

        ' The payer id of alpha's second (TowMagic) card finds alpha, with its address. The stored
        ' phone 5551234567 comes back formatted as "(555) 123-4567".
        Dim found = Accounts(AccountSearchType.GatewayPayerId, alpha.AccountServices(1).PaymentMethod.GatewayPayerId.ToString()).Single()
        Assert.Equal({alpha.CompanyName, "Peoria", "IL", "61602", "(555) 123-4567"}, {found.CompanyName, found.City, found.State, found.PostalCode, found.PrimaryPhone})
    End Sub

    ''' <summary>
    ''' The numeric search types skip a non-numeric value, the text types skip an empty one, and
    ''' Unknown finds nothing.
    ''' </summary>
    <Fact>
    Public Sub AccountSearchSkipsEmptyAndNonNumericValuesAndListsAnAccountOnce()
        Dim da = NewService("DAPro", "Dispatch Anywhere Pro")
        Dim email = Guid.NewGuid().ToString("N") & "@example.com"
        Dim account = NewAccount(Unique("AcctBranch"), Nothing, Uses(da, Card(12, email)), Uses(da, Card(12, email)))
        ' Its own contact and both cards' contacts share the e-mail: the account comes back once.
        account.CompanyContact.EmailAddress = email
        AccountController.UpdateContact(account.CompanyContact)
        Assert.Equal({account.Id}, AccountIds(AccountSearchType.EmailAddress, email))

        For Each kind In {AccountSearchType.AccountId, AccountSearchType.GatewayPayerId, AccountSearchType.DispatchAnywhereId, AccountSearchType.TowmagicId}
            ' "abc" gives an empty result rather than an error.
            Assert.Empty(AccountIds(kind, "abc"))
        Next
        For Each kind In {AccountSearchType.CompanyName, AccountSearchType.EmailAddress, AccountSearchType.AccountManager}
            Assert.Empty(AccountIds(kind, ""))
        Next
        Assert.Empty(AccountIds(AccountSearchType.Unknown, account.Id.ToString()))
        ' All ignores the value.
        Assert.Contains(account.Id, AccountIds(AccountSearchType.All, "no such account"))
    End Sub

#End Region

#Region " Companies "

    ''' <summary>
    ''' Each company search type against rows made straight in the DA and TowMagic databases, with
    ''' the billing account's DAPro ids.
    ''' </summary>
    <Fact>
    Public Sub CompanySearchFindsTowMagicUsersDivisionsDACompaniesAndDAProIds()
        Dim tag = Unique("CoSearch")
        Dim user1 = NewRow("daassistant", "DAAUser", "User_id", "Company", tag & " One")
        Dim user2 = NewRow("daassistant", "DAAUser", "User_id", "Company", tag & " Two")
        ' User1 gets company 11 twice, company 12 with the division name "42", and company 13.
        ' Only "11 North" once and "13 South" are expected back.
        For Each division In {New Object() {11, "North"}, New Object() {11, "North"}, New Object() {12, "42"}, New Object() {13, "South"}}
            Sql("daassistant", "INSERT INTO ""DAAUserMC"" (""User_ID"", ""Company_ID"", ""Contractor_ID"", ""BSMC_ID"", ""DivName"") VALUES (@p0, @p1, @p2, 1, @p3)", user1, division(0), Unique("C"), division(1))
        Next
        Dim proCompany = NewRow("daadmin", "DACompany", "BSCompany_ID", "CoName", tag & " Pro")
        Dim starterCompany = NewRow("dacompany", "CompanyInfo", "Company_ID", "CompanyName", tag & " Starter")
        Dim daPro = NewService("DAPro", "Dispatch Anywhere Pro"), motorClub = NewService("MotorClub", "Motor Club")
        ' BSCIds 501 and 503 are on DAPro services, and 502 is on the MotorClub one.
        Dim account = NewAccount(tag & " Account", Nothing, Uses(daPro, Card(12), 501), Uses(motorClub, Card(12), 502), Uses(daPro, Card(12), 503))

        ' User2 has the higher id from NewRow and is expected first.
        Assert.Equal({user2 & " " & tag & " Two", user1 & " " & tag & " One"}, Companies(CompanySearchType.TowMagicSearch, tag))
        ' The value is a TowMagic user id, and each result's ProductId is the division's
        ' Company_ID.
        Dim divisions = Companies(CompanySearchType.TowMagicSubSearch, user1.ToString())
        Array.Sort(divisions)
        Assert.Equal({"11 North", "13 South"}, divisions)
        Assert.Equal({proCompany & " " & tag & " Pro"}, Companies(CompanySearchType.DispatchAnywhereProSearch, tag))
        Assert.Equal({starterCompany & " " & tag & " Starter"}, Companies(CompanySearchType.DispatchAnywhereStarterSearch, tag))
        ' Only the DAPro BSCIds of the account are listed; 502, on the MotorClub service, is left
        ' out.
        Dim daProIds = Companies(CompanySearchType.MotorclubBillingSearch, Nothing, accountId:=account.Id)
        Array.Sort(daProIds)
        Assert.Equal({"501 " & account.CompanyName, "503 " & account.CompanyName}, daProIds)
    End Sub

    ''' <summary>
    ''' For each company table: with no match, the result is empty unless the option is set. With
    ''' the option, the result is the newest rows cut to ResultCount.
    ''' </summary>
    <Fact>
    Public Sub CompanySearchFallsBackToTheNewestRowsOnlyWithIncludeDefaultResults()
        Dim tag = Unique("CoDefault")
        Dim nothingMatches = Unique("no such company")
        ' Each case holds the search type, then NewRow's database, table, id column and name
        ' column.
        Dim cases = {New Object() {CompanySearchType.TowMagicSearch, "daassistant", "DAAUser", "User_id", "Company"},
                     New Object() {CompanySearchType.DispatchAnywhereProSearch, "daadmin", "DACompany", "BSCompany_ID", "CoName"},
                     New Object() {CompanySearchType.DispatchAnywhereStarterSearch, "dacompany", "CompanyInfo", "Company_ID", "CompanyName"}}
        For Each c In cases
            Dim older = NewRow(c(1), c(2), c(3), c(4), tag & " Older")
            ' Made second, so NewRow gives it the higher id.
            Dim newer = NewRow(c(1), c(2), c(3), c(4), tag & " Newer")
            Assert.Empty(Companies(c(0), nothingMatches, resultCount:=2))
            ' The two rows with the highest ids, newest first. These are the two rows just made,
            ' since NewRow put them above every other id.
            Assert.Equal({newer & " " & tag & " Newer", older & " " & tag & " Older"},
                         Companies(c(0), nothingMatches, CompanySearchOptions.IncludeDefualtResults, 2))
            ' With a match the option adds nothing.
            Assert.Equal({newer & " " & tag & " Newer"}, Companies(c(0), tag & " Newer", CompanySearchOptions.IncludeDefualtResults, 2))
        Next
        ' Divisions are listed by a numeric user id.
        Assert.Empty(Companies(CompanySearchType.TowMagicSubSearch, "abc"))
    End Sub

#End Region

#Region " Invoices "

    ''' <summary>
    ''' Three invoices and a search of each type. The expected orders put the highest invoice id
    ''' first, whatever the invoice date.
    ''' </summary>
    <Fact>
    Public Sub InvoiceSearchFindsInvoicesByEachSearchType()
        Dim tag = Unique("InvSearch")
        Dim payer = Guid.NewGuid().ToString("N")
        Dim service = NewService("MotorClub", "Motor Club")
        Dim alpha = NewAccount(tag & " Alpha", Nothing, Uses(service, Card(12, lastName:=payer)))
        Dim beta = NewAccount(tag & " Beta", Nothing, Uses(service, Card(12)))
        Dim qbNumber = Guid.NewGuid().ToString("N")
        ' Void, so no billing run charges it and no QuickBooks sync looks for its made-up number.
        Dim i1 = NewInvoice(alpha, Date.Now.AddDays(-10), InvoiceStatus.Void, qbNumber)
        Dim i2 = NewInvoice(alpha, Date.Now.AddDays(-40), InvoiceStatus.Paid)
        Dim i3 = NewInvoice(beta, Date.Now.AddDays(-10), InvoiceStatus.Open)

        ' A result count of 0 keeps every match.
        Dim all = InvoiceIds(InvoiceSearchType.All, Nothing, resultCount:=0)
        Assert.Equal(3, all.Intersect({i1, i2, i3}).Count())
        ' I2 is dated 40 days back and i1 10 days back, yet i2 comes first because its id is
        ' higher.
        Assert.Equal({i2, i1}, InvoiceIds(InvoiceSearchType.AccountId, alpha.Id.ToString()))
        Assert.Equal({i3, i2, i1}, InvoiceIds(InvoiceSearchType.CompanyName, tag))
        Assert.Equal({i1}, InvoiceIds(InvoiceSearchType.QBInvoiceNumber, qbNumber))
        ' BillTo takes the card contact's first and last name; both of alpha's invoices use that
        ' card.
        Assert.Equal({i2, i1}, InvoiceIds(InvoiceSearchType.BillTo, "Pat " & payer))
        ' The invoice number searched for is the invoice id.
        Assert.Equal({i2}, InvoiceIds(InvoiceSearchType.InvoiceNumber, i2.ToString()))

        Dim found = Invoices(InvoiceSearchType.InvoiceNumber, i1.ToString()).Single()
        Assert.Equal({alpha.CompanyName, "25", "Void"}, {found.Company, found.InvoiceTotal.ToString("0"), found.InvoiceStatus})
    End Sub

    ''' <summary>
    ''' Invoice ids rise as recent, old, future. So the full list for the account is future, old,
    ''' recent.
    ''' </summary>
    <Fact>
    Public Sub InvoiceSearchAppliesTheDateRangeTheOptionsAndTheResultCount()
        Dim payer = Guid.NewGuid().ToString("N")
        Dim account = NewAccount(Unique("InvBranch"), Nothing, Uses(NewService("MotorClub", "Motor Club"), Card(12, lastName:=payer)))
        Dim id = account.Id.ToString()
        Dim recent = NewInvoice(account, Date.Now.AddDays(-10), InvoiceStatus.Open)
        Dim old = NewInvoice(account, Date.Now.AddDays(-40), InvoiceStatus.Paid)
        Dim future = NewInvoice(account, Date.Now.AddDays(5), InvoiceStatus.Open)

        ' The end date counts as a whole day; one end alone is ignored.
        Dim fromDate As Date? = Date.Today.AddDays(-15), toDate As Date? = Date.Today.AddDays(-10)
        Assert.Equal({recent}, InvoiceIds(InvoiceSearchType.AccountId, id, startDate:=fromDate, endDate:=toDate))
        Assert.Equal({recent}, InvoiceIds(InvoiceSearchType.BillTo, "Pat " & payer, startDate:=fromDate, endDate:=toDate))
        ' With only a start date, the range is ignored and all three come back.
        Assert.Equal({future, old, recent}, InvoiceIds(InvoiceSearchType.AccountId, id, startDate:=fromDate))
        ' The same result is expected when the thread culture is en-GB.
        InCulture("en-GB", Sub() Assert.Equal({future, old, recent}, InvoiceIds(InvoiceSearchType.AccountId, id)))
        ' A last name alone does not match BillTo, which takes "First Last".
        Assert.Empty(InvoiceIds(InvoiceSearchType.BillTo, payer))

        ' Recent and future are Open; old is Paid.
        Assert.Equal({future, recent}, InvoiceIds(InvoiceSearchType.AccountId, id, InvoiceSearchOptions.Open))
        Assert.Equal({old}, InvoiceIds(InvoiceSearchType.AccountId, id, InvoiceSearchOptions.Closed))
        ' The option picks from all matches before they are cut to the result count.
        Assert.Equal({old}, InvoiceIds(InvoiceSearchType.AccountId, id, InvoiceSearchOptions.Closed, resultCount:=1))
        ' The future-dated invoice, saved as Open, is reported with status "Pending".
        Dim pending = Invoices(InvoiceSearchType.AccountId, id, InvoiceSearchOptions.Pending).Single()
        Assert.Equal({future.ToString(), "Pending"}, {pending.InvoiceId.ToString(), pending.InvoiceStatus})

        ' Without an option, the two highest ids are kept.
        Assert.Equal({future, old}, InvoiceIds(InvoiceSearchType.AccountId, id, resultCount:=2))
        ' All is cut to the result count only at the end, and a count of 0 leaves it whole.
        Dim day As Date = New Date(1800, 1, 1).AddDays(Rnd.Next(0, 36000))
        Dim first = NewInvoice(account, day.AddHours(9), InvoiceStatus.Open), second = NewInvoice(account, day.AddHours(17), InvoiceStatus.Open)
        ' Start and end on the same day cover 09:00 and 17:00 because the end counts as a whole
        ' day. The count of 1 then keeps the higher id.
        Assert.Equal({second}, InvoiceIds(InvoiceSearchType.All, Nothing, resultCount:=1, startDate:=day, endDate:=day))
        Assert.Equal({second, first}, InvoiceIds(InvoiceSearchType.All, Nothing, resultCount:=0, startDate:=day, endDate:=day))
    End Sub

#End Region

#Region " Payment methods "

    ''' <summary>
    ''' Six cards on one account tell the payment method search types apart. The first three are
    ''' tied to services and the last three are added with AddPaymentMethod alone.
    ''' </summary>
    <Fact>
    Public Sub PaymentMethodSearchFindsCardsByEachSearchType()
        Dim service = NewService("MotorClub", "Motor Club")
        ' Card(0) expires this month and Card(-1) last month. ExpiringUnused belongs to a
        ' Cancelled service.
        Dim expiringInUse = Card(0), expiredInUse = Card(-1), expiringUnused = Card(0)
        Dim account = NewAccount(Unique("PmSearch"), Nothing, Uses(service, expiringInUse), Uses(service, expiredInUse),
                                 Uses(service, expiringUnused, status:=ServiceStatus.Cancelled))
        Dim nextMonth = Card(1), disabled = Card(2), expiredUnused = Card(-2)
        disabled.IsDisabled = True
        For Each paymentMethod In {nextMonth, disabled, expiredUnused}
            AccountController.AddPaymentMethod(account.Id, paymentMethod)
        Next
        ' The ids are read after the account and cards are saved.
        Dim p1 = expiringInUse.Id, p2 = expiredInUse.Id, p3 = expiringUnused.Id, p4 = nextMonth.Id, p5 = disabled.Id, p6 = expiredUnused.Id

        Assert.Equal(Sorted(p1, p2, p3, p4, p5, p6), PaymentMethodIds(PaymentMethodSearchType.All, Nothing, account))
        ' Only the cards of active services count as in use; p3's service is Cancelled.
        Assert.Equal(Sorted(p1, p2), PaymentMethodIds(PaymentMethodSearchType.InUse, Nothing, account))
        Assert.Equal(Sorted(p3, p4, p5, p6), PaymentMethodIds(PaymentMethodSearchType.NotInUse, Nothing, account))
        Assert.Equal({p5}, PaymentMethodIds(PaymentMethodSearchType.Disabled, Nothing, account))
        Assert.Equal(Sorted(p1, p2, p3, p4, p6), PaymentMethodIds(PaymentMethodSearchType.NotDisabled, Nothing, account))
        ' Expired holds the cards made with Card(-1) and Card(-2).
        Assert.Equal(Sorted(p2, p6), PaymentMethodIds(PaymentMethodSearchType.Expired, Nothing, account))
        Assert.Equal({p2}, PaymentMethodIds(PaymentMethodSearchType.ExpiredInUse, Nothing, account))
        ' Expiring holds this month's cards only; p4, expiring next month, is not in it.
        Assert.Equal(Sorted(p1, p3), PaymentMethodIds(PaymentMethodSearchType.Expiring, Nothing, account))
        Assert.Equal({p1}, PaymentMethodIds(PaymentMethodSearchType.ExpiringInUse, Nothing, account))
        ' Here the value n finds the cards built with Card(n). So "0" finds the two expiring this
        ' month.
        Assert.Equal(Sorted(p1, p3), PaymentMethodIds(PaymentMethodSearchType.ExpirationMonth, "0", account))
        Assert.Equal({p4}, PaymentMethodIds(PaymentMethodSearchType.ExpirationMonthYear, "1", account))
        ' The disabled card is still found by its expiry.
        Assert.Equal({p5}, PaymentMethodIds(PaymentMethodSearchType.ExpirationMonthYear, "2", account))
        Assert.Empty(PaymentMethodIds(PaymentMethodSearchType.Unknown, Nothing, account))
    End Sub

#End Region

End Class
