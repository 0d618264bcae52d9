''' <summary>
''' Wraps the Sage Payments recurring-billing service and passes the merchant id and key from the
''' constructor on every call. Each method creates a RECURRING wrapper, calls one operation, and
''' reads the first row of the first table in the returned DataSet. The expected order is to create
''' a gateway customer, whose id is stored on the account, then a payer for that customer, whose id
''' is stored on the payment method. Billing, updates and card lookups then take those ids. Payer
''' creation, billing and failed updates raise exceptions, while group and schedule creation return
''' 0 when no row comes back.
''' </summary>
Public Class SagePaymentsController

    ''' <summary>
    ''' Merchant credentials sent as the first two arguments of every gateway call.
    ''' </summary>
    Private _merchantId As String
    Private _merchantKey As String

    Public Sub New(merchantId As String, merchantKey As String)
        _merchantId = merchantId
        _merchantKey = merchantKey
    End Sub

    ''' <summary>
    ''' Returns the new group's GROUP_ID converted with CInt, or 0 when the response has no table or
    ''' no row.
    ''' </summary>
    Public Function CreateRecurringGroup(description As String) As Integer
        Dim rWrapper As New sagepayments.recurring.RECURRING
        Dim ds As DataSet = rWrapper.CREATE_RECURRING_GROUP(_merchantId, _merchantKey, description)
        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then Return CInt(ds.Tables(0).Rows(0)("GROUP_ID"))

        Return 0
    End Function

    ''' <summary>
    ''' Registers the account's company contact and address as a gateway customer and writes the
    ''' returned CUSTOMER_ID onto the account passed ByRef. When no row comes back, the account
    ''' keeps its previous id and nothing is thrown.
    ''' </summary>
    Public Sub CreateGatewayCustomer(ByRef account As Objects.Account)
        Dim contact As Objects.Contact = account.CompanyContact
        Dim address As Objects.Address = account.CompanyAddress

        Dim rWrapper As New sagepayments.recurring.RECURRING
        ' The company address is sent twice, the second time beside a name built from first and
        ' last name. Line2 is appended after a space only when present, so "1 Main St" with "Suite
        ' 4" becomes "1 Main St Suite 4". A null or empty fax or email is sent as String.Empty.
        Dim ds As DataSet = rWrapper.CREATE_RECURRING_CUSTOMER(_merchantId, _merchantKey, 1, contact.FirstName, contact.LastName,
                                                               If(String.IsNullOrEmpty(address.Line2), address.Line1, String.Format("{0} {1}", address.Line1, address.Line2)), address.City, address.State, address.ZipCode, address.Country,
                                                               contact.PrimaryPhone, If(String.IsNullOrEmpty(contact.FaxNumber), String.Empty, contact.FaxNumber), If(String.IsNullOrEmpty(contact.EmailAddress), String.Empty, contact.EmailAddress),
                                                               String.Format("{0} {1}", contact.FirstName, contact.LastName), If(String.IsNullOrEmpty(address.Line2), address.Line1, String.Format("{0} {1}", address.Line1, address.Line2)), address.City, address.State,
                                                               address.ZipCode, address.Country, 0, String.Empty, String.Empty)
        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then _
            account.GatewayCustomerId = CInt(ds.Tables(0).Rows(0)("CUSTOMER_ID"))
    End Sub

    ''' <summary>
    ''' Returns the SCHEDULE_ID cell of the first row as it comes back, or 0 when the response has
    ''' no table or no row.
    ''' </summary>
    Public Function CreateGatewaySchedule(description As String)
        Dim rWrapper As New sagepayments.recurring.RECURRING
        ' 1 per month
        Dim ds As DataSet = rWrapper.CREATE_RECURRING_MONTHLY_SCHEDULE(_merchantId, _merchantKey, description, 1, 1, 0, 0)
        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then Return ds.Tables(0).Rows(0)("SCHEDULE_ID")
        Return 0
    End Function

    ''' <summary>
    ''' Creates a payer under an existing gateway customer and stores the returned PAYER_ID on the
    ''' payment method. The operation is chosen by payment method type: EFT uses the check call, and
    ''' every other type is treated as a card. groupId and scheduleId go through CInt only on the
    ''' EFT path, so they must hold numbers there; the card call ignores them, as it does
    ''' originatorId.
    ''' </summary>
    Public Sub CreateGatewayPayer(gatewayCustomerId As Integer, ByRef paymentMethod As Objects.PaymentMethod, ByRef groupId As String, Optional scheduleId As String = "", Optional originatorId As String = "")
        Dim contact As Objects.Contact = paymentMethod.BillingContact
        Dim address As Objects.Address = paymentMethod.BillingAddress
        Dim rWrapper As New sagepayments.recurring.RECURRING
        Dim ds As DataSet = Nothing
        If paymentMethod.PaymentMethodType = Objects.PaymentMethodType.EFT Then
            ' The EFT call creates the payer together with a transaction in one request, using the
            ' group, schedule and originator. Here the address lines are always joined with a
            ' space, unlike the conditional joins in the update methods.
            ds = rWrapper.CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTION(_merchantId, _merchantKey, 1, gatewayCustomerId,
                                                                              contact.FirstName, contact.LastName, address.Line1 + " " + address.Line2, address.City, address.State,
                                                                              address.ZipCode, address.Country,
                                                                              contact.EmailAddress, contact.FirstName + " " + contact.LastName,
                                                                              address.Line1 + " " + address.Line2, address.City, address.State,
                                                                              address.ZipCode, address.Country,
                                                                              paymentMethod.VirtualCheck.RoutingNumber, paymentMethod.VirtualCheck.AccountNumber,
                                                                              paymentMethod.VirtualCheck.AccountType,
                                                                              CInt(groupId), CInt(scheduleId), 0, "01", 0, 0, "",
                                                                              originatorId, "CCD", DateTime.Now.ToString("MM/dd/yyy"))
            ' Clears the account number on the caller's payment method, passed ByRef. This happens
            ' before the response is checked, so the number is cleared even when the exception
            ' below is thrown.
            paymentMethod.VirtualCheck.AccountNumber = String.Empty
        Else
            ds = rWrapper.CREATE_RECURRING_BANKCARD_PAYER(_merchantId, _merchantKey, gatewayCustomerId, contact.FirstName, contact.LastName,
                                                          address.Line1 + " " + address.Line2, address.City, address.State,
                                                          address.ZipCode, address.Country,
                                                          contact.EmailAddress, contact.FirstName + " " + contact.LastName,
                                                          address.Line1 + " " + address.Line2, address.City, address.State,
                                                          address.ZipCode, address.Country,
                                                          paymentMethod.CreditCard.CardNumber, paymentMethod.CreditCard.GetTwoDigitMonth(), paymentMethod.CreditCard.GetTwoDigitYear())
            ' Clears the card number in the same way, whether or not the payer was created.
            paymentMethod.CreditCard.CardNumber = String.Empty
        End If

        ' An empty response is the only failure detected here, and it is raised with a user-facing
        ' message.
        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            paymentMethod.GatewayPayerId = CInt(ds.Tables(0).Rows(0)("PAYER_ID"))
        Else
            Throw New Exception("Unable to add payment information, Please try again later")
        End If
    End Sub

    ''' <summary>
    ''' Sends updated billing details for the payer identified by GatewayPayerId. For EFT, an empty
    ''' account number returns early. For other types, an empty card number reaches the Else branch
    ''' and exits. In both cases the gateway is not called.
    ''' </summary>
    Public Sub UpdateGatewayPayer(ByRef paymentMethod As Objects.PaymentMethod)
        Dim contact As Objects.Contact = paymentMethod.BillingContact
        Dim address As Objects.Address = paymentMethod.BillingAddress

        Dim rWrapper As New sagepayments.recurring.RECURRING
        Dim ds As DataSet = Nothing

        If paymentMethod.PaymentMethodType = Objects.PaymentMethodType.EFT Then
            If String.IsNullOrEmpty(paymentMethod.VirtualCheck.AccountNumber) Then Return
            ' An account number containing an asterisk also returns with no gateway call, so
            ' changed contact and address details are not sent either.
            If paymentMethod.VirtualCheck.AccountNumber.Contains("*") Then
                Return
            End If
            ds = rWrapper.UPDATE_RECURRING_VIRTUALCHECK_PAYER(_merchantId, _merchantKey, paymentMethod.GatewayPayerId,
                                                               contact.FirstName, contact.LastName,
                                                               If(String.IsNullOrEmpty(address.Line2), address.Line1, String.Format("{0} {1}", address.Line1, address.Line2)),
                                                               address.City, address.State, address.ZipCode, address.Country, contact.EmailAddress,
                                                               String.Format("{0} {1}", contact.FirstName, contact.LastName),
                                                               If(String.IsNullOrEmpty(address.Line2), address.Line1, String.Format("{0} {1}", address.Line1, address.Line2)),
                                                               address.City, address.State, address.ZipCode, address.Country,
                                                               paymentMethod.VirtualCheck.AccountType, paymentMethod.VirtualCheck.RoutingNumber,
                                                               paymentMethod.VirtualCheck.AccountNumber)
        ElseIf Not String.IsNullOrEmpty(paymentMethod.CreditCard.CardNumber) Then
            ' The same asterisk rule applies to card numbers.
            If paymentMethod.CreditCard.CardNumber.Contains("*") Then
                Return
            End If
            ds = rWrapper.UPDATE_RECURRING_BANKCARD_PAYER(_merchantId, _merchantKey, paymentMethod.GatewayPayerId,
                                                          contact.FirstName, contact.LastName,
                                                          If(String.IsNullOrEmpty(address.Line2), address.Line1, String.Format("{0} {1}", address.Line1, address.Line2)),
                                                          address.City, address.State, address.ZipCode, address.Country, contact.EmailAddress,
                                                          String.Format("{0} {1}", contact.FirstName, contact.LastName),
                                                          If(String.IsNullOrEmpty(address.Line2), address.Line1, String.Format("{0} {1}", address.Line1, address.Line2)),
                                                          address.City, address.State, address.ZipCode, address.Country,
                                                          paymentMethod.CreditCard.CardNumber, paymentMethod.CreditCard.GetTwoDigitMonth(), paymentMethod.CreditCard.GetTwoDigitYear())
        Else
            Exit Sub
        End If

        ' Only a first row whose SUCCESS value trims to "0" counts as failure; an empty response
        ' or any other value returns normally.
        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 AndAlso ds.Tables(0).Rows(0)("SUCCESS").ToString().Trim = "0" Then
            Throw New Exception("Update Failed: Please try again later.")
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as the PaymentMethod overload, reading the payment method from the
    ''' account service, but fails with the shorter "Update Failed" message.
    ''' </summary>
    Public Sub UpdateGatewayPayer(ByRef accountService As Objects.AccountService)
        Dim contact As Objects.Contact = accountService.PaymentMethod.BillingContact
        Dim address As Objects.Address = accountService.PaymentMethod.BillingAddress

        Dim rWrapper As New sagepayments.recurring.RECURRING
        Dim ds As DataSet = Nothing

        If accountService.PaymentMethod.PaymentMethodType = Objects.PaymentMethodType.EFT Then
            If String.IsNullOrEmpty(accountService.PaymentMethod.VirtualCheck.AccountNumber) Then Return
            If accountService.PaymentMethod.VirtualCheck.AccountNumber.Contains("*") Then
                Return
            End If
            ds = rWrapper.UPDATE_RECURRING_VIRTUALCHECK_PAYER(_merchantId, _merchantKey, accountService.PaymentMethod.GatewayPayerId,
                                                               contact.FirstName, contact.LastName,
                                                               If(String.IsNullOrEmpty(address.Line2), address.Line1, String.Format("{0} {1}", address.Line1, address.Line2)),
                                                               address.City, address.State, address.ZipCode, address.Country, contact.EmailAddress,
                                                               String.Format("{0} {1}", contact.FirstName, contact.LastName),
                                                               If(String.IsNullOrEmpty(address.Line2), address.Line1, String.Format("{0} {1}", address.Line1, address.Line2)),
                                                               address.City, address.State, address.ZipCode, address.Country,
                                                               accountService.PaymentMethod.VirtualCheck.AccountType, accountService.PaymentMethod.VirtualCheck.RoutingNumber,
                                                               accountService.PaymentMethod.VirtualCheck.AccountNumber)
        ElseIf Not String.IsNullOrEmpty(accountService.PaymentMethod.CreditCard.CardNumber) Then
            ' A card number containing an asterisk returns early, exactly as in the other
            ' overload.
            If accountService.PaymentMethod.CreditCard.CardNumber.Contains("*") Then
                Return
            End If
            ds = rWrapper.UPDATE_RECURRING_BANKCARD_PAYER(_merchantId, _merchantKey, accountService.PaymentMethod.GatewayPayerId,
                                                          contact.FirstName, contact.LastName,
                                                          If(String.IsNullOrEmpty(address.Line2), address.Line1, String.Format("{0} {1}", address.Line1, address.Line2)),
                                                          address.City, address.State, address.ZipCode, address.Country, contact.EmailAddress,
                                                          String.Format("{0} {1}", contact.FirstName, contact.LastName),
                                                          If(String.IsNullOrEmpty(address.Line2), address.Line1, String.Format("{0} {1}", address.Line1, address.Line2)),
                                                          address.City, address.State, address.ZipCode, address.Country,
                                                          accountService.PaymentMethod.CreditCard.CardNumber, accountService.PaymentMethod.CreditCard.GetTwoDigitMonth(), accountService.PaymentMethod.CreditCard.GetTwoDigitYear())
        Else
            Exit Sub
        End If

        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 AndAlso ds.Tables(0).Rows(0)("SUCCESS").ToString().Trim = "0" Then
            Throw New Exception("Update Failed")
        End If
    End Sub

    ''' <summary>
    ''' Charges a stored payer with chargeTotal passed through as a string, together with the order
    ''' number. EFT uses the check sale and every other type uses the card sale, and both send the
    ''' two "0.00" arguments unchanged. Returns the gateway MESSAGE on approval.
    ''' </summary>
    Public Function BillGatewayPayer(gatewayCustomerId As Integer, paymentMethod As Objects.PaymentMethod, chargeTotal As String, orderNumber As String) As String
        Dim rWrapper As New sagepayments.recurring.RECURRING
        Dim ds As DataSet = Nothing
        If paymentMethod.PaymentMethodType = Objects.PaymentMethodType.EFT Then
            ds = rWrapper.PAYER_VIRTUALCHECK_SALE(_merchantId, _merchantKey, gatewayCustomerId, paymentMethod.GatewayPayerId, chargeTotal, "0.00", "0.00", orderNumber)
        Else
            ds = rWrapper.PAYER_BANKCARD_SALE(_merchantId, _merchantKey, gatewayCustomerId, paymentMethod.GatewayPayerId, chargeTotal, "0.00", "0.00", orderNumber)
        End If

        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            Dim approved As String = CStr(ds.Tables(0).Rows(0)("APPROVAL_INDICATOR"))
            Dim code As String = CStr(ds.Tables(0).Rows(0)("CODE"))
            Dim message As String = CStr(ds.Tables(0).Rows(0)("MESSAGE"))
            ' Any APPROVAL_INDICATOR other than "A" throws a SagePaymentsException carrying the
            ' gateway CODE and MESSAGE, so callers see declines as exceptions rather than as
            ' return values.
            If approved <> "A" Then Throw New SagePaymentsException(code, message)
            Return message
        Else
            ' A response with no table or no row is reported with code "-1".
            Throw New SagePaymentsException("-1", "Could not process payment method.")
        End If
    End Function

    ''' <summary>
    ''' Returns the "cardnumber" column of the payer's first detail row as text, exactly as the
    ''' gateway reports it, or an empty string when no row comes back.
    ''' </summary>
    Public Function GetCreditCardNumber(ByVal gatewayCustomerId As Integer, gatewayPayerId As Integer)

        Dim rWrapper As New sagepayments.recurring.RECURRING

        Dim ds As DataSet = rWrapper.VIEW_RECURRING_PAYER_DETAIL(_merchantId, _merchantKey, gatewayCustomerId, gatewayPayerId)
        Dim creditCardNum As String = String.Empty
        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            creditCardNum = ds.Tables(0).Rows(0)("cardnumber").ToString()
        End If
        Return creditCardNum
    End Function

End Class
