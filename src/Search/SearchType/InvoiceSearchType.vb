' Invoice search types; implicit numbering gives Unknown 0 and InvoiceNumber 6.
Namespace Search.SearchType
Public Enum InvoiceSearchType
    Unknown
    All
    AccountId
    CompanyName
    QBInvoiceNumber
    BillTo
    InvoiceNumber
End Enum
End Namespace
