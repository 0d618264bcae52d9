Namespace DataEntities

    ''' <summary>
    ''' The Dispatch Anywhere admin database. Reads the connection string named DAAdminEntities.
    ''' </summary>
    Public Class DAAdminEntities
        Inherits DbContext

        Public Property DACompany As DbSet(Of DACompany)
        Public Property LocateLog As DbSet(Of LocateLog)

        Protected Overrides Sub OnConfiguring(optionsBuilder As DbContextOptionsBuilder)
            UseNpgsqlForVB(optionsBuilder, ConfigurationManager.ConnectionStrings("DAAdminEntities").ConnectionString)
        End Sub

        Protected Overrides Sub OnModelCreating(modelBuilder As ModelBuilder)
            modelBuilder.Entity(Of DACompany)().HasKey(Function(e) e.BSCompany_ID)
            modelBuilder.Entity(Of LocateLog)().HasKey(Function(e) e.LocateLog_ID)
        End Sub

    End Class

    ''' <summary>
    ''' A Dispatch Anywhere company; CoMainSQL and CoDatabase name the server and database of its own
    ''' DACompanyEntities database.
    ''' </summary>
    Public Class DACompany
        Public Property BSCompany_ID As Integer
        Public Property CoName As String
        Public Property CoDAUserCount As Short?
        Public Property CoMainSQL As String
        Public Property CoDatabase As String
    End Class

    Public Class LocateLog
        Public Property LocateLog_ID As Integer
        Public Property BSCompany_ID As Integer
        Public Property OperationType As String
        Public Property OperationDate As Date
        Public Property IsSuccess As Boolean
    End Class

End Namespace
