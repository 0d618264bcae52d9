''' <summary>
''' Data of the pricing and billing tests: priced account services, DA companies, their calls,
''' locates and faxes.
''' </summary>
Friend Module PricingData

    Private ReadOnly _random As New Random()

    Function NewId() As Integer
        ' Ids from 100,000,000 up to just under 2,000,000,000 make clashes between rows of
        ' separate tests in the shared databases unlikely.
        Return _random.Next(100000000, 2000000000)
    End Function

    ''' <summary>(count, operator, price) triples give the service's pricing.</summary>
    Function Priced(ByVal name As String, ByVal display As String, ByVal bscId As Integer, ByVal discount As Decimal, ByVal ParamArray tiers() As Object) As AccountService
        ' DisplayText is made unique so a test can pick its own mails out by it.
        Dim service As New Service With {.ServiceName = name, .DisplayText = Unique(display)}
        ' tiers is read three items at a time; with none the loop is skipped and the service has
        ' no pricing rows, while 4, '=', 40D, 0, '>', 90D gives two rows.
        For i As Integer = 0 To tiers.Length - 1 Step 3
            service.ServicePricing.Add(New ServicePricing With {.Count = CInt(tiers(i)), .PricingOperator = CStr(tiers(i + 1)), .Price = CDec(tiers(i + 2))})
        Next
        Return New AccountService With {.Id = NewId(), .Service = service, .BSCId = bscId, .DiscountAmount = discount, .InitialBillDate = FirstBillDate}
    End Function

    ''' <summary>A DAAdmin company; its own database is the shared dacompany one.</summary>
    Function NewDACompany(ByVal users As Integer?) As Integer
        Dim id As Integer = NewId()
        ' users may be Nothing, which leaves the company without a user count.
        Sql("daadmin", "INSERT INTO ""DACompany"" VALUES (@p0, @p1, @p2, '127.0.0.1', 'dacompany')", id, Unique("Company"), users)
        Return id
    End Function

    ''' <summary>The initial bill date of the services made by Priced, none of them billed yet.</summary>
    Friend ReadOnly FirstBillDate As New Date(2020, 1, 1)

    ''' <summary>
    ''' The window the providers count in: from the day the service was last billed on (its initial
    ''' bill date while it has no invoice) up to the next calculated bill date.
    ''' </summary>
    Function BillWindow(ByVal lastBillDate As Date) As Date()
        ' Only the start comes from the argument; the end is AccountController's next calculated
        ' bill date.
        Return {lastBillDate, AccountController.GetNextCalculatedBillDate()}
    End Function

    Sub AddWorkOrders(ByVal count As Integer, ByVal [when] As Date)
        For i As Integer = 1 To count
            ' Work orders are inserted with only their time and no company, so every test's orders
            ' in the window are counted.
            Sql("dacompany", "INSERT INTO ""WorkOrd"" (""WRecTime"") VALUES (@p0)", [when])
        Next
    End Sub

    Function WorkOrdersIn(ByVal window As Date()) As Integer
        ' The start is included and the end excluded, so an order at window(1) falls outside.
        Return CInt(Sql("dacompany", "SELECT COUNT(*) FROM ""WorkOrd"" WHERE ""WRecTime"" >= @p0 AND ""WRecTime"" < @p1", window(0), window(1)))
    End Function

    Sub AddLocate(ByVal bscId As Integer, ByVal [when] As Date, Optional ByVal type As String = "Locate", Optional ByVal success As Boolean = True)
        ' Defaults to a successful 'Locate'; failed and 'Lookup' rows serve to show what is not
        ' charged.
        Sql("daadmin", "INSERT INTO ""LocateLog"" (""BSCompany_ID"", ""OperationType"", ""OperationDate"", ""IsSuccess"") VALUES (@p0, @p1, @p2, @p3)", bscId, type, [when], success)
    End Sub

    ''' <summary>
    ''' Calls of a TowMagic user at a motor club under a new contractor id, mapped to the account
    ''' service unless accountServiceId is 0 (fax jobs, SourceType 1).
    ''' </summary>
    Sub AddCalls(ByVal userId As Integer, ByVal accountServiceId As Integer, ByVal motorClub As Integer, ByVal count As Integer, ByVal [when] As Date, Optional ByVal sourceType As Integer = 0)
        Dim mcKey As Integer = NewId()
        Dim contractor As String = Unique("C")
        ' The mapping rows tie the new contractor and the motor club to the account service; the
        ' call rows below are written either way.
        If accountServiceId <> 0 Then
            Sql("daassistant", "INSERT INTO ""DAAMC"" VALUES (@p0, @p1)", mcKey, motorClub)
            Sql("daassistant", "INSERT INTO ""DAAUserMC"" (""User_ID"", ""Contractor_ID"", ""BSMC_ID"", ""AccountServiceId"") VALUES (@p0, @p1, @p2, @p3)", userId, contractor, motorClub, accountServiceId)
        End If
        For i As Integer = 1 To count
            ' Every call of one batch shares the time, the new MCKey and the new contractor id.
            Sql("daassistant", "INSERT INTO ""DDCallLog"" (""User_ID"", ""MCKey"", ""BSMC_ID"", ""Contractor_ID"", ""DDDSPTime"", ""SourceType"") VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                userId, mcKey, motorClub, contractor, [when], sourceType)
        Next
    End Sub

End Module

Public Class PricingTests

    <Fact>
    Public Sub ProvidersComeFromThePricingProvidersSection()
        ' Providers are found by name, and 'Setup Fee' maps to the constant-price provider.
        Assert.IsType(Of DAProPricingProvider)(PricingConfigurationManager.GetPricingProvider("DAPro"))
        Assert.IsType(Of MotorClubBillingProvider)(PricingConfigurationManager.GetPricingProvider("MotorClub"))
        Assert.IsType(Of TowMagicPerCallPricingProvider)(PricingConfigurationManager.GetPricingProvider("TowMagicPerCall"))
        Assert.IsType(Of ConstantPricePricingProvider)(PricingConfigurationManager.GetPricingProvider("Setup Fee"))
        ' 'Setup Fee' resolves but is not among the listed names.
        Assert.Equal({"DAPro", "MotorClub", "TowMagicPerCall"}, PricingConfigurationManager.GetProviderNames())
        Assert.Equal({"DAPro", "MotorClub", "TowMagicPerCall"}, AccountController.GetPricingProviderNames())
    End Sub

    <Fact>
    Public Sub RecurringChargeUsesTheProviderOfTheServiceName()
        Dim company As Integer = NewDACompany(4)
        ' 4 users match the 4 '=' tier, so the charge is 40, not the 90 of the '>' tier.
        Assert.Equal(40D, AccountController.CalculateRecurringCharge(Priced("MotorClub", "Motor club", company, 0, 4, "=", 40D, 0, ">", 90D)))
        Assert.Equal(25D, AccountController.CalculateRecurringCharge(Priced("Setup Fee", "Setup", company, 0, 1, "=", 25D)))
    End Sub

    <Fact>
    Public Sub ConstantPriceLessDiscountMustLeaveSomethingToCharge()
        Dim provider As New ConstantPricePricingProvider
        Dim fee As AccountService = Priced("Setup Fee", "Setup", 0, 10D, 1, "=", 50D)
        Dim line As LineItem = provider.CreateLineItem(fee)
        ' 50 less the discount of 10.
        Assert.Equal(40D, line.Price)
        Assert.Same(fee, line.AccountService)
        ' No pricing rows, a discount that eats the price, and two rows (no single price).
        Assert.Throws(Of PricingException)(Function() provider.CreateLineItem(Priced("Setup Fee", "Setup", 0, 0)))
        Assert.Throws(Of DiscountException)(Function() provider.CreateLineItem(Priced("Setup Fee", "Setup", 0, 50D, 1, "=", 50D)))
        Dim twoRows As AccountService = Priced("Setup Fee", "Setup", 0, 0, 1, "=", 50D, 2, "=", 80D)
        ' CalculateCharge answers 0 here without throwing; only CreateLineItem rejects it.
        Assert.Equal(0D, provider.CalculateCharge(twoRows))
        Assert.Throws(Of DiscountException)(Function() provider.CreateLineItem(twoRows))
    End Sub

    <Fact>
    Public Sub MotorClubPricesTheDAUserCountByEqualOrAboveTiers()
        Dim provider As New MotorClubBillingProvider
        Dim tiers() As Object = {3, "=", 30D, 5, "=", 50D, 0, ">", 80D}
        ' 5 users match the 5 '=' tier: 50.
        Assert.Equal(50D, provider.CalculateCharge(Priced("MotorClub", "Motor club", NewDACompany(5), 0, tiers)))
        Dim above As LineItem = provider.CreateLineItem(Priced("MotorClub", "Motor club", NewDACompany(9), 5D, tiers))
        ' 9 users match no '=' tier, so the '>' tier's 80 applies, less the discount of 5: 75.
        Assert.Equal(75D, above.Price)
        ' Two ">" tiers, no user count and no company all give 0, which no line item takes.
        Dim twoAbove() As Object = {3, "=", 30D, 0, ">", 80D, 10, ">", 120D}
        ' 9 users would take a '>' tier, so only there being two of them gives 0.
        Assert.Equal(0D, provider.CalculateCharge(Priced("MotorClub", "Motor club", NewDACompany(9), 0, twoAbove)))
        Assert.Equal(0D, provider.CalculateCharge(Priced("MotorClub", "Motor club", NewDACompany(Nothing), 0, tiers)))
        ' NewId gives a company id with no DACompany row.
        Assert.Throws(Of DiscountException)(Function() provider.CreateLineItem(Priced("MotorClub", "Motor club", NewId(), 0, tiers)))
    End Sub

    <Fact>
    Public Sub DAProChargesCallsOverTheMinimumPlusCustomerLocates()
        Dim window As Date() = BillWindow(FirstBillDate)
        Dim company As Integer = NewDACompany(7)
        AddWorkOrders(3, window(0).AddHours(1))
        AddWorkOrders(1, window(0).AddHours(-1))
        AddWorkOrders(1, window(1))
        AddLocate(company, window(0).AddHours(2))
        AddLocate(company, window(0).AddHours(3))
        ' Of the five locates only the two successful 'Locate' rows inside the window are charged;
        ' the failed one, the 'Lookup' and the one at the window end are not.
        AddLocate(company, window(0).AddHours(4), "Locate", False)
        AddLocate(company, window(0).AddHours(4), "Lookup")
        AddLocate(company, window(1))
        ' The count is read back rather than taken as 3, since work orders of other tests in the
        ' window count too.
        Dim calls As Integer = WorkOrdersIn(window)
        AccountController.SetDAProCallPrice(2.5D)
        AccountController.SetDACustomerPhoneLocatePrice(1.25D)

        ' The minimum lies 10 above the call charge, so the minimum is what gets charged.
        Dim minimum As Decimal = calls * 2.5D + 10
        Dim line As LineItem = New DAProPricingProvider().CreateLineItem(Priced("DAPro", "DA Pro", company, 1D, 0, ">", minimum))
        ' The minimum plus 2 locates at 1.25, less the discount of 1; with 3 calls that is 17.5 +
        ' 2.5 - 1 = 19.
        Assert.Equal(minimum + 2 * 1.25D - 1D, line.Price)
        ' The call line and the locate line are joined by vbNewLine, with prices in currency
        ' format.
        Assert.Equal(String.Format("({0} call(s) @ {1}. {2} minimum)", calls, 2.5D.ToString("C"), minimum.ToString("C")) & vbNewLine &
                     String.Format("(2 customer locate(s) @ {0})", 1.25D.ToString("C")), line.Comments)
        ' With the minimum 1 below the call charge, the calls at 2.5 each are charged instead,
        ' plus the locates.
        Assert.Equal(calls * 2.5D + 2 * 1.25D, New DAProPricingProvider().CalculateCharge(Priced("DAPro", "DA Pro", company, 0, 0, ">", calls * 2.5D - 1)))
    End Sub

    <Fact>
    Public Sub DAProTiersUserCountsAndTheCallCountStartDate()
        Dim window As Date() = BillWindow(FirstBillDate)
        AccountController.SetDACustomerPhoneLocatePrice(1.25D)
        ' An "=" tier for the user count wins; locates are added and commented alone.
        Dim company As Integer = NewDACompany(3)
        AddLocate(company, window(0).AddHours(1))
        ' 3 users match the 3 '=' tier of 60, and the one locate adds 1.25: 61.25; the 500 '>'
        ' tier plays no part.
        Dim line As LineItem = New DAProPricingProvider().CreateLineItem(Priced("DAPro", "DA Pro", company, 0, 3, "=", 60D, 0, ">", 500D))
        Assert.Equal(61.25D, line.Price)
        ' Only the locate line is commented when an '=' tier sets the price.
        Assert.Equal(String.Format("(1 customer locate(s) @ {0})", 1.25D.ToString("C")), line.Comments)
        ' No users: nothing, not even locates. No company row: nothing, so no line item.
        Dim noUsers As Integer = NewDACompany(0)
        ' The locate is added so that the 0 shows it was not charged either.
        AddLocate(noUsers, window(0).AddHours(1))
        Assert.Equal(0D, New DAProPricingProvider().CalculateCharge(Priced("DAPro", "DA Pro", noUsers, 0, 0, ">", 100D)))
        Assert.Throws(Of DiscountException)(Function() New DAProPricingProvider().CreateLineItem(Priced("DAPro", "DA Pro", NewId(), 0, 0, ">", 100D)))
        ' Before the call-count start date only the minimum is charged.
        AddWorkOrders(1, window(0).AddHours(1))
        ' At 1000 a call, any counted call would outweigh the minimum of 100, so a result of 100
        ' shows no call was counted.
        AccountController.SetDAProCallPrice(1000D)
        ' The setting is shared by all tests, so it is saved here and restored in Finally even
        ' when the assertion fails.
        Dim startDate As Object = RenbeVio.Accounting.My.MySettings.Default("NewDAProPricingCallCountStartDate")
        Try
            RenbeVio.Accounting.My.MySettings.Default("NewDAProPricingCallCountStartDate") = window(1).AddDays(1)
            Assert.Equal(100D, New DAProPricingProvider().CalculateCharge(Priced("DAPro", "DA Pro", NewDACompany(7), 0, 0, ">", 100D)))
        Finally
            RenbeVio.Accounting.My.MySettings.Default("NewDAProPricingCallCountStartDate") = startDate
        End Try
    End Sub

    <Fact>
    Public Sub TowMagicPerCallChargesTheBaseOrEveryCallPlusFaxes()
        Dim window As Date() = BillWindow(FirstBillDate)
        Dim user As Integer = NewId()
        AccountController.SetFaxPrice(0.5D)
        ' The 5 '=' 100 row is the base charged below 5 calls, and the 0 '=' 2.5 row is the price
        ' of each call.
        Dim plan As AccountService = Priced("TowMagicPerCall", "TowMagic Pro per call", user, 0, 5, "=", 100D, 0, "=", 2.5D)
        AddCalls(user, plan.Id, 7, 3, window(0).AddHours(1))
        AddCalls(user, plan.Id, 7, 1, window(1))
        ' Two fax jobs, SourceType 1 with no service mapping, are still charged to this user at
        ' 0.5 each.
        AddCalls(user, 0, 1, 2, window(0).AddHours(2), 1)
        ClearMail()
        Dim line As LineItem = New TowMagicPerCallPricingProvider().CreateLineItem(plan)
        ' 3 calls are under 5, so the base 100 plus 2 faxes at 0.5 gives 101.
        Assert.Equal(101D, line.Price)
        Assert.Equal("(3 call(s) @ 2.5)" & vbNewLine & "(2 faxes @ " & 0.5D.ToString("C") & ")", line.Comments)
        ' This Pro plan has calls, so nothing is reported.
        Assert.Empty(Mails())
        ' Reaching the threshold charges every call.
        AddCalls(user, plan.Id, 3, 2, window(0).AddHours(3))
        ' 3 + 2 calls reach 5: 5 × 2.5 = 12.5, plus 1 for the faxes.
        Assert.Equal(5 * 2.5D + 1D, New TowMagicPerCallPricingProvider().CalculateCharge(plan))
    End Sub

    <Fact>
    Public Sub TowMagicPlansThatDoNotFitTheCallsAreReported()
        Dim window As Date() = BillWindow(FirstBillDate)
        Dim user As Integer = NewId()
        Dim pro As AccountService = Priced("TowMagicPerCall", "TowMagic Pro per call", user, 0, 5, "=", 100D, 0, "=", 2.5D)
        ' Pro's calls are at motor club 3, which do not count as TowMagic calls, unlike those at
        ' club 7.
        AddCalls(user, pro.Id, 3, 2, window(0).AddHours(1))
        Dim basic As AccountService = Priced("TowMagicPerCall", "TowMagic per call", user, 0, 5, "=", 40D, 0, "=", 1D)
        AddCalls(user, basic.Id, 7, 1, window(0).AddHours(1))
        ClearMail()
        ' CalculateCharge alone sends no mail; only CreateLineItem reports a plan.
        Call New TowMagicPerCallPricingProvider().CalculateCharge(pro)
        Assert.Empty(Mails())
        Call New TowMagicPerCallPricingProvider().CreateLineItem(pro)
        Call New TowMagicPerCallPricingProvider().CreateLineItem(basic)
        ' Each plan gets its own mail, picked out by its unique display text.
        Dim mail As String = Assert.Single(Mails(), Function(m) m.Contains(pro.DisplayText))
        Assert.Contains("To: billing@renbevio.example", mail)
        Assert.Contains("This Pro plan had no TowMagic calls", mail)
        Assert.Contains("is not a Pro plan but had TowMagic calls", Assert.Single(Mails(), Function(m) m.Contains(basic.DisplayText)))
        ' Pricing without exactly two rows charges nothing; a negative TowMagic id cannot be priced.
        Assert.Throws(Of DiscountException)(Function() New TowMagicPerCallPricingProvider().CreateLineItem(Priced("TowMagicPerCall", "TowMagic Pro", user, 0, 5, "=", 100D)))
        ' Assert.Throws matches the exact type, so CalculateCharge throws a plain Exception here.
        Assert.Throws(Of Exception)(Function() New TowMagicPerCallPricingProvider().CalculateCharge(Priced("TowMagicPerCall", "TowMagic Pro", -1, 0, 5, "=", 100D, 0, "=", 2.5D)))
    End Sub

End Class
