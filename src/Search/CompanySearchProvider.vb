' Looks up companies for a search request and turns each hit into a CompanySearchResult whose
' CompanyName and ProductId come from whichever table the SearchType selects. Search picks one of
' five query branches. Each branch builds its own entity context, filters by a substring of the
' search value or by an id, and copies the two projected columns into one shared results list.
' Three branches fall back to a capped, id-descending listing when nothing matches. A SearchType
' with no matching case yields an empty list rather than an error.
Namespace Search
    Friend Class CompanySearchProvider
        Implements ISearchProvider

#Region " Public Methods "

        ''' <summary>
        ''' Returns a new list on every call, so callers get an empty list, not Nothing, when no
        ''' branch adds results. ProductId is always the numeric key converted to text, so an id of
        ''' 1234 comes back as "1234".
        ''' </summary>
        Public Function Search(ByVal searchCriteria As SearchCriteria) As System.Collections.Generic.List(Of SearchResult) Implements ISearchProvider.Search
            Dim results As New List(Of SearchResult)
            Select Case searchCriteria.SearchType
                Case SearchType.CompanySearchType.TowMagicSearch
                    Dim assistantContext As New DataEntities.DAAssistantEntities
                    ' Contains becomes a substring match in the database query, so a value of
                    ' "Tow" matches a company named "Acme Towing". Sorting by User_id descending
                    ' puts the highest ids first.
                    Dim matchingUsers = (From users In assistantContext.DAAUser _
                                          Where users.Company.Contains(searchCriteria.SearchValue) _
                                          Order By users.User_id Descending _
                                          Select New With {.Company = users.Company, .User_id = users.User_id})
                    ' Count sends its own query to the database, and the For Each below runs the
                    ' filtered query a second time to read the rows.
                    If matchingUsers.Count > 0 Then
                        For Each User In matchingUsers
                            Dim oSearchResult As New CompanySearchResult
                            oSearchResult.CompanyName = User.Company
                            oSearchResult.ProductId = CType(User.User_id, String)
                            results.Add(oSearchResult)
                        Next
                    Else
                        ' The fallback applies only with the IncludeDefualtResults option. It ignores the
                        ' search value and returns the newest ResultCount users by User_id. With
                        ' any other option, an empty search stays empty.
                        If searchCriteria.SearchOptions = SearchOptions.CompanySearchOptions.IncludeDefualtResults Then
                            ' Take caps the listing. With ResultCount 5 and no match, this returns
                            ' the five users with the highest User_id, and a ResultCount of 0
                            ' returns none.
                            Dim newestUsers = (From users In assistantContext.DAAUser _
                                                Order By users.User_id Descending _
                                                Select New With {.Company = users.Company, .User_id = users.User_id}).Take(searchCriteria.ResultCount)
                            For Each User In newestUsers
                                Dim oSearchResult As New CompanySearchResult
                                oSearchResult.CompanyName = User.Company
                                oSearchResult.ProductId = CType(User.User_id, String)
                                results.Add(oSearchResult)
                            Next
                        End If
                    End If
                ' Unlike the name searches, this branch has no default fallback, so a valid id
                ' with no division rows gives an empty list.
                Case SearchType.CompanySearchType.TowMagicSubSearch
                    Dim assistantContext As New DataEntities.DAAssistantEntities
                    ' Here the search value must be a whole number, the user id whose divisions
                    ' are listed. Text such as "abc", or a number past Int32 range, lists none.
                    Dim companyId As Integer
                    If Not Integer.TryParse(searchCriteria.SearchValue, companyId) Then Exit Select
                    ' Distinct removes repeated Company_ID and DivName pairs, so each division is
                    ' listed once.
                    Dim divisions = (From users In assistantContext.DAAUserMC
                                      Where users.User_ID = companyId
                                      Select New With {.Company_ID = users.Company_ID, .DivName = users.DivName}).Distinct
                    If divisions.Count > 0 Then
                        For Each User In divisions
                            ' A division name made only of digits, such as "42", is skipped, while
                            ' mixed text such as "North 42" is kept. The result then carries the
                            ' division's Company_ID, not the user id that was searched for.
                            If IsNumeric(User.DivName) Then
                                Continue For
                            End If
                            Dim oSearchResult As New CompanySearchResult
                            oSearchResult.CompanyName = User.DivName
                            oSearchResult.ProductId = CType(User.Company_ID, String)
                            results.Add(oSearchResult)
                        Next
                    End If
                ' This case searches DACompany, while DispatchAnywhereStarterSearch below searches
                ' CompanyInfo in another context. Each case reports its own id column as ProductId.
                Case SearchType.CompanySearchType.DispatchAnywhereProSearch
                    Dim oDAdminEntities As New RenbeVio.Accounting.DataEntities.DAAdminEntities
                    Dim companies = (From userCompanies In oDAdminEntities.DACompany _
                                 Where userCompanies.CoName.Contains(searchCriteria.SearchValue) _
                                Order By userCompanies.BSCompany_ID Descending _
                                 Select New With {.CoName = userCompanies.CoName, .BSCompany_ID = userCompanies.BSCompany_ID})
                    ' As in the first branch, Count and the loop each run the query against the
                    ' database.
                    If companies.Count > 0 Then
                        For Each userCompany In companies
                            Dim result As New CompanySearchResult
                            result.CompanyName = userCompany.CoName
                            result.ProductId = CType(userCompany.BSCompany_ID, String)
                            results.Add(result)
                        Next
                    Else
                        ' This follows the same IncludeDefualtResults-only fallback as the TowMagicSearch
                        ' case, ordered by BSCompany_ID.
                        If searchCriteria.SearchOptions = SearchOptions.CompanySearchOptions.IncludeDefualtResults Then
                            ' The companies variable can be reassigned because both queries
                            ' project the same anonymous shape, with CoName and BSCompany_ID in
                            ' the same order.
                            companies = (From userCompanies In oDAdminEntities.DACompany _
                                       Order By userCompanies.BSCompany_ID Descending _
                                        Select New With {.CoName = userCompanies.CoName, .BSCompany_ID = userCompanies.BSCompany_ID}).Take(searchCriteria.ResultCount)
                            For Each userCompany In companies
                                Dim result As New CompanySearchResult
                                result.CompanyName = userCompany.CoName
                                result.ProductId = CType(userCompany.BSCompany_ID, String)
                                results.Add(result)
                            Next
                        End If
                    End If
                Case SearchType.CompanySearchType.DispatchAnywhereStarterSearch
                    Dim companyContext As New DataEntities.DACompanyEntities
                    Dim companies = (From userCompanies In companyContext.CompanyInfo _
                                     Where userCompanies.CompanyName.Contains(searchCriteria.SearchValue) _
                                    Order By userCompanies.Company_ID Descending _
                                     Select New With {.CompanyName = userCompanies.CompanyName, .Company_ID = userCompanies.Company_ID})
                    ' An empty name match only lists companies when the options call for default
                    ' results. Otherwise this case adds nothing.
                    If companies.Count > 0 Then
                        For Each userCompany In companies
                            Dim result As New CompanySearchResult
                            result.CompanyName = userCompany.CompanyName
                            result.ProductId = CType(userCompany.Company_ID, String)
                            results.Add(result)
                        Next
                    Else
                        ' This follows the same IncludeDefualtResults-only fallback, ordered by Company_ID.
                        If searchCriteria.SearchOptions = SearchOptions.CompanySearchOptions.IncludeDefualtResults Then
                            ' With ResultCount 3, this lists the three CompanyInfo rows with the
                            ' highest Company_ID, whatever the search value was.
                            companies = (From userCompanies In companyContext.CompanyInfo _
                                           Order By userCompanies.Company_ID Descending _
                                            Select New With {.CompanyName = userCompanies.CompanyName, .Company_ID = userCompanies.Company_ID}).Take(searchCriteria.ResultCount)
                            For Each userCompany In companies
                                Dim result As New CompanySearchResult
                                result.CompanyName = userCompany.CompanyName
                                result.ProductId = CType(userCompany.Company_ID, String)
                                results.Add(result)
                            Next
                        End If
                    End If
                Case SearchType.CompanySearchType.MotorclubBillingSearch
                    Dim accountEntities As New DataEntities.AccountDBEntities

                    ' This branch ignores both SearchValue and SearchOptions. It keeps the
                    ' services of the account whose id equals AccountId and whose service name
                    ' contains "DAPro". Each result pairs the account's company name with that
                    ' service's BSCId. There is no Order By, so result order is whatever the
                    ' database returns, and an account with no such service gives an empty list.
                    Dim accountServices = From daProService In accountEntities.AccountServices Where daProService.Service.Name.Contains("DAPro") AndAlso daProService.Accounts.AccountId = searchCriteria.AccountId Select New With {.CompanyName = daProService.Accounts.CompanyName, .BSCId = daProService.BSCId}
                    For Each accountService In accountServices
                        Dim oSearchResult As New CompanySearchResult
                        oSearchResult.CompanyName = accountService.CompanyName
                        oSearchResult.ProductId = CType(accountService.BSCId, String)
                        results.Add(oSearchResult)
                    Next
            End Select
            ' When the SearchType matches no case, the Select adds nothing and the empty list is
            ' returned.
            Return results
        End Function

#End Region
    End Class

End Namespace
