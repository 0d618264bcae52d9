''' <summary>
''' The TowMagic contractor mapping, TowMagic accounts on and off, and the TowMagic billing audit.
''' </summary>
Public Class TowMagicTests

    ''' <summary>
    ''' Ids come from this one shared generator, so rows from separate tests and runs in the same
    ''' databases seldom share an id.
    ''' </summary>
    Private Shared ReadOnly Rnd As New Random()

    Private Shared Function NewId() As Integer
        ' Draws from 100000000 to 1999999999, since the upper bound is exclusive; tests add 1 to
        ' such ids (service + 1), and even the largest stays below Integer.MaxValue.
        Return Rnd.Next(100000000, 2000000000)
    End Function

    ''' <summary>
    ''' Adds a DAAUserMC row (a user's contractor id at a motor club) and returns its UserMC_ID.
    ''' </summary>
    Private Shared Function AddUserMC(userId As Integer, contractorId As String, motorClub As Integer, accountServiceId As Integer?, Optional enabled As Boolean = True) As Integer
        Dim id As Integer = NewId()
        ' The parameters bind by position to @p0 through @p6; DivName is built from the contractor
        ' id, which is what the listing test later reads back as the row's Name.
        Sql("daassistant", "INSERT INTO ""DAAUserMC"" (""UserMC_ID"", ""User_ID"", ""Contractor_ID"", ""BSMC_ID"", ""DivName"", ""MCEnabled"", ""AccountServiceId"") VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
            id, userId, contractorId, motorClub, "Div " & contractorId, enabled, accountServiceId)
        Return id
    End Function

    ''' <summary>
    ''' The row's AccountServiceId, 0 for none.
    ''' </summary>
    Private Shared Function ServiceOf(userMCId As Integer) As Integer
        Dim value = Sql("daassistant", "SELECT ""AccountServiceId"" FROM ""DAAUserMC"" WHERE ""UserMC_ID"" = @p0", userMCId)
        ' A row with no linked service reads as DBNull and is reported as 0, so the assertions
        ' below can compare unlinked rows with plain integers.
        Return If(TypeOf value Is DBNull, 0, CInt(value))
    End Function

    Private Shared Function NewContractor(userId As Integer, contractorId As String, motorClub As Integer) As Contractor
        Return New Contractor With {.UserId = userId, .ContractorId = contractorId, .MotorClub = motorClub}
    End Function

    Private Shared Function AddService(name As String) As Service
        ' ServiceName is made unique so each call adds a fresh service, while DisplayText keeps
        ' the plain name passed in.
        Dim service As New Service With {.ServiceName = Unique(name), .DisplayText = name}
        AccountController.AddService(service)
        Return service
    End Function

    Private Shared Function NewAccountService(service As Service, bscId As Integer, initialBillDate As Date, Optional status As ServiceStatus = ServiceStatus.Active) As AccountService
        Return New AccountService With {.Service = service, .BSCId = bscId, .InitialBillDate = initialBillDate, .ServiceStatus = status}
    End Function

    ''' <summary>
    ''' Adds an account paying for the given services, each with its own card, the way the web site signs one up.
    ''' </summary>
    Private Shared Sub AddAccount(ParamArray services() As AccountService)
        ' Needs at least one service, since services(0) is read; the account built around that
        ' first service has its service list cleared and refilled with exactly the ones passed.
        Dim account As Account = NewAccount(services(0).Service)
        account.AccountServices.Clear()
        For Each accountService In services
            accountService.PaymentMethod = NewCard("4111111111111111")
            account.AccountServices.Add(accountService)
        Next
        ' Later code reads each AccountService's Id (StatusOf, the audit, DAAUserMC links), so it
        ' relies on this call filling in those ids.
        AccountController.AddAccount(account)
    End Sub

    Private Shared Function StatusOf(accountService As AccountService) As Integer
        ' The tests read 1 as active and 2 as cancelled, per the toggling test's assertions.
        Return CInt(Sql("accountdb", "SELECT ""AccountStatusId"" FROM ""AccountServices"" WHERE ""AccountServiceId"" = @p0", accountService.Id))
    End Function

    Private Shared Function ProductsOf(userId As Integer) As Object
        ' Returns the raw value so a missing BeaconProds can be asserted as DBNull.
        Return Sql("daassistant", "SELECT ""BeaconProds"" FROM ""DAAUser"" WHERE ""User_id"" = @p0", userId)
    End Function

    <Fact>
    Public Sub NewContractorIsLinkedToTheUsersOneServiceAndTheUsersOtherContractorsFollow()
        Dim user = NewId(), other = NewId(), club = Rnd.Next(1, 1000), service = NewId()
        Dim c = Unique("C")
        ' This billed row gives the user exactly one service, the one open rows should be linked
        ' to.
        AddUserMC(user, c & "-billed", club, service)
        Dim added = AddUserMC(user, c, club, Nothing)
        ' PerformContractorUpdate then links the user's other open rows: one no other user holds,
        ' one another user holds on the same service; not one held on another service or on none.
        Dim alone = AddUserMC(user, c & "-alone", club, Nothing)
        Dim shared1 = AddUserMC(user, c & "-shared", club, Nothing)
        ' The other user's row is on the same service, so sharing the id does not block linking.
        AddUserMC(other, c & "-shared", club, service)
        Dim elsewhere = AddUserMC(user, c & "-elsewhere", club, Nothing)
        ' Here the other user holds the id on a different service (service + 1), which blocks
        ' linking this row.
        AddUserMC(other, c & "-elsewhere", club, service + 1)
        Dim unlinked = AddUserMC(user, c & "-unlinked", club, Nothing)
        AddUserMC(other, c & "-unlinked", club, Nothing)
        ' A user with the contractor twice at the club: each open row is linked.
        Dim twice = NewId(), service2 = NewId()
        AddUserMC(twice, c & "-billed2", club, service2)
        Dim first = AddUserMC(twice, c & "-twice", club, Nothing)
        Dim second = AddUserMC(twice, c & "-twice", club, Nothing)
        ' Clears earlier mail so Mails below holds only what the three mapping calls send.
        ClearMail()

        ' A contractor the user has no row for links nothing and mails nobody.
        AccountController.MapNewContractorToBilling(NewContractor(user, c & "-none", club))
        ' Checked right after the unmatched call, before the real mapping runs.
        Assert.Equal(0, ServiceOf(alone))
        AccountController.MapNewContractorToBilling(NewContractor(user, c, club))
        AccountController.MapNewContractorToBilling(NewContractor(twice, c & "-twice", club))

        ' Order is added, alone, shared1, elsewhere, unlinked: the first three take the user's
        ' service, the last two stay unlinked.
        Assert.Equal({service, service, service, 0, 0}, {ServiceOf(added), ServiceOf(alone), ServiceOf(shared1), ServiceOf(elsewhere), ServiceOf(unlinked)})
        Assert.Equal({service2, service2}, {ServiceOf(first), ServiceOf(second)})
        Assert.Empty(Mails())
    End Sub

    <Fact>
    Public Sub NewContractorThatCannotBeLinkedIsMailedToBillingStaff()
        Dim club = Rnd.Next(1, 1000), c = Unique("C")

        ' A user with no service: the unbilled notice.
        Dim unbilled = NewId()
        ' The user has only this open row and no billed row, so there is no service to link to.
        Dim unbilledRow = AddUserMC(unbilled, c & "-u", club, Nothing)
        ClearMail()
        AccountController.MapNewContractorToBilling(NewContractor(unbilled, c & "-u", club))
        Assert.Equal(0, ServiceOf(unbilledRow))
        Dim mail = Assert.Single(Mails())
        Assert.Contains("To: billing@renbevio.example", mail)
        Assert.Contains("TowMagic contractor not billed: user " & unbilled, mail)

        ' A user billed on two services: the multiple-services notice names both, nothing is linked.
        Dim several = NewId(), s1 = NewId(), s2 = NewId()
        ' Two rows on different services make the user's service ambiguous.
        AddUserMC(several, c & "-a", club, s1)
        AddUserMC(several, c & "-b", club, s2)
        Dim severalRow = AddUserMC(several, c & "-m", club, Nothing)
        ClearMail()
        AccountController.MapNewContractorToBilling(NewContractor(several, c & "-m", club))
        Assert.Equal(0, ServiceOf(severalRow))
        mail = Assert.Single(Mails())
        Assert.Contains("TowMagic contractor on several account services: user " & several, mail)
        ' Both service ids must appear in the notice.
        Assert.Contains(s1.ToString(), mail)
        Assert.Contains(s2.ToString(), mail)

        ' Another user holds the contractor id at this club: the in-use notice lists that user.
        Dim user = NewId(), holder = NewId(), service = NewId()
        AddUserMC(user, c & "-x", club, service)
        ' The user has one service via the -x row, so only the holder's conflict stops linking.
        Dim newRow = AddUserMC(user, c & "-held", club, Nothing)
        ' The holder's row is on service + 1, not the user's service, which makes the id count as
        ' in use.
        AddUserMC(holder, c & "-held", club, service + 1)
        ClearMail()
        AccountController.MapNewContractorToBilling(NewContractor(user, c & "-held", club))
        Assert.Equal(0, ServiceOf(newRow))
        mail = Assert.Single(Mails())
        Assert.Contains("To: billing@renbevio.example", mail)
        Assert.Contains("TowMagic contractor id in use: " & c & "-held", mail)
        ' The notice lists the holder's row with its user, contractor id, club and service.
        Assert.Contains(String.Format("User id {0}, contractor id {1}, motor club {2}, account service id {3}", holder, c & "-held", club, service + 1), mail)
        ' The requesting user's own rows are not listed.
        Assert.DoesNotContain("User id " & user & ", contractor id " & c & "-x", mail)
    End Sub

    <Fact>
    Public Sub OnlyOneEnabledLinkedHolderMapsAContractorUsedByMany()
        Dim club = Rnd.Next(1, 1000), c = Unique("C"), service = NewId()
        Dim one = AddUserMC(NewId(), c & "-one ", club, Nothing)
        ' A single enabled holder linked to a service: the open rows with this id take that
        ' service.
        AddUserMC(NewId(), c & "-one", club, service)
        AddUserMC(NewId(), c & "-one", club, Nothing)
        Dim two = AddUserMC(NewId(), c & "-two", club, Nothing)
        ' Two linked holders, even on the same service, leave the open row unmapped.
        AddUserMC(NewId(), c & "-two", club, service)
        AddUserMC(NewId(), c & "-two", club, service)
        Dim disabled = AddUserMC(NewId(), c & "-off", club, Nothing)
        ' The only linked holder is disabled, so nothing is mapped.
        AddUserMC(NewId(), c & "-off", club, service, enabled:=False)

        AccountController.MapMultipleUseContractorIds()

        Assert.Equal({service, 0, 0}, {ServiceOf(one), ServiceOf(two), ServiceOf(disabled)})
    End Sub

    <Fact>
    Public Sub ContractorRowsAreCountedUpdatedListedAndCleared()
        Dim club = Rnd.Next(1, 1000), c = Unique("C"), service = NewId()
        Dim user = NewId(), other = NewId()
        Dim mine = AddUserMC(user, c, club, Nothing)
        Dim theirs = AddUserMC(other, c, club, Nothing)
        ' Same user and contractor id but at club + 1, so it falls outside the contractor's club.
        Dim elsewhere = AddUserMC(user, c, club + 1, Nothing)
        Dim contractor = NewContractor(user, c, club)

        ' Counts rows for the id at this club across all users, which here are mine and theirs but
        ' not elsewhere.
        Assert.Equal(2, AccountController.GetTowMagicContractorCount(contractor))
        Assert.True(AccountController.DoesContractorExist(contractor))
        Assert.False(AccountController.DoesContractorExist(NewContractor(user, c & "-none", club)))
        ' Rows come back as objects read by late-bound member access (value, Name, BSMC_ID,
        ' User_ID).
        Dim open = CType(AccountController.GetUnassignedContractorIdsByUserId(user), IEnumerable(Of Object)).ToList()
        Assert.All(open, Sub(row) Assert.Equal({c, "Div " & c}, {CStr(row.value), CStr(row.Name)}))
        ' Lists the user's open rows at every club, so both club and club + 1 appear.
        Assert.Equal({club, club + 1}, open.Select(Function(row) CInt(row.BSMC_ID)).OrderBy(Function(x) x))

        contractor.AccountServiceId = service
        ' Links every user's row for this id at this club, as the next assertion shows, but not
        ' the one at club + 1.
        AccountController.UpdateTowMagicContractor(contractor)
        Assert.Equal({service, service, 0}, {ServiceOf(mine), ServiceOf(theirs), ServiceOf(elsewhere)})
        ' Only the club + 1 row is still open for the user.
        Assert.Single(CType(AccountController.GetUnassignedContractorIdsByUserId(user), IEnumerable(Of Object)))
        ' All users' open rows, the highest user id first.
        Dim all = CType(AccountController.GetUnassignedContractorIds(), IEnumerable(Of Object)).ToList()
        Assert.Contains(all, Function(row) CStr(row.value) = c AndAlso CInt(row.BSMC_ID) = club + 1)
        Assert.DoesNotContain(all, Function(row) CStr(row.value) = c AndAlso CInt(row.BSMC_ID) = club)
        Dim users = all.Select(Function(row) CInt(row.User_ID)).ToList()
        ' Equal to its descending sort, so the list is ordered by User_ID from highest down.
        Assert.Equal(users.OrderByDescending(Function(x) x), users)

        ' Clearing needs the user, the contractor id and the service it is linked to.
        AccountController.ClearContractorIdMapping(user, c, service + 1)
        Assert.Equal(service, ServiceOf(mine))
        ' Only the given user's row is cleared; the other user's row keeps the service.
        AccountController.ClearContractorIdMapping(user, c, service)
        Assert.Equal({0, service}, {ServiceOf(mine), ServiceOf(theirs)})
    End Sub

    <Fact>
    Public Sub TowMagicAccountIsTurnedOffAndOnWithItsProductBitsAndBilling()
        Dim user = NewId()
        ' 13 is the product bits 1, 4 and 8.
        Sql("daassistant", "INSERT INTO ""DAAUser"" (""User_id"", ""Company"", ""BeaconProds"") VALUES (@p0, 'TM', 13)", user)
        Dim towMagic = NewAccountService(AddService("TowMagic"), user, Date.Today)
        Dim other = NewAccountService(AddService("Other"), user, Date.Today)
        AddAccount(towMagic, other)

        ' Print (4) and fax (8) are cleared, the TowMagic service is cancelled.
        AccountController.DisableTowMagicAccount(user, True)
        ' 13 with 4 and 8 cleared leaves 1.
        Assert.Equal(1, ProductsOf(user))
        ' Only the TowMagic service is cancelled (2); the other service stays active (1).
        Assert.Equal({2, 1}, {StatusOf(towMagic), StatusOf(other)})

        ' The product code is added to the bits, the TowMagic service is active again.
        AccountController.EnableTowMagicAccount(user, 6, True)
        ' 1 with 6 added bitwise gives 7.
        Assert.Equal(7, ProductsOf(user))
        Assert.Equal(1, StatusOf(towMagic))
        ' Without billing only the bits change; set bits are never flipped on.
        AccountController.DisableTowMagicAccount(user, False)
        AccountController.EnableTowMagicAccount(user, 2, False)
        ' Disabling clears 4 from 7, leaving 3; adding 2 to 3 leaves it at 3.
        Assert.Equal(3, ProductsOf(user))
        ' Without billing the TowMagic service stays active.
        Assert.Equal(1, StatusOf(towMagic))

        ' A user without products gets just the code; an unknown user throws.
        Dim bare = NewId()
        Sql("daassistant", "INSERT INTO ""DAAUser"" (""User_id"", ""Company"") VALUES (@p0, 'TM')", bare)
        AccountController.DisableTowMagicAccount(bare, False)
        ' Disabling a user with no product bits leaves them null.
        Assert.IsType(Of DBNull)(ProductsOf(bare))
        AccountController.EnableTowMagicAccount(bare, 8, False)
        ' Enabling a user with no bits stores just the code.
        Assert.Equal(8, ProductsOf(bare))
        ' xUnit's Throws matches the exact type, so these need a plain Exception to be thrown, not
        ' a subclass.
        Assert.Throws(Of Exception)(Sub() AccountController.EnableTowMagicAccount(NewId(), 4, False))
        Assert.Throws(Of Exception)(Sub() AccountController.DisableTowMagicAccount(NewId(), False))
    End Sub

    <Fact>
    Public Sub BillingAuditFindsUnmappedAndUpdatableTowMagicServices()
        ' Bill dates long past, on a random day, so other tests' services are seldom due with these.
        Dim day = Rnd.Next(1, 29)
        ' The bill date falls two months after the initial date on the same day; days 1 to 28
        ' exist in every month.
        Dim billDate As New Date(2003, 5, day), initial As New Date(2003, 3, day)
        Dim towMagic = AddService("TowMagic"), other = AddService("Other")
        Dim club = Rnd.Next(1, 1000), c = Unique("C")
        Dim withOpenRow = NewId(), unmappedUser = NewId(), allLinked = NewId()
        ' This user has a row linked to this service plus an open row, so the service counts as
        ' updatable.
        Dim updatable = NewAccountService(towMagic, withOpenRow, initial)
        ' This user has no contractor rows at all.
        Dim unmapped = NewAccountService(towMagic, unmappedUser, initial)
        Dim linked = NewAccountService(towMagic, allLinked, initial)
        ' Excluded by its Connected status.
        Dim connected = NewAccountService(towMagic, NewId(), initial, ServiceStatus.Connected)
        Dim notTowMagic = NewAccountService(other, NewId(), initial)
        ' First billed three months later, after the audit date.
        Dim notYetDue = NewAccountService(towMagic, NewId(), initial.AddMonths(3))
        ' Billed a day off the audit date's day of month.
        Dim otherDay = NewAccountService(towMagic, NewId(), initial.AddDays(1))
        AddAccount(updatable, unmapped, linked, connected, notTowMagic, notYetDue, otherDay)
        ' DAAUserMC links hold AccountService ids, so the rows are added only after AddAccount has
        ' assigned them.
        AddUserMC(withOpenRow, c & "-1", club, updatable.Id)
        AddUserMC(withOpenRow, c & "-2", club, Nothing)
        AddUserMC(allLinked, c & "-3", club, linked.Id)

        Dim ids = AccountController.GetUnmappedTMAccountServices(billDate).Select(Function(a) a.Id).ToList()
        Assert.Contains(unmapped.Id, ids)
        ' Other tests' services may also be due, so the checks are membership and exclusion rather
        ' than an exact list.
        Assert.Equal(0, ids.Intersect({updatable.Id, linked.Id, connected.Id, notTowMagic.Id, notYetDue.Id, otherDay.Id}).Count())

        ids = AccountController.GetUpdatableTMAccountServices(billDate).Select(Function(a) a.Id).ToList()
        Assert.Contains(updatable.Id, ids)
        ' The open-row service is the only one expected here; the fully linked one is in neither
        ' list.
        Assert.Equal(0, ids.Intersect({unmapped.Id, linked.Id, connected.Id, notTowMagic.Id, notYetDue.Id, otherDay.Id}).Count())
    End Sub

End Class
