' Reads the "PricingProviders" configuration section to choose and create the IPricingProvider for
' a service name, and to list the names configured there. GetPricingProvider returns Nothing when
' the section is absent. When an element matches the name, it instantiates the type that element
' names. Otherwise it falls back to the constant-price provider. GetProviderNames returns an empty
' list when the section is absent.
Option Strict Off
Option Explicit On

Imports System.Configuration

''' <summary>
''' Use this class to quickly find the pricing provider that the AR calling 
''' program needs. 
''' </summary>
Public Class PricingConfigurationManager

    ''' <summary>
    ''' Get the pricing provider.
    ''' </summary>
    ''' <param name="serviceName">the name of the service</param>
    ''' <returns>Instance of IPricingProvider</returns>
    Public Shared Function GetPricingProvider(ByRef serviceName As String) As IPricingProvider
        Dim pricingProviderConfigSection As PricingProviderConfigSection = _
            DirectCast(ConfigurationManager.GetSection(PricingProviderConfigSection.ConfigName), PricingProviderConfigSection)
        If pricingProviderConfigSection Is Nothing Then
            Return Nothing
        End If
        Dim pricingProviderElement As PricingProviderElement = pricingProviderConfigSection.Providers(serviceName)

        If pricingProviderElement IsNot Nothing Then
            Dim type As System.Type = System.Type.GetType(pricingProviderElement.Type)
            ' Needs a public parameterless constructor, and DirectCast throws InvalidCastException
            ' if the created type does not implement IPricingProvider.
            Dim provider = DirectCast(Activator.CreateInstance(type, False), IPricingProvider)
            If provider Is Nothing Then
                Throw New _
                    System.Configuration.Provider.ProviderException(String.Format("A instance of {0} could not be created.", type))
            End If
            Return provider
        End If
        ' Names with no matching element get the constant-price provider, so a service without its
        ' own entry is still priced.
        Return New ConstantPricePricingProvider
    End Function

    Public Shared Function GetProviderNames() As List(Of String)
        Dim providerNames = New List(Of String)
        Dim pricingProviderConfigSection As PricingProviderConfigSection = _
           DirectCast(ConfigurationManager.GetSection(PricingProviderConfigSection.ConfigName), PricingProviderConfigSection)
        If pricingProviderConfigSection IsNot Nothing Then
            For Each provider As PricingProviderElement In pricingProviderConfigSection.Providers
                providerNames.Add(provider.Name)
            Next
        End If
        Return providerNames
    End Function
End Class
