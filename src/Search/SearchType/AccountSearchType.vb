' Account search types, with Unknown taking the zero default value.
Namespace Search.SearchType
Public Enum AccountSearchType
    Unknown
    AccountId
    CompanyName
    QuickBooksAccountId
    GatewayPayerId
    DispatchAnywhereId
    TowmagicId
    AccountManager
    EmailAddress
    All
End Enum
End Namespace
