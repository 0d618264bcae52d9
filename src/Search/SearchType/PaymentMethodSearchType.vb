' Payment method search types; after the explicit Unknown = 0, values run up to
' ExpirationMonthYear = 11.
Namespace Search.SearchType
Public Enum PaymentMethodSearchType
    Unknown = 0
    All
    InUse
    NotInUse
    Disabled
    NotDisabled
    Expired
    ExpiredInUse
    Expiring
    ExpiringInUse
    ExpirationMonth
    ExpirationMonthYear
End Enum
End Namespace
