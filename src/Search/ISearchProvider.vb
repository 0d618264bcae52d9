' Declares one search contract that turns criteria into a result list, plus the provider kinds.
Namespace Search
Public Interface ISearchProvider
    Function Search(ByVal searchCriteria As SearchCriteria) As List(Of SearchResult)
End Interface

''' <summary>
''' Members number from zero, so Account is 0 and PaymentMethod is 3.
''' </summary>
Public Enum SearchProviderType
    Account
    Company
    Invoice
    PaymentMethod
End Enum

End Namespace
