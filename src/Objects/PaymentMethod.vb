Namespace Objects
    ''' <summary>
    ''' A card or a check on file with the gateway. It counts as dirty when it, its card or its
    ''' check changed since it was loaded.
    ''' </summary>
    <Serializable()> _
    Public Class PaymentMethod
        Inherits BusinessBase

        Private _paymentMethodType As PaymentMethodType
        ''' <summary>
        ''' Only this property and GatewayPayerId go through SetField; the auto-implemented
        ''' properties from BillingContact to IsDisabled are assigned directly.
        ''' </summary>
        Public Property PaymentMethodType() As PaymentMethodType
            Get
                Return _paymentMethodType
            End Get
            Set(ByVal value As PaymentMethodType)
                SetField(_paymentMethodType, value)
            End Set
        End Property

        Private _gatewayPayerId As Integer
        Public Property GatewayPayerId() As Integer
            Get
                Return _gatewayPayerId
            End Get
            Set(ByVal value As Integer)
                SetField(_gatewayPayerId, value)
            End Set
        End Property

        ''' <summary>
        ''' Both are created with the object, so BillingContact and BillingAddress are never Nothing
        ''' on a new PaymentMethod, while CreditCard and VirtualCheck start as Nothing.
        ''' </summary>
        Public Property BillingContact As New Contact
        Public Property BillingAddress As New Address
        Public Property CreditCard As CreditCard
        Public Property VirtualCheck As VirtualCheck
        Public Property IsDisabled As Boolean

        Public Overrides ReadOnly Property IsDirty() As Boolean
            Get
                ' Each child is tested for Nothing before its IsDirty is read, so a method holding
                ' only a card or only a check still answers. For example, a clean base, no card
                ' and a changed check gives True.
                Return MyBase.IsDirty OrElse (CreditCard IsNot Nothing AndAlso CreditCard.IsDirty) OrElse (VirtualCheck IsNot Nothing AndAlso VirtualCheck.IsDirty)
            End Get
        End Property

        ''' <summary>
        ''' The first day of the card's expiry month; a check never expires.
        ''' </summary>
        Public ReadOnly Property ExperationDate() As Date
            Get
                ' Date.MaxValue puts a check after every real card date, so any test of whether
                ' the method has expired by a given day comes out False for it.
                If CreditCard Is Nothing Then Return Date.MaxValue
                ' The Date constructor throws ArgumentOutOfRangeException when ExpirationMonth is
                ' not 1 to 12 or ExpirationYear is not 1 to 9999, as with a month never set (0). A
                ' card expiring 3/2027 gives 1 March 2027.
                Return New Date(CreditCard.ExpirationYear, CreditCard.ExpirationMonth, 1)
            End Get
        End Property
    End Class

    <Serializable()> _
    Public Class CreditCard
        Inherits BusinessBase

        Private _cardNumber As String
        ''' <summary>
        ''' Like every CreditCard and VirtualCheck property, this setter goes through SetField, and
        ''' PaymentMethod.IsDirty reads each card's and check's own IsDirty.
        ''' </summary>
        Public Property CardNumber() As String
            Get
                Return _cardNumber
            End Get
            Set(ByVal value As String)
                SetField(_cardNumber, value)
            End Set
        End Property

        Private _expirationMonth As Integer
        Public Property ExpirationMonth() As Integer
            Get
                Return _expirationMonth
            End Get
            Set(ByVal value As Integer)
                SetField(_expirationMonth, value)
            End Set
        End Property

        Private _expirationYear As Integer
        ''' <summary>
        ''' Four digits, e.g. 2027.
        ''' </summary>
        Public Property ExpirationYear() As Integer
            Get
                Return _expirationYear
            End Get
            Set(ByVal value As Integer)
                SetField(_expirationYear, value)
            End Set
        End Property

        Public Function GetTwoDigitMonth() As String
            ' The 00 format pads to two digits, so month 3 gives 03 and 12 stays 12.
            Return ExpirationMonth.ToString("00")
        End Function

        Public Function GetTwoDigitYear() As String
            ' Mod 100 keeps the last two digits: 2027 gives 27 and 2005 gives 05.
            Return (ExpirationYear Mod 100).ToString("00")
        End Function
    End Class

    <Serializable()> _
    Public Class VirtualCheck
        Inherits BusinessBase

        Private _routingNumber As String
        Public Property RoutingNumber() As String
            Get
                Return _routingNumber
            End Get
            Set(ByVal value As String)
                SetField(_routingNumber, value)
            End Set
        End Property

        Private _accountNumber As String
        Public Property AccountNumber() As String
            Get
                Return _accountNumber
            End Get
            Set(ByVal value As String)
                SetField(_accountNumber, value)
            End Set
        End Property

        Private _accountType As String
        ''' <summary>
        ''' The gateway's code for the bank account type, e.g. "DDA" for checking.
        ''' </summary>
        Public Property AccountType() As String
            Get
                Return _accountType
            End Get
            Set(ByVal value As String)
                SetField(_accountType, value)
            End Set
        End Property
    End Class
End Namespace
