Namespace Objects
    ''' <summary>
    ''' The values are the AccountServiceStatus ids of the account database.
    ''' </summary>
    Public Enum ServiceStatus
        Active = 1
        Cancelled = 2
        Suspended = 3
        Connected = 4
    End Enum

    ''' <summary>
    ''' A good charge sets PaymentReceived, which is the Paid status that QuickBooks sync and the
    ''' invoice search read.
    ''' </summary>
    Public Enum InvoiceStatus
        Open = 1
        Paid = 2
        PaymentReceived = 2
        Expired = 3
        Void = 4
        Cancelled = 5
    End Enum

    ''' <summary>
    ''' A virtual check is paid by EFT, so both names stand for the same type.
    ''' </summary>
    Public Enum PaymentMethodType
        None = 0
        VISA = 1
        MasterCard = 2
        AmericanExpress = 3
        Discover = 4
        EFT = 5
        VirtualCheck = 5
    End Enum

    Public Enum TransactionType
        Invoice = 1
    End Enum
End Namespace
