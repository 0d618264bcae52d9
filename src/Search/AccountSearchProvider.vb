' Looks up accounts by the field named in the search criteria and turns each match into a sorted
' search-result row. Search first fills a list of account entities from one query per search type.
' It then loads each account's address and contact before copying the display fields. Branches
' that already include addresses in the query avoid the per-account address load.
Imports RenbeVio.Accounting.DataEntities

Namespace Search
Friend Class AccountSearchProvider : Implements ISearchProvider

    Public Function Search(ByVal searchCriteria As SearchCriteria) As System.Collections.Generic.List(Of SearchResult) Implements ISearchProvider.Search
        Dim context As New AccountDBEntities
        ' Starts empty, so a non-numeric value for the numeric search types, or a skipped lookup,
        ' yields an empty result list.
        Dim results As New List(Of Accounts)

        ' With any search type other than All, an empty or null SearchValue skips the lookup
        ' and returns an empty list. All ignores the value and returns every account.
        If searchCriteria.SearchType = SearchType.AccountSearchType.All OrElse Not String.IsNullOrEmpty(searchCriteria.SearchValue) Then
            Select Case searchCriteria.SearchType
                Case SearchType.AccountSearchType.AccountId
                    If IsNumeric(searchCriteria.SearchValue) Then
                        ' Matches only accounts whose id equals the value, eagerly loading
                        ' addresses with them.
                        results = (From account In context.Accounts.Include("Addresses")
                                   Where account.AccountId = searchCriteria.SearchValue).ToList()
                    End If
                Case SearchType.AccountSearchType.CompanyName
                    ' Both sides are lower-cased, so "acme" matches "ACME Towing" as a
                    ' case-insensitive substring.
                    results = (From account In context.Accounts.Include("Addresses")
                               Where account.CompanyName.ToLower.Contains(searchCriteria.SearchValue.ToLower)).ToList()
                Case SearchType.AccountSearchType.QuickBooksAccountId
                    results = (From account In context.Accounts.Include("Addresses")
                               Where account.QBAccountId = searchCriteria.SearchValue).ToList()

                Case SearchType.AccountSearchType.GatewayPayerId

                    ' The value is converted to an integer before the query, so the comparison
                    ' runs against the integer payer id.
                    If IsNumeric(searchCriteria.SearchValue) Then
                        Dim gatewayPayerId As Integer = Convert.ToInt32(searchCriteria.SearchValue)
                        ' Several payment methods can share one payer id and one account, so
                        ' Distinct keeps each account once.
                        results = (From paymentMethod In context.AccountPaymentMethods
                                  Where paymentMethod.GatewayPayerId = gatewayPayerId Select paymentMethod.Accounts).Distinct.ToList()
                    End If

                Case SearchType.AccountSearchType.DispatchAnywhereId
                    If IsNumeric(searchCriteria.SearchValue) Then
                        Dim bscId As Integer = System.Int32.Parse(searchCriteria.SearchValue)
                        ' An account matches only if the service id equals the value and that
                        ' service's display text contains the fixed product name. Distinct drops
                        ' accounts that have several such services.
                        results = (From accsrvs In context.AccountServices
                                  Where accsrvs.BSCId = bscId AndAlso accsrvs.Service.DisplayText.Contains("Dispatch Anywhere") Select accsrvs.Accounts).Distinct.ToList()
                    End If
                Case SearchType.AccountSearchType.TowmagicId
                    If IsNumeric(searchCriteria.SearchValue) Then
                        Dim bscId As Integer = System.Int32.Parse(searchCriteria.SearchValue)
                        results = (From accsrvs In context.AccountServices
                                  Where accsrvs.BSCId = bscId AndAlso accsrvs.Service.DisplayText.Contains("TowMagic") Select accsrvs.Accounts).Distinct.ToList()
                    End If
                Case SearchType.AccountSearchType.AccountManager
                    ' Matches the manager's login exactly. An account listed under several manager
                    ' rows with that login appears once.
                    results = (From managers In context.AccountManagers
                              Where managers.AdminUsers.Login = searchCriteria.SearchValue Select managers.Accounts).Distinct.ToList()

                Case SearchType.AccountSearchType.EmailAddress

                    ' Collects accounts whose own contact has the email and accounts reached
                    ' through payment methods whose contact has it. Distinct then drops an account
                    ' found by both queries.
                    Dim matchingAccounts As New List(Of Accounts)
                    matchingAccounts.AddRange((From accounts In context.Accounts
                                  Where accounts.Contacts.EmailAddress = searchCriteria.SearchValue Select accounts).ToList)

                    matchingAccounts.AddRange((From pms In context.AccountPaymentMethods
                    Where pms.Contacts.EmailAddress = searchCriteria.SearchValue Select pms.Accounts).ToList)


                    results = matchingAccounts.Distinct.ToList

                Case SearchType.AccountSearchType.All
                    results = (From accounts In context.Accounts.Include("Addresses")
                               Select accounts).ToList
            End Select
        End If

        Dim searchResults As New List(Of SearchResult)

        For Each result In results
            Dim acctsearchResult As New AccountSearchResult

            ' Branches that did not include addresses rely on this load, which fetches each
            ' account's address separately.
            If Not result.AddressesReference.IsLoaded Then
                result.AddressesReference.Load()
            End If
            ' No query includes contacts, so each account's contact is loaded here before the
            ' phone number is read.
            If Not result.ContactsReference.IsLoaded Then
                result.ContactsReference.Load()
            End If

            acctsearchResult.AccountId = result.AccountId
            acctsearchResult.CompanyName = result.CompanyName
            acctsearchResult.City = result.Addresses.City
            acctsearchResult.State = result.Addresses.State
            acctsearchResult.PostalCode = result.Addresses.Zip
            acctsearchResult.PrimaryPhone = AccountController.FormatPhoneNumber(result.Contacts.PrimaryPhone)
            searchResults.Add(acctsearchResult)
        Next
        ' Sorts ascending by account id, so ids 12, 5, 30 come back as 5, 12, 30, whatever order
        ' the query returned.
        searchResults.Sort(Function(s1 As AccountSearchResult, s2 As AccountSearchResult) s1.AccountId.CompareTo(s2.AccountId))
        Return searchResults
    End Function
End Class
End Namespace
