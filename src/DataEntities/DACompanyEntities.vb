Namespace DataEntities

    ''' <summary>
    ''' The database of one Dispatch Anywhere company. The parameterless form reads the connection
    ''' string named DACompanyEntities.
    ''' </summary>
    Public Class DACompanyEntities
        Inherits DbContext

        Private ReadOnly _connectionString As String

        Public Sub New()
            Me.New(ConfigurationManager.ConnectionStrings("DACompanyEntities").ConnectionString)
        End Sub

        Public Sub New(connectionString As String)
            _connectionString = connectionString
        End Sub

        Public Property CompanyInfo As DbSet(Of CompanyInfo)
        Public Property WorkOrd As DbSet(Of WorkOrd)

        Protected Overrides Sub OnConfiguring(optionsBuilder As DbContextOptionsBuilder)
            UseNpgsqlForVB(optionsBuilder, _connectionString)
        End Sub

        Protected Overrides Sub OnModelCreating(modelBuilder As ModelBuilder)
            modelBuilder.Entity(Of CompanyInfo)().HasKey(Function(e) e.Company_ID)
            modelBuilder.Entity(Of WorkOrd)().HasKey(Function(e) e.WorkOrd_ID)
        End Sub

    End Class

    Public Class CompanyInfo
        Public Property Company_ID As Integer
        Public Property CompanyName As String
    End Class

    ''' <summary>A call (work order); WRecTime is when it was received.</summary>
    Public Class WorkOrd
        Public Property WorkOrd_ID As Integer
        Public Property WRecTime As Date
    End Class

End Namespace
