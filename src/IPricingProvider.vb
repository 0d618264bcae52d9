' Prices an account service, both as a line item and as a decimal charge.
Imports RenbeVio.Accounting.Objects

Public Interface IPricingProvider
    Function CreateLineItem(ByVal accountService As AccountService) As LineItem
    Function CalculateCharge(ByVal accountService As AccountService) As Decimal
End Interface
