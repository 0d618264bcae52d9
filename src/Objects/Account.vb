Namespace Objects
    ''' <summary>
    ''' A new Account starts with an empty contact, address, service list and manager list, so none
    ''' of them is Nothing until code replaces them.
    ''' </summary>
    <Serializable()> _
    Public Class Account
        Inherits BusinessBase

        Public Property CompanyName As String
        Public Property UserName As String
        Public Property Password As String
        Public Property LoginToken As Guid
        Public Property CompanyContact As New Contact
        Public Property CompanyAddress As New Address
        Public Property QuickBooksAccountId As String
        Public Property GatewayCustomerId As Integer
        Public Property GateWayGroupId As String
        Public Property AccountServices As New List(Of AccountService)
        Public Property AccountManagers As New List(Of AccountManager)
    End Class

    ''' <summary>
    ''' ServiceStatus starts as Active. AccountId and CompanyName are stored on the service itself,
    ''' and the notices print them from here.
    ''' </summary>
    <Serializable()> _
    Public Class AccountService
        Inherits BusinessBase

        Public Property AccountId As Integer
        Public Property Service As Service
        Public Property PaymentMethod As PaymentMethod
        Public Property ServiceStatus As ServiceStatus = ServiceStatus.Active
        ''' <summary>
        ''' The id of the account's company in the product the service bills for (DA, TowMagic).
        ''' </summary>
        Public Property BSCId As Integer
        Public Property DiscountAmount As Decimal
        ''' <summary>
        ''' Nothing means no expiry date; DiscountError then leaves out the "expires" part.
        ''' </summary>
        Public Property DiscountExpireDate As Date?
        Public Property InitialBillDate As Date
        Public Property CompanyName As String

        ''' <summary>
        ''' Reads Service.DisplayText, so Service must be set before this is read; the notices use
        ''' it in subjects and lines.
        ''' </summary>
        Public ReadOnly Property DisplayText() As String
            Get
                Return Service.DisplayText
            End Get
        End Property
    End Class

    <Serializable()> _
    Public Class AccountManager
        Inherits BusinessBase

        ''' <summary>
        ''' This form leaves Contact as Nothing; the other form sets it from its argument.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal contact As Contact)
            Me.Contact = contact
        End Sub

        Public Property UserId As Guid
        Public Property Contact As Contact
    End Class

    ''' <summary>
    ''' A TowMagic user's contractor id at a motor club, and the account service it is billed on.
    ''' </summary>
    <Serializable()> _
    Public Class Contractor
        Public Property UserId As Integer
        Public Property ContractorId As String
        Public Property MotorClub As Integer
        ''' <summary>
        ''' ContractorText shows 0 or less here as "no account service".
        ''' </summary>
        Public Property AccountServiceId As Integer
    End Class
End Namespace
