Namespace DataEntities

    ''' <summary>
    ''' The TowMagic (DA Assistant) database. Reads the connection string named DAAssistantEntities.
    ''' </summary>
    Public Class DAAssistantEntities
        Inherits DbContext

        Public Property DAAUser As DbSet(Of DAAUser)
        Public Property DAAUserMC As DbSet(Of DAAUserMC)
        Public Property DAAMC As DbSet(Of DAAMC)
        Public Property DDCallLog As DbSet(Of DDCallLog)

        Protected Overrides Sub OnConfiguring(optionsBuilder As DbContextOptionsBuilder)
            UseNpgsqlForVB(optionsBuilder, ConfigurationManager.ConnectionStrings("DAAssistantEntities").ConnectionString)
        End Sub

        Protected Overrides Sub OnModelCreating(modelBuilder As ModelBuilder)
            modelBuilder.Entity(Of DAAUser)().HasKey(Function(e) e.User_id)
            modelBuilder.Entity(Of DAAUserMC)().HasKey(Function(e) e.UserMC_ID)
            modelBuilder.Entity(Of DAAMC)().HasKey(Function(e) e.MCKey)
            modelBuilder.Entity(Of DDCallLog)().HasKey(Function(e) e.DDCall_ID)
        End Sub

    End Class

    Public Class DAAUser
        Public Property User_id As Integer
        Public Property Company As String
        ''' <summary>Product bits, e.g. 4 print, 8 fax.</summary>
        Public Property BeaconProds As Integer?
    End Class

    ''' <summary>
    ''' A contractor id of a user at a motor club, and the billing account service it is mapped to.
    ''' </summary>
    Public Class DAAUserMC
        Public Property UserMC_ID As Integer
        Public Property User_ID As Integer
        Public Property Company_ID As Integer
        Public Property Contractor_ID As String
        Public Property BSMC_ID As Integer
        Public Property DivName As String
        Public Property MCEnabled As Boolean
        Public Property AccountServiceId As Integer?
    End Class

    Public Class DAAMC
        Public Property MCKey As Integer
        Public Property BSMC_ID As Integer
    End Class

    Public Class DDCallLog
        Public Property DDCall_ID As Integer
        Public Property User_ID As Integer
        Public Property MCKey As Integer
        Public Property BSMC_ID As Integer
        Public Property Contractor_ID As String
        Public Property DDDSPTime As Date?
        ''' <summary>1 is a fax job.</summary>
        Public Property SourceType As Integer
    End Class

End Namespace
