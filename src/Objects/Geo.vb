Imports System.Xml.Serialization

Namespace Objects
    ''' <summary>
    ''' The shape of the bundled country_states resource.
    ''' </summary>
    <XmlRoot("Countries")> _
    Public Class Countries
        ''' <summary>
        ''' XmlElement without a wrapper maps every Country child of the root straight into this
        ''' list, with no extra container element.
        ''' </summary>
        <XmlElement("Country")> _
        Public Property Countries As New List(Of Country)
    End Class

    Public Class Country
        <XmlAttribute()> Public Property Name As String
        <XmlAttribute()> Public Property Abbreviation As String
        ''' <summary>
        ''' States are flattened the same way: each State element sits directly inside its Country
        ''' element.
        ''' </summary>
        <XmlElement("State")> _
        Public Property States As New List(Of State)
    End Class

    Public Class State
        <XmlAttribute()> Public Property Name As String
        <XmlAttribute()> Public Property Abbreviation As String
    End Class
End Namespace
