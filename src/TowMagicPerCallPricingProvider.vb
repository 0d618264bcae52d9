' Prices a per-call service for one account service over a billing window. CreateLineItem and
' CalculateCharge both run doCalculation, which loads matching call log rows, fetches the fax
' count from the TowMagic web service, may send a notice email, and prices the result with two
' pricing tiers. doCalculation stores the call count, fax count and call rate in fields.
' CreateLineItem reads them afterwards for its comment text, so those fields always reflect the
' most recent calculation on this instance.
Imports System.Net.Mail
Imports RenbeVio.Accounting.Objects
Imports RenbeVio.Accounting.DataEntities
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports RenbeVio.Accounting.Data
Imports RenbeVio.Accounting.Emails

Partial Public Class TowMagicPerCallPricingProvider
    Implements IPricingProvider
    'Fields
    Private Const FAX_SOURCE_VALUE As Integer = 1
    ''' <summary>
    ''' Read once when the instance is created, so every fax in every calculation on this instance
    ''' is charged at this rate.
    ''' </summary>
    Private _faxRate As Decimal = AccountController.GetFaxPrice()
    Private _currentBillDate As Date
    Private _previousBillDate As Date
    ''' <summary>
    ''' These three fields are set by doCalculation and read by CreateLineItem right after it
    ''' returns.
    ''' </summary>
    Private _callCount As Integer = 0
    Private _faxCount As Integer = 0
    Private _callRate As Decimal = 0
    'Methods
    Public Function CreateLineItem(ByVal accountService As  _
    RenbeVio.Accounting.Objects.AccountService) As   _
    RenbeVio.Accounting.Objects.LineItem Implements  _
    IPricingProvider.CreateLineItem

        ' At least one pricing tier must exist. doCalculation uses the tiers only when there are
        ' exactly two.
        If accountService.Service.ServicePricing.Count <= 0 Then
            Throw New PricingException("Service Pricing is not setup " _
                                       & "correctly for " & accountService.DisplayText)
        End If
        Dim price As Decimal
        Dim lineItem As New LineItem
        price = CDec(doCalculation(accountService, True))
        ' The discount is subtracted from the full charge. For example, a charge of 50 with a
        ' discount of 50 gives 0, which triggers DiscountException below.
        lineItem.Price = price - accountService.DiscountAmount
        lineItem.AccountService = accountService
        lineItem.Comments = String.Format("({0} call(s) @ {1})",  _
                                        _callCount, _callRate)
        If _faxCount > 0 Then
            lineItem.Comments &= String.Format("{0}({1} faxes @ {2})", _
                                               vbNewLine, _faxCount, _
                                               _faxRate.ToString("C"))

        End If
        If lineItem.Price <= 0 Then
            Throw New DiscountException()
        End If
        Return lineItem
    End Function

    Public Function CalculateCharge(ByVal accountService As  _
    RenbeVio.Accounting.Objects.AccountService) As  _
    Decimal Implements  _
    IPricingProvider.CalculateCharge
        ' Passing False computes the charge without sending any notice email.
        Return CDec(doCalculation(accountService, False))

    End Function

    Private Function doCalculation(ByVal accountService As AccountService,
                                  ByVal sendEmail As Boolean) As Object
        ' Calls are selected from the previous bill date inclusive up to the current bill date
        ' exclusive.
        setPreviousBillDate(accountService)
        Dim assistantEntities As New DAAssistantEntities

        ' A call matches only if its MC maps to a user MC with the same BSMC_ID and contractor
        ' that belongs to this account service.
        Dim callQuery = From calls In assistantEntities.DDCallLog _
                        Join daaMc In assistantEntities.DAAMC _
                        On calls.MCKey Equals daaMc.MCKey _
                        Join userMc In assistantEntities.DAAUserMC _
                        On daaMc.BSMC_ID Equals userMc.BSMC_ID _
                        And calls.Contractor_ID Equals userMc.Contractor_ID _
                        Where calls.DDDSPTime >= PreviousBillDate _
                        AndAlso calls.DDDSPTime < CurrentBillDate _
                        AndAlso userMc.AccountServiceId = accountService.Id _
                        Select calls.DDCall_ID, calls.BSMC_ID, _
                        calls.SourceType, calls.User_ID
        'Create a temporary list so that if enumerated upon, re-evaluation of 
        'the query doesn't occur
        Dim callsList = callQuery.ToList
        ' The calls are in memory now, so the context and its connection are released.
        assistantEntities.Dispose()

        'Get the call count for TowMagic
        _callCount = callsList.Distinct().Count()

        'Get the fax count from the web service
        Dim towMagicService As New TowMagicService.TowMagicService
        'Pass the TowMagic ID, the previous bill date, and current 
        'bill date to the web service
        If accountService.BSCId > -1 Then
            ' A negative count from the service is treated as a failure.
            _faxCount =  _
            towMagicService.GetJobImporterFaxCount( _
            accountService.BSCId, PreviousBillDate, CurrentBillDate)
            If _faxCount < 0 Then Throw New Exception _
                ("Error occured when fetching fax count")
        Else
            ' A BSCId of -1 or less aborts the whole calculation, so no charge is produced without
            ' a fax count.
            Throw New Exception("Error occured when fetching fax count." & _
                                " No TowMagic ID on record")
        End If
         
        'Count the calls with a BSMC ID above 6, which are towmagic calls
        Dim towMagCalls = callsList.Where(Function(calls) _
            calls.BSMC_ID > 6).Count


        ' Services whose name contains "Pro" get a notice (flag False) when no TowMagic calls were
        ' found. Other services get one (flag True) when some were found.
        If accountService.DisplayText.Contains("Pro") Then
            If towMagCalls = 0 Then
                If sendEmail Then
                    Dim message As MailMessage = New  _
                     TowMagicPerCallNotice(accountService, False)
                    EmailManager.SendEmail(message)
                End If
            End If
        Else
            If towMagCalls > 0 Then
                If sendEmail Then
                    Dim message As MailMessage = New  _
                    TowMagicPerCallNotice _
                    (accountService, True)
                    EmailManager.SendEmail(message)
                End If
            End If
        End If

        ' Tier 0 holds the call threshold and base price, and tier 1 holds the per-call price. For
        ' example, with threshold 100, base 50 and per-call 0.75: 80 calls cost 50, while 120
        ' calls cost 120 × 0.75 = 90. Every call is charged, not only the excess. Ten faxes at
        ' 1.00 would add 10.
        If accountService.Service.ServicePricing.Count = 2 Then
            Dim callPrice As Decimal
            _callRate = accountService.Service.ServicePricing(1).Price
            'Charge the base rate if call count isn't exceeded
            If _callCount < accountService.Service.ServicePricing(0).Count _
            Then
                callPrice += accountService.Service.ServicePricing(0).Price

                'Call count exceeded, charge per call
            Else
                callPrice += _callCount * accountService.Service. _
                                                    ServicePricing(1).Price

            End If
            callPrice += (_faxCount * _faxRate)

            Return callPrice
        Else
            ' With any other number of tiers the charge is 0, so CreateLineItem's price becomes
            ' minus the discount.
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Read by the call query and the fax request after setPreviousBillDate runs at the start of
    ''' doCalculation.
    ''' </summary>
    Private ReadOnly Property PreviousBillDate() As Date
        Get
            Return _previousBillDate
        End Get
    End Property

End Class
