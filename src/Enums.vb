Namespace Enums
    ''' <summary>
    ''' Service ids that GetPayingCustomers widens beyond one catalogue row; trackVia means every
    ''' service.
    ''' </summary>
    Public Enum Services
        trackVia = 0
        DispatchAnywhere = -1
        TowMagic = -2
    End Enum

    Public Enum ServiceStatus
        Active = Objects.ServiceStatus.Active
        Cancelled = Objects.ServiceStatus.Cancelled
        Suspended = Objects.ServiceStatus.Suspended
        Connected = Objects.ServiceStatus.Connected
    End Enum
End Namespace
