' Company search types, with Unknown as the zero default value.
Namespace Search.SearchType
Public Enum CompanySearchType
    Unknown
    TowMagicSearch
    TowMagicSubSearch
    DispatchAnywhereProSearch
    DispatchAnywhereStarterSearch
    MotorclubBillingSearch
End Enum
End Namespace
