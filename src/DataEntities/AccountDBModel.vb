Imports Microsoft.EntityFrameworkCore.ChangeTracking

Namespace DataEntities

    ''' <summary>
    ''' Holds name, value and description strings; rows are added through
    ''' AccountDBEntities.AddToAccountDictionary or the DbSet directly, and the key is set in
    ''' OnModelCreating.
    ''' </summary>
    Public Class AccountDictionary
        Public Property AccountDictionaryId As Integer
        Public Property Name As String
        Public Property Value As String
        Public Property Description As String
    End Class

    Public Class AccountServiceStatus
        Public Property AccountStatusId As Integer
        Public Property Name As String
    End Class

    Public Class Addresses
        Public Property AddressId As Integer
        Public Property Line1 As String
        Public Property Line2 As String
        Public Property City As String
        Public Property State As String
        Public Property Zip As String
        Public Property Country As String
    End Class

    Public Class Contacts
        Public Property ContactId As Integer
        Public Property FirstName As String
        Public Property MiddleName As String
        Public Property LastName As String
        Public Property EmailAddress As String
        Public Property PrimaryPhone As String
        Public Property SecondaryPhone As String
        Public Property FaxNumber As String
    End Class

    Public Class Services
        Public Property ServiceId As Integer
        Public Property Name As String
        Public Property DisplayText As String
        Public Property QBProductId As String
        Public Property IsActive As Boolean
    End Class

    Public Class ServicePricing
        Public Property ServicePricingId As Integer
        ''' <summary>
        ''' Mapped to the shadow ServiceId column, so the link is set by assigning a Services
        ''' object; Count, PricingOperator and Price are stored as given with no checks here.
        ''' </summary>
        Public Property Service As Services
        Public Property Count As Integer
        Public Property PricingOperator As String
        Public Property Price As Decimal
    End Class

    ''' <summary>
    ''' EF Core passes the context that loads a row to the constructor, so AddressesReference and
    ''' ContactsReference can load those rows later (IsLoaded, Load).
    ''' </summary>
    Public Class Accounts
        ''' <summary>
        ''' Nothing when the parameterless constructor is used, so reading AddressesReference or
        ''' ContactsReference on an object made with New Accounts() throws a NullReferenceException.
        ''' </summary>
        Private ReadOnly _context As DbContext

        ''' <summary>
        ''' For code that builds accounts to insert; because the field is ReadOnly and set only by
        ''' the other constructor, such an instance still has no context after it is added to a
        ''' DbSet.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(context As DbContext)
            _context = context
        End Sub

        Public Property AccountId As Integer
        Public Property CompanyName As String
        Public Property UserName As String
        Public Property Password As String
        Public Property LoginToken As Guid
        Public Property QBAccountId As String
        Public Property GatewayCustomerId As Integer
        Public Property GatewayGroupId As String
        Public Property CreatedDate As Date
        ''' <summary>
        ''' Filled by Include, by Load through the reference entries below, or by fix-up when the
        ''' related row is already tracked; the key itself lives in the shadow AddressId and
        ''' ContactId columns.
        ''' </summary>
        Public Property Addresses As Addresses
        Public Property Contacts As Contacts
        ''' <summary>
        ''' Starts as an empty list so a new account can take managers before saving; EF Core adds
        ''' loaded AccountManagers rows to it through the inverse relationship set in
        ''' OnModelCreating.
        ''' </summary>
        Public Property AccountManagers As ICollection(Of AccountManagers) = New List(Of AccountManagers)

        Public ReadOnly Property AddressesReference As ReferenceEntry
            Get
                ' The string must match the Addresses property name exactly, so renaming that
                ' property breaks this only at run time, not at compile time.
                Return _context.Entry(Me).Reference("Addresses")
            End Get
        End Property

        Public ReadOnly Property ContactsReference As ReferenceEntry
            Get
                ' A new ReferenceEntry is made on each read, but it wraps the context's tracking
                ' entry, so IsLoaded set by one Load call shows on later reads too.
                Return _context.Entry(Me).Reference("Contacts")
            End Get
        End Property
    End Class

    Public Class AdminUsers
        ''' <summary>
        ''' A Guid key, so the shadow UserId column in AccountManagers is a Guid too.
        ''' </summary>
        Public Property UserId As Guid
        Public Property Login As String
        Public Property Password As String
        ''' <summary>
        ''' Nullable, so Nothing is kept apart from False; a VB If on Nothing takes the Else branch,
        ''' treating it like False.
        ''' </summary>
        Public Property IsAccountManager As Boolean?
        Public Property Contacts As Contacts
    End Class

    Public Class AccountManagers
        Public Property AccountManagerId As Integer
        Public Property Accounts As Accounts
        Public Property AdminUsers As AdminUsers
    End Class

    Public Class AccountPaymentMethods
        Public Property AccountPaymentMethodId As Integer
        Public Property Accounts As Accounts
        Public Property Contacts As Contacts
        Public Property Addresses As Addresses
        Public Property PaymentMethodType As Integer
        Public Property GatewayPayerId As Integer
        ''' <summary>Masked, e.g. ************1111.</summary>
        Public Property CardNumber As String
        ''' <summary>
        ''' Both may be Nothing, so rows can be stored without them; nothing here checks that the
        ''' month is 1 to 12 or that the two are set together.
        ''' </summary>
        Public Property ExpirationMonth As Integer?
        Public Property ExpirationYear As Integer?
        Public Property RoutingNumber As String
        ''' <summary>Masked like CardNumber.</summary>
        Public Property AccountNumber As String
        Public Property AccountType As String
        Public Property IsDisabled As Boolean
        Public Property CreatedDate As Date
        ''' <summary>
        ''' Nothing until a caller sets it; neither this nor UpdatedBy is filled in by the context
        ''' shown.
        ''' </summary>
        Public Property UpdatedDate As Date?
        Public Property UpdatedBy As String
    End Class

    Public Class AccountServices
        Public Property AccountServiceId As Integer
        Public Property Accounts As Accounts
        Public Property Service As Services
        ''' <summary>
        ''' Each of these four navigations maps to a shadow foreign key (AccountId, ServiceId,
        ''' AccountPaymentMethodId, AccountStatusId), so links are set by assigning the related
        ''' objects, not id numbers.
        ''' </summary>
        Public Property AccountPaymentMethods As AccountPaymentMethods
        Public Property AccountServiceStatus As AccountServiceStatus
        Public Property BSCId As Integer
        Public Property Discount As Decimal
        ''' <summary>
        ''' May be Nothing while Discount is set; no code here compares it with any date.
        ''' </summary>
        Public Property DiscountExpireDate As Date?
        Public Property InitialBillDate As Date
        Public Property CreatedDate As Date
    End Class

    ''' <summary>
    ''' Constructed by EF Core with its context, like Accounts, for AccountsReference.
    ''' </summary>
    Public Class Invoices
        ''' <summary>
        ''' As in Accounts, this is Nothing when the parameterless constructor built the object, and
        ''' AccountsReference then throws.
        ''' </summary>
        Private ReadOnly _context As DbContext

        Public Sub New()
        End Sub

        Public Sub New(context As DbContext)
            _context = context
        End Sub

        Public Property InvoiceId As Integer
        ''' <summary>
        ''' The invoice has no collections of its line items or transactions, so those are found by
        ''' querying LineItems or Transactions by their Invoices link.
        ''' </summary>
        Public Property Accounts As Accounts
        Public Property AccountPaymentMethods As AccountPaymentMethods
        Public Property InvoiceDate As Date
        ''' <summary>An Objects.InvoiceStatus value.</summary>
        Public Property InvoiceStatus As Integer
        Public Property InvoiceAmount As Decimal
        Public Property QBInvoiceNumber As String
        ''' <summary>
        ''' Nullable, so Nothing is a third state distinct from False.
        ''' </summary>
        Public Property QBPaymentRecord As Boolean?
        Public Property CreatedDate As Date
        Public Property UpdatedDate As Date?

        Public ReadOnly Property AccountsReference As ReferenceEntry
            Get
                ' The string must match the Accounts property; Load through this entry reads the
                ' account row by the shadow AccountId.
                Return _context.Entry(Me).Reference("Accounts")
            End Get
        End Property
    End Class

    Public Class LineItems
        Public Property LineItemId As Integer
        ''' <summary>
        ''' These three navigations are backed by the shadow keys InvoiceId, AccountServiceId and
        ''' AccountPaymentMethodId.
        ''' </summary>
        Public Property Invoices As Invoices
        Public Property AccountServices As AccountServices
        Public Property AccountPaymentMethods As AccountPaymentMethods
        ''' <summary>
        ''' Price is stored per line; nothing here checks that the lines add up to the invoice's
        ''' InvoiceAmount.
        ''' </summary>
        Public Property Price As Decimal
        Public Property Comments As String
        Public Property QBProductId As String
    End Class

    Public Class Transactions
        Public Property TransactionId As Integer
        Public Property Invoices As Invoices
        Public Property TransactionDate As Date
        ''' <summary>
        ''' Rows are stored whether IsSuccessful is True or False, so a sum over TransactionAmount
        ''' counts both unless it filters on IsSuccessful.
        ''' </summary>
        Public Property TransactionAmount As Decimal
        Public Property GatewayTransactionId As Integer
        Public Property Description As String
        Public Property IsSuccessful As Boolean
        ''' <summary>An Objects.TransactionType value.</summary>
        Public Property TransactionType As Integer
        Public Property QBInvoiceNumber As String
    End Class

End Namespace
