Namespace Objects
    ''' <summary>
    ''' Marked Serializable like the other business objects, because PaymentMethod is serializable
    ''' and holds a Contact as BillingContact. If this type were not marked, binary serialization of
    ''' the PaymentMethod would fail.
    ''' </summary>
    <Serializable()> _
    Public Class Contact
        Inherits BusinessBase

        Public Property FirstName As String
        Public Property MiddleName As String
        Public Property LastName As String
        Public Property EmailAddress As String
        Public Property PrimaryPhone As String
        Public Property FaxNumber As String
    End Class

    ''' <summary>
    ''' PaymentMethod holds this type as BillingAddress, so it too must stay Serializable.
    ''' </summary>
    <Serializable()> _
    Public Class Address
        Inherits BusinessBase

        Public Property Line1 As String
        Public Property Line2 As String
        Public Property City As String
        Public Property State As String
        Public Property ZipCode As String
        Public Property Country As String
    End Class
End Namespace
