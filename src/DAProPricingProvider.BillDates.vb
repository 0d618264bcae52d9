Partial Public Class DAProPricingProvider

#Region " Set Previous Bill Date "
    ''' <summary>
    ''' Sets the previous bill date of the passed account service: the day it was last billed on.
    ''' </summary>
    Private Sub setPreviousBillDate(ByVal accountService As Objects.AccountService)
        _previousBillDate = AccountController.GetLastBillDate(accountService)
    End Sub
#End Region

End Class
