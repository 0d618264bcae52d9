' Keeps three groups of account operations: turning off TowMagic services and the bits 4 and 8 of
' a user's BeaconProds, reading and writing named settings in AccountDictionary, and passing
' accounts and payments to a SagePaymentsController. Prices, the order counter and gateway group
' and schedule ids are all stored as dictionary rows keyed by Name. GetDictionaryItems returns
' Nothing, not an empty list, when no row matches, and callers test for that. Each gateway call
' builds a new controller from GetMerchantId and GetMerchantKey, and ProcessPayment takes a fresh
' order number before it bills.
Imports RenbeVio.Accounting.Objects
Imports RenbeVio.Accounting.DataEntities
Imports RenbeVio.Accounting.Emails
Imports RenbeVio.Accounting.Data

Partial Public Class AccountController

    ''' <summary>
    ''' Deactivates a Towing Management System (TowMagic) account.
    ''' </summary>
    ''' <param name="userId">Identifier for the user account whose TowMagic 
    ''' services need to be deactivated.</param>
    ''' <param name="disableBilling">Should billing be disabled for the 
    ''' account.</param>
    ''' <remarks>Also disables the Tow100Text service.</remarks>
    Public Shared Sub DisableTowMagicAccount(ByVal userId As Integer, _
        ByVal disableBilling As Boolean)

        ' Billing changes are saved in their own context before the BeaconProds update, so a
        ' missing user later still leaves the services cancelled.
        If disableBilling Then
            Using accountDB As New AccountDBEntities
                Dim canceledStatus As AccountServiceStatus = _
                    (From ss As AccountServiceStatus In _
                         accountDB.AccountServiceStatus _
                     Where ss.AccountStatusId = ServiceStatus.Cancelled) _
                    .FirstOrDefault
                ' With no Cancelled status row, the services are left unchanged
                ' and nothing is saved.
                If canceledStatus IsNot Nothing Then

                    ' The name match is a substring test, so every service of this user whose name
                    ' holds "TowMagic" anywhere is moved to Cancelled.
                    Dim services As List(Of AccountServices) = _
                        (From a As AccountServices In accountDB.AccountServices _
                         Where a.BSCId = userId _
                         AndAlso a.Service.Name.Contains("TowMagic")).ToList
                    For Each serviceEntry As AccountServices In services
                        serviceEntry.AccountServiceStatus = canceledStatus
                    Next
                    ' All matched services are saved in one call; with no matches the call has
                    ' nothing to write.
                    accountDB.SaveChanges()
                End If
            End Using
        End If

        'Disable Tow100Text.
        'printDA
        Const printDA As Integer = 4
        'Fax
        Const faxDA As Integer = 8

        ' This part runs whether or not billing was disabled.
        Using sqlAccountDAA As New DAAssistantEntities

            Dim sqlUser As DAAUser = (From u As DAAUser In sqlAccountDAA.DAAUser
                                      Where u.User_id = userId).FirstOrDefault
            If sqlUser IsNot Nothing Then
                ' BeaconProds can be Nothing; then nothing is changed, and Exit Sub still disposes
                ' the context through Using.
                If sqlUser.BeaconProds Is Nothing Then
                    Exit Sub
                Else
                    ' Each bit is toggled off with Xor only after And shows it is set, so a clear
                    ' bit is never turned on. Example: 13 (8+4+1) becomes 9 after this step and 1
                    ' after the next.
                    If (sqlUser.BeaconProds And printDA) = printDA Then
                        sqlUser.BeaconProds = sqlUser.BeaconProds Xor printDA
                    End If
                    If (sqlUser.BeaconProds And faxDA) = faxDA Then
                        sqlUser.BeaconProds = sqlUser.BeaconProds Xor faxDA
                    End If
                End If
                ' Saves even when neither bit was set, which writes nothing.
                sqlAccountDAA.SaveChanges()
            Else
                ' A missing user is an error here.
                Throw New Exception("Could not find a user for Id: " & userId)
            End If

        End Using

    End Sub

    ''' <summary>
    ''' Unlinks the account service from one user and contractor mapping, where all three values
    ''' must match.
    ''' </summary>
    Public Shared Sub ClearContractorIdMapping(userId As Integer, contractorId As String, accountServiceId As Integer)
        Using sqlAccountDaa As New DAAssistantEntities
            Dim userMapping As DAAUserMC = (From uMC As DAAUserMC In sqlAccountDaa.DAAUserMC
                                            Where uMC.User_ID = userId _
                                              AndAlso uMC.Contractor_ID = contractorId _
                                              AndAlso uMC.AccountServiceId = accountServiceId).FirstOrDefault

            ' Only the first match is changed; no match means no change.
            If userMapping IsNot Nothing Then
                userMapping.AccountServiceId = Nothing
                sqlAccountDaa.SaveChanges()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Always adds a new row without checking for an existing Name, so calling it twice with the
    ''' same name leaves two rows.
    ''' </summary>
    Private Shared Sub InsertDictionaryItem(name As String, value As String, description As String)
        Using accountDb As New AccountDBEntities
            Dim entry As New AccountDictionary
            entry.Name = name
            entry.Value = value
            entry.Description = description
            accountDb.AddToAccountDictionary(entry)
            accountDb.SaveChanges()
        End Using
    End Sub

    ''' <summary>
    ''' Updates the row with this Name or creates it if none exists.
    ''' </summary>
    Private Shared Sub UpdateDictionaryItem(name As String, value As String, description As String)
        Using accountDb As New AccountDBEntities

            Dim entries As IQueryable(Of AccountDictionary) = (From dictionary As AccountDictionary In accountDb.AccountDictionary _
                                                               Where dictionary.Name = name _
                                                               Select dictionary)
            ' Count and First each run a query against the database.
            If entries.Count > 0 Then
                ' Only the first row returned is updated when duplicates exist.
                Dim entry As AccountDictionary = entries.First

                ' A Nothing or empty value or description keeps the stored one, so a caller can
                ' change one field alone.
                If Not String.IsNullOrEmpty(value) Then
                    entry.Value = value
                End If

                If Not String.IsNullOrEmpty(description) Then
                    entry.Description = description
                End If

                accountDb.SaveChanges()
            Else
                ' On insert, empty arguments are stored as given.
                InsertDictionaryItem(name, value, description)
            End If

        End Using
    End Sub

    ''' <summary>
    ''' Returns every row with this Name, or Nothing when there are none.
    ''' </summary>
    Private Shared Function GetDictionaryItems(nameKey As String) As List(Of AccountDictionary)
        Using accountDb As New AccountDBEntities


            Dim entries As IQueryable(Of AccountDictionary) = (From dictionary As AccountDictionary In accountDb.AccountDictionary _
                                                               Where dictionary.Name = nameKey _
                                                               Select dictionary)
            If entries.Count > 0 Then
                Return entries.ToList()
            Else
                ' Callers test for Nothing, not for an empty list.
                Return Nothing
            End If
        End Using
    End Function

#Region "Order Number"
    ''' <summary>The key of the PostgreSQL advisory lock that GetOrderNumber holds.</summary>
    Private Const OrderNumberLockKey As Long = 1
    ''' <summary>
    ''' Returns the stored number and stores the next one. A stored "41" returns "41" and leaves 42.
    ''' With no row it returns "1" and stores 2. A non-numeric stored value makes Convert.ToInt32
    ''' throw. Concurrent callers, in this process or another, take turns through a database lock,
    ''' so no two get the same number.
    ''' </summary>
    Private Shared Function GetOrderNumber() As String
        ' Stays 1 when no OrderNumber row exists yet.
        Dim intOrderNumber As Integer = 1

        ' The lock is held until lockDb's transaction ends at End Using.
        Using lockDb As New AccountDBEntities, orderLock = lockDb.Database.BeginTransaction()
            ' The key is passed as a parameter. This call blocks until no other transaction holds
            ' the same key.
            lockDb.Database.ExecuteSqlRaw("SELECT pg_advisory_xact_lock({0})", OrderNumberLockKey)

            ' The read and the write below use their own contexts, not lockDb; the lock still
            ' orders callers because every caller takes it before reading.
            Dim orderNumbers As List(Of AccountDictionary) = GetDictionaryItems("OrderNumber")
            If orderNumbers IsNot Nothing Then
                intOrderNumber = Convert.ToInt32(orderNumbers.First.Value)
            End If

            ' The Integer is converted to a String implicitly. Leaving Using without Commit rolls
            ' lockDb's transaction back, which still releases the lock.
            UpdateDictionaryItem("OrderNumber", intOrderNumber + 1, "The current order number.")
        End Using

        Return intOrderNumber.ToString
    End Function
#End Region

    ''' <summary>
    ''' Returns 0 when no FaxPrice row exists; a stored value that isn't a number makes
    ''' Convert.ToDecimal throw. The value is parsed with the current culture.
    ''' </summary>
    Public Shared Function GetFaxPrice() As Decimal
        Dim dictionaryEntries As List(Of AccountDictionary) = GetDictionaryItems("FaxPrice")
        If dictionaryEntries IsNot Nothing Then
            Return Convert.ToDecimal(dictionaryEntries.First.Value)
        End If

        Return 0
    End Function

    ''' <summary>
    ''' The Decimal is converted to the String parameter implicitly, so its text form follows the
    ''' current culture.
    ''' </summary>
    Public Shared Sub SetFaxPrice(ByVal faxPrice As Decimal)

        Dim dictionaryItem As List(Of AccountDictionary) = GetDictionaryItems("FaxPrice")
        ' UpdateDictionaryItem would also insert when the row is missing; this test avoids its
        ' extra lookup.
        If dictionaryItem Is Nothing Then
            InsertDictionaryItem("FaxPrice", faxPrice, "The per fax rate")
        Else
            UpdateDictionaryItem("FaxPrice", faxPrice, "The per fax rate")
        End If
    End Sub

    ''' <summary>
    ''' Like GetFaxPrice: 0 when no row exists, an exception when the value isn't a number.
    ''' </summary>
    Public Shared Function GetDAProCallPrice() As Decimal
        Dim dictionaryEntries As List(Of AccountDictionary) = GetDictionaryItems("DAProCallPrice")
        If dictionaryEntries IsNot Nothing Then
            Return Convert.ToDecimal(dictionaryEntries.First.Value)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Stores the rate as text under DAProCallPrice, inserting or updating as for FaxPrice.
    ''' </summary>
    Public Shared Sub SetDAProCallPrice(ByVal daProCallPrice As Decimal)

        Dim dictionaryItem As List(Of AccountDictionary) = GetDictionaryItems("DAProCallPrice")
        If dictionaryItem Is Nothing Then
            InsertDictionaryItem("DAProCallPrice", daProCallPrice, "The per call rate")
        Else
            UpdateDictionaryItem("DAProCallPrice", daProCallPrice, "The per call rate")
        End If
    End Sub

    ''' <summary>
    ''' Like GetFaxPrice, for the DACustomerPhoneLocatePrice row.
    ''' </summary>
    Public Shared Function GetDACustomerPhoneLocatePrice() As Decimal
        Dim dictionaryEntries As List(Of AccountDictionary) = GetDictionaryItems("DACustomerPhoneLocatePrice")
        If dictionaryEntries IsNot Nothing Then
            Return Convert.ToDecimal(dictionaryEntries.First.Value)

        End If
        Return 0
    End Function

    ''' <summary>
    ''' Stores the rate as text, inserting or updating as for FaxPrice.
    ''' </summary>
    Public Shared Sub SetDACustomerPhoneLocatePrice(ByVal daCustomerPhoneLocatePrice As Decimal)

        Dim dictionaryItem As List(Of AccountDictionary) = GetDictionaryItems("DACustomerPhoneLocatePrice")
        If dictionaryItem Is Nothing Then
            InsertDictionaryItem("DACustomerPhoneLocatePrice", daCustomerPhoneLocatePrice, "The per customer phone locate rate")
        Else
            UpdateDictionaryItem("DACustomerPhoneLocatePrice", daCustomerPhoneLocatePrice, "The per customer phone locate rate")
        End If
    End Sub

    ''' <summary>
    ''' Hands the account to the gateway controller unchanged.
    ''' </summary>
    Public Shared Sub CreateGatewayCustomer(ByRef account As Account)
        Dim gateway As New SagePaymentsController(GetMerchantId, GetMerchantKey)
        gateway.CreateGatewayCustomer(account)
    End Sub

    Public Shared Sub SetPaymentMethod(ByRef account As Account, ByVal paymentMethod As PaymentMethod)
        Dim gateway As New SagePaymentsController(GetMerchantId, GetMerchantKey)

        ' Non-check payment methods pass empty schedule and originator ids.
        Dim gatewaySchedule As String = ""
        Dim originatorId As String = ""
        ' For a virtual check the ids come from the dictionary; a missing row leaves that id as
        ' "".
        If paymentMethod.PaymentMethodType = PaymentMethodType.VirtualCheck Then
            Dim dictionaryEntries As List(Of AccountDictionary) = GetDictionaryItems("GatewayScheduleId")
            If dictionaryEntries IsNot Nothing Then
                If dictionaryEntries.Count > 0 Then
                    ' The schedule id is the one CreateGatewayGroup stored; the first row returned
                    ' is used.
                    gatewaySchedule = dictionaryEntries.First.Value
                End If
            End If

            dictionaryEntries = GetDictionaryItems("OriginatorId")
            If dictionaryEntries IsNot Nothing Then
                If dictionaryEntries.Count > 0 Then
                    originatorId = dictionaryEntries.First.Value
                End If
            End If
        End If

        ' Uses the account's gateway customer and group ids, so the customer should already exist
        ' at the gateway.
        gateway.CreateGatewayPayer(account.GatewayCustomerId, paymentMethod, account.GateWayGroupId, gatewaySchedule, originatorId)
    End Sub

    Public Shared Sub UpdatePaymentMethod(ByRef account As Account, ByVal accountService As AccountService)
        ' Goes on only when the credit card or the virtual check is new or changed. Example: card
        ' Nothing, check IsNew, so the gateway is called. PaymentMethod must not be Nothing.
        If accountService.PaymentMethod.CreditCard Is Nothing OrElse _
            (Not accountService.PaymentMethod.CreditCard.IsDirty AndAlso Not accountService.PaymentMethod.CreditCard.IsNew) Then
            If accountService.PaymentMethod.VirtualCheck Is Nothing OrElse _
                (Not accountService.PaymentMethod.VirtualCheck.IsDirty AndAlso Not accountService.PaymentMethod.VirtualCheck.IsNew) Then
                Exit Sub
            End If
        End If

        Dim gateway As New SagePaymentsController(GetMerchantId, GetMerchantKey)

        gateway.UpdateGatewayPayer(accountService)
    End Sub

    ''' <summary>
    ''' The order number is taken and written to the ByRef argument before billing, so the caller
    ''' has it even if billing throws, and that number is used up. The amount goes to the gateway as
    ''' text from Decimal.ToString, and the gateway result is returned.
    ''' </summary>
    Public Shared Function ProcessPayment(ByRef account As Account, ByRef paymentMethod As PaymentMethod, ByVal chargeAmount As Decimal, ByRef orderNumber As String) As String
        orderNumber = GetOrderNumber()
        Dim gateway As New SagePaymentsController(GetMerchantId, GetMerchantKey)
        Return gateway.BillGatewayPayer(account.GatewayCustomerId, paymentMethod, chargeAmount.ToString, orderNumber)
    End Function

    ''' <summary>
    ''' Creates a gateway group and a schedule with the same description and stores both ids with
    ''' InsertDictionaryItem. Each call adds new rows, and readers such as SetPaymentMethod use the
    ''' first row returned.
    ''' </summary>
    Public Shared Function CreateGatewayGroup(description As String) As Integer
        Dim gateway As New SagePaymentsController(GetMerchantId, GetMerchantKey)
        Dim groupId As Integer = gateway.CreateRecurringGroup(description)
        InsertDictionaryItem("GatewayGroupId", groupId, description)

        Dim scheduleId As Integer = gateway.CreateGatewaySchedule(description)
        InsertDictionaryItem("GatewayScheduleId", scheduleId, description)

        Return groupId

    End Function

End Class
