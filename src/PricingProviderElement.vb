Option Strict On
Option Explicit On

Imports System.Configuration

''' <summary>
'''In the config file, we'll have the list of providers. 
''' </summary>

Public Class PricingProviderElement
    Inherits ConfigurationElement

    ''' <summary>
    ''' Each provider needs a name. You'll see the name in the AR - Service section.
    ''' </summary>
    ''' <value> String </value>
    ''' <returns> String </returns>
    <ConfigurationProperty("name")> _
    Public ReadOnly Property Name() As String
        Get
            ' Used as the collection key and matched against the service name passed to
            ' GetPricingProvider.
            Return CType(Me("name"), String)
        End Get
    End Property

    ''' <summary>
    ''' The type of provider to use for the AR - Service.
    ''' </summary>
    ''' <value> String </value>
    ''' <returns> String </returns>
    <ConfigurationProperty("type")> _
    Public ReadOnly Property Type() As String
        Get
            ' Read by Type.GetType, so it must name a class implementing IPricingProvider with a
            ' public parameterless constructor.
            Return CType(Me("type"), String)
        End Get
    End Property
End Class
