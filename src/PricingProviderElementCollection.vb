' Stores the configured provider elements keyed by their Name attribute, so the string indexer
' finds a provider by service name.
Option Strict On
Option Explicit On

Imports System.Configuration

Public Class PricingProviderElementCollection
    Inherits ConfigurationElementCollection

    Protected Overrides Function CreateNewElement() As ConfigurationElement
        Return New PricingProviderElement
    End Function

    Protected Overrides Function GetElementKey(ByVal element As ConfigurationElement) As Object
        Return CType(element, PricingProviderElement).Name
    End Function

    Default Public Shadows ReadOnly Property Item(ByVal Name As String) As PricingProviderElement
        Get
            ' BaseGet returns Nothing for an unknown name, which the caller treats as
            ' use-the-default.
            Return CType(BaseGet(Name), PricingProviderElement)
        End Get
    End Property
End Class
