' Looks up invoices by one search type, narrows them by an optional date range and a status
' option, and returns them as InvoiceSearchResult rows, newest first. Search runs one query per
' search type on a single context and loads the invoices. It then applies the Open, Closed or
' Pending filter in memory and maps each invoice to a result with its company name and a display
' status. The requested count is applied twice: as a database Take for most search types, and as a
' final trim of the mapped list.
Namespace Search
Class InvoiceSearchProvider
    Implements ISearchProvider

    ''' <summary>
    ''' Returns an empty list, not Nothing, when nothing matches.
    ''' </summary>
    Public Function Search(searchCriteria As SearchCriteria) As Generic.List(Of SearchResult) Implements ISearchProvider.Search

        Dim dc As DataEntities.AccountDBEntities = New DataEntities.AccountDBEntities
        ' The Using keeps this context, and disposes it at the end, even after BillTo sets dc to Nothing.
        Using dc

            Dim invoices As Generic.List(Of DataEntities.Invoices)

            Dim startDate As DateTime
            Dim endDate As DateTime

            ' Both bounds must be set for date narrowing; with only one, the wide fixed range
            ' below is used. The end gets a day added and is compared with <, so an end of
            ' midnight on day D becomes midnight on D+1 and keeps invoices from any time on D.
            If searchCriteria.StartDate.HasValue And searchCriteria.EndDate.HasValue Then
                startDate = searchCriteria.StartDate.Value
                endDate = searchCriteria.EndDate.Value.AddDays(1)
            Else
                startDate = DateTime.Parse("01/01/1753", Globalization.CultureInfo.InvariantCulture)
                endDate = DateTime.Parse("12/31/9999", Globalization.CultureInfo.InvariantCulture)
            End If

            ' The Open, Closed and Pending filters below run in memory, so a query read for them is cut to
            ' ResultCount only by the trim at the end; a count of 0 still finds nothing.
            Dim takeCount As Integer = searchCriteria.ResultCount
            ' Options at or past Open in the enum's order read without a limit. Otherwise a Take
            ' of 10 could return 10 paid invoices, which the Open filter would then cut to zero.
            If searchCriteria.SearchOptions >= SearchOptions.InvoiceSearchOptions.Open AndAlso takeCount > 0 Then takeCount = Integer.MaxValue

            invoices = New Generic.List(Of DataEntities.Invoices)

            Select Case searchCriteria.SearchType
                Case SearchType.InvoiceSearchType.All

                    Dim invoicesQuery As IQueryable(Of DataEntities.Invoices) = dc.Invoices.Include("Accounts")

                    ' This case has no Take, so every invoice in the date range is loaded.
                    Dim t = (From invoice In invoicesQuery Where invoice.InvoiceDate >= startDate AndAlso invoice.InvoiceDate < endDate Order By invoice.InvoiceId Descending Select invoice)

                    invoices = t.ToList

                Case SearchType.InvoiceSearchType.AccountId
                    Dim invoicesQuery As IQueryable(Of DataEntities.Invoices) = dc.Invoices.Include("Accounts")

                    Dim t = (From invoice In invoicesQuery Where invoice.InvoiceDate >= startDate AndAlso invoice.InvoiceDate < endDate AndAlso invoice.Accounts.AccountId = searchCriteria.SearchValue Order By invoice.InvoiceId Descending Select invoice).Take(takeCount)

                    invoices = t.ToList

                Case SearchType.InvoiceSearchType.CompanyName
                    Dim invoicesQuery As IQueryable(Of DataEntities.Invoices) = dc.Invoices.Include("Accounts")

                    ' Contains makes this a substring match, so part of a name finds every company
                    ' that contains it.
                    Dim t = (From invoice In invoicesQuery Where invoice.InvoiceDate >= startDate AndAlso invoice.InvoiceDate < endDate AndAlso invoice.Accounts.CompanyName.Contains(searchCriteria.SearchValue) Order By invoice.InvoiceId Descending Select invoice).Take(takeCount)

                    invoices = t.ToList

                Case SearchType.InvoiceSearchType.QBInvoiceNumber

                    Dim invoicesQuery As IQueryable(Of DataEntities.Invoices) = dc.Invoices.Include("Accounts")

                    Dim t = (From invoice In invoicesQuery Where invoice.InvoiceDate >= startDate AndAlso invoice.InvoiceDate < endDate AndAlso invoice.QBInvoiceNumber = searchCriteria.SearchValue Order By invoice.InvoiceId Descending Select invoice).Take(takeCount)

                    invoices = t.ToList

                Case SearchType.InvoiceSearchType.BillTo
                    'Hope to come with a better way to search products in the future ;).
                    Dim names() = searchCriteria.SearchValue.Split(" "c)

                    ' Only exactly two space-separated words are searched: "Ann Lee" gives first
                    ' name Ann and last name Lee. One word, three words or a double space leaves
                    ' the list empty.
                    If names.Length = 2 Then
                        Dim firstName = names.First()
                        Dim lastName = names.Last()

                        ' Matches the contact reached through the line item's account service. The
                        ' IsNot Nothing check skips line items that have no service.
                        Dim t = (From lineItems In dc.LineItems _
                                    Where lineItems.AccountServices IsNot Nothing AndAlso _
                                        lineItems.AccountServices.AccountPaymentMethods.Contacts.FirstName = firstName AndAlso _
                                        lineItems.AccountServices.AccountPaymentMethods.Contacts.LastName = lastName AndAlso _
                                        lineItems.Invoices.InvoiceDate >= startDate AndAlso lineItems.Invoices.InvoiceDate < endDate _
                                Select inv = lineItems.Invoices).Take(takeCount)


                        invoices = t.ToList

                        ' This second path matches the contact on the line item's own payment
                        ' method. Each query takes up to takeCount, so the merged list can hold
                        ' twice that many before the final trim.
                        t = (From lineitems In dc.LineItems _
                              Where lineItems.AccountPaymentMethods IsNot Nothing AndAlso _
                                  lineItems.AccountPaymentMethods.Contacts.FirstName = firstName AndAlso _
                                  lineItems.AccountPaymentMethods.Contacts.LastName = lastName AndAlso _
                                  lineItems.Invoices.InvoiceDate >= startDate AndAlso lineItems.Invoices.InvoiceDate < endDate _
                       Select inv = lineitems.Invoices).Take(takeCount)


                        invoices.AddRange(t.ToList)

                        t = Nothing
                        dc = Nothing

                        ' These queries do not Include Accounts, so each account is loaded here
                        ' for the Company column. Load uses the context the entity is attached to,
                        ' which the Using keeps open.
                        For Each invoice In invoices
                            If invoice.AccountsReference.IsLoaded = False Then
                                invoice.AccountsReference.Load()
                            End If
                        Next

                        ' An invoice with several matching line items comes back once per item.
                        ' Sorting gives the same newest-first order as the other cases, and
                        ' Distinct then drops the repeats.
                        invoices.Sort(Function(i1, i2) i2.InvoiceId.CompareTo(i1.InvoiceId))
                        invoices = invoices.Distinct().ToList
                    End If

                Case SearchType.InvoiceSearchType.InvoiceNumber
                    Dim invoicesQuery As IQueryable(Of DataEntities.Invoices) = dc.Invoices.Include("Accounts")

                    ' The date range is not applied to an invoice-number search.
                    Dim t = (From invoice In invoicesQuery Where invoice.InvoiceId = searchCriteria.SearchValue Order By invoice.InvoiceId Descending Select invoice).Take(takeCount)

                    invoices = t.ToList()
            End Select

            ' These filters run in memory, before the trim to ResultCount at the end.
            If invoices.Count > 0 Then
                ' Open keeps any status but Paid, Closed keeps only Paid, and Pending keeps
                ' invoices dated after now. Any other option leaves the list unchanged.
                If searchCriteria.SearchOptions = SearchOptions.InvoiceSearchOptions.Open Then

                    invoices = (From i In invoices
                               Where i.InvoiceStatus <> Objects.InvoiceStatus.Paid
                               Order By i.InvoiceId Descending
                               Select i).ToList

                ElseIf searchCriteria.SearchOptions = SearchOptions.InvoiceSearchOptions.Closed Then

                    invoices = (From i In invoices
                              Where i.InvoiceStatus = Objects.InvoiceStatus.Paid
                              Order By i.InvoiceId Descending
                              Select i).ToList

                ElseIf searchCriteria.SearchOptions = SearchOptions.InvoiceSearchOptions.Pending Then

                    invoices = (From i In invoices
                              Where i.InvoiceDate > DateTime.Now
                              Order By i.InvoiceId Descending
                              Select i).ToList
                End If
            End If

            Dim searchResults As Generic.List(Of SearchResult) = New Generic.List(Of SearchResult)

            For Each invoice In invoices
                Dim searchResult As InvoiceSearchResult = New InvoiceSearchResult()

                ' If Accounts is Nothing, Company is left unset.
                If invoice.Accounts IsNot Nothing Then
                    searchResult.Company = invoice.Accounts.CompanyName
                End If

                searchResult.InvoiceDate = invoice.InvoiceDate
                searchResult.InvoiceId = invoice.InvoiceId
                searchResult.InvoiceTotal = invoice.InvoiceAmount

                ' A future-dated invoice shows as "Pending" whatever its stored status, unless it
                ' is Cancelled. Any other invoice shows the enum name of its status.
                If invoice.InvoiceDate > DateTime.Now AndAlso invoice.InvoiceStatus <> Objects.InvoiceStatus.Cancelled Then
                    searchResult.InvoiceStatus = "Pending"
                Else
                    searchResult.InvoiceStatus = [Enum].GetName(GetType(Objects.InvoiceStatus), invoice.InvoiceStatus)
                End If

                searchResults.Add(searchResult)
            Next

            ' A ResultCount of 0 means no limit here. With 10 and 25 results, the first 10, which
            ' have the highest InvoiceIds, are kept.
            If searchCriteria.ResultCount <> 0 AndAlso searchCriteria.ResultCount < searchResults.Count Then
                searchResults = searchResults.Take(searchCriteria.ResultCount).ToList
            End If

            Return searchResults
        End Using
    End Function

End Class
End Namespace
