' Runs the scheduled billing jobs and the account upkeep calls around them. On the scheduled bill
' day, ProcessDueInvoices turns due account services into invoices, and ProcessOpenInvoices
' retries invoices that are still open. Both pass their invoices to ProcessInvoices, which charges
' each invoice, records a Transaction, saves the invoice and mails the customer; each job then
' mails a summary. Other jobs mail notices about expiring payment methods and discounts. The
' remaining members wrap AccountDataManager calls, and some also update the payment gateway first.
Imports System.Net.Mail
Imports RenbeVio.Accounting.Data
Imports RenbeVio.Accounting.Emails
Imports RenbeVio.Accounting.Objects
Imports RenbeVio.Accounting.Search

Partial Public Class AccountController


#Region "Process Payments Summary"

    ''' <summary>
    ''' Runs only on the first day of the month. It makes three searches: pass 0 searches by
    ''' ExpirationMonth, and passes 1 and 2 search by ExpirationMonthYear. Each search value is the
    ''' loop index as text ("0", "1", "2"), and the same index is passed to each
    ''' ExpirationNotification. An exception in any pass stops the remaining notices and is reported
    ''' through HandledExceptionManager.
    ''' </summary>
    Public Shared Sub SendExpirationNotices()
        Try
            If DateTime.Now.Day = 1 Then
                For i As Integer = 0 To 2
                    Dim searchCriteria As New SearchCriteria(SearchProviderType.PaymentMethod)
                    searchCriteria.SetSearchType(Of SearchType.PaymentMethodSearchType)(If(i = 0, SearchType.PaymentMethodSearchType.ExpirationMonth, SearchType.PaymentMethodSearchType.ExpirationMonthYear))
                    searchCriteria.SearchValue = CType(i, String)

                    For Each result As PaymentMethodSearchResult In SearchProvider.Search(searchCriteria)
                        Dim mm As MailMessage = New ExpirationNotification(i, GetPaymentMethodById(result.PaymentMethodId), GetAccountById(result.AccountId))
                        EmailManager.SendEmail(mm)
                    Next
                Next
            End If
        Catch ex As Exception
            BeaconException.HandledExceptionManager.SendEmail(ex)
        End Try
    End Sub

    Public Shared Sub ProcessOpenInvoices()

        ' Compares year, month and day separately, so any other day does nothing. There is no Try
        ' here, so errors from loading or from the summary mail reach the caller; per-invoice
        ' errors are caught inside ProcessInvoices.
        Dim nextBillDate As DateTime = GetNextCalculatedBillDate()
        If DateTime.Now.Year = nextBillDate.Year Then
            If DateTime.Now.Month = nextBillDate.Month Then
                If DateTime.Now.Day = nextBillDate.Day Then

                    Dim accountsDataManager As New AccountDataManager
                    ' The open invoices are looked up by GetNextScheduledBillDate, not by the
                    ' calculated date used in the check above.
                    Dim invoices As List(Of Invoice) = accountsDataManager.GetOpenInvoices(GetNextScheduledBillDate)
                    ProcessInvoices(invoices)
                    ' The summary is built after ProcessInvoices, so it shows each invoice's
                    ' status after the retry.
                    Dim mm As MailMessage = New OpenInvoiceSummary(invoices)
                    EmailManager.SendEmail(mm)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sends payment date or accounts whose payments are due.
    ''' </summary>
    Public Shared Sub ProcessDueInvoices()

        Dim nextBillDate As DateTime = GetNextCalculatedBillDate()
        If DateTime.Now.Year = nextBillDate.Year Then
            If DateTime.Now.Month = nextBillDate.Month Then
                If DateTime.Now.Day = nextBillDate.Day Then
                    'If the account service is cancled then no need to process it.  Since there is no discount and the price is zero
                    Dim accountServices As List(Of AccountService) = GetPaymentDueAccountServices(GetNextScheduledBillDate())
                    ' Runs before any invoice is created. A single service whose initial bill day
                    ' is not scheduled throws, so nothing is charged or mailed that day.
                    ValidateInitialBillDates(accountServices)
                    Dim invoices As List(Of Invoice) = CreateInvoices(accountServices)
                    ProcessInvoices(invoices)
                    Dim mm As MailMessage = New InvoiceSummary(invoices)
                    EmailManager.SendEmail(mm)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Sends the payments for a list of invoices.
    ''' </summary>
    ''' <param name="invoices">The list of invoices used for processing payments.</param>
    Public Shared Sub ProcessInvoices(ByRef invoices As List(Of Invoice))


        ' Every invoice is handled on its own; a failure is caught below and the loop moves on to
        ' the next invoice.
        For Each invoice As Invoice In invoices
            Try

                Dim transId As String = String.Empty
                Dim tran As Transaction = New Transaction()
                Dim SendUserEmail As Boolean = True
                ' Expired invoices are marked Expired by CreateInvoices. They are not charged,
                ' keep their Expired status and get transaction id "0". Because SendUserEmail
                ' stays True, the customer still gets an OpenInvoiceNotice.
                If (invoice.InvoiceStatus = InvoiceStatus.Expired) Then
                    tran.Description = "Not Processed Because of Expired Credit Card."
                    tran.IsSuccessful = False
                    transId = "0"
                Else
                    Try
                        tran.Description = ProcessPayment(invoice.Account, invoice.PaymentMethod, invoice.InvoiceTotal, transId)
                        tran.IsSuccessful = True
                        invoice.InvoiceStatus = InvoiceStatus.PaymentReceived
                    Catch ex As SagePaymentsException
                        tran.Description = ex.Message
                        tran.IsSuccessful = False
                        invoice.InvoiceStatus = InvoiceStatus.Open
                        writeToLog(ex.Message, invoice.PaymentMethod.Id)
                    Catch ex As Exception
                        tran.Description = "Internal System Error: " & ex.Message
                        tran.IsSuccessful = False
                        invoice.InvoiceStatus = InvoiceStatus.Open
                        SendUserEmail = False
                        writeToLog(ex.Message, invoice.PaymentMethod.Id)
                    End Try

                End If
                tran.TransactionDate = DateTime.Now
                ' transId holds the order number, "0" for expired invoices, or stays empty when the
                ' payment failed before an order number was taken; an empty one is stored as 0.
                tran.GatewayTransactionId = If(transId = String.Empty, 0, CType(transId, Integer))
                tran.TransactionAmount = invoice.InvoiceTotal
                tran.TransactionType = TransactionType.Invoice


                ' The transaction is appended before the save, so SaveInvoice stores it with the
                ' invoice, whichever way the payment went.
                invoice.Transactions.Add(tran)
                SaveInvoice(invoice)

                ' Mails are sent only after a successful save. If SaveInvoice throws, the outer
                ' Catch reports the error and the customer gets no notice.
                If SendUserEmail Then
                    If tran.IsSuccessful Then
                        Dim mm As MailMessage = New InvoiceNotice(invoice)
                        EmailManager.SendEmail(mm)
                    Else
                        Dim mm As MailMessage = New OpenInvoiceNotice(invoice)
                        EmailManager.SendEmail(mm)

                    End If
                End If
            Catch ex As Exception
                ' if any exceptions are thrown then record them and continue.  The invoice must be reprocessed manually.
                BeaconException.HandledExceptionManager.SendEmail(ex)
                writeToLog(ex.Message, invoice.PaymentMethod.Id)
            End Try
        Next
    End Sub

#End Region 'Process Payments Summary

    ''' <summary>
    ''' Looks for services that are not cancelled and whose discount ends today. When none match, no
    ''' email is sent; otherwise all matches go into one DiscountExpireNotice.
    ''' </summary>
    Public Shared Sub SendDiscountExpirationReport()
        ' Have to query for valid accountservices with discount end date
        Try
            Dim accountsDataManager As New AccountDataManager
            Dim ids As IQueryable(Of Integer)
            Using context As New DataEntities.AccountDBEntities
                ' The query is deferred, so Count and ToList must run inside the Using block,
                ' before the context is disposed. Cancelled services are left out.
                ids = _
                    From accSvc In context.AccountServices _
                    Where accSvc.DiscountExpireDate.HasValue _
                        AndAlso accSvc.DiscountExpireDate.Value.Year = DateTime.Now.Year _
                        AndAlso accSvc.DiscountExpireDate.Value.Month = DateTime.Now.Month _
                        AndAlso accSvc.DiscountExpireDate.Value.Day = DateTime.Now.Day _
                        AndAlso accSvc.AccountServiceStatus.AccountStatusId <> ServiceStatus.Cancelled _
                    Select accSvc.AccountServiceId
                If ids.Count > 0 Then
                    Dim accountServices As List(Of AccountService) = accountsDataManager.GetAccountServices(ids.ToList)
                    Dim mm As MailMessage = New DiscountExpireNotice(accountServices)
                    EmailManager.SendEmail(mm)
                End If
            End Using
        Catch ex As Exception
            BeaconException.HandledExceptionManager.SendEmail(ex)
        End Try
    End Sub


#Region "Private Methods"

    ''' <summary>
    ''' Groups priced line items into one invoice per account and payment method pair. For example,
    ''' two services on account 5 with payment method 9, priced 10 and 15, give one invoice
    ''' totalling 25; a third service on payment method 12 starts a second invoice.
    ''' </summary>
    Private Shared Function CreateInvoices(ByRef accountServices As List(Of AccountService)) As List(Of Invoice)

        Dim invoices As New List(Of Invoice)

        For Each accountService As AccountService In accountServices

            ' Cancelled services are neither priced nor invoiced.
            If accountService.ServiceStatus = Objects.ServiceStatus.Cancelled Then
                Continue For ' goes to the next service line item
            End If

            Dim invoice As Invoice = Nothing ' clear the invoice reference
            Dim lineItem As LineItem = Nothing
            Dim accountId As Integer = accountService.AccountId
            Dim paymentMethodId As Integer = accountService.PaymentMethod.Id

            ' The pricing provider is chosen by the service's name, so each service type can price
            ' its line item its own way.
            Dim pricingProvider As IPricingProvider = PricingConfigurationManager.GetPricingProvider(accountService.Service.ServiceName)  ' Don't make this private in library
            Try
                lineItem = pricingProvider.CreateLineItem(accountService)
            Catch discountex As DiscountException
                Dim mm As MailMessage = New DiscountError(accountService)
                EmailManager.SendEmail(mm)
                Continue For
            Catch ex As Exception
                Dim mm As MailMessage = New NoticeOfNonPayment(accountService, ex.Message)
                EmailManager.SendEmail(mm)
                BeaconException.HandledExceptionManager.SendEmail(ex)
                Continue For
            End Try

            invoice = invoices.Find(Function(i) i.Account.Id = accountId And i.PaymentMethod.Id = paymentMethodId)

            ' if we did not add this item then create a new invoice... 
            If invoice Is Nothing Then
                invoice = New Invoice
                invoice.Account = GetAccountById(accountId)
                invoice.PaymentMethod = accountService.PaymentMethod
                invoice.InvoiceDate = DateTime.Now
                invoices.Add(invoice)
            End If

            invoice.LineItems.Add(lineItem)
            ' The line item is added before the expiration check, so an expired or suspended
            ' service is still counted in the invoice total.
            invoice.InvoiceTotal += lineItem.Price

            ' Skips the rest when the service is not suspended and the card expires in a later
            ' year, or later in this month or after it in the current year. Otherwise the whole
            ' shared invoice becomes Expired, so ProcessInvoices will not charge any of its line
            ' items. A card that expired in an earlier month of this year fails the test.
            If (accountService.ServiceStatus <> Objects.ServiceStatus.Suspended AndAlso (accountService.PaymentMethod.ExperationDate.Year > DateTime.Now.Year OrElse (accountService.PaymentMethod.ExperationDate.Year = DateTime.Now.Year AndAlso accountService.PaymentMethod.ExperationDate.Month >= DateTime.Now.Month))) Then
                Continue For
            End If

            invoice.InvoiceStatus = InvoiceStatus.Expired
            ' The service is suspended and saved here, so in later runs it goes straight to this
            ' branch until its status is changed.
            accountService.ServiceStatus = Objects.ServiceStatus.Suspended
            UpdateAccountService(accountService)
            Dim nonPaymentMail As MailMessage = New UserNonPaymentNotice(GetAccountById(accountService.AccountId), accountService.Id, "Expired Payment Method.")
            EmailManager.SendEmail(nonPaymentMail)
        Next

        Return invoices

    End Function

    ''' <summary>
    ''' Checks that the initial billing date of each account service is one of the scheduled billing dates.
    ''' </summary>
    Private Shared Sub ValidateInitialBillDates(ByRef accountServices As List(Of AccountService))

        ' The setting is a comma-separated list of day numbers, compared as exact strings with the
        ' day of the initial bill date. For example, "1,15" accepts day 15 and rejects day 20. If
        ' the list is empty, nothing throws.
        Dim billDates As List(Of String) = My.Settings.ScheduledBillDates.Split(","c).ToList

        For Each accountService As AccountService In accountServices
            If Not billDates.Contains(accountService.InitialBillDate.Day.ToString) Then
                Throw New Exception("AccountServiceId# " & accountService.Id.ToString & " contains an invalid initial billing date. Please correct this before processing due invoices")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Any failure to write the event log entry is ignored, so logging never interrupts payment
    ''' processing.
    ''' </summary>
    Private Shared Sub writeToLog(ByVal message As String, ByVal paymentMethodId As Integer)

        Try
            System.Diagnostics.EventLog.WriteEntry("AccountingScheduler", "The processing of payment method '" & paymentMethodId & "' failed because of: " & message)
        Catch

        End Try


    End Sub
#End Region 'Private Methods

    Public Shared Sub SaveInvoice(ByRef invoice As Invoice)
        Dim accountsDataManager As New AccountDataManager
        ' The invoice's IsNew flag picks insert or update, so the same call saves new invoices
        ' from CreateInvoices and existing ones being retried.
        If invoice.IsNew Then
            accountsDataManager.InsertInvoice(invoice)
        Else
            accountsDataManager.UpdateInvoice(invoice)
        End If
    End Sub

    Public Shared Function GetInvoiceById(ByVal invoiceId As Integer) As Invoice
        Dim accountsDataManager As New AccountDataManager
        Return accountsDataManager.GetInvoiceById(invoiceId)
    End Function

    ''' <summary>
    ''' SetPaymentMethod runs with the freshly loaded account before the payment method row is
    ''' inserted.
    ''' </summary>
    Public Shared Sub AddPaymentMethod(ByVal accountId As Integer, ByRef paymentMethod As PaymentMethod)
        Dim accountsDataManager As AccountDataManager
        Dim account As Account = GetAccountById(accountId)
        SetPaymentMethod(account, paymentMethod)
        accountsDataManager = New AccountDataManager
        accountsDataManager.InsertPaymentMethod(accountId, paymentMethod)
    End Sub

    Public Shared Sub AddService(ByRef service As Service)
        Dim accountsDataManager As New AccountDataManager
        accountsDataManager.InsertService(service)
    End Sub

    ''' <summary>
    ''' Only new accounts are handled; for any other account the call does nothing. The gateway
    ''' customer is created first, then each service's payment method is set, and the account is
    ''' inserted last.
    ''' </summary>
    Public Shared Sub AddAccount(ByVal account As Account)
        Dim accountsDataManager As New AccountDataManager
        If account.IsNew Then
            CreateGatewayCustomer(account)
            If account.AccountServices.Count > 0 Then
                For Each accountService As AccountService In account.AccountServices
                    SetPaymentMethod(account, accountService.PaymentMethod)
                Next
            End If
            accountsDataManager.InsertAccount(account)
        End If
    End Sub

    Public Shared Sub AddAdmin(ByRef Contact As Contact, ByVal userName As String, ByVal password As String, ByVal isAccountManager As Boolean)
        Dim accountsDataManager As New AccountDataManager
        accountsDataManager.InsertAdminUser(Contact, userName, password, isAccountManager)
    End Sub

    ''' <summary>
    ''' New payment methods go through SetPaymentMethod, changed ones go through
    ''' UpdatePaymentMethod, and unchanged ones are skipped. The account itself is always updated
    ''' afterwards.
    ''' </summary>
    Public Shared Sub UpdateAccount(ByVal account As Account)
        Dim accountsDataManager As New AccountDataManager
        If account.AccountServices.Count > 0 Then
            For Each accountService As AccountService In account.AccountServices
                If accountService.PaymentMethod.IsNew Then
                    SetPaymentMethod(account, accountService.PaymentMethod)
                ElseIf accountService.PaymentMethod.IsDirty Then
                    UpdatePaymentMethod(account, accountService)
                End If
            Next
        End If
        accountsDataManager.UpdateAccount(account)
    End Sub

    Public Shared Sub UpdateContact(ByRef contact As Contact)
        Dim accountsDataManager As New AccountDataManager
        accountsDataManager.UpdateContact(contact)
    End Sub

    Public Shared Sub UpdateService(ByRef service As Service)
        Dim accountsDataManager As New AccountDataManager
        accountsDataManager.UpdateService(service)
    End Sub

    Public Shared Sub UpdateAccountService(ByRef accountService As AccountService)
        Dim accountsDataManager As New AccountDataManager
        accountsDataManager.UpdateAccountService(accountService.AccountId, accountService)
    End Sub

    Public Shared Function IsPaymentMethodInUse(ByVal paymentMethodId As Integer) As Boolean
        ' Cancelled services are left out, so a method used only by cancelled services counts as
        ' not in use.
        Using context As New DataEntities.AccountDBEntities
            Dim ids As IQueryable(Of Integer) = _
                From accountServices In context.AccountServices _
                Where accountServices.AccountPaymentMethods.AccountPaymentMethodId = paymentMethodId _
                    AndAlso accountServices.AccountServiceStatus.AccountStatusId <> ServiceStatus.Cancelled _
                Select accountServices.AccountServiceId
            ' True when at least one service that is not cancelled uses this payment method.
            If ids.Count > 0 Then
                Return True
            End If
            Return False
        End Using
    End Function

    Public Shared Sub UpdatePaymentMethod(ByRef accountId As Integer, ByRef paymentMethod As PaymentMethod)
        Dim accountsDataManager As New AccountDataManager
        ' The gateway is updated only when a full card or account number is present. A number that
        ' is empty or contains any "*" skips the gateway, but the database update below always
        ' runs.
        If (paymentMethod.CreditCard IsNot Nothing AndAlso Not String.IsNullOrEmpty(paymentMethod.CreditCard.CardNumber) AndAlso Not paymentMethod.CreditCard.CardNumber.Contains("*")) _
            OrElse (paymentMethod.VirtualCheck IsNot Nothing AndAlso Not String.IsNullOrEmpty(paymentMethod.VirtualCheck.AccountNumber) AndAlso Not paymentMethod.VirtualCheck.AccountNumber.Contains("*")) Then
            Dim sageController As New SagePaymentsController(GetMerchantId(), GetMerchantKey())
            sageController.UpdateGatewayPayer(paymentMethod)
        End If
        accountsDataManager.UpdatePaymentMethod(accountId, paymentMethod)
    End Sub

    ''' <summary>
    ''' CreateInvoices and the notice builders load accounts through this. Each call creates its own
    ''' AccountDataManager, like the other wrappers here.
    ''' </summary>
    Public Shared Function GetAccountById(ByVal accountId As Integer) As Account
        Dim accountsDataManager As New AccountDataManager
        Return accountsDataManager.RetrieveAccountById(accountId)
    End Function

    Public Shared Function GetServiceById(ByVal serviceId As Integer) As Service
        Dim accountsDataManager As New AccountDataManager
        Return accountsDataManager.GetServiceById(serviceId)
    End Function

End Class
