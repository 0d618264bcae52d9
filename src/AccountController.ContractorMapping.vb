Imports RenbeVio.Accounting.DataEntities
Partial Public Class AccountController

    Public Shared Sub MapMultipleUseContractorIds()

        Using baDTO As New DAAssistantEntities
            Dim userIds As List(Of DAAUserMC) = (From u In baDTO.DAAUserMC
                                                 Where u.AccountServiceId Is Nothing).ToList
            For Each uId In userIds

                Dim _conId = uId.Contractor_ID.Trim
                Dim _mId = uId.BSMC_ID

                ' Get Account Service
                Dim acc = From userMCs In baDTO.DAAUserMC
                          Where userMCs.Contractor_ID = _conId AndAlso userMCs.BSMC_ID = _mId AndAlso userMCs.AccountServiceId IsNot Nothing AndAlso userMCs.MCEnabled
                          Select userMCs.AccountServiceId
                ' Only exactly one enabled, linked match sets the service. No match or several
                ' matches leave it unset, even if they share the same service.
                If acc.Count = 1 Then
                    uId.AccountServiceId = acc.First.Value
                End If

            Next
            ' One save after the loop, so all links found here commit together.
            baDTO.SaveChanges()
        End Using

    End Sub

    Public Shared Sub PerformContractorUpdate(userId As Integer, accountServiceId As Integer)

        Using baDTO As New DAAssistantEntities

            ' Get contractors that match the user
            Dim users = From userMc In baDTO.DAAUserMC Where userMc.User_ID = userId AndAlso userMc.AccountServiceId Is Nothing Select userMc
            If users.Count > 0 Then

                For Each u In users.ToList
                    Dim _conId = u.Contractor_ID.Trim
                    Dim _mId = u.BSMC_ID

                    ' Get Account Service
                    Dim acc = From dumc In baDTO.DAAUserMC
                              Where dumc.Contractor_ID = _conId AndAlso dumc.BSMC_ID = _mId AndAlso dumc.User_ID <> userId
                              Select dumc

                    ' Update
                    If acc.Count = 0 Then
                        ' No other user holds this contractor and BSMC pair, so the given service
                        ' is taken.
                        u.AccountServiceId = accountServiceId
                        baDTO.SaveChanges()
                    Else
                        ' Links only when another user's record already uses the given service.
                        ' Records without a service are skipped.
                        For Each newU In acc.ToList
                            Dim accServId = newU.AccountServiceId
                            If accServId IsNot Nothing Then
                                If newU.AccountServiceId = accountServiceId Then
                                    u.AccountServiceId = accountServiceId
                                    baDTO.SaveChanges()
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End Using

    End Sub

End Class
