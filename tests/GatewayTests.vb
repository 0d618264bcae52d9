''' <summary>
''' Exercises AccountController's gateway setup against stored data: merchant credentials, gateway
''' groups with their labels, and gateway customers, in one test whose steps share one merchant id
''' and one account.
''' </summary>
Public Class GatewayTests

    <Fact>
    Public Sub GatewayIsSetUpWithTheStoredMerchantCredentials()
        Dim merchantId As String = Unique("merchant")
        AccountController.InsertMerchantCredentials(merchantId, "key-1")
        ' A second insert for the same merchant id wins: the key read back is the later one.
        AccountController.InsertMerchantCredentials(merchantId, "key-2")
        Assert.Equal(merchantId, AccountController.GetMerchantId())
        Assert.Equal("key-2", AccountController.GetMerchantKey())

        Dim groupId As Integer = AccountController.CreateGatewayGroup("Monthly card billing group")
        Dim shortGroupId As Integer = AccountController.CreateGatewayGroup("Weekly")
        Assert.True(groupId > 0)
        Assert.NotEqual(groupId, shortGroupId)
        Dim groups As Dictionary(Of String, String) = AccountController.GetGatewayGroupIds()
        ' A label is the id, a comma and the description cut to 20 characters ('Monthly card
        ' billing'), then '...'.
        Assert.Equal(groupId & ", Monthly card billing...", groups(groupId.ToString()))
        Assert.Equal(shortGroupId & ", Weekly...", groups(shortGroupId.ToString()))
        Assert.NotNull(Sql("accountdb", "SELECT 1 FROM ""AccountDictionary"" WHERE ""Name"" = 'GatewayScheduleId' AND ""Description"" = 'Weekly'"))

        Dim account As New Account With {.CompanyContact = New Contact With {.FirstName = "Lee", .LastName = "Poe", .PrimaryPhone = "5551234567"},
                                         .CompanyAddress = New Address With {.Line1 = "3 Oak St", .City = "Troy", .State = "NY", .ZipCode = "12180", .Country = "US"}}
        AccountController.CreateGatewayCustomer(account)
        Dim firstCustomerId As Integer = account.GatewayCustomerId
        ' A second call for the same account gets a new customer id, not the first one again.
        AccountController.CreateGatewayCustomer(account)
        Assert.True(firstCustomerId > 0)
        Assert.NotEqual(firstCustomerId, account.GatewayCustomerId)
    End Sub

End Class
