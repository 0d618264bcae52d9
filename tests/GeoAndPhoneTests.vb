''' <summary>
''' Checks the countries and states GeoManager reads, and how AccountController splits and formats
''' digit strings as phone numbers.
''' </summary>
Public Class GeoAndPhoneTests

    <Fact>
    Public Sub CountriesAndStatesComeFromTheBundledResource()
        Assert.Contains(GeoManager.GetCountries(), Function(c) c.Abbreviation = "US")
        Dim provinces = GeoManager.GetStates("CA")
        Assert.Contains(provinces, Function(s) s.Abbreviation = "ON" AndAlso s.Name = "Ontario")
        ' The count pins the whole Canadian list, not just the Ontario entry.
        Assert.Equal(13, provinces.Count)
        ' An unknown country throws rather than answering an empty list.
        Assert.Throws(Of InvalidOperationException)(Function() GeoManager.GetStates("XX"))
    End Sub

    <Fact>
    Public Sub PhoneNumbersAreSplitAndFormattedByLength()
        Dim area As String = "", prefix As String = "", suffix As String = "", ext As String = ""
        Assert.True(AccountController.PhoneNumberTryParse("5551234567", area, prefix, suffix, ext))
        Assert.Equal({"555", "123", "4567", ""}, {area, prefix, suffix, ext})
        ' Digits past the tenth become the extension: twelve digits leave '89'.
        Assert.True(AccountController.PhoneNumberTryParse("555123456789", area, prefix, suffix, ext))
        Assert.Equal("89", ext)
        ' Reset so the seven-digit check sees only what that call writes to area and ext.
        area = "" : ext = ""
        Assert.True(AccountController.PhoneNumberTryParse("1234567", area, prefix, suffix, ext))
        Assert.Equal({"", "123", "4567"}, {area, prefix, suffix})
        ' Five digits fail to parse, and FormatPhoneNumber then returns them unchanged.
        Assert.False(AccountController.PhoneNumberTryParse("12345", area, prefix, suffix, ext))

        Assert.Equal("(555) 123-4567", AccountController.FormatPhoneNumber("5551234567"))
        Assert.Equal("(555) 123-4567 ext.89", AccountController.FormatPhoneNumber("555123456789"))
        ' Without an area code only prefix and suffix are shown.
        Assert.Equal("123-4567", AccountController.FormatPhoneNumber("1234567"))
        Assert.Equal("12345", AccountController.FormatPhoneNumber("12345"))
    End Sub

End Class
