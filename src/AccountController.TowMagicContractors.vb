' Reads and updates DAAUserMC rows, matching a contractor by ContractorId plus MotorClub against
' BSMC_ID. The update copies the contractor's AccountServiceId onto every matching row, the count
' and existence checks use the same match, and the list functions return rows whose
' AccountServiceId is Nothing. Each method opens and disposes its own context, so calls share no
' state and need no order.
Imports System.Net.Mail
Imports RenbeVio.Accounting.DataEntities
Imports BeaconException
Imports nsoftware.IBizQB

Partial Public Class AccountController

#Region "Tow Magic"

    Public Shared Sub UpdateTowMagicContractor(contractor As Objects.Contractor)
        Using db As New DAAssistantEntities
            ' ToList loads the matches before the loop, and with no match SaveChanges has nothing
            ' to write.
            For Each userMC In (From mc In db.DAAUserMC
                       Where mc.Contractor_ID = contractor.ContractorId _
                       And mc.BSMC_ID = contractor.MotorClub).ToList()

                userMC.AccountServiceId = contractor.AccountServiceId

            Next

            ' A single SaveChanges after the loop writes all changed rows together.
            db.SaveChanges()
        End Using
    End Sub

    Public Shared Function GetTowMagicContractorCount(contractor As Objects.Contractor) As Int32
        Using db As New DAAssistantEntities
            Dim count = (From userMC In db.DAAUserMC
                        Where userMC.Contractor_ID = contractor.ContractorId _
                        And userMC.BSMC_ID = contractor.MotorClub).Count()

            Return count
        End Using
    End Function

    Public Shared Function DoesContractorExist(contractor As Objects.Contractor) As Boolean
        Using db As New DAAssistantEntities
            Dim contractors = (From userMC In db.DAAUserMC
                        Where userMC.Contractor_ID = contractor.ContractorId _
                        And userMC.BSMC_ID = contractor.MotorClub).ToList()

            If contractors.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Using
    End Function

    ''' <summary>
    ''' With no declared return type, callers get an Object holding a list of anonymous items, where
    ''' value carries Contractor_ID.
    ''' </summary>
    Public Shared Function GetUnassignedContractorIds()
        Using db As New DAAssistantEntities
            ' ToList runs the query before End Using disposes the context.
            Dim ids = (From userMC In db.DAAUserMC
                      Where userMC.AccountServiceId Is Nothing
                      Order By userMC.User_ID Descending _
                      Select New With {.value = userMC.Contractor_ID, .BSMC_ID = userMC.BSMC_ID, .User_ID = userMC.User_ID, .Name = userMC.DivName}).ToList()

            Return ids
        End Using
    End Function

    Public Shared Function GetUnassignedContractorIdsByUserId(userId As Int32)
        Using db As New DAAssistantEntities
            Dim ids = (From userMC In db.DAAUserMC
                      Where userMC.AccountServiceId Is Nothing And userMC.User_ID = userId
                      Order By userMC.User_ID Descending _
                      Select New With {.value = userMC.Contractor_ID, .BSMC_ID = userMC.BSMC_ID, .User_ID = userMC.User_ID, .Name = userMC.DivName}).ToList()

            Return ids
        End Using
    End Function

#End Region

End Class
