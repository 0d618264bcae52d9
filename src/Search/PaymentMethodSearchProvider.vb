Imports RenbeVio.Accounting.DataEntities
Imports RenbeVio.Accounting.Data
Imports RenbeVio.Accounting.Objects
Imports RenbeVio.Accounting.Emails

Namespace Search
''' <summary>
''' Friend keeps this provider inside the assembly; it is reached through ISearchProvider.
''' </summary>
Friend Class PaymentMethodSearchProvider
    Implements ISearchProvider

    ''' <summary>
    ''' A payment method is in use while a service that is not cancelled bills it, and expired from
    ''' the month after its card's expiry month. For ExpirationMonth and ExpirationMonthYear the
    ''' SearchValue is the number of months from now in which the card expires (0 is this month).
    ''' </summary>
    Public Function Search(ByVal searchCriteria As SearchCriteria) As List(Of SearchResult) Implements ISearchProvider.Search
        Dim searchResults As New List(Of SearchResult)
        Dim thisMonth As New Date(DateTime.Now.Year, DateTime.Now.Month, 1)
        ' A non-numeric SearchValue falls back to 0, meaning this month; in May, "3" gives 1
        ' August and "-1" gives 1 April, and CInt rounds fractions.
        Dim targetMonth As Date = thisMonth.AddMonths(If(IsNumeric(searchCriteria.SearchValue), CInt(searchCriteria.SearchValue), 0))

        Using context As New AccountDBEntities
            ' The in-use IDs are gathered once before the loop, so each membership test is in
            ' memory; Distinct collapses methods billed by several active services.
            Dim inUseIds As List(Of Integer) = (From accSrvs In context.AccountServices
                                               Where accSrvs.AccountServiceStatus.AccountStatusId <> ServiceStatus.Cancelled
                                               Select accSrvs.AccountPaymentMethods.AccountPaymentMethodId).Distinct().ToList()

            For Each pm In context.AccountPaymentMethods.Include("Accounts").OrderBy(Function(p) p.AccountPaymentMethodId).ToList()
                Dim inUse As Boolean = inUseIds.Contains(pm.AccountPaymentMethodId)
                Dim expires As Date? = Nothing
                ' Without both year and month a method has no expiry, so it never counts as
                ' expired or expiring and never matches a target month.
                If pm.ExpirationYear.HasValue AndAlso pm.ExpirationMonth.HasValue Then expires = New Date(pm.ExpirationYear.Value, pm.ExpirationMonth.Value, 1)
                ' Both sides are the first of a month, so comparisons are by month: with thisMonth
                ' 1 May, a 04 card is expired and a 05 card is expiring but not expired.
                Dim expired As Boolean = expires.HasValue AndAlso expires.Value < thisMonth
                Dim expiring As Boolean = expires.HasValue AndAlso expires.Value = thisMonth

                Dim matches As Boolean
                Select Case searchCriteria.SearchType
                    Case SearchType.PaymentMethodSearchType.All
                        matches = True
                    Case SearchType.PaymentMethodSearchType.InUse
                        matches = inUse
                    Case SearchType.PaymentMethodSearchType.NotInUse
                        matches = Not inUse
                    Case SearchType.PaymentMethodSearchType.Disabled
                        matches = pm.IsDisabled
                    Case SearchType.PaymentMethodSearchType.NotDisabled
                        matches = Not pm.IsDisabled
                    Case SearchType.PaymentMethodSearchType.Expired
                        matches = expired
                    Case SearchType.PaymentMethodSearchType.ExpiredInUse
                        matches = expired AndAlso inUse
                    Case SearchType.PaymentMethodSearchType.Expiring
                        matches = expiring
                    Case SearchType.PaymentMethodSearchType.ExpiringInUse
                        matches = expiring AndAlso inUse
                    ' Both types behave alike: SearchValue 2 matches only cards whose expiry month
                    ' is exactly two months ahead.
                    Case SearchType.PaymentMethodSearchType.ExpirationMonth, SearchType.PaymentMethodSearchType.ExpirationMonthYear
                        matches = expires.HasValue AndAlso expires.Value = targetMonth
                    Case Else
                        ' An unrecognised search type matches nothing, giving an empty list.
                        matches = False
                End Select
                If Not matches Then Continue For

                Dim result As New PaymentMethodSearchResult
                result.AccountId = pm.Accounts.AccountId
                result.PaymentMethodId = pm.AccountPaymentMethodId
                result.PaymentMethodType = CType(pm.PaymentMethodType, PaymentMethodType)
                ' The card number is shown when present; otherwise the bank account number is
                ' used.
                result.AccountNumber = If(String.IsNullOrEmpty(pm.CardNumber), pm.AccountNumber, pm.CardNumber)
                ' Disabled outranks Expired, which outranks usage, so a disabled in-use card reads
                ' "Disabled" and an expiring card still reads "In Use" or "Not In Use".
                result.Status = If(pm.IsDisabled, "Disabled", If(expired, "Expired", If(inUse, "In Use", "Not In Use")))
                result.DateCreated = pm.CreatedDate
                ' The update time is formatted with the current culture's defaults.
                result.LastUpdated = If(pm.UpdatedDate.HasValue, pm.UpdatedDate.Value.ToString(), String.Empty)
                result.UpdatedBy = pm.UpdatedBy
                result.ExpirationDate = If(expires.HasValue, expires.Value.ToString("MM/yyyy"), String.Empty)
                searchResults.Add(result)
            Next
        End Using

        ' The list is empty rather than Nothing when no method matches.
        Return searchResults
    End Function

End Class
End Namespace
