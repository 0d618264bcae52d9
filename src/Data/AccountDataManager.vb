Imports RenbeVio.Accounting.DataEntities
Imports RenbeVio.Accounting.Objects

Namespace Data
    ''' <summary>
    ''' Moves the business objects to the rows of the account database and back. Each object
    ''' carries its related rows: an account its company contact, address, services and managers; a
    ''' service its pricing rows; an account service its service, payment method and status; a
    ''' payment method its billing contact, address, card or check; an invoice its account, payment
    ''' method, line items and transactions. Card and account numbers are stored masked.
    ''' </summary>
    Public Class AccountDataManager

        ''' <summary>
        ''' Work to do once the rows have their keys: copying the new ids back onto the objects.
        ''' </summary>
        Private ReadOnly _afterSave As New List(Of Action)

        ''' <summary>
        ''' All rows staged by the apply helpers are written in one SaveChanges call, and only then
        ''' are the queued callbacks run, in the order they were added. This is when the keys the
        ''' database generated for new rows can be copied onto the objects. If SaveChanges throws,
        ''' no callback runs, so the objects keep their old ids and new-or-old state.
        ''' </summary>
        Private Sub save(ByVal context As AccountDBEntities)
            context.SaveChanges()
            For Each action In _afterSave
                action()
            Next
            ' Emptying the queue after the callbacks have run means a later save on the same
            ' manager runs only the callbacks queued for that later context.
            _afterSave.Clear()
        End Sub

#Region " Accounts "

        ''' <summary>
        ''' The row is added to the context before applyAccount runs, so the manager, service and
        ''' payment method rows created there can point at it. The new AccountId is read from the
        ''' row only after save, through the callback that applyAccount queues.
        ''' </summary>
        Public Sub InsertAccount(ByVal account As Account)
            Using context As New AccountDBEntities
                Dim row As New Accounts With {.CreatedDate = DateTime.Now}
                context.Accounts.Add(row)
                applyAccount(context, row, account)
                save(context)
            End Using
        End Sub

        ''' <summary>
        ''' Contacts and Addresses are included so that contactRow and addressRow receive the
        ''' existing rows and overwrite them in place rather than adding new ones. Single throws
        ''' when no account has account.Id.
        ''' </summary>
        Public Sub UpdateAccount(ByVal account As Account)
            Using context As New AccountDBEntities
                Dim row As Accounts = context.Accounts.Include("Contacts").Include("Addresses").Single(Function(a) a.AccountId = account.Id)
                applyAccount(context, row, account)
                save(context)
            End Using
        End Sub

        Private Sub applyAccount(ByVal context As AccountDBEntities, ByVal row As Accounts, ByVal account As Account)
            row.CompanyName = account.CompanyName
            row.UserName = account.UserName
            row.Password = account.Password
            ' An empty token is replaced by a new Guid on the caller's object as well, so the
            ' object and the row end up with the same token. A token that is already set is copied
            ' unchanged.
            If account.LoginToken = Guid.Empty Then account.LoginToken = Guid.NewGuid()
            row.LoginToken = account.LoginToken
            row.QBAccountId = account.QuickBooksAccountId
            row.GatewayCustomerId = account.GatewayCustomerId
            row.GatewayGroupId = account.GateWayGroupId
            ' The current navigation rows are passed in so an existing contact or address is
            ' updated. A Nothing CompanyContact or CompanyAddress leaves the link the row already
            ' has.
            row.Contacts = contactRow(context, row.Contacts, account.CompanyContact)
            row.Addresses = addressRow(context, row.Addresses, account.CompanyAddress)

            ' The account's managers are the rows of AccountManagers; they are replaced as a whole.
            context.AccountManagers.RemoveRange(context.AccountManagers.Where(Function(m) m.Accounts.AccountId = row.AccountId))
            ' Each manager's UserId must match exactly one AdminUsers row, or Single throws before
            ' anything is saved. The removal above and these additions are written together by the
            ' same save.
            For Each accountManager In account.AccountManagers
                ' The id is copied into a local inside the loop so each query compares against a
                ' plain Guid value for that manager.
                Dim userId As Guid = accountManager.UserId
                context.AccountManagers.Add(New AccountManagers With {.Accounts = row, .AdminUsers = context.AdminUsers.Single(Function(u) u.UserId = userId)})
            Next

            ' One dictionary is used for the whole account save, so services that hold the same
            ' PaymentMethod, as loadAccountServices builds them, are linked to a single payment
            ' method row.
            Dim paymentMethodRows As New Dictionary(Of PaymentMethod, AccountPaymentMethods)
            For Each accountService In account.AccountServices
                accountServiceRow(context, row, accountService, paymentMethodRows)
            Next
            ' This callback is queued after those of the contact, address and services, so it runs
            ' after them. It reads AccountId only once the database has assigned it.
            _afterSave.Add(Sub()
                               account.Id = row.AccountId
                               account.MarkOld()
                           End Sub)
        End Sub

        ''' <summary>
        ''' Returns Nothing when no row has the id. Otherwise it fills the account from the row and
        ''' loads its services through this same context. The managers come from
        ''' GetAccountManagersByAccountId, which opens its own context.
        ''' </summary>
        Public Function RetrieveAccountById(ByVal accountId As Integer) As Account
            Using context As New AccountDBEntities
                Dim row As Accounts = context.Accounts.Include("Contacts").Include("Addresses").SingleOrDefault(Function(a) a.AccountId = accountId)
                If row Is Nothing Then Return Nothing

                Dim account As New Account
                account.Id = row.AccountId
                account.CompanyName = row.CompanyName
                account.UserName = row.UserName
                account.Password = row.Password
                account.LoginToken = row.LoginToken
                account.QuickBooksAccountId = row.QBAccountId
                account.GatewayCustomerId = row.GatewayCustomerId
                account.GateWayGroupId = row.GatewayGroupId
                account.CompanyContact = toContact(row.Contacts)
                account.CompanyAddress = toAddress(row.Addresses)
                ' Only the service ids are read here. loadAccountServices then loads them with
                ' their related rows, and services that share a service or payment method share
                ' one object.
                Dim ids As List(Of Integer) = (From a In context.AccountServices Where a.Accounts.AccountId = accountId Select a.AccountServiceId).ToList()
                account.AccountServices = loadAccountServices(context, ids)
                account.AccountManagers = GetAccountManagersByAccountId(accountId)
                ' MarkOld runs after every field is set, so the returned account is marked as read
                ' from storage.
                account.MarkOld()
                Return account
            End Using
        End Function

#End Region

#Region " Contacts and Addresses "

        ''' <summary>
        ''' toContact passes Nothing through, so an unknown id gives Nothing rather than an
        ''' exception.
        ''' </summary>
        Public Function GetContactById(ByVal contactId As Integer) As Contact
            Using context As New AccountDBEntities
                Return toContact(context.Contacts.SingleOrDefault(Function(c) c.ContactId = contactId))
            End Using
        End Function

        ''' <summary>
        ''' Single throws when contact.Id matches no row. contactRow overwrites the loaded row, and
        ''' its callback marks the contact old after the save.
        ''' </summary>
        Public Sub UpdateContact(ByVal contact As Contact)
            Using context As New AccountDBEntities
                contactRow(context, context.Contacts.Single(Function(c) c.ContactId = contact.Id), contact)
                save(context)
            End Using
        End Sub

        ''' <summary>
        ''' Copies the contact onto its row, adding a row when there is none yet.
        ''' </summary>
        Private Function contactRow(ByVal context As AccountDBEntities, ByVal row As Contacts, ByVal contact As Contact) As Contacts
            ' A Nothing contact returns the row as it was given, even when that row is Nothing,
            ' and queues no callback. Callers assign the result back, so the link stays unchanged.
            If contact Is Nothing Then Return row
            ' With no row yet, a new one is added to the context. Its ContactId exists only after
            ' save, which is why the id is copied in a callback.
            If row Is Nothing Then
                row = New Contacts
                context.Contacts.Add(row)
            End If
            row.FirstName = contact.FirstName
            row.MiddleName = contact.MiddleName
            row.LastName = contact.LastName
            row.EmailAddress = contact.EmailAddress
            row.PrimaryPhone = contact.PrimaryPhone
            row.FaxNumber = contact.FaxNumber
            _afterSave.Add(Sub()
                               contact.Id = row.ContactId
                               contact.MarkOld()
                           End Sub)
            Return row
        End Function

        ''' <summary>
        ''' Maps a stored row to a Contact and marks it old. A Nothing row gives Nothing.
        ''' </summary>
        Private Function toContact(ByVal row As Contacts) As Contact
            If row Is Nothing Then Return Nothing
            Dim contact As New Contact With {.Id = row.ContactId, .FirstName = row.FirstName, .MiddleName = row.MiddleName, .LastName = row.LastName,
                                             .EmailAddress = row.EmailAddress, .PrimaryPhone = row.PrimaryPhone, .FaxNumber = row.FaxNumber}
            contact.MarkOld()
            Return contact
        End Function

        ''' <summary>
        ''' Follows the same rules as contactRow. A Nothing address keeps the row, a missing row is
        ''' added, and the generated AddressId is copied back after save. ZipCode is stored in the
        ''' Zip column.
        ''' </summary>
        Private Function addressRow(ByVal context As AccountDBEntities, ByVal row As Addresses, ByVal address As Address) As Addresses
            If address Is Nothing Then Return row
            If row Is Nothing Then
                row = New Addresses
                context.Addresses.Add(row)
            End If
            row.Line1 = address.Line1
            row.Line2 = address.Line2
            row.City = address.City
            row.State = address.State
            row.Zip = address.ZipCode
            row.Country = address.Country
            _afterSave.Add(Sub()
                               address.Id = row.AddressId
                               address.MarkOld()
                           End Sub)
            Return row
        End Function

        ''' <summary>
        ''' Maps an address row to an Address marked old, and maps Nothing to Nothing.
        ''' </summary>
        Private Function toAddress(ByVal row As Addresses) As Address
            If row Is Nothing Then Return Nothing
            Dim address As New Address With {.Id = row.AddressId, .Line1 = row.Line1, .Line2 = row.Line2, .City = row.City, .State = row.State,
                                             .ZipCode = row.Zip, .Country = row.Country}
            address.MarkOld()
            Return address
        End Function

#End Region

#Region " Services "

        ''' <summary>
        ''' A new service row starts active. applyService then adds one pricing row for each pricing
        ''' item, and all of them are written by the single save.
        ''' </summary>
        Public Sub InsertService(ByVal service As Service)
            Using context As New AccountDBEntities
                Dim row As New Services With {.IsActive = True}
                context.Services.Add(row)
                applyService(context, row, service)
                save(context)
            End Using
        End Sub

        Public Sub UpdateService(ByVal service As Service)
            Using context As New AccountDBEntities
                Dim row As Services = context.Services.Single(Function(s) s.ServiceId = service.Id)
                ' The pricing rows are replaced as a whole.
                context.ServicePricing.RemoveRange(context.ServicePricing.Where(Function(p) p.Service.ServiceId = row.ServiceId))
                ' Because the old pricing rows were removed, every pricing item, including ones
                ' that were loaded earlier, is added again as a new row. For example, a service
                ' whose pricing rows had ids 10 and 11 ends up with two rows under new ids, and
                ' the callbacks copy those ids onto the items.
                applyService(context, row, service)
                save(context)
            End Using
        End Sub

        Private Sub applyService(ByVal context As AccountDBEntities, ByVal row As Services, ByVal service As Service)
            row.Name = service.ServiceName
            row.DisplayText = service.DisplayText
            row.QBProductId = service.QuickBooksProductId
            ' Pricing rows are added in the list order of service.ServicePricing. That list order
            ' is what toService later reads back by ServicePricingId.
            For Each pricing In service.ServicePricing
                Dim pricingRow As New DataEntities.ServicePricing With {.Service = row, .Count = pricing.Count, .PricingOperator = pricing.PricingOperator, .Price = pricing.Price}
                context.ServicePricing.Add(pricingRow)
                ' The loop variable is copied into a local so each callback sets the id on its own
                ' pricing item.
                Dim item As Objects.ServicePricing = pricing
                _afterSave.Add(Sub()
                                   item.Id = pricingRow.ServicePricingId
                                   item.MarkOld()
                               End Sub)
            Next
            _afterSave.Add(Sub()
                               service.Id = row.ServiceId
                               service.MarkOld()
                           End Sub)
        End Sub

        ''' <summary>
        ''' The first ToList runs the ordered query. toService then issues one pricing query per
        ''' service on the same context, so the second ToList must run before the Using block
        ''' disposes it.
        ''' </summary>
        Public Function GetAllServices() As List(Of Service)
            Using context As New AccountDBEntities
                Return context.Services.OrderBy(Function(s) s.Name).ToList().Select(Function(s) toService(context, s)).ToList()
            End Using
        End Function

        ''' <summary>
        ''' Returns Nothing for an unknown id. Otherwise the service comes back with its pricing,
        ''' read on this context.
        ''' </summary>
        Public Function GetServiceById(ByVal serviceId As Integer) As Service
            Using context As New AccountDBEntities
                Dim row As Services = context.Services.SingleOrDefault(Function(s) s.ServiceId = serviceId)
                If row Is Nothing Then Return Nothing
                Return toService(context, row)
            End Using
        End Function

        ''' <summary>
        ''' The pricing rows come in the order they were stored, which TowMagic per-call pricing
        ''' relies on (base row first, per-call row second).
        ''' </summary>
        Private Function toService(ByVal context As AccountDBEntities, ByVal row As Services) As Service
            ' Pricing is read with a separate query filtered by service, rather than through the
            ' row, and each item is marked old.
            Dim service As New Service With {.Id = row.ServiceId, .ServiceName = row.Name, .DisplayText = row.DisplayText, .QuickBooksProductId = row.QBProductId}
            For Each pricingRow In context.ServicePricing.Where(Function(p) p.Service.ServiceId = row.ServiceId).OrderBy(Function(p) p.ServicePricingId).ToList()
                Dim pricing As New Objects.ServicePricing With {.Id = pricingRow.ServicePricingId, .Count = pricingRow.Count, .PricingOperator = pricingRow.PricingOperator, .Price = pricingRow.Price}
                pricing.MarkOld()
                service.ServicePricing.Add(pricing)
            Next
            service.MarkOld()
            Return service
        End Function

#End Region

#Region " Account Services "

        ''' <summary>
        ''' Opens its own context for loadAccountServices. The controller uses this after reading
        ''' the ids in a separate, short-lived context.
        ''' </summary>
        Public Function GetAccountServices(ByVal accountServiceIds As List(Of Integer)) As List(Of AccountService)
            Using context As New AccountDBEntities
                Return loadAccountServices(context, accountServiceIds)
            End Using
        End Function

        Private Function loadAccountServices(ByVal context As AccountDBEntities, ByVal accountServiceIds As List(Of Integer)) As List(Of AccountService)
            ' The Includes load the account, service, status and the payment method's contact and
            ' address in the same query, so the loop below needs no further lookups. Results come
            ' back ordered by AccountServiceId, not in the order of the ids passed. An empty id
            ' list gives an empty list.
            Dim rows = context.AccountServices.Include("Accounts").Include("Service").Include("AccountServiceStatus") _
                .Include("AccountPaymentMethods.Contacts").Include("AccountPaymentMethods.Addresses") _
                .Where(Function(a) accountServiceIds.Contains(a.AccountServiceId)).OrderBy(Function(a) a.AccountServiceId).ToList()
            ' Caching by ServiceId means toService and its pricing query run once per distinct
            ' service. Account services of the same service share one Service object.
            Dim services As New Dictionary(Of Integer, Service)
            ' Services paid by the same payment method share one object, so a change made through
            ' one of them is not undone by the others when the account is saved.
            Dim paymentMethods As New Dictionary(Of Integer, PaymentMethod)
            Dim accountServices As New List(Of AccountService)
            For Each row In rows
                If Not services.ContainsKey(row.Service.ServiceId) Then services(row.Service.ServiceId) = toService(context, row.Service)
                ' A row with no payment method uses key 0. toPaymentMethod returns Nothing for it,
                ' and that Nothing is cached and assigned.
                Dim paymentMethodId As Integer = If(row.AccountPaymentMethods Is Nothing, 0, row.AccountPaymentMethods.AccountPaymentMethodId)
                If Not paymentMethods.ContainsKey(paymentMethodId) Then paymentMethods(paymentMethodId) = toPaymentMethod(row.AccountPaymentMethods)
                ' The stored status id is cast straight to ServiceStatus, the same integer mapping
                ' that accountServiceRow uses when it writes the status.
                Dim accountService As New AccountService With {.Id = row.AccountServiceId, .AccountId = row.Accounts.AccountId, .CompanyName = row.Accounts.CompanyName,
                                                               .Service = services(row.Service.ServiceId), .PaymentMethod = paymentMethods(paymentMethodId),
                                                               .ServiceStatus = CType(row.AccountServiceStatus.AccountStatusId, ServiceStatus), .BSCId = row.BSCId,
                                                               .DiscountAmount = row.Discount, .DiscountExpireDate = row.DiscountExpireDate, .InitialBillDate = row.InitialBillDate}
                accountService.MarkOld()
                accountServices.Add(accountService)
            Next
            Return accountServices
        End Function

        ''' <summary>
        ''' A fresh dictionary is used, so the service's payment method row is handled for this call
        ''' alone. Single throws when accountId matches no account.
        ''' </summary>
        Public Sub UpdateAccountService(ByVal accountId As Integer, ByVal accountService As AccountService)
            Using context As New AccountDBEntities
                accountServiceRow(context, context.Accounts.Single(Function(a) a.AccountId = accountId), accountService, New Dictionary(Of PaymentMethod, AccountPaymentMethods))
                save(context)
            End Using
        End Sub

        ''' <summary>
        ''' Copies the account service onto its row, adding the row, and its payment method, when new.
        ''' A payment method shared by several services of the account is stored once.
        ''' </summary>
        Private Sub accountServiceRow(ByVal context As AccountDBEntities, ByVal accountRow As Accounts, ByVal accountService As AccountService, ByVal paymentMethodRows As Dictionary(Of PaymentMethod, AccountPaymentMethods))
            Dim row As AccountServices
            ' A new object gets a new row linked to the account and stamped with the creation
            ' time. An existing one is loaded by Id, and Single throws if that row is gone.
            If accountService.IsNew Then
                row = New AccountServices With {.Accounts = accountRow, .CreatedDate = DateTime.Now}
                context.AccountServices.Add(row)
            Else
                Dim accountServiceId As Integer = accountService.Id
                row = context.AccountServices.Single(Function(a) a.AccountServiceId = accountServiceId)
            End If
            ' The ids are copied into locals for the queries. The service and the status row must
            ' both exist, since Single throws otherwise. The status enum's integer value is the
            ' AccountStatusId that is looked up.
            Dim serviceId As Integer = accountService.Service.Id
            Dim statusId As Integer = accountService.ServiceStatus
            row.Service = context.Services.Single(Function(s) s.ServiceId = serviceId)
            row.AccountServiceStatus = context.AccountServiceStatus.Single(Function(s) s.AccountStatusId = statusId)
            row.BSCId = accountService.BSCId
            row.Discount = accountService.DiscountAmount
            row.DiscountExpireDate = accountService.DiscountExpireDate
            row.InitialBillDate = accountService.InitialBillDate

            Dim paymentMethod As PaymentMethod = accountService.PaymentMethod
            ' A Nothing payment method leaves the row's current link as it is. A payment method
            ' already in the dictionary reuses its row, so paymentMethodRow runs at most once per
            ' payment method per save.
            If paymentMethod IsNot Nothing Then
                If Not paymentMethodRows.ContainsKey(paymentMethod) Then paymentMethodRows(paymentMethod) = paymentMethodRow(context, accountRow, paymentMethod)
                row.AccountPaymentMethods = paymentMethodRows(paymentMethod)
            End If
            ' accountRow.AccountId is read inside the callback because, for an account inserted in
            ' the same save, it is assigned only by that save.
            _afterSave.Add(Sub()
                               accountService.Id = row.AccountServiceId
                               accountService.AccountId = accountRow.AccountId
                               accountService.MarkOld()
                           End Sub)
        End Sub

#End Region

#Region " Payment Methods "

        ''' <summary>
        ''' Both this and UpdatePaymentMethod go through paymentMethodRow, which chooses between
        ''' adding and updating by paymentMethod.IsNew, not by which of the two is called.
        ''' </summary>
        Public Sub InsertPaymentMethod(ByVal accountId As Integer, ByVal paymentMethod As PaymentMethod)
            Using context As New AccountDBEntities
                paymentMethodRow(context, context.Accounts.Single(Function(a) a.AccountId = accountId), paymentMethod)
                save(context)
            End Using
        End Sub

        Public Sub UpdatePaymentMethod(ByVal accountId As Integer, ByVal paymentMethod As PaymentMethod)
            Using context As New AccountDBEntities
                paymentMethodRow(context, context.Accounts.Single(Function(a) a.AccountId = accountId), paymentMethod)
                save(context)
            End Using
        End Sub

        ''' <summary>
        ''' ToList loads the filtered rows, ordered by id, before Select, so toPaymentMethod works
        ''' on rows already in memory with their contact and address loaded.
        ''' </summary>
        Public Function GetPaymentMethodsByAccount(ByVal accountId As Integer) As List(Of PaymentMethod)
            Using context As New AccountDBEntities
                Return paymentMethodRows(context).Where(Function(p) p.Accounts.AccountId = accountId).OrderBy(Function(p) p.AccountPaymentMethodId).ToList().Select(Function(p) toPaymentMethod(p)).ToList()
            End Using
        End Function

        ''' <summary>
        ''' An unknown id gives Nothing through toPaymentMethod.
        ''' </summary>
        Public Function GetPaymentMethodById(ByVal paymentMethodId As Integer) As PaymentMethod
            Using context As New AccountDBEntities
                Return toPaymentMethod(paymentMethodRows(context).SingleOrDefault(Function(p) p.AccountPaymentMethodId = paymentMethodId))
            End Using
        End Function

        ''' <summary>
        ''' This is the shared base query, so every payment method read or updated here has its
        ''' billing contact and address loaded.
        ''' </summary>
        Private Function paymentMethodRows(ByVal context As AccountDBEntities) As IQueryable(Of AccountPaymentMethods)
            Return context.AccountPaymentMethods.Include("Contacts").Include("Addresses")
        End Function

        ''' <summary>
        ''' Copies the payment method onto its row, adding the row when new. A full card or account
        ''' number is stored masked; an empty one (the gateway controller blanks it once the payer
        ''' exists) keeps the stored number, or for a new card the gateway's masked number.
        ''' </summary>
        Private Function paymentMethodRow(ByVal context As AccountDBEntities, ByVal accountRow As Accounts, ByVal paymentMethod As PaymentMethod) As AccountPaymentMethods
            Dim row As AccountPaymentMethods
            ' A new payment method row is linked to the account and gets CreatedDate. An existing
            ' one is loaded with its contact and address, and Single throws if it is missing, and
            ' its UpdatedDate is set.
            If paymentMethod.IsNew Then
                row = New AccountPaymentMethods With {.Accounts = accountRow, .CreatedDate = DateTime.Now}
                context.AccountPaymentMethods.Add(row)
            Else
                Dim paymentMethodId As Integer = paymentMethod.Id
                row = paymentMethodRows(context).Single(Function(p) p.AccountPaymentMethodId = paymentMethodId)
                row.UpdatedDate = DateTime.Now
            End If
            row.PaymentMethodType = paymentMethod.PaymentMethodType
            row.GatewayPayerId = paymentMethod.GatewayPayerId
            row.IsDisabled = paymentMethod.IsDisabled
            ' The existing billing contact and address rows are passed in so they are updated
            ' rather than duplicated.
            row.Contacts = contactRow(context, row.Contacts, paymentMethod.BillingContact)
            row.Addresses = addressRow(context, row.Addresses, paymentMethod.BillingAddress)
            If paymentMethod.CreditCard IsNot Nothing Then
                Dim number As String = paymentMethod.CreditCard.CardNumber
                ' The gateway is asked only when both the given number and the stored one are
                ' empty. The lookup uses the account's gateway customer id, the payer id, and the
                ' merchant id and key from AccountController.
                If String.IsNullOrEmpty(number) AndAlso String.IsNullOrEmpty(row.CardNumber) Then
                    number = New SagePaymentsController(AccountController.GetMerchantId(), AccountController.GetMerchantKey()).GetCreditCardNumber(accountRow.GatewayCustomerId, paymentMethod.GatewayPayerId)
                End If
                row.CardNumber = masked(number, row.CardNumber)
                row.ExpirationMonth = paymentMethod.CreditCard.ExpirationMonth
                row.ExpirationYear = paymentMethod.CreditCard.ExpirationYear
            End If
            If paymentMethod.VirtualCheck IsNot Nothing Then
                row.RoutingNumber = paymentMethod.VirtualCheck.RoutingNumber
                row.AccountNumber = masked(paymentMethod.VirtualCheck.AccountNumber, row.AccountNumber)
                row.AccountType = paymentMethod.VirtualCheck.AccountType
            End If
            ' After save, the stored form of the card or account number is copied onto the
            ' objects, so the caller's object holds the masked value instead of what it passed in.
            _afterSave.Add(Sub()
                               paymentMethod.Id = row.AccountPaymentMethodId
                               If paymentMethod.CreditCard IsNot Nothing Then
                                   paymentMethod.CreditCard.CardNumber = row.CardNumber
                                   paymentMethod.CreditCard.MarkOld()
                               End If
                               If paymentMethod.VirtualCheck IsNot Nothing Then
                                   paymentMethod.VirtualCheck.AccountNumber = row.AccountNumber
                                   paymentMethod.VirtualCheck.MarkOld()
                               End If
                               paymentMethod.MarkOld()
                           End Sub)
            Return row
        End Function

        ''' <summary>
        ''' "4111111111111111" is stored as "************1111"; a number already masked stays as it
        ''' is, and an empty one keeps the stored value.
        ''' </summary>
        Private Shared Function masked(ByVal number As String, ByVal stored As String) As String
            ' An empty number returns the stored value unchanged, which may itself be Nothing.
            If String.IsNullOrEmpty(number) Then Return stored
            ' A number with an asterisk, or one of four characters or fewer, is returned as is.
            ' For example, "1234" stays "1234", and re-saving an already masked number does not
            ' change it.
            If number.Contains("*") OrElse number.Length <= 4 Then Return number
            ' All but the last four characters become asterisks. For example, "123456789", which
            ' has 9 characters, gives 5 asterisks followed by "6789", that is "*****6789".
            Return New String("*"c, number.Length - 4) & number.Substring(number.Length - 4)
        End Function

        ''' <summary>
        ''' An EFT payment method gets a VirtualCheck. Any other type gets a CreditCard, where a
        ''' null expiration month or year becomes 0. Nothing maps to Nothing.
        ''' </summary>
        Private Function toPaymentMethod(ByVal row As AccountPaymentMethods) As PaymentMethod
            If row Is Nothing Then Return Nothing
            Dim paymentMethod As New PaymentMethod With {.Id = row.AccountPaymentMethodId, .PaymentMethodType = CType(row.PaymentMethodType, PaymentMethodType),
                                                         .GatewayPayerId = row.GatewayPayerId, .IsDisabled = row.IsDisabled,
                                                         .BillingContact = toContact(row.Contacts), .BillingAddress = toAddress(row.Addresses)}
            If paymentMethod.PaymentMethodType = PaymentMethodType.EFT Then
                paymentMethod.VirtualCheck = New VirtualCheck With {.RoutingNumber = row.RoutingNumber, .AccountNumber = row.AccountNumber, .AccountType = row.AccountType}
                paymentMethod.VirtualCheck.MarkOld()
            Else
                paymentMethod.CreditCard = New CreditCard With {.CardNumber = row.CardNumber, .ExpirationMonth = row.ExpirationMonth.GetValueOrDefault(), .ExpirationYear = row.ExpirationYear.GetValueOrDefault()}
                paymentMethod.CreditCard.MarkOld()
            End If
            paymentMethod.MarkOld()
            Return paymentMethod
        End Function

#End Region

#Region " Invoices "

        ''' <summary>
        ''' The invoice row is added before applyInvoice, so its line items and transactions can
        ''' point at it, and the whole invoice is written in one save.
        ''' </summary>
        Public Sub InsertInvoice(ByVal invoice As Invoice)
            Using context As New AccountDBEntities
                Dim row As New Invoices With {.CreatedDate = DateTime.Now}
                context.Invoices.Add(row)
                applyInvoice(context, row, invoice)
                save(context)
            End Using
        End Sub

        ''' <summary>
        ''' Single throws for an unknown invoice id. Only line items and transactions still marked
        ''' new are added. Those already stored are neither changed nor removed.
        ''' </summary>
        Public Sub UpdateInvoice(ByVal invoice As Invoice)
            Using context As New AccountDBEntities
                Dim row As Invoices = context.Invoices.Single(Function(i) i.InvoiceId = invoice.Id)
                row.UpdatedDate = DateTime.Now
                applyInvoice(context, row, invoice)
                save(context)
            End Using
        End Sub

        ''' <summary>
        ''' Copies the invoice onto its row and adds the line items and transactions not stored yet.
        ''' </summary>
        Private Sub applyInvoice(ByVal context As AccountDBEntities, ByVal row As Invoices, ByVal invoice As Invoice)
            ' invoice.Account must already carry a stored Id, or Single throws.
            Dim accountId As Integer = invoice.Account.Id
            row.Accounts = context.Accounts.Single(Function(a) a.AccountId = accountId)
            ' A Nothing payment method keeps whatever payment method the row already links to.
            If invoice.PaymentMethod IsNot Nothing Then
                Dim paymentMethodId As Integer = invoice.PaymentMethod.Id
                row.AccountPaymentMethods = context.AccountPaymentMethods.Single(Function(p) p.AccountPaymentMethodId = paymentMethodId)
            End If
            row.InvoiceDate = invoice.InvoiceDate
            row.InvoiceStatus = invoice.InvoiceStatus
            row.InvoiceAmount = invoice.InvoiceTotal
            ' A Nothing invoice number is stored as an empty string, and GetInvoiceById also turns
            ' a null number into an empty string.
            row.QBInvoiceNumber = If(invoice.QuickBooksInvoiceNumber, String.Empty)
            row.QBPaymentRecord = invoice.QuickBooksPaymentRecorded

            ' Filtering on IsNew stops a repeated UpdateInvoice from adding the same line again.
            ' Each line takes the payment method the account service holds at save time, not the
            ' invoice's.
            For Each lineItem In invoice.LineItems.Where(Function(l) l.IsNew)
                Dim accountServiceId As Integer = lineItem.AccountService.Id
                Dim accountServiceRow As AccountServices = context.AccountServices.Include("AccountPaymentMethods").Single(Function(a) a.AccountServiceId = accountServiceId)
                Dim lineItemRow As New LineItems With {.Invoices = row, .AccountServices = accountServiceRow, .AccountPaymentMethods = accountServiceRow.AccountPaymentMethods,
                                                       .Price = lineItem.Price, .Comments = lineItem.Comments, .QBProductId = lineItem.QuickBooksProductId}
                context.LineItems.Add(lineItemRow)
                ' The loop variable is copied into a local so each callback sets the id on its own
                ' line item.
                Dim item As LineItem = lineItem
                _afterSave.Add(Sub()
                                   item.Id = lineItemRow.LineItemId
                                   item.MarkOld()
                               End Sub)
            Next
            ' Only new transactions are added, with the same copy-to-local pattern, so each stored
            ' transaction gets its generated id after save.
            For Each transaction In invoice.Transactions.Where(Function(t) t.IsNew)
                Dim transactionRow As New Transactions With {.Invoices = row, .TransactionDate = transaction.TransactionDate, .TransactionAmount = transaction.TransactionAmount,
                                                             .GatewayTransactionId = transaction.GatewayTransactionId, .Description = transaction.Description,
                                                             .IsSuccessful = transaction.IsSuccessful, .TransactionType = transaction.TransactionType}
                context.Transactions.Add(transactionRow)
                Dim item As Transaction = transaction
                _afterSave.Add(Sub()
                                   item.Id = transactionRow.TransactionId
                                   item.MarkOld()
                               End Sub)
            Next
            _afterSave.Add(Sub()
                               invoice.Id = row.InvoiceId
                               invoice.MarkOld()
                           End Sub)
        End Sub

        ''' <summary>
        ''' Returns Nothing for an unknown id. The account is loaded through RetrieveAccountById,
        ''' which opens its own context, and a null payment-recorded flag reads as False.
        ''' </summary>
        Public Function GetInvoiceById(ByVal invoiceId As Integer) As Invoice
            Using context As New AccountDBEntities
                Dim row As Invoices = context.Invoices.Include("Accounts").Include("AccountPaymentMethods.Contacts").Include("AccountPaymentMethods.Addresses") _
                    .SingleOrDefault(Function(i) i.InvoiceId = invoiceId)
                If row Is Nothing Then Return Nothing

                Dim invoice As New Invoice With {.Id = row.InvoiceId, .Account = RetrieveAccountById(row.Accounts.AccountId), .PaymentMethod = toPaymentMethod(row.AccountPaymentMethods),
                                                 .InvoiceDate = row.InvoiceDate, .InvoiceStatus = CType(row.InvoiceStatus, InvoiceStatus), .InvoiceTotal = row.InvoiceAmount,
                                                 .QuickBooksInvoiceNumber = If(row.QBInvoiceNumber, String.Empty), .QuickBooksPaymentRecorded = row.QBPaymentRecord.GetValueOrDefault()}

                Dim lineItemRows = context.LineItems.Include("AccountServices").Where(Function(l) l.Invoices.InvoiceId = invoiceId).OrderBy(Function(l) l.LineItemId).ToList()
                ' One loadAccountServices call covers every line, and Find then matches each line
                ' to its service by id. Lines that share an account service get the same object.
                Dim accountServices As List(Of AccountService) = loadAccountServices(context, lineItemRows.Select(Function(l) l.AccountServices.AccountServiceId).ToList())
                For Each lineItemRow In lineItemRows
                    Dim lineItem As New LineItem With {.Id = lineItemRow.LineItemId, .Price = lineItemRow.Price, .Comments = lineItemRow.Comments,
                                                       .AccountService = accountServices.Find(Function(a) a.Id = lineItemRow.AccountServices.AccountServiceId)}
                    lineItem.MarkOld()
                    invoice.LineItems.Add(lineItem)
                Next
                ' Transactions are read in id order and marked old, so a later UpdateInvoice skips
                ' them.
                For Each transactionRow In context.Transactions.Where(Function(t) t.Invoices.InvoiceId = invoiceId).OrderBy(Function(t) t.TransactionId).ToList()
                    Dim transaction As New Transaction With {.Id = transactionRow.TransactionId, .TransactionDate = transactionRow.TransactionDate, .TransactionAmount = transactionRow.TransactionAmount,
                                                             .TransactionType = CType(transactionRow.TransactionType, TransactionType), .GatewayTransactionId = transactionRow.GatewayTransactionId,
                                                             .Description = transactionRow.Description, .IsSuccessful = transactionRow.IsSuccessful}
                    transaction.MarkOld()
                    invoice.Transactions.Add(transaction)
                Next
                invoice.MarkOld()
                Return invoice
            End Using
        End Function

        ''' <summary>
        ''' The invoices still open on the given bill date, to be charged again.
        ''' </summary>
        Public Function GetOpenInvoices(ByVal scheduledBillDate As Date) As List(Of Invoice)
            ' Only the ids are read in this context. Each invoice is then loaded in full by
            ' GetInvoiceById, which opens its own contexts, so the invoices are loaded one by one.
            ' An invoice dated exactly on scheduledBillDate is included, because the test is less
            ' than or equal.
            Dim ids As List(Of Integer)
            Dim openStatus As Integer = InvoiceStatus.Open
            Using context As New AccountDBEntities
                ids = (From i In context.Invoices Where i.InvoiceStatus = openStatus AndAlso i.InvoiceDate <= scheduledBillDate Order By i.InvoiceId Select i.InvoiceId).ToList()
            End Using
            Return ids.Select(Function(id) GetInvoiceById(id)).ToList()
        End Function

#End Region

#Region " Admin Users and Account Managers "

        ''' <summary>
        ''' Each admin user gets a new Guid as its id. Passing Nothing as the row makes contactRow
        ''' add a new contact row, unless contact is Nothing, in which case no contact is linked.
        ''' </summary>
        Public Sub InsertAdminUser(ByVal contact As Contact, ByVal userName As String, ByVal password As String, ByVal isAccountManager As Boolean)
            Using context As New AccountDBEntities
                context.AdminUsers.Add(New AdminUsers With {.UserId = Guid.NewGuid(), .Login = userName, .Password = password, .IsAccountManager = isAccountManager,
                                                            .Contacts = contactRow(context, Nothing, contact)})
                save(context)
            End Using
        End Sub

        ''' <summary>
        ''' Only the user id and contact are projected. After ToList, each contact is mapped in
        ''' memory, and a manager with no contact gets Nothing passed to the AccountManager
        ''' constructor.
        ''' </summary>
        Public Function GetAccountManagersByAccountId(ByVal accountId As Integer) As List(Of AccountManager)
            Using context As New AccountDBEntities
                Dim managers = (From am In context.AccountManagers Where am.Accounts.AccountId = accountId
                                Select am.AdminUsers.UserId, am.AdminUsers.Contacts).ToList()
                Return managers.Select(Function(m) New AccountManager(toContact(m.Contacts)) With {.UserId = m.UserId}).ToList()
            End Using
        End Function

#End Region

    End Class
End Namespace
