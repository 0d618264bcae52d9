Option Strict On
Option Explicit On

Imports System.Configuration

''' <summary>
''' Maps the PricingProviders section, which must be registered under configSections for GetSection
''' to find it.
''' </summary>
Public Class PricingProviderConfigSection
    Inherits ConfigurationSection

    ''' <summary>
    ''' Point to the section in the config file
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Shared ReadOnly Property ConfigName() As String
        Get
            ' Must match the section name in the config file, or GetPricingProvider returns
            ' Nothing.
            Return "PricingProviders"
        End Get
    End Property

    ''' <summary>
    ''' Pull the list of providers
    ''' </summary>
    ''' <value>PricingProviderElementCollection</value>
    ''' <returns>PricingProviderElementCollection</returns>
    <ConfigurationProperty("providers")> _
    <ConfigurationCollection(GetType(PricingProviderElement), AddItemName := "provider")> _
    Public ReadOnly Property Providers() As PricingProviderElementCollection
        Get
            Return CType(Me("providers"), PricingProviderElementCollection)
        End Get
    End Property
End Class
