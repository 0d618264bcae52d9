''' <summary>
''' Checks the three rates AccountController keeps. A set value reads back, and a rate whose
''' AccountDictionary row was deleted reads as 0 until set again, leaving a single row afterwards.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub RatesAreStoredAndReadBack()
        ' Next(100, 900) gives 100 to 899, so the rate is 1.00 to 8.99.
        Dim rate As Decimal = New Random().Next(100, 900) / 100D
        AccountController.SetFaxPrice(rate)
        AccountController.SetDAProCallPrice(rate + 1)
        AccountController.SetDACustomerPhoneLocatePrice(rate + 2)
        Assert.Equal(rate, AccountController.GetFaxPrice())
        Assert.Equal(rate + 1, AccountController.GetDAProCallPrice())
        Assert.Equal(rate + 2, AccountController.GetDACustomerPhoneLocatePrice())
    End Sub

    <Fact>
    Public Sub ARateIsAddedWhenMissingAndReplacedAfterwardsEvenFromZero()
        CheckRate("FaxPrice", AddressOf AccountController.SetFaxPrice, AddressOf AccountController.GetFaxPrice)
        CheckRate("DAProCallPrice", AddressOf AccountController.SetDAProCallPrice, AddressOf AccountController.GetDAProCallPrice)
        CheckRate("DACustomerPhoneLocatePrice", AddressOf AccountController.SetDACustomerPhoneLocatePrice, AddressOf AccountController.GetDACustomerPhoneLocatePrice)
    End Sub

    ''' <summary>
    ''' The rate read first is set back so later tests see it. Setting 0 before 1.25 shows that a
    ''' zero rate still leaves a row, which the next set replaces, so one row remains.
    ''' </summary>
    Private Shared Sub CheckRate(ByVal name As String, ByVal setRate As Action(Of Decimal), ByVal getRate As Func(Of Decimal))
        Dim before As Decimal = getRate()
        Sql("accountdb", "DELETE FROM ""AccountDictionary"" WHERE ""Name"" = @p0", name)
        Assert.Equal(0D, getRate())
        setRate(0D)
        setRate(1.25D)
        Assert.Equal(1.25D, getRate())
        setRate(before)
        Assert.Equal(before, getRate())
        Assert.Equal(1L, Sql("accountdb", "SELECT count(*) FROM ""AccountDictionary"" WHERE ""Name"" = @p0", name))
    End Sub

End Class
