' Picks out accounts and account services for billing by checking service status and user
' mappings. GetPayingCustomers reads AccountServices, loads each matching account through
' GetAccountById and sorts the list with AccountComparison. Both TowMagic methods start from
' GetPaymentDueAccountServices for the same scheduled bill date and check the DAAUserMC table.
' GetUpdatableTMAccountServices calls GetUnmappedTMAccountServices and drops its results, so the
' payment-due list is fetched twice per call.
Imports System.Net.Mail
Imports System.Net.Mime

Imports System.Xml.Serialization
Imports System.Web.HttpUtility

Imports RenbeVio.Accounting.DataEntities
Imports RenbeVio.Accounting.Emails



Partial Public Class AccountController


    ''' <summary>
    ''' Every branch keeps only services whose status is not Connected, and Distinct returns each
    ''' account once. The branches differ only in how the service is matched. An id with no branch
    ''' of its own goes to Case Else, which matches on ServiceId and gives an empty list when
    ''' nothing matches.
    ''' </summary>
    Public Shared Function GetPayingCustomers(ByVal serviceId As Integer) As List(Of RenbeVio.Accounting.Objects.Account)
        Dim accountList As New List(Of RenbeVio.Accounting.Objects.Account)
        Dim accountIds As IQueryable(Of Integer)

        Using dbContext As New AccountDBEntities

            Select Case serviceId
                ' This branch has no service filter, so an account with a non-Connected service of
                ' any kind is returned.
                Case Enums.Services.trackVia
                    accountIds = (From acs In dbContext.AccountServices
                                  Where acs.AccountServiceStatus.AccountStatusId <> Enums.ServiceStatus.Connected
                                  Select acs.Accounts.AccountId).Distinct

                Case Enums.Services.DispatchAnywhere
                    ' The service is matched by a substring of its display text rather than by id.
                    accountIds = (From acs In dbContext.AccountServices
                                  Where acs.AccountServiceStatus.AccountStatusId <> Enums.ServiceStatus.Connected AndAlso acs.Service.DisplayText.Contains("Dispatch Anywhere")
                                  Select acs.Accounts.AccountId).Distinct

                Case Enums.Services.TowMagic
                    ' The service is matched by a substring of its Name rather than by id.
                    accountIds = (From acs In dbContext.AccountServices
                                  Where acs.AccountServiceStatus.AccountStatusId <> Enums.ServiceStatus.Connected AndAlso acs.Service.Name.Contains("TowMagic")
                                  Select acs.Accounts.AccountId).Distinct
                Case Else

                    accountIds = (From acs In dbContext.AccountServices
                                  Where acs.AccountServiceStatus.AccountStatusId <> Enums.ServiceStatus.Connected AndAlso acs.Service.ServiceId = serviceId
                                  Select acs.Accounts.AccountId).Distinct
            End Select

            ' ToList runs the query once. The lookups happen while the context is still open, with
            ' one GetAccountById call per id.
            For Each accountId In accountIds.ToList
                accountList.Add(AccountController.GetAccountById(accountId))
            Next
        End Using

        ' Sorts the list in place, in the order AccountComparison defines.
        accountList.Sort(AddressOf AccountComparison)


        Return accountList

    End Function

    Public Shared Function GetUnmappedTMAccountServices(scheduledBillDate As DateTime) As List(Of RenbeVio.Accounting.Objects.AccountService)
        Dim accountServicesUnmapped As New List(Of RenbeVio.Accounting.Objects.AccountService)
        ' Of the payment-due services, only those with "TowMagic" in the service name and a status
        ' other than Connected are checked below.
        Dim accountServices As List(Of RenbeVio.Accounting.Objects.AccountService) = GetPaymentDueAccountServices(scheduledBillDate)

        Using dbContext As New DAAssistantEntities

            For Each accountService In accountServices

                ' Find in TM LMS User MC Table
                If accountService.Service.ServiceName.Contains("TowMagic") Then

                    If accountService.ServiceStatus <> Enums.ServiceStatus.Connected Then


                        Dim accountServiceMapping = (From userMC In dbContext.DAAUserMC
                                                     Where userMC.AccountServiceId = accountService.Id
                                                     Select userMC.UserMC_ID)

                        ' A service counts as unmapped when no DAAUserMC row holds its Id as
                        ' AccountServiceId.
                        If accountServiceMapping.Count() = 0 Then
                            accountServicesUnmapped.Add(accountService)
                        End If


                    End If
                End If

            Next

        End Using

        Return accountServicesUnmapped

    End Function


    ''' <summary>
    ''' Finds the payment due TM account services that are mapped to TM users and checks whether they can be updated
    ''' </summary>
    Public Shared Function GetUpdatableTMAccountServices(scheduledBillDate As DateTime) As List(Of RenbeVio.Accounting.Objects.AccountService)

        Dim updatableTMAccountServices As New List(Of RenbeVio.Accounting.Objects.AccountService)

        ' These ids are skipped below, so the database loop only sees TowMagic, non-Connected
        ' services that had at least one DAAUserMC row when the unmapped check ran.
        Dim unmappedTmAccountServices As List(Of RenbeVio.Accounting.Objects.AccountService) = GetUnmappedTMAccountServices(scheduledBillDate)

        Dim payingAccountServices As List(Of RenbeVio.Accounting.Objects.AccountService) = GetPaymentDueAccountServices(scheduledBillDate)
        Dim paidUnBilledTmAccountServices As New List(Of RenbeVio.Accounting.Objects.AccountService)

        For Each accountService In payingAccountServices

            If accountService.Service.ServiceName.Contains("TowMagic") Then

                If accountService.ServiceStatus <> Enums.ServiceStatus.Connected Then

                    If Not unmappedTmAccountServices.Find(Function(a) a.Id = accountService.Id) Is Nothing Then
                        Continue For
                    Else
                        paidUnBilledTmAccountServices.Add(accountService)
                    End If

                End If
            End If

        Next

        Using dbContext As New DAAssistantEntities

            For Each accountService In paidUnBilledTmAccountServices

                Dim userMcIds = (From userMC In dbContext.DAAUserMC
                                   Where userMC.AccountServiceId = accountService.Id
                                   Select userMC.User_ID)

                ' The count can only be zero here if the rows seen by the unmapped check no longer
                ' exist. Such a service is then added as updatable.
                If userMcIds.Count = 0 Then
                    updatableTMAccountServices.Add(accountService)

                Else

                    Dim isPaidTMAccountService As Boolean = False

                    For Each userId As Integer In userMcIds.ToList()

                        ' Looks for DAAUserMC rows whose User_ID equals the service's BSCId and
                        ' whose AccountServiceId is empty, meaning user rows not yet linked to any
                        ' account service.
                        Dim unbilledUserIds = (From userMc In dbContext.DAAUserMC
                                               Where Not userMc.AccountServiceId.HasValue AndAlso userMc.User_ID = accountService.BSCId
                                               Select userMc.User_ID)

                        ' The first hit adds the service and leaves the loop, so this loop adds
                        ' the service at most once.
                        If unbilledUserIds.Count > 0 Then
                            updatableTMAccountServices.Add(accountService)
                            isPaidTMAccountService = True
                            Exit For
                        End If

                    Next
                    ' Runs only when the loop found no hit. It adds the service if a row with
                    ' User_ID equal to BSCId and no AccountServiceId exists.
                    If Not isPaidTMAccountService Then
                        Dim userMCMappings = (From userMc In dbContext.DAAUserMC
                                              Where userMc.User_ID = accountService.BSCId AndAlso Not userMc.AccountServiceId.HasValue
                                              Select userMc.UserMC_ID)

                        If userMCMappings.Count > 0 Then
                            updatableTMAccountServices.Add(accountService)
                        End If
                    End If
                End If


            Next

        End Using


        ' The result keeps the order of the payment-due list.
        Return updatableTMAccountServices
    End Function

End Class
