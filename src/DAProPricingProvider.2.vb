Partial Public Class DAProPricingProvider

#Region " Set Previous Bill Date "
    ''' <summary>
    ''' Sets the previous bill date of the passed account service: the scheduled bill date before
    ''' the next one, or the service's initial bill date when the service started after it.
    ''' </summary>
    Private Sub setPreviousBillDate(ByVal accountService As Objects.AccountService)
        _previousBillDate = AccountController.GetPreviousBillDate(AccountController.GetNextScheduledBillDate())
        If accountService.InitialBillDate > _previousBillDate Then _previousBillDate = accountService.InitialBillDate
    End Sub
#End Region

End Class
