' Prices an account service as a line item. CreateLineItem checks that pricing rows exist, gets
' the charge from CalculateCharge and subtracts the discount. CalculateCharge reads the company's
' user count from the admin database and matches it against the service's pricing rows.
Imports RenbeVio.Accounting.DataEntities
Imports RenbeVio.Accounting.Objects

Public Class MotorClubBillingProvider
    Implements IPricingProvider

    ''' <summary>
    ''' Create accountService Line Item
    ''' </summary>
    Public Function CreateLineItem(ByVal accountService As AccountService) As LineItem Implements IPricingProvider.CreateLineItem
        'make sure service pricing is setup
        If accountService.Service.ServicePricing.Count <= 0 Then
            Throw New PricingException("Service Pricing is not setup correctly for " & accountService.DisplayText)
        End If

        'get price
        Dim MotorClubLineItem As New LineItem
        Dim price As Decimal = CalculateCharge(accountService)
        ' For example, a charge of 50 with a discount of 10 gives 40.
        MotorClubLineItem.Price = decimal.Subtract(price, accountService.DiscountAmount)
        MotorClubLineItem.AccountService = accountService

        ' A zero charge from CalculateCharge with no discount also ends here as a
        ' DiscountException.
        If MotorClubLineItem.Price <= 0 Then
            Throw New DiscountException
        End If

        Return MotorClubLineItem
    End Function

    Public Function CalculateCharge(ByVal accountService As AccountService) As Decimal Implements IPricingProvider.CalculateCharge
        Using entity As New DAAdminEntities
            Dim userCounts = From company In entity.DACompany Where company.BSCompany_ID = accountService.BSCId Select company.CoDAUserCount
            If userCounts.Count > 0 Then
                Dim userCount As Short? = userCounts.First
                If userCount.HasValue Then
                    ' An exact '=' row for the user count wins, and only its first match is used.
                    Dim pricing = (From sp In accountService.Service.ServicePricing Where sp.Count = userCount AndAlso sp.PricingOperator = "=" Select sp.Price)
                    If pricing.Count() = 0 Then
                        Dim greaterPricing = (From sp In accountService.Service.ServicePricing Where sp.PricingOperator = ">" Select sp)
                        ' The Count of a '>' row is never compared with the user count, and two or
                        ' more '>' rows give no price.
                        If greaterPricing.Count = 1 Then
                            Return greaterPricing.First.Price
                        End If
                    Else
                        Return pricing.First
                    End If
                End If
            End If
        End Using
        ' Reached when the company, its user count or a usable pricing row is missing.
        Return decimal.Zero
    End Function
End Class
