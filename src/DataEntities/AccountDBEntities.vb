Namespace DataEntities

    ''' <summary>
    ''' The billing database. Reads the connection string named AccountDBEntities.
    ''' </summary>
    Public Class AccountDBEntities
        Inherits DbContext

        ''' <summary>
        ''' EF Core finds each DbSet property on the context and sets it when the context is built,
        ''' so every entity type listed here is in the model and can be queried through its
        ''' property.
        ''' </summary>
        Public Property AccountDictionary As DbSet(Of AccountDictionary)
        Public Property AccountManagers As DbSet(Of AccountManagers)
        Public Property AccountPaymentMethods As DbSet(Of AccountPaymentMethods)
        Public Property AccountServiceStatus As DbSet(Of AccountServiceStatus)
        Public Property AccountServices As DbSet(Of AccountServices)
        Public Property Accounts As DbSet(Of Accounts)
        Public Property Addresses As DbSet(Of Addresses)
        Public Property AdminUsers As DbSet(Of AdminUsers)
        Public Property Contacts As DbSet(Of Contacts)
        Public Property Invoices As DbSet(Of Invoices)
        Public Property LineItems As DbSet(Of LineItems)
        Public Property Services As DbSet(Of Services)
        Public Property ServicePricing As DbSet(Of ServicePricing)
        Public Property Transactions As DbSet(Of Transactions)

        ''' <summary>
        ''' Add only starts tracking the entry in the Added state, so no row is written until
        ''' SaveChanges is called on this same context instance.
        ''' </summary>
        Public Sub AddToAccountDictionary(entry As AccountDictionary)
            AccountDictionary.Add(entry)
        End Sub

        ''' <summary>
        ''' Runs when the context first needs its options; if the config file has no connection
        ''' string named AccountDBEntities, ConnectionStrings returns Nothing and reading
        ''' ConnectionString throws before any query runs.
        ''' </summary>
        Protected Overrides Sub OnConfiguring(optionsBuilder As DbContextOptionsBuilder)
            UseNpgsqlForVB(optionsBuilder, ConfigurationManager.ConnectionStrings("AccountDBEntities").ConnectionString)
        End Sub

        ''' <summary>
        ''' Every foreign key is a shadow property named like the key it points to, e.g.
        ''' "AccountServices"."AccountId".
        ''' </summary>
        Protected Overrides Sub OnModelCreating(modelBuilder As ModelBuilder)
            ' Keys are set by hand because convention only finds a property named Id or type name
            ' plus Id: for Addresses it would look for AddressesId, not AddressId, and the same
            ' mismatch holds for AccountServiceStatus, Contacts and Services.
            modelBuilder.Entity(Of AccountDictionary)().HasKey(Function(e) e.AccountDictionaryId)
            modelBuilder.Entity(Of AccountServiceStatus)().HasKey(Function(e) e.AccountStatusId)
            modelBuilder.Entity(Of Addresses)().HasKey(Function(e) e.AddressId)
            modelBuilder.Entity(Of Contacts)().HasKey(Function(e) e.ContactId)
            modelBuilder.Entity(Of Services)().HasKey(Function(e) e.ServiceId)

            modelBuilder.Entity(Of ServicePricing)(
                Sub(e)
                    e.HasKey(Function(x) x.ServicePricingId)
                    ' A string that names no CLR property makes EF Core add a ServiceId shadow
                    ' column to ServicePricing, typed like the Services key, and WithMany() with
                    ' no argument means Services has no collection back to its prices.
                    e.HasOne(Function(x) x.Service).WithMany().HasForeignKey("ServiceId")
                End Sub)

            modelBuilder.Entity(Of Accounts)(
                Sub(e)
                    e.HasKey(Function(x) x.AccountId)
                    ' Both relationships are WithMany, so one Addresses or Contacts row can be
                    ' shared by many accounts; the account row holds AddressId and ContactId, not
                    ' the other way round.
                    e.HasOne(Function(x) x.Addresses).WithMany().HasForeignKey("AddressId")
                    e.HasOne(Function(x) x.Contacts).WithMany().HasForeignKey("ContactId")
                End Sub)

            modelBuilder.Entity(Of AdminUsers)(
                Sub(e)
                    e.HasKey(Function(x) x.UserId)
                    e.HasOne(Function(x) x.Contacts).WithMany().HasForeignKey("ContactId")
                End Sub)

            modelBuilder.Entity(Of AccountManagers)(
                Sub(e)
                    e.HasKey(Function(x) x.AccountManagerId)
                    ' This is the only relationship here with an inverse navigation: EF Core keeps
                    ' Accounts.AccountManagers and AccountManagers.Accounts in step, so adding a
                    ' manager to an account's collection sets the shadow AccountId when saved.
                    e.HasOne(Function(x) x.Accounts).WithMany(Function(a) a.AccountManagers).HasForeignKey("AccountId")
                    ' The UserId shadow key takes its type from the Guid key of AdminUsers, not
                    ' Integer like the other foreign keys here.
                    e.HasOne(Function(x) x.AdminUsers).WithMany().HasForeignKey("UserId")
                End Sub)

            modelBuilder.Entity(Of AccountPaymentMethods)(
                Sub(e)
                    e.HasKey(Function(x) x.AccountPaymentMethodId)
                    e.HasOne(Function(x) x.Accounts).WithMany().HasForeignKey("AccountId")
                    e.HasOne(Function(x) x.Contacts).WithMany().HasForeignKey("ContactId")
                    e.HasOne(Function(x) x.Addresses).WithMany().HasForeignKey("AddressId")
                End Sub)

            modelBuilder.Entity(Of AccountServices)(
                Sub(e)
                    e.HasKey(Function(x) x.AccountServiceId)
                    e.HasOne(Function(x) x.Accounts).WithMany().HasForeignKey("AccountId")
                    e.HasOne(Function(x) x.Service).WithMany().HasForeignKey("ServiceId")
                    ' A service row points at one payment method and one status row; the status
                    ' column is AccountStatusId, after that table's key, not
                    ' AccountServiceStatusId.
                    e.HasOne(Function(x) x.AccountPaymentMethods).WithMany().HasForeignKey("AccountPaymentMethodId")
                    e.HasOne(Function(x) x.AccountServiceStatus).WithMany().HasForeignKey("AccountStatusId")
                End Sub)

            modelBuilder.Entity(Of Invoices)(
                Sub(e)
                    e.HasKey(Function(x) x.InvoiceId)
                    e.HasOne(Function(x) x.Accounts).WithMany().HasForeignKey("AccountId")
                    e.HasOne(Function(x) x.AccountPaymentMethods).WithMany().HasForeignKey("AccountPaymentMethodId")
                End Sub)

            modelBuilder.Entity(Of LineItems)(
                Sub(e)
                    e.HasKey(Function(x) x.LineItemId)
                    ' A line item links an invoice to the account service it charges for and has
                    ' its own AccountPaymentMethodId, separate from the one on the invoice.
                    e.HasOne(Function(x) x.Invoices).WithMany().HasForeignKey("InvoiceId")
                    e.HasOne(Function(x) x.AccountServices).WithMany().HasForeignKey("AccountServiceId")
                    e.HasOne(Function(x) x.AccountPaymentMethods).WithMany().HasForeignKey("AccountPaymentMethodId")
                End Sub)

            modelBuilder.Entity(Of Transactions)(
                Sub(e)
                    e.HasKey(Function(x) x.TransactionId)
                    ' Transactions point only at an invoice, so the account is reached through
                    ' Invoices.Accounts.
                    e.HasOne(Function(x) x.Invoices).WithMany().HasForeignKey("InvoiceId")
                End Sub)
        End Sub

    End Class

End Namespace
