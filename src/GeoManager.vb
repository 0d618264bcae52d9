' Serves the country and state lists from an XML resource that is embedded in the project. The
' resource is deserialized on first access and cached in a shared field for all later calls.
Imports RenbeVio.Accounting.Objects

Public Class GeoManager

    Private Shared _countries As Objects.Countries
    Private Shared ReadOnly Property Countries() As Objects.Countries
        Get
            ' Only the first read parses the XML, and every later call returns the same cached
            ' object.
            If _countries Is Nothing Then
                Using reader As IO.TextReader = New IO.StringReader(My.Resources.country_states)
                    Dim ser As New Xml.Serialization.XmlSerializer(GetType(Objects.Countries))
                    _countries = ser.Deserialize(reader)
                End Using
            End If
            Return _countries
        End Get
    End Property

    Public Shared Function GetCountries() As IList(Of Country)
        Return Countries.Countries
    End Function

    Public Shared Function GetStates(ByVal countryAbbreviation As String) As IList(Of State)
        ' First throws if no country has this exact abbreviation, and the comparison is
        ' case-sensitive.
        Return Countries.Countries _
            .Where(Function(c) c.Abbreviation = countryAbbreviation) _
            .First() _
            .States
    End Function
End Class
