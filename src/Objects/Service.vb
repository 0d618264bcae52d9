Namespace Objects
    <Serializable()> _
    Public Class Service
        Inherits BusinessBase

        ''' <summary>
        ''' The name the PricingProviders section knows the service by.
        ''' </summary>
        Public Property ServiceName As String
        Public Property DisplayText As String
        Public Property QuickBooksProductId As String
        Public Property ServicePricing As New List(Of ServicePricing)
    End Class

    ''' <summary>
    ''' One price tier: PricingOperator "=" prices exactly Count users, "&gt;" anything above.
    ''' </summary>
    <Serializable()> _
    Public Class ServicePricing
        Inherits BusinessBase

        Public Property Count As Integer
        Public Property PricingOperator As String
        Public Property Price As Decimal
    End Class
End Namespace
