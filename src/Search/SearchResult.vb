' Plain data carriers with differing field sets, each inheriting one empty abstract base so
' results of mixed kinds can be held and passed around as a single type.
#Region "Imports Statement"

Imports RenbeVio.Accounting.Objects

#End Region

Namespace Search

''' <summary>
''' Has no members, so code holding a SearchResult must cast to a derived class to read any field.
''' </summary>
<Serializable()> _
Public MustInherit Class SearchResult

End Class

<Serializable()> _
Public Class AccountSearchResult
    Inherits SearchResult

    Public Property AccountId As Integer

    Public Property CompanyName As String

    Public Property City As String

    Public Property State As String

    Public Property PostalCode As String

    Public Property PrimaryPhone As String

End Class

<Serializable()> _
Public Class CompanySearchResult
    Inherits SearchResult

    Public Property CompanyName As String


    Public Property ProductId As String


End Class

<Serializable()> _
Public Class InvoiceSearchResult
    Inherits SearchResult

    Public Property InvoiceId As Integer

    Public Property Company As String

    Public Property InvoiceDate As Date

    Public Property InvoiceTotal As Decimal

    Public Property InvoiceStatus As String

End Class

<Serializable()> _
Public Class PaymentMethodSearchResult
    Inherits SearchResult

    Public Property AccountId As Integer

    Public Property PaymentMethodId As Integer

    ''' <summary>
    ''' Binary serialization of this object also needs the imported PaymentMethodType to be
    ''' serializable.
    ''' </summary>
    Public Property PaymentMethodType As PaymentMethodType

    Public Property AccountNumber As String

    Public Property Status As String

    Public Property DateCreated As Date

    ''' <summary>
    ''' These values are strings, not dates, so nothing here checks or orders them.
    ''' </summary>
    Public Property LastUpdated As String

    Public Property UpdatedBy As String

    Public Property ExpirationDate As String

End Class

End Namespace
