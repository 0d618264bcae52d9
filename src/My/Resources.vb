Namespace My.Resources
    ''' <summary>
    ''' The project's resources, embedded beside the code.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources
        Private _countryStates As String

        ''' <summary>
        ''' The countries with their states or provinces, as XML (Objects.Countries).
        ''' </summary>
        Friend ReadOnly Property country_states() As String
            Get
                If _countryStates Is Nothing Then
                    Using reader As New IO.StreamReader(GetType(Resources).Assembly.GetManifestResourceStream("RenbeVio.Accounting.country_states.xml"))
                        _countryStates = reader.ReadToEnd()
                    End Using
                End If
                Return _countryStates
            End Get
        End Property
    End Module
End Namespace
