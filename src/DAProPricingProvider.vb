Imports RenbeVio.Accounting.DataEntities, RenbeVio.Accounting.Objects, RenbeVio.Accounting.Data

Public Partial Class DAProPricingProvider
    Implements IPricingProvider
#Region " Private Attributes "
    Private _customerLocatePrice As Decimal = AccountController.GetDACustomerPhoneLocatePrice()
    Private _customerLocateCount As Integer = 0

    Private _callPrice As Decimal = AccountController.GetDAProCallPrice()
    Private _callCount As Integer = 0
    Private _callPriceMinimum As Decimal = 0.0
    Private _currentBillDate As Date
    Private _previousBillDate As Date
#End Region

#Region " Public Functions "

#Region " Create Line Item "
    ''' <summary>
    ''' Returns a line item for the current bill
    ''' </summary>
    ''' <param name="accountService">The bill to generate the line item on</param>
    ''' <returns>A line item based on the bill or one that is not persiste</returns>
    Public Function CreateLineItem(ByVal accountService As Objects.AccountService) As Objects.LineItem Implements IPricingProvider.CreateLineItem
        If accountService.Service.ServicePricing.Count <= 0 Then
            Throw New PricingException("Service Pricing is not setup correctly for " + accountService.DisplayText)
        End If
        Dim li As New Objects.LineItem
        ' CalculateCharge fills the call and locate fields that the comment text below reads,
        ' so it must run before them.
        Dim charge As Decimal = CalculateCharge(accountService)

        li.Price = charge - accountService.DiscountAmount
        li.AccountService = accountService

        If _callPriceMinimum > 0 Then
            li.Comments = String.Format("({0} call(s) @ {1}. {2} minimum)", _callCount, _callPrice.ToString("C"), _callPriceMinimum.ToString("C"))
        End If
        If _customerLocateCount > 0 Then
            ' Trim drops the leading line break when there is no minimum text before it.
            li.Comments = String.Format("{0}{1}({2} customer locate(s) @ {3})", li.Comments, vbNewLine, _customerLocateCount, _customerLocatePrice.ToString("C")).Trim()
        End If

        ' This check runs on the price after the discount, so a discount equal to or larger
        ' than the charge always throws.
        If li.Price <= 0 Then
            Throw New DiscountException()
        End If
        Return li
    End Function
#End Region

#Region " CalculateCharge "
    ''' <summary>
    ''' Calculates the charge for a given bill
    ''' </summary>
    ''' <returns>The calculated charge for the given bill</returns>
    Public Function CalculateCharge(ByVal accountService As Objects.AccountService) As Decimal Implements IPricingProvider.CalculateCharge
        Using adminEntities As New DAAdminEntities
            Dim query = From admin In adminEntities.DACompany
                        Where admin.BSCompany_ID = accountService.BSCId
                        Select admin.CoDAUserCount

            If query.Count > 0 Then
                ' The following line of code will set the previous bill date associated with the passed account service.
                setPreviousBillDate(accountService)

                Return getPrice(accountService, query.First())
            Else
                ' A missing company row gives a zero charge, which with no discount ends in
                ' DiscountException in CreateLineItem.
                Return 0
            End If
        End Using
    End Function
#End Region

#Region " Get Price "
    Private Function getPrice(ByVal accountService As Objects.AccountService, ByVal count As Integer) As Decimal
        Dim price As Decimal = 0

        ' A zero or negative user count returns 0 straight away, with no locate fees added.
        If count <= 0 Then
            Return price
        End If

        Dim pricing = From sp In accountService.Service.ServicePricing
                      Where sp.Count = count AndAlso sp.PricingOperator = "="
                      Select spPrice = sp.Price

        ' An exact "=" tier for the user count wins. Otherwise a single ">" row acts as a
        ' minimum for per-call pricing. With zero or several ">" rows the price stays 0, but
        ' locate fees are still added.
        If pricing.Count = 0 Then
            Dim dynamic = From sp In accountService.Service.ServicePricing
                          Where sp.PricingOperator = ">"
                          Select sp

            ' This code will account for customer locates for customers that are on a dynamic plan.
            If dynamic.Count = 1 Then
                _callPriceMinimum = dynamic.First().Price

                ' If the billing date is on or after the defined new PRO call price threshold date then keep track of add call count.  Otherwise do not keep track of calls.
                If CurrentBillDate >= My.Settings.NewDAProPricingCallCountStartDate Then
                    Using deskTopEntity = GetCompanyEntity(accountService.BSCId)
                        ' The window is half-open (previous inclusive, current exclusive), so
                        ' a record exactly on a bill date is counted in one period only.
                        Dim calls = From workOrd In deskTopEntity.WorkOrd
                                    Where workOrd.WRecTime >= PreviousBillDate AndAlso workOrd.WRecTime < CurrentBillDate
                        _callCount = calls.Count()
                    End Using
                End If

                Dim amount = _callCount * _callPrice
                ' For example, 40 calls at 2.50 gives 100.00, so a 150.00 minimum is charged.
                ' 80 calls gives 200.00, which is charged.
                price = Math.Max(_callPriceMinimum, amount)
            End If
        Else
            price = pricing.First()
        End If

#Region "Customer Locate"
        ' Return price Or If there are no locates then just return the price.
        Using adminEntities As New DAAdminEntities
            Dim locateLogs = From locateLog In adminEntities.LocateLog
                             Where locateLog.BSCompany_ID = accountService.BSCId AndAlso locateLog.OperationType = "Locate" AndAlso locateLog.IsSuccess = True AndAlso _
                                locateLog.OperationDate >= PreviousBillDate AndAlso locateLog.OperationDate < CurrentBillDate
            _customerLocateCount = locateLogs.Count
        End Using

        ' For example, 3 successful locates at 1.00 add 3.00 to the plan price.
        price += _customerLocateCount * _customerLocatePrice

        Return price
#End Region
    End Function
#End Region

#Region " GetCompanyEntity "
    ''' <summary>
    ''' Gets the desktop company entity based on the passed Back Stage Company ID.
    ''' </summary>
    ''' <param name="BSCompanyId">The Back Stage Company ID to look up and return the desktop company entity.</param>
    ''' <returns>Returns a DACompanyEntities instance based on the passed Back Stage Company ID.</returns>
    Private Function GetCompanyEntity(BSCompanyId As Integer) As DACompanyEntities
        Dim connectionString As String = Nothing
        Dim deskTopEntity As DACompanyEntities = Nothing

        Using adminEntities As New DAAdminEntities
            Dim query = From company In adminEntities.DACompany
                        Where company.BSCompany_ID = BSCompanyId
                        Select company.CoMainSQL, company.CoDatabase

            If query.Count > 0 Then
                Dim serverName As String = query.First().CoMainSQL
                Dim database As String = query.First().CoDatabase

                ' Connection string need to create an instance of DAEntities.
                connectionString = String.Format(System.Configuration.ConfigurationManager.ConnectionStrings("DADBEntities").ConnectionString, serverName, database)

                deskTopEntity = New DACompanyEntities(connectionString)
            Else
                Throw New Exception("Company Database was not found.")
            End If
        End Using

        Return deskTopEntity
    End Function
#End Region

#End Region

#Region " Private Functions "

#Region " Previous Bill Date "
    ''' <summary>
    ''' Gets the previous bill date
    ''' </summary>
    Private ReadOnly Property PreviousBillDate() As Date
        Get
            Return _previousBillDate
        End Get
    End Property
#End Region

#Region " Current Bill Date "
    ''' <summary>
    ''' Gets the current bill date
    ''' </summary>
    Private ReadOnly Property CurrentBillDate() As Date
        Get
            ' Date cannot be null, so Nothing here is its default value. The next bill date is
            ' fetched once and then cached for this instance.
            If _currentBillDate = Nothing Then
                _currentBillDate = AccountController.GetNextCalculatedBillDate()
            End If
            Return _currentBillDate
        End Get
    End Property
#End Region

#End Region

End Class
