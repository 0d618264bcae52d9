Partial Public Class TowMagicPerCallPricingProvider

    ''' <summary>
    ''' Sets the previous bill date of the passed account service: the day it was last billed on.
    ''' </summary>
    Private Sub setPreviousBillDate(ByVal accountService As Objects.AccountService)
        _previousBillDate = AccountController.GetLastBillDate(accountService)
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
