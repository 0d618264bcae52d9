Partial Public Class TowMagicPerCallPricingProvider

    ''' <summary>
    ''' Sets the previous bill date of the passed account service: the scheduled bill date before
    ''' the next one, or the service's initial bill date when the service started after it.
    ''' </summary>
    Private Sub setPreviousBillDate(ByVal accountService As Objects.AccountService)
        _previousBillDate = AccountController.GetPreviousBillDate(AccountController.GetNextScheduledBillDate())
        If accountService.InitialBillDate > _previousBillDate Then _previousBillDate = accountService.InitialBillDate
    End Sub

    ''' <summary>
    ''' The next calculated bill date, fetched once and then cached for this instance.
    ''' </summary>
    Private ReadOnly Property CurrentBillDate() As Date
        Get
            If _currentBillDate = Nothing Then
                _currentBillDate = AccountController.GetNextCalculatedBillDate()
            End If
            Return _currentBillDate
        End Get
    End Property

End Class
