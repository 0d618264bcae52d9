' Option values for company searches; NoneSpecified is the zero default.
Namespace Search.SearchOptions
Public Enum CompanySearchOptions
    NoneSpecified
    IncludeDefualtResults
End Enum
End Namespace
