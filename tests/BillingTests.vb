Imports RenbeVio.Accounting.Search
Imports RenbeVio.Accounting.Search.SearchType

''' <summary>
''' The bill-date schedule and the scheduled billing jobs. Each test restores the schedule and the
''' stand-in's default of declining sales.
''' </summary>
Public Class BillingTests
    Implements IDisposable

    ''' <summary>
    ''' These application settings are shared with the controller, which reads the bill-date
    ''' schedule from ScheduledBillDates; tests change the schedule by writing that entry.
    ''' </summary>
    Private ReadOnly _settings As RenbeVio.Accounting.My.MySettings = RenbeVio.Accounting.My.MySettings.Default
    ''' <summary>
    ''' Captured when the test class is built. xUnit makes a new instance for each test, so every
    ''' test keeps its own snapshot for Dispose to restore.
    ''' </summary>
    Private ReadOnly _schedule As Object = _settings("ScheduledBillDates")

    ''' <summary>
    ''' xUnit calls this after each test, failed or not, so a changed schedule or approved sales
    ''' never carries into the next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _settings("ScheduledBillDates") = _schedule
        ApproveSales(False)
    End Sub

    ''' <summary>
    ''' Sets a schedule (the 1st and a day up to three days on, the latest that works, so that on a
    ''' Friday the bill date is a weekend day) that makes today the calculated bill date and returns
    ''' True; on weekends and holidays no schedule can.
    ''' </summary>
    Private Function MakeTodayABillDate() As Boolean
        ' Tries offsets 3 down to 0. The calculated bill date is the last business day on or
        ' before the scheduled one, so a scheduled weekend day can pull it back to today. Example,
        ' on a Friday the 13th: offset 3 gives "1,16", a Monday, which stays the 16th; offset 2
        ' gives "1,15", a Sunday, which moves back to Friday the 13th, so True is returned.
        For offset As Integer = 3 To 0 Step -1
            Dim day As Integer = Date.Today.AddDays(offset).Day
            ' When today plus the offset is the 1st of next month, the schedule is "1" alone, so
            ' that day is not listed twice.
            _settings("ScheduledBillDates") = If(day = 1, "1", "1," & day)
            If AccountController.GetNextCalculatedBillDate() = Date.Today Then Return True
        Next
        ' The calculated date is always a business day, so on a weekend or holiday no offset
        ' works; callers then assert that nothing was billed or mailed.
        Return False
    End Function

    ''' <summary>
    ''' Signs up, as the web site does, an account paying for the services (added to the catalogue
    ''' first) with one card that expires in the given month.
    ''' </summary>
    Private Shared Function AddAccount(ByVal company As String, ByVal cardExpires As Date, ByVal initialBillDate As Date, ByVal ParamArray services() As AccountService) As Account
        AccountController.InsertMerchantCredentials("hB-merchant", "hB-key")
        ' Spaces in the unique part become dots so the address has none; MailTo later looks for
        ' "To: " followed by this address.
        Dim contact As New Contact With {.FirstName = "Pat", .LastName = "Lee", .EmailAddress = Unique("pat").Replace(" ", ".") & "@example.com", .PrimaryPhone = "5551234567"}
        Dim address As New Address With {.Line1 = "1 Main St", .City = "Springfield", .State = "IL", .ZipCode = "62701", .Country = "US"}
        Dim card As New PaymentMethod With {.PaymentMethodType = PaymentMethodType.VISA, .BillingContact = contact, .BillingAddress = address,
            .CreditCard = New CreditCard With {.CardNumber = "4111111111111111", .ExpirationMonth = cardExpires.Month, .ExpirationYear = cardExpires.Year}}
        Dim account As New Account With {.CompanyName = Unique(company), .UserName = Unique("user"), .Password = "pw", .CompanyContact = contact, .CompanyAddress = address}
        ' Every service gets the same PaymentMethod object and initial bill date, so the account
        ' pays for all its services with one card.
        For Each accountService As AccountService In services
            AccountController.AddService(accountService.Service)
            accountService.PaymentMethod = card
            accountService.InitialBillDate = initialBillDate
            account.AccountServices.Add(accountService)
        Next
        AccountController.AddAccount(account)
        Return account
    End Function

    ''' <summary>The scheduled date some months back: an initial bill date that is due.</summary>
    Private Shared Function Earlier(ByVal scheduled As Date) As Date
        ' AddMonths clamps to the last day of a shorter month, so months keeps growing until the
        ' day of month survives. Example: from the 31st of March, one month back gives the 28th or
        ' 29th of February, so it goes on to the 31st of January.
        Dim months As Integer = 1
        Do Until scheduled.AddMonths(-months).Day = scheduled.Day
            months += 1
        Loop
        Return scheduled.AddMonths(-months)
    End Function

    Private Shared Function LastInvoice(ByVal account As Account) As Invoice
        ' The highest id is the newest invoice. MAX over no rows gives DBNull, which is returned
        ' as Nothing so tests can assert that no invoice was made.
        Dim id As Object = Sql("accountdb", "SELECT max(""InvoiceId"") FROM ""Invoices"" WHERE ""AccountId"" = @p0", account.Id)
        Return If(IsDBNull(id), Nothing, AccountController.GetInvoiceById(CInt(id)))
    End Function

    Private Shared Function MailTo(ByVal address As String, ByVal subject As String) As String
        Return Assert.Single(Mails(), Function(m) m.Contains("To: " & address) AndAlso m.Contains(subject))
    End Function

    <Fact>
    Public Sub BillDatesFollowTheScheduleAndAvoidWeekendsAndHolidays()
        ' Fixed dates in two years, covering holidays and days next to them, check the holiday
        ' rule independently of today.
        Dim holidays As New BusinessDate
        For Each day As String In {"2027-01-01", "2026-07-04", "2026-12-25", "2027-05-31", "2026-09-07", "2026-11-26"}
            Assert.True(holidays.IsHoliday(Date.Parse(day)), day)
        Next
        For Each day As String In {"2026-12-31", "2026-07-03", "2026-12-24", "2026-05-18", "2026-09-14", "2026-11-19", "2026-11-27"}
            Assert.False(holidays.IsHoliday(Date.Parse(day)), day)
        Next

        _settings("ScheduledBillDates") = "1,5,10,15,20,25"
        Assert.Equal({1, 5, 10, 15, 20, 25}, AccountController.GetBillingDays())
        ' Previous bill dates are strictly earlier than the given date: from the 15th, itself
        ' listed, the answer is the 10th.
        Assert.Equal(New Date(2027, 3, 10), AccountController.GetPreviousBillDate(New Date(2027, 3, 15)))
        ' The lookup crosses into the prior year, and the listed 25th of December comes back as
        ' listed even though it counts as a holiday above.
        Assert.Equal(New Date(2026, 12, 25), AccountController.GetPreviousBillDate(New Date(2027, 1, 1)))
        ' A date moved off its listed day (the 15th, onto Friday the 12th).
        Assert.Equal(New Date(2027, 3, 10), AccountController.GetPreviousBillDate(New Date(2027, 3, 12)))

        ' The scheduled date is the next listed day, or the first listed day of next month; the
        ' calculated one is the last business day on or before it.
        Dim today As Date = Date.Today
        ' Besides the full list and the 1st alone, the 1st plus each day from today to month end
        ' puts the next scheduled date in this month, and each single day from 2 to 28 puts some
        ' in next month. Day 28 exists in every month, so the expected New Date is always valid.
        Dim schedules As New List(Of String) From {"1,5,10,15,20,25", "1"}
        For day As Integer = Math.Max(2, today.Day) To Date.DaysInMonth(today.Year, today.Month)
            schedules.Add("1," & day)
        Next
        For day As Integer = 2 To 28
            schedules.Add(CStr(day))
        Next
        For Each schedule As String In schedules
            _settings("ScheduledBillDates") = schedule
            Dim days = schedule.Split(","c).Select(AddressOf Integer.Parse)
            Dim later = days.Where(Function(d) d >= today.Day)
            ' The expected scheduled date is the first listed day not before today, else the first
            ' listed day a month on; First relies on each schedule being ascending. Example:
            ' "1,5,10,15,20,25" on the 26th gives the 1st of next month.
            Dim scheduled As Date = If(later.Any(), New Date(today.Year, today.Month, later.First()), New Date(today.Year, today.Month, days.First()).AddMonths(1))
            Assert.Equal(scheduled, AccountController.GetNextScheduledBillDate())
            Dim calculated As Date = scheduled
            Do While calculated.DayOfWeek = DayOfWeek.Saturday OrElse calculated.DayOfWeek = DayOfWeek.Sunday OrElse holidays.IsHoliday(calculated)
                calculated = calculated.AddDays(-1)
            Loop
            Assert.Equal(calculated, AccountController.GetNextCalculatedBillDate())
        Next
    End Sub

    <Fact>
    Public Sub DueServicesAreInvoicedAtTheirProvidersChargesAndPaid()
        ' billing is False on weekends and holidays. The setup still runs, but then the test only
        ' checks that nothing was invoiced or mailed.
        Dim billing As Boolean = MakeTodayABillDate()
        Dim initialBillDate As Date = Earlier(AccountController.GetNextScheduledBillDate())
        Dim window As Date() = BillWindow(initialBillDate)
        Dim company As Integer = NewDACompany(4)
        Dim towUser As Integer = NewId()
        AccountController.SetDAProCallPrice(7D)
        AccountController.SetDACustomerPhoneLocatePrice(1.25D)
        AccountController.SetFaxPrice(0.5D)
        Dim pro As AccountService = Priced("DAPro", "DA Pro", company, 0, 0, ">", 1D)
        Dim club As AccountService = Priced("MotorClub", "Motor club", company, 0, 4, "=", 40D)
        Dim tow As AccountService = Priced("TowMagicPerCall", "TowMagic Pro per call", towUser, 0, 1, "=", 20D, 0, "=", 3D)
        Dim account As Account = AddAccount("Towing", Date.Today.AddYears(1), initialBillDate, pro, club, tow)
        AddWorkOrders(2, window(0).AddHours(1))
        AddLocate(company, window(0).AddHours(1))
        AddCalls(towUser, tow.Id, 7, 2, window(0).AddHours(1))
        AddCalls(towUser, 0, 1, 1, window(0).AddHours(1), 1)
        Dim calls As Integer = WorkOrdersIn(window)
        ' Sales are approved and the mailbox cleared just before the job, so every mail found
        ' below comes from this run.
        ApproveSales(True)
        ClearMail()

        ' The job invoices only when today is a calculated bill date, which is why billing decides
        ' which asserts apply.
        AccountController.ProcessDueInvoices()

        Dim invoice As Invoice = LastInvoice(account)
        If Not billing Then
            Assert.Null(invoice)
            Assert.Empty(Mails())
            Return
        End If
        ' Line items follow the order the services were added. Example: with 3 calls in the
        ' window, the first line is 3 × 7 + 1.25 = 22.25 and the total is 22.25 + 40 + 6.5 =
        ' 68.75.
        Assert.Equal({calls * 7D + 1.25D, 40D, 2 * 3D + 0.5D}, invoice.LineItems.Select(Function(l) l.Price))
        Assert.Equal(String.Format("({0} call(s) @ {1}. {2} minimum)", calls, 7D.ToString("C"), 1D.ToString("C")) & vbNewLine &
                     String.Format("(1 customer locate(s) @ {0})", 1.25D.ToString("C")), invoice.LineItems(0).Comments)
        Dim total As Decimal = calls * 7D + 1.25D + 40D + 6.5D
        Assert.Equal(total, invoice.InvoiceTotal)
        Assert.Equal(InvoiceStatus.PaymentReceived, invoice.InvoiceStatus)
        ' One successful transaction covers the whole total: the invoice is charged once, not once
        ' per line item.
        Dim charge As Transaction = Assert.Single(invoice.Transactions)
        Assert.True(charge.IsSuccessful)
        Assert.Equal(total, charge.TransactionAmount)
        Assert.Contains("Total: " & total.ToString("0.00"), MailTo(account.CompanyContact.EmailAddress, "payment received"))
        Assert.Contains(String.Format("Invoice {0}, {1:yyyy-MM-dd}, {2}: {3:0.00}", invoice.Id, Date.Today, account.CompanyName, total),
                        MailTo("billing@renbevio.example", "Invoices created and charged"))
        ' The next bill counts from the day this one was made: nothing is used yet.
        Assert.Equal(1D, New DAProPricingProvider().CalculateCharge(pro))
    End Sub

    <Fact>
    Public Sub DiscountsPricingErrorsAndExpiredCardsAreNotCharged()
        Dim billing As Boolean = MakeTodayABillDate()
        ' Of the four services only fee can be invoiced: discounted leaves nothing to charge,
        ' unpriced raises a pricing error, and cancelled is skipped by its status.
        Dim fee As AccountService = Priced("Setup Fee", "Monthly fee", 0, 0, 1, "=", 30D)
        Dim discounted As AccountService = Priced("Setup Fee", "Discounted fee", 0, 30D, 1, "=", 30D)
        Dim unpriced As AccountService = Priced("Setup Fee", "Unpriced fee", 0, 0)
        Dim cancelled As AccountService = Priced("Setup Fee", "Cancelled fee", 0, 0, 1, "=", 99D)
        cancelled.ServiceStatus = ServiceStatus.Cancelled
        Dim account As Account = AddAccount("Towing", Date.Today.AddMonths(-1), Earlier(AccountController.GetNextScheduledBillDate()), fee, discounted, unpriced, cancelled)
        ApproveSales(True)
        ClearMail()

        AccountController.ProcessDueInvoices()

        Dim invoice As Invoice = LastInvoice(account)
        If Not billing Then
            Assert.Null(invoice)
            Return
        End If
        ' Only the fee is invoiced, and with the card expired last month nothing is charged.
        Assert.Equal(fee.Id, Assert.Single(invoice.LineItems).AccountService.Id)
        Assert.Equal(30D, invoice.InvoiceTotal)
        ' The expired card stops the charge before the gateway: the invoice is marked Expired, one
        ' failed attempt is recorded, and the billed service is suspended.
        Assert.Equal(InvoiceStatus.Expired, invoice.InvoiceStatus)
        Dim attempt As Transaction = Assert.Single(invoice.Transactions)
        Assert.False(attempt.IsSuccessful)
        Assert.Equal("Not Processed Because of Expired Credit Card.", attempt.Description)
        Assert.Equal(ServiceStatus.Suspended, AccountController.GetAccountById(account.Id).AccountServices.Single(Function(s) s.Id = fee.Id).ServiceStatus)
        Dim customer As String = account.CompanyContact.EmailAddress
        Assert.Contains("Expired Payment Method.", MailTo(customer, "Notice of non-payment for service " & fee.Id))
        Assert.Contains("Status: Expired", MailTo(customer, "payment not received"))
        ' Setup problems go to the billing mailbox, one mail per service named by its display
        ' text, while the customer gets only the non-payment notices.
        Assert.Contains("leaves a total of 0 or less", MailTo("billing@renbevio.example", "Discount error: " & discounted.DisplayText))
        Assert.Contains("Service Pricing is not setup correctly", MailTo("billing@renbevio.example", "Service not invoiced: " & unpriced.DisplayText))
    End Sub

    <Fact>
    Public Sub OpenInvoicesAreChargedAgainUntilPaid()
        Dim billing As Boolean = MakeTodayABillDate()
        Dim fee As AccountService = Priced("Setup Fee", "Monthly fee", 0, 0, 1, "=", 30D)
        ' The service's initial bill date is a year off, so only the invoice saved by hand below
        ' is open for charging.
        Dim account As Account = AddAccount("Towing", Date.Today.AddYears(1), Date.Today.AddYears(1), fee)
        Dim invoice As New Invoice With {.Account = account, .PaymentMethod = fee.PaymentMethod, .InvoiceDate = Date.Today.AddMonths(-1), .InvoiceTotal = 30D}
        invoice.LineItems.Add(New LineItem With {.AccountService = fee, .Price = 30D})
        AccountController.SaveInvoice(invoice)
        Dim customer As String = account.CompanyContact.EmailAddress
        ApproveSales(False)
        ClearMail()

        ' Declined by the stand-in: the invoice stays open with the failed charge recorded.
        AccountController.ProcessOpenInvoices()
        Dim declined As Invoice = AccountController.GetInvoiceById(invoice.Id)
        If Not billing Then
            Assert.Empty(declined.Transactions)
            Assert.Empty(Mails())
            Return
        End If
        Assert.Equal(InvoiceStatus.Open, declined.InvoiceStatus)
        Dim failed As Transaction = Assert.Single(declined.Transactions)
        Assert.False(failed.IsSuccessful)
        Assert.Contains("DECLINED", failed.Description)
        Assert.Contains("still open", MailTo(customer, "Invoice " & invoice.Id & ": payment not received"))

        ApproveSales(True)
        ClearMail()
        AccountController.ProcessOpenInvoices()
        Dim paid As Invoice = AccountController.GetInvoiceById(invoice.Id)
        Assert.Equal(InvoiceStatus.PaymentReceived, paid.InvoiceStatus)
        ' The second attempt is appended after the declined one, so Transactions(1) is the
        ' approved charge.
        Assert.Equal(2, paid.Transactions.Count)
        Assert.True(paid.Transactions(1).IsSuccessful)
        Assert.Equal(30D, paid.Transactions(1).TransactionAmount)
        Assert.Contains("Total: 30.00", MailTo(customer, "Invoice " & invoice.Id & ": payment received"))
        Assert.Contains(String.Format("Invoice {0}, {1:yyyy-MM-dd}, {2}: 30.00", invoice.Id, invoice.InvoiceDate, account.CompanyName),
                        MailTo("billing@renbevio.example", "Open invoices charged again"))
    End Sub

    <Fact>
    Public Sub CardsExpiringWithinTwoMonthsAreNotifiedOnTheFirst()
        Dim thisMonth As New Date(Date.Today.Year, Date.Today.Month, 1)
        ' Index i has a card expiring i months from this month, so accounts 0 to 2 fall within two
        ' months and account 3 does not.
        Dim accounts As Account() = Enumerable.Range(0, 4).Select(Function(i) AddAccount("Towing", thisMonth.AddMonths(i), Date.Today.AddYears(1), Priced("Setup Fee", "Monthly fee", 0, 0, 1, "=", 30D))).ToArray()
        ClearMail()
        AccountController.SendExpirationNotices()

        ' The search the job runs: cards expiring 0, 1 and 2 months from now.
        For i As Integer = 0 To 2
            Dim criteria As New SearchCriteria(SearchProviderType.PaymentMethod)
            ' Offset 0 searches by expiration month alone and later offsets by month and year.
            ' SearchValue gives the months ahead, and results are narrowed to accounts made here.
            criteria.SetSearchType(Of PaymentMethodSearchType)(If(i = 0, PaymentMethodSearchType.ExpirationMonth, PaymentMethodSearchType.ExpirationMonthYear))
            criteria.SearchValue = CStr(i)
            Dim found = CType(SearchProvider.Search(criteria), List(Of SearchResult)).Cast(Of PaymentMethodSearchResult)().Where(Function(r) accounts.Any(Function(a) a.Id = r.AccountId))
            Assert.Equal(accounts(i).Id, Assert.Single(found).AccountId)
        Next
        Dim notices = Mails().Where(Function(m) m.Contains("Subject: Your credit card on file expires"))
        Dim nextMonth As Account = accounts(1)
        Dim expiry As String = thisMonth.AddMonths(1).ToString("MM/yyyy")
        ' The job mails only on the 1st. On other days nothing is sent, so the notice is built
        ' directly to check its recipient and text.
        If Date.Today.Day = 1 Then
            Assert.Equal(3, accounts.Count(Function(a) notices.Any(Function(m) m.Contains("To: " & a.CompanyContact.EmailAddress))))
            Assert.Contains("************1111 on file for your account expires " & expiry & " (next month)", MailTo(nextMonth.CompanyContact.EmailAddress, expiry))
        Else
            Assert.Empty(notices)
            Dim notice As New Emails.ExpirationNotification(1, AccountController.GetPaymentMethodById(nextMonth.AccountServices(0).PaymentMethod.Id), AccountController.GetAccountById(nextMonth.Id))
            Assert.Equal(nextMonth.CompanyContact.EmailAddress, notice.To.Single().Address)
            Assert.Contains("************1111 on file for your account expires " & expiry & " (next month)", notice.Body)
        End If
    End Sub

    <Fact>
    Public Sub DiscountsAreListedAndTodaysExpiriesReported()
        ' Discount end dates sit around today (yesterday, today and tomorrow), plus a cancelled
        ' service ending today and a full-price one without a discount.
        Dim expiring As AccountService = Priced("Setup Fee", "Expiring discount", 0, 5D, 1, "=", 30D)
        expiring.DiscountExpireDate = Date.Today
        Dim expired As AccountService = Priced("Setup Fee", "Expired discount", 0, 5D, 1, "=", 30D)
        expired.DiscountExpireDate = Date.Today.AddDays(-1)
        Dim running As AccountService = Priced("Setup Fee", "Running discount", 0, 5D, 1, "=", 30D)
        running.DiscountExpireDate = Date.Today.AddDays(1)
        Dim cancelled As AccountService = Priced("Setup Fee", "Cancelled discount", 0, 5D, 1, "=", 30D)
        cancelled.DiscountExpireDate = Date.Today
        cancelled.ServiceStatus = ServiceStatus.Cancelled
        Dim full As AccountService = Priced("Setup Fee", "Full price", 0, 0, 1, "=", 30D)
        Dim alpha As Account = AddAccount("Alpha", Date.Today.AddYears(1), Date.Today.AddYears(1), expiring, full)
        Dim beta As Account = AddAccount("Beta", Date.Today.AddYears(1), Date.Today.AddYears(1), expired, running, cancelled)
        ' Results below are narrowed to these ids, and the expired list is ordered by position in
        ' this array, so the comparison does not depend on the controller's order.
        Dim mine As Integer() = {expiring.Id, expired.Id, running.Id, cancelled.Id, full.Id}

        ' Discounted services, company names Z to A; expired ones up to now, whatever the status.
        Dim discounted = AccountController.GetDiscountedAccountServices().Where(Function(s) mine.Contains(s.Id)).ToList()
        ' Beta's three discounted services come before Alpha's one; full, without a discount, is
        ' absent.
        Assert.Equal({beta.CompanyName, beta.CompanyName, beta.CompanyName, alpha.CompanyName}, discounted.Select(Function(s) s.CompanyName))
        Assert.Equal({expiring.Id, expired.Id, cancelled.Id}, AccountController.GetExpiredDiscountAccountServices().Where(Function(s) mine.Contains(s.Id)).Select(Function(s) s.Id).OrderBy(Function(id) Array.IndexOf(mine, id)))

        ClearMail()
        AccountController.SendDiscountExpirationReport()
        Dim report As String = MailTo("billing@renbevio.example", "Discounts expiring on " & Date.Today.ToString("yyyy-MM-dd"))
        ' The report lists only discounts ending exactly today on services not cancelled: expiring
        ' appears, while expired, running and cancelled do not.
        Assert.Contains(String.Format("Account {0} ({1}), account service {2}: {3}, discount 5.00", alpha.Id, alpha.CompanyName, expiring.Id, expiring.DisplayText), report)
        Assert.DoesNotContain(expired.DisplayText, report)
        Assert.DoesNotContain(running.DisplayText, report)
        Assert.DoesNotContain(cancelled.DisplayText, report)
    End Sub

End Class
