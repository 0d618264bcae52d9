Imports RenbeVio.Accounting.Objects
Imports RenbeVio.Accounting.Data
Imports RenbeVio.Accounting.DataEntities

Partial Public Class AccountController

#Region " Billing - Retrieval "

    ''' <summary>
    ''' Returns the account services billed on the day of the given bill date: those whose initial
    ''' bill date falls on that day of the month and is not after it. Every status is returned;
    ''' the billing run skips the cancelled ones itself.
    ''' </summary>
    Public Shared Function GetPaymentDueAccountServices(ByVal scheduledBillDate As Date) As List(Of AccountService)
        Dim dm As New AccountDataManager()
        Dim billDay As Integer = scheduledBillDate.Day
        Dim lastDate As Date = scheduledBillDate.Date
        Dim accountServiceIds As List(Of Integer)
        Using db As New AccountDBEntities()
            accountServiceIds = (From accSrvs In db.AccountServices
                                 Where accSrvs.InitialBillDate.Day = billDay AndAlso accSrvs.InitialBillDate <= lastDate
                                 Select accSrvs.AccountServiceId).ToList
        End Using
        Return dm.GetAccountServices(accountServiceIds)
    End Function

    ''' <summary>
    ''' The day the account service was last billed on (the date of its latest invoice), or its
    ''' initial bill date while it has none. Usage is billed from this day up to the next bill date.
    ''' </summary>
    Friend Shared Function GetLastBillDate(ByVal accountService As AccountService) As Date
        Dim accountServiceId As Integer = accountService.Id
        Using db As New AccountDBEntities()
            Dim billDates = From lineItems In db.LineItems
                            Where lineItems.AccountServices.AccountServiceId = accountServiceId
                            Select lineItems.Invoices.InvoiceDate
            If billDates.Any() Then Return billDates.Max().Date
        End Using
        Return accountService.InitialBillDate
    End Function

#End Region

#Region " Sorting "

    ''' <summary>
    ''' Orders account services by company name.
    ''' </summary>
    Private Shared Function CompareAccounts(ByVal x As AccountService, ByVal y As AccountService) As Integer
        Return String.Compare(x.CompanyName, y.CompanyName, StringComparison.CurrentCultureIgnoreCase)
    End Function

    ''' <summary>
    ''' Orders account services by company name, then by service.
    ''' </summary>
    Private Shared Function CompareAccountsThenServices(ByVal x As AccountService, ByVal y As AccountService) As Integer
        Dim result As Integer = CompareAccounts(x, y)
        If result = 0 Then result = String.Compare(x.DisplayText, y.DisplayText, StringComparison.CurrentCultureIgnoreCase)
        Return result
    End Function

    ''' <summary>
    ''' Orders accounts by company name.
    ''' </summary>
    Private Shared Function AccountComparison(ByVal x As Account, ByVal y As Account) As Integer
        Return String.Compare(x.CompanyName, y.CompanyName, StringComparison.CurrentCultureIgnoreCase)
    End Function

    ''' <summary>
    ''' Orders account services by company name, Z to A.
    ''' </summary>
    Private Shared Function SortDiscountedAccountsByNameDescending(ByVal x As AccountService, ByVal y As AccountService) As Integer
        Return CompareAccounts(y, x)
    End Function

#End Region

End Class
