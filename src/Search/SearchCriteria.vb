' Holds the inputs for one search: a provider kind fixed at construction, an integer type code and
' option code, a text value, a result count, an account id and an optional date range. Callers
' construct it with the provider kind first, because the generic setters check their type argument
' against that kind before storing the code. SearchProvider.Search reads SearchProviderType to
' choose the provider that receives this object.
Namespace Search
    Public Class SearchCriteria
#Region " Constructor "
        Public Sub New(ByVal searchProviderType As SearchProviderType)
            Me._searchProvider = searchProviderType
        End Sub
#End Region

#Region " Methods "
        ''' <summary>
        ''' Stores the integer only when T is the search type enum paired with the current provider.
        ''' For example, T = AccountSearchType with an Account provider is stored, while
        ''' InvoiceSearchType on a Company provider throws with T's name. The integer itself is not
        ''' checked against T's values.
        ''' </summary>
        Public Sub SetSearchType(Of T)(ByVal searchType As Integer)
            If GetType(T) Is GetType(SearchType.AccountSearchType) AndAlso Me._searchProvider = SearchProviderType.Account Then
                Me._searchType = searchType
            ElseIf GetType(T) Is GetType(SearchType.CompanySearchType) AndAlso Me._searchProvider = SearchProviderType.Company Then
                Me._searchType = searchType
            ElseIf GetType(T) Is GetType(SearchType.InvoiceSearchType) AndAlso Me._searchProvider = SearchProviderType.Invoice Then
                Me._searchType = searchType
            ElseIf GetType(T) Is GetType(SearchType.PaymentMethodSearchType) AndAlso Me._searchProvider = SearchProviderType.PaymentMethod Then
                Me._searchType = searchType
            Else
                Throw New ArgumentException(String.Format("The search type of {0} is not valid", GetType(T).Name))
            End If
        End Sub

        ''' <summary>
        ''' Unlike SetSearchType, a mismatch does not throw. Only Company and Invoice providers take
        ''' options, and any other provider or type argument resets the stored option to 0. For
        ''' example, CompanySearchOptions on an Account provider gives 0.
        ''' </summary>
        Public Sub SetSearchOption(Of T)(ByVal searchOption As Integer)
            If GetType(T) Is GetType(SearchOptions.CompanySearchOptions) AndAlso Me._searchProvider = SearchProviderType.Company Then
                Me._subSearchOption = searchOption
            ElseIf GetType(T) Is GetType(SearchOptions.InvoiceSearchOptions) AndAlso Me._searchProvider = SearchProviderType.Invoice Then
                Me._subSearchOption = searchOption
            Else
                Me._subSearchOption = 0
            End If
        End Sub

#End Region

#Region " Properties "

        Private _searchProvider As SearchProviderType
        ''' <summary>
        ''' The Friend setter lets code in this assembly switch the provider after construction. A
        ''' type or option already stored is kept and not rechecked against the new provider.
        ''' </summary>
        Friend Property SearchProviderType() As SearchProviderType
            Get
                Return _searchProvider
            End Get
            Set(ByVal value As SearchProviderType)
                _searchProvider = value
            End Set
        End Property

        ''' <summary>
        ''' Stays 0 until SetSearchType succeeds.
        ''' </summary>
        Private _searchType As Integer
        Public ReadOnly Property SearchType() As Integer
            Get
                Return _searchType
            End Get
        End Property

        Private _searchValue As String
        Public Property SearchValue() As String
            Get
                Return _searchValue
            End Get
            Set(ByVal value As String)
                Me._searchValue = value
            End Set
        End Property

        Private _subSearchOption As Integer
        Public ReadOnly Property SearchOptions() As Integer
            Get
                Return _subSearchOption
            End Get
        End Property

        Private _resultCount As Integer
        Public Property ResultCount() As Integer
            Get
                Return _resultCount
            End Get
            Set(ByVal value As Integer)
                _resultCount = value
            End Set
        End Property

        Private _accountId As Integer
        Public Property AccountId() As Integer
            Get
                Return _accountId
            End Get
            Set(ByVal value As Integer)
                _accountId = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing means the range has no start. No ordering against EndDate is enforced here.
        ''' </summary>
        Private _startDate As Nullable(Of DateTime)
        Public Property StartDate() As Nullable(Of DateTime)
            Get
                Return _startDate
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                _startDate = value
            End Set
        End Property


        Private _endDate As Nullable(Of DateTime)
        Public Property EndDate() As Nullable(Of DateTime)
            Get
                Return _endDate
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                _endDate = value
            End Set
        End Property


#End Region

    End Class
End Namespace
