' Links rows in DAAUserMC that have no account service to one, matching rows by contractor id and
' motor-club id. MapMultipleUseContractorIds copies the service from the single enabled, linked
' row sharing a row's pair and saves once at the end. PerformContractorUpdate gives one user's
' unlinked rows a supplied service, either when no other user shares the pair or when another
' user's row already carries that service.
Imports RenbeVio.Accounting.DataEntities
Partial Public Class AccountController

    Public Shared Sub MapMultipleUseContractorIds()

        Using db As New DAAssistantEntities
            Dim unlinkedRows As List(Of DAAUserMC) = (From u In db.DAAUserMC
                                                      Where u.AccountServiceId Is Nothing).ToList
            For Each unlinkedRow In unlinkedRows

                Dim contractorId = unlinkedRow.Contractor_ID.Trim
                Dim motorClubId = unlinkedRow.BSMC_ID

                ' Get Account Service
                Dim linkedServiceIds = From userMCs In db.DAAUserMC
                                       Where userMCs.Contractor_ID = contractorId AndAlso userMCs.BSMC_ID = motorClubId AndAlso userMCs.AccountServiceId IsNot Nothing AndAlso userMCs.MCEnabled
                                       Select userMCs.AccountServiceId
                ' The count is of rows, not distinct ids, so two enabled rows carrying the same
                ' service still leave this row unlinked, as do zero rows.
                If linkedServiceIds.Count = 1 Then
                    unlinkedRow.AccountServiceId = linkedServiceIds.First.Value
                End If

            Next
            ' Assignments made in the loop stay pending until here, so the loop's database queries
            ' never see rows linked earlier in the same run.
            db.SaveChanges()
        End Using

    End Sub

    Public Shared Sub PerformContractorUpdate(userId As Integer, accountServiceId As Integer)

        Using db As New DAAssistantEntities

            ' Get contractors that match the user
            Dim users = From userMc In db.DAAUserMC Where userMc.User_ID = userId AndAlso userMc.AccountServiceId Is Nothing Select userMc
            If users.Count > 0 Then

                For Each u In users.ToList
                    Dim contractorId = u.Contractor_ID.Trim
                    Dim motorClubId = u.BSMC_ID

                    ' Get Account Service
                    Dim otherUserRows = From dumc In db.DAAUserMC
                                        Where dumc.Contractor_ID = contractorId AndAlso dumc.BSMC_ID = motorClubId AndAlso dumc.User_ID <> userId
                                        Select dumc

                    ' Update
                    If otherUserRows.Count = 0 Then
                        u.AccountServiceId = accountServiceId
                        db.SaveChanges()
                    Else
                        ' Other rows with a null or different service leave u unlinked; each
                        ' matching row assigns and saves again.
                        For Each otherUserRow In otherUserRows.ToList
                            Dim accServId = otherUserRow.AccountServiceId
                            If accServId IsNot Nothing Then
                                If otherUserRow.AccountServiceId = accountServiceId Then
                                    u.AccountServiceId = accountServiceId
                                    db.SaveChanges()
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End Using

    End Sub

End Class
