Imports RenbeVio.Accounting.Components
Imports RenbeVio.Accounting.DataEntities
Imports RenbeVio.Accounting.Data
Imports RenbeVio.Accounting.Objects
Imports RenbeVio.Accounting.Emails

Namespace Search
''' <summary>
''' Friend keeps this provider inside the assembly; it is reached through ISearchProvider.
''' </summary>
Friend Class PaymentMethodSearchProvider
    Implements ISearchProvider

End Class
End Namespace
