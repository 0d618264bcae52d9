''' <summary>
''' Stores a catalogue service with two pricing rows and reads it back by id. It then changes the
''' display text, drops the second row, reprices the first and calls UpdateService, checking that
''' the stored service shows exactly those changes.
''' </summary>
Public Class ServiceTests

    <Fact>
    Public Sub AServiceAndItsPricingAreStoredAndReplaced()
        Dim service As New Service With {.ServiceName = Unique("Service"), .DisplayText = "Dispatch", .QuickBooksProductId = "QB-7"}
        service.ServicePricing.Add(New ServicePricing With {.Count = 5, .PricingOperator = "=", .Price = 49.5D})
        service.ServicePricing.Add(New ServicePricing With {.Count = 5, .PricingOperator = ">", .Price = 2.25D})
        AccountController.AddService(service)

        Dim loaded As Service = AccountController.GetServiceById(service.Id)
        Assert.Equal({service.ServiceName, "Dispatch", "QB-7"}, {loaded.ServiceName, loaded.DisplayText, loaded.QuickBooksProductId})
        Assert.Equal({"=", ">"}, loaded.ServicePricing.Select(Function(p) p.PricingOperator))
        Assert.Equal({49.5D, 2.25D}, loaded.ServicePricing.Select(Function(p) p.Price))

        loaded.DisplayText = "Dispatch Pro"
        loaded.ServicePricing.RemoveAt(1)
        loaded.ServicePricing(0).Price = 59D
        AccountController.UpdateService(loaded)

        Dim updated As Service = Assert.Single(AccountController.GetServices(), Function(s) s.Id = service.Id)
        Assert.Equal("Dispatch Pro", updated.DisplayText)
        Assert.Equal(59D, Assert.Single(updated.ServicePricing).Price)
        ' An id of -1 gives Nothing rather than an error.
        Assert.Null(AccountController.GetServiceById(-1))
    End Sub

End Class
