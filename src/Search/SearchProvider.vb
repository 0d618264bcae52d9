' Dispatches a search by reading the criteria's provider kind, creating the matching
' ISearchProvider and returning whatever object that provider's Search gives back.
Imports System
Imports RenbeVio.Accounting.DataEntities

Namespace Search
    Public Class SearchProvider

#Region " Methods "

        ''' <summary>
        ''' A new provider instance is created on every call. The result is typed as Object, so
        ''' callers cast it to what the chosen provider returns.
        ''' </summary>
        Public Shared Function Search(ByRef searchCriteria As SearchCriteria) As Object
            Dim provider As ISearchProvider
            Select Case searchCriteria.SearchProviderType
                Case SearchProviderType.Account
                    provider = New AccountSearchProvider
                Case SearchProviderType.Company
                    provider = New CompanySearchProvider
                Case SearchProviderType.Invoice
                    provider = New InvoiceSearchProvider
                Case SearchProviderType.PaymentMethod
                    provider = New PaymentMethodSearchProvider
                ' Any provider kind without a case here fails with NotSupportedException before a
                ' provider is created.
                Case Else
                    Throw New NotSupportedException("Invalid Search Type")
            End Select
            Return provider.Search(searchCriteria)
        End Function

#End Region

    End Class
End Namespace
