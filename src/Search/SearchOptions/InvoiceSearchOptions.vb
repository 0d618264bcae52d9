' Status values for invoice searches, numbered 0 through 4 from NoneSpecified.
Namespace Search.SearchOptions
Public Enum InvoiceSearchOptions
    NoneSpecified
    All
    Open
    Closed
    Pending
End Enum
End Namespace
