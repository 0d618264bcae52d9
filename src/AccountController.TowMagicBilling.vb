' Links a contractor's motor-club record to a billing account service, and enables TowMagic
' products for a user. MapNewContractorToBilling queries DAAUserMC rows within one context. If
' another user already holds the same contractor and motor club, it emails a conflict notice.
' Otherwise it copies the user's single existing AccountServiceId onto the matching rows and calls
' PerformContractorUpdate, or sends an email when the user has zero or several services.
' EnableTowMagicAccount ORs a product code into the user's BeaconProds flags, then can mark the
' user's TowMagic services Active in a separate accounting context.
Imports BeaconException
Imports System.Collections.Generic

Imports RenbeVio.Accounting.DataEntities
Imports RenbeVio.Accounting.Objects
Imports RenbeVio.Accounting.Data
Imports RenbeVio.Accounting.Emails


Imports Microsoft
Partial Public Class AccountController

    Public Shared Sub MapNewContractorToBilling(ByVal contractor As Contractor)
        Using entity As New DAAssistantEntities
            ' These are rows for the same contractor and motor club owned by a different user; any
            ' such row skips straight to the in-use email at the end.
            Dim tmUsersMC = (From userMC In entity.DAAUserMC Where (userMC.Contractor_ID = contractor.ContractorId AndAlso userMC.BSMC_ID = contractor.MotorClub) AndAlso userMC.User_ID <> contractor.UserId Select userMC)
            If tmUsersMC.Count() = 0 Then

                ' Distinct non-null service ids across all of this user's rows, whatever the
                ' contractor; zero sends the unbilled email, one is applied, and more sends the
                ' list.
                Dim accountServiceIds = (From userMC In entity.DAAUserMC Where userMC.AccountServiceId.HasValue AndAlso userMC.User_ID = contractor.UserId Select userMC.AccountServiceId).Distinct()

                If accountServiceIds.Count() = 0 Then
                    EmailManager.SendEmail(New TowMagicUnbilledContractor(contractor))
                    Return
                End If

                If accountServiceIds.Count() = 1 Then
                    Dim accountServiceId As Integer = accountServiceIds.First().Value
                    Dim sameUsers = (From userMc In entity.DAAUserMC Where userMc.User_ID = contractor.UserId AndAlso userMc.Contractor_ID = contractor.ContractorId AndAlso userMc.BSMC_ID = contractor.MotorClub Select userMc)

                    ' A single matching row receives the id even if it already had one.
                    If sameUsers.Count() = 1 Then
                        Dim matchedUser As DAAUserMC = sameUsers.First()
                        matchedUser.AccountServiceId = accountServiceId
                        entity.SaveChanges()
                        PerformContractorUpdate(matchedUser.User_ID, accountServiceId)
                        Return
                    End If

                    ' With several matching rows, only those lacking an id are filled, and each
                    ' one is saved before its update call.
                    If sameUsers.Count() > 1 Then
                        For Each sameUser As DAAUserMC In sameUsers.ToList()
                            If Not sameUser.AccountServiceId.HasValue Then
                                sameUser.AccountServiceId = accountServiceId
                                entity.SaveChanges()
                                PerformContractorUpdate(sameUser.User_ID, accountServiceId)
                            End If
                        Next
                        Return
                    End If

                    ' When no row matches the user, contractor and motor club, the method ends
                    ' with no change and no email.
                    Return
                End If

                EmailManager.SendEmail(New TowMagicMultipleServices(contractor, accountServiceIds.ToList()))

                Return
            End If

            Dim sameContractors As List(Of Contractor) = New List(Of Contractor)()
            For Each userMC In tmUsersMC
                Dim subContractor As Contractor = New Contractor()
                subContractor.UserId = userMC.User_ID
                subContractor.ContractorId = userMC.Contractor_ID
                subContractor.MotorClub = userMC.BSMC_ID
                If userMC.AccountServiceId IsNot Nothing Then
                    subContractor.AccountServiceId = userMC.AccountServiceId.Value
                End If
                sameContractors.Add(subContractor)
            Next

            EmailManager.SendEmail(New TowMagicContractorInUse(contractor, sameContractors))
        End Using
    End Sub

    Public Shared Sub EnableTowMagicAccount(ByVal userId As Integer, ByVal productCode As Integer, ByVal enableBilling As Boolean)
        Using entity As New DAAssistantEntities()
            Dim user As DAAUser = (From u In entity.DAAUser Where u.User_id = userId).FirstOrDefault()
            If user IsNot Nothing Then
                If user.BeaconProds IsNot Nothing Then
                    ' The bitwise OR adds the product bits without clearing others, e.g. 5 Or 2
                    ' gives 7; applying the same code again leaves the value unchanged.
                    user.BeaconProds = user.BeaconProds.Value Or productCode
                Else
                    user.BeaconProds = productCode
                End If
                entity.SaveChanges()
            Else
                ' Throwing here means billing is never touched for an unknown user, since the
                ' enableBilling block comes after.
                Throw New Exception("Could not find a user for Id: " & userId)
            End If
        End Using

        If enableBilling Then
            Using accountEntity As New AccountDBEntities()
                Dim activeStatus As AccountServiceStatus = (From ss In accountEntity.AccountServiceStatus Where ss.AccountStatusId = ServiceStatus.Active).FirstOrDefault()
                ' Without an Active status row, services are left unchanged.
                If activeStatus IsNot Nothing Then
                    ' Services are matched on BSCId equal to the user id and a service name
                    ' containing "TowMagic".
                    For Each accountService In (From a In accountEntity.AccountServices Where a.BSCId = userId AndAlso a.Service.Name.Contains("TowMagic")).ToList()
                        accountService.AccountServiceStatus = activeStatus
                    Next
                    ' A single save commits every status change made in the loop.
                    accountEntity.SaveChanges()
                End If
            End Using
        End If

    End Sub

End Class
