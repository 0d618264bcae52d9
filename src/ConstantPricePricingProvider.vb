Option Strict On
Option Explicit On

Imports RenbeVio.Accounting.Objects

''' <summary>
''' Use this class when the product doesn't vary enough to warrent it's own Pricing
''' Provider.
''' ex. Cancellation/Suspend Fee, Direct Side Options, etc
''' </summary>
Public Class ConstantPricePricingProvider
    Implements IPricingProvider

    ''' <summary>
    ''' Create/Bill the LineItem
    ''' </summary>
    ''' <param name="accountService">the account service to create our line item from</param>
    ''' <returns>LineItem</returns>
    Public Function CreateLineItem(ByVal accountService As AccountService) As LineItem Implements IPricingProvider.CreateLineItem
        ' Services with no pricing rows are refused here; CalculateCharge alone would just return
        ' 0.
        If accountService.Service.ServicePricing.Count <= 0 Then
            Throw New PricingException("Service Pricing is not setup correctly for " & accountService.DisplayText)
        End If
        Dim returnLineItem = New LineItem
        Dim Charge As Decimal = CalculateCharge(accountService)
        ' Example: price 50 with discount 10 gives 40. A discount of 50 or more gives 0 or less,
        ' which is refused below.
        returnLineItem.Price = Charge - accountService.DiscountAmount
        returnLineItem.AccountService = accountService
        If returnLineItem.Price <= 0 Then Throw New DiscountException
        Return returnLineItem
    End Function

    ''' <summary>
    ''' Calculate the charge for this product
    ''' </summary>
    ''' <param name="accountService">the account service to calculate the charge for</param>
    ''' <returns>Decimal charge</returns>
    Public Function CalculateCharge(ByVal accountService As AccountService) As Decimal Implements IPricingProvider.CalculateCharge
        'There Must Only Be A Single Service Pricing For A Constant-Price Service
        If accountService.Service.ServicePricing.Count = 1 Then
            Return accountService.Service.ServicePricing.First.Price
        Else
            ' Two or more pricing rows give 0, so CreateLineItem then throws DiscountException
            ' unless the discount is negative.
            Return 0
        End If
    End Function
End Class
