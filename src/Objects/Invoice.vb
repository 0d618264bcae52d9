Namespace Objects
    <Serializable()> _
    Public Class Invoice
        Inherits BusinessBase

        Public Property Account As Account
        Public Property PaymentMethod As PaymentMethod
        Public Property InvoiceDate As Date
        Public Property InvoiceStatus As InvoiceStatus = InvoiceStatus.Open
        ''' <summary>
        ''' This total is stored on its own, and nothing here keeps it equal to the sum of the
        ''' LineItems prices.
        ''' </summary>
        Public Property InvoiceTotal As Decimal
        Public Property QuickBooksInvoiceNumber As String = String.Empty
        Public Property QuickBooksPaymentRecorded As Boolean
        ''' <summary>
        ''' Both lists are created with the object, so they are never Nothing on a new Invoice and
        ''' can be added to directly.
        ''' </summary>
        Public Property LineItems As New List(Of LineItem)
        Public Property Transactions As New List(Of Transaction)
    End Class

    <Serializable()> _
    Public Class LineItem
        Inherits BusinessBase

        Public Property AccountService As AccountService
        Public Property Price As Decimal
        Public Property Comments As String

        Public ReadOnly Property QuickBooksProductId() As String
            Get
                ' Reads through AccountService.Service, so it throws NullReferenceException when
                ' either of them is Nothing.
                Return AccountService.Service.QuickBooksProductId
            End Get
        End Property
    End Class

    <Serializable()> _
    Public Class Transaction
        Inherits BusinessBase

        Public Property TransactionDate As Date
        Public Property TransactionAmount As Decimal
        Public Property TransactionType As TransactionType
        Public Property GatewayTransactionId As Integer
        Public Property Description As String
        Public Property IsSuccessful As Boolean
    End Class
End Namespace
