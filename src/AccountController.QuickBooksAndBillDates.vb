' Keeps account-level settings as keyed dictionary entries, read through GetDictionaryItems and
' written through UpdateDictionaryItem, and builds QuickBooks and billing helpers on top of them.
' SyncInvoicesWithQuickBooks records a SyncDate entry only after a successful sync.
' GetLastSyncDate reads that entry back, and IsSyncDataAvailable compares invoice dates against
' it. The bill-date methods parse the comma-separated day numbers in
' My.Settings.ScheduledBillDates in listed order, so the days are expected to ascend.
' GetNextCalculatedBillDate moves the scheduled date back off weekends and holidays, and the
' remaining methods split phone digit strings and delegate recurring charges to a pricing
' provider.
Imports System.Web.Security
Imports System.Web.UI
Imports System.Linq.Expressions
Imports RenbeVio
Imports RenbeVio.Accounting.DataEntities
Imports RenbeVio.Accounting.Objects
Imports RenbeVio.Accounting.Emails
Imports RenbeVio.Accounting.Data
Imports BeaconException

Partial Public Class AccountController

    ''' <summary>
    ''' Builds a value-to-label map for the GatewayGroupId entries. Each label is the value, a
    ''' comma, at most the first 20 characters of the description and an ellipsis, so value 7 with
    ''' description "Retail stores in the north region" gives "7, Retail stores in the...". A
    ''' Nothing list gives an empty map.
    ''' </summary>
    Public Shared Function GetGatewayGroupIds() As Dictionary(Of String, String)
        Dim gatewayGroupAccountDictionary As List(Of AccountDictionary) = GetDictionaryItems("GatewayGroupId")
        Dim gatewayGroupDictionary As Dictionary(Of String, String) = New Dictionary(Of String, String)

        Dim shortDescription As String
        If gatewayGroupAccountDictionary IsNot Nothing Then
            For Each accountdict As AccountDictionary In gatewayGroupAccountDictionary
                shortDescription = String.Empty

                If accountdict.Description.Length > 20 Then
                    shortDescription = accountdict.Description.Substring(0, 20)
                Else
                    shortDescription = accountdict.Description
                End If

                ' Only the first entry for each value is kept; later duplicates are skipped rather
                ' than making Add throw.
                If Not gatewayGroupDictionary.ContainsKey(accountdict.Value) Then gatewayGroupDictionary.Add(accountdict.Value, String.Format("{0}, {1}...", accountdict.Value, shortDescription))
            Next
        End If

        Return gatewayGroupDictionary
    End Function

    Public Shared Sub InsertMerchantCredentials(ByVal merchantId As String, ByVal merchantKey As String)
        ' Both credentials are stored as separate entries, which GetMerchantId and GetMerchantKey
        ' read back by the same keys.
        Call UpdateDictionaryItem("MerchantId", merchantId, "GatewayId")
        Call UpdateDictionaryItem("MerchantKey", merchantKey, "GatewayKey")
    End Sub

    Public Shared Function GetMerchantKey() As String
        Dim MerchantKeyAccountDictionary As List(Of AccountDictionary) = GetDictionaryItems("MerchantKey")

        If MerchantKeyAccountDictionary IsNot Nothing Then
            ' When several entries share the key, the first one returned is used.
            Return MerchantKeyAccountDictionary.First.Value
        Else
            Return String.Empty
        End If

    End Function

    Public Shared Function GetMerchantId() As String

        Dim MerchantIdAccountDictionary As List(Of AccountDictionary) = GetDictionaryItems("MerchantId")

        If MerchantIdAccountDictionary IsNot Nothing Then
            Return MerchantIdAccountDictionary.First.Value
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Returns every transaction whose QBInvoiceNumber is null or empty, meaning it has not yet
    ''' been matched to a QuickBooks invoice. When there are none, it returns an empty list rather
    ''' than Nothing.
    ''' </summary>
    Public Shared Function ExportTransactions() As List(Of Transactions)
        Using conEntities As AccountDBEntities = New AccountDBEntities
            Dim nullTrxs = From trx In conEntities.Transactions Where String.IsNullOrEmpty(trx.QBInvoiceNumber)
            ' The count and the ToList each run the query against the database. The list is built
            ' before the Using block disposes the context.
            Dim nullTrxsCount As Integer = nullTrxs.Count

            If nullTrxsCount > 0 Then
                Return nullTrxs.ToList
            Else
                Return New List(Of Transactions)
            End If
        End Using

    End Function

    <Obsolete()> _
    Public Shared Sub UpdateTransaction(ByVal trxId As Integer, ByVal quickBooksInvoiceId As String)
        Using Con As New AccountDBEntities()
            Dim objectSet As IQueryable(Of Transactions) = Con.Transactions
            Dim matchingTrxs = From trx In objectSet Where trx.TransactionId = trxId
            Dim matchingTrxsCount As Integer = matchingTrxs.Count

            If matchingTrxsCount > 0 Then
                ' Only the first matching row is changed, and SaveChanges runs only when a match
                ' exists, so an unknown id does nothing.
                matchingTrxs.First.QBInvoiceNumber = quickBooksInvoiceId
                Con.SaveChanges()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The sync date is written only when SyncInvoices returns True, so after a failed sync the
    ''' earlier date stays and IsSyncDataAvailable keeps comparing against it.
    ''' </summary>
    Public Shared Sub SyncInvoicesWithQuickBooks(ByVal qbConfig As String, ByVal qbConnection As String)
        Dim quickBooksController As QuickBooksSyncController = New QuickBooksSyncController(qbConfig, qbConnection)

        ' GetLastSyncDate reads this back under the invariant culture, whatever the server's culture.
        If quickBooksController.SyncInvoices Then UpdateDictionaryItem("SyncDate", Date.Now.ToString("MM/dd/yyyy hh:mm:ss.fff tt", Globalization.CultureInfo.InvariantCulture), "Last Quickbooks Sync")

    End Sub

    Public Shared Function GetLastSyncDate() As Date
        ' 1 January 1980 is returned when no SyncDate entry exists, so every invoice created after
        ' it counts as new to IsSyncDataAvailable.
        Dim syncDate As Date = New Date(1980, 1, 1)

        Dim syncDateList As List(Of AccountDictionary) = GetDictionaryItems("SyncDate")
        If syncDateList IsNot Nothing Then
            ' Parsing under the invariant culture matches the format written by
            ' SyncInvoicesWithQuickBooks; a value in some other format makes Date.Parse throw.
            If syncDateList.Count > 0 Then syncDate = Date.Parse(syncDateList.First.Value, Globalization.CultureInfo.InvariantCulture)
        End If

        Return syncDate

    End Function

    Public Shared Function IsSyncDataAvailable() As Boolean
        Using Con As New AccountDBEntities()
            Dim lastSyncDate As Date = GetLastSyncDate()
            Dim objectSet As IQueryable(Of Invoices) = Con.Invoices
            ' An invoice is pending when it was created after the last sync, was updated after it,
            ' or has no QuickBooks invoice number yet. Only ids are selected because just the
            ' count is used.
            Dim invoiceIds = (From invoice In objectSet Where (invoice.CreatedDate > lastSyncDate) OrElse (invoice.UpdatedDate.HasValue AndAlso invoice.UpdatedDate > lastSyncDate) OrElse String.IsNullOrEmpty(invoice.QBInvoiceNumber) Select invoice.InvoiceId)

            If invoiceIds.Count > 0 Then
                Return True
            Else
                Return False
            End If


        End Using
    End Function

    Public Shared Sub UpdateQuickBooksIp(ByVal ipAddress As String)
        Call UpdateDictionaryItem("QBIpAddress", ipAddress, "QBIpAddress")
    End Sub

    Public Shared Function GetQuickBooksIp() As String
        Dim qbIpList As List(Of AccountDictionary) = GetDictionaryItems("QBIpAddress")
        If qbIpList Is Nothing Then
            ' With no stored entry, the QuickBooks host defaults to localhost.
            Return "localhost"
        Else
            Return qbIpList.First.Value
        End If
    End Function

#Region "Pricing Providers"

    Public Shared Function GetPricingProviderNames() As List(Of String)
        Return PricingConfigurationManager.GetProviderNames
    End Function

    ''' <summary>
    ''' Splits a digit string by length. Seven characters give prefix and suffix, ten add an area
    ''' code, and longer strings put everything past the tenth character in ext, so "5551234567890"
    ''' gives 555, 123, 4567 and 890. Out parameters not set by the matched length are left
    ''' unchanged, and other lengths return False.
    ''' </summary>
    Public Shared Function PhoneNumberTryParse(ByVal phoneNumber As String, ByRef areaCode As String, ByRef prefix As String, ByRef suffix As String, ByRef ext As String) As Boolean
        If String.IsNullOrEmpty(phoneNumber) Then Return False

        If phoneNumber.Length = 7 Then
            prefix = phoneNumber.Substring(0, 3)
            suffix = phoneNumber.Substring(3)
            Return True
        End If

        If phoneNumber.Length = 10 Then
            areaCode = phoneNumber.Substring(0, 3)
            prefix = phoneNumber.Substring(3, 3)
            suffix = phoneNumber.Substring(6)
            Return True
        End If

        If phoneNumber.Length > 10 Then
            areaCode = phoneNumber.Substring(0, 3)
            prefix = phoneNumber.Substring(3, 3)
            suffix = phoneNumber.Substring(6, 4)
            ext = phoneNumber.Substring(10)
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Follows the same length rules as PhoneNumberTryParse to build display text, so "5551234567"
    ''' becomes "(555) 123-4567". Other lengths are returned as given.
    ''' </summary>
    Public Shared Function FormatPhoneNumber(ByVal phoneNumber As String) As String
        If phoneNumber.Length = 7 Then
            Return String.Format("{0}-{1}", phoneNumber.Substring(0, 3), phoneNumber.Substring(3))
        End If

        If phoneNumber.Length = 10 Then
            Return String.Format("({0}) {1}-{2}", phoneNumber.Substring(0, 3), phoneNumber.Substring(3, 3), phoneNumber.Substring(6))
        End If

        If phoneNumber.Length > 10 Then
            Return String.Format("({0}) {1}-{2} ext.{3}", phoneNumber.Substring(0, 3), phoneNumber.Substring(3, 3), phoneNumber.Substring(6, 4), phoneNumber.Substring(10))
        End If

        Return phoneNumber
    End Function

    Public Shared Function CalculateRecurringCharge(ByRef accountService As AccountService) As Decimal
        ' The provider is looked up by the service's name, and the charge comes entirely from that
        ' provider's CalculateCharge.
        Dim pricingProvider As IPricingProvider = PricingConfigurationManager.GetPricingProvider(accountService.Service.ServiceName)
        Return pricingProvider.CalculateCharge(accountService)
    End Function

#End Region

#Region "Billing Metrics"

    ''' <summary>
    ''' Compares today's day of month with each adjacent pair of listed days. With "5,20" and today
    ''' the 12th, the 5th is passed and 12 falls between 5 and 20, giving the 20th of this month.
    ''' </summary>
    Public Shared Function GetNextScheduledBillDate() As Date
        Dim billDateTemp As Integer
        Dim nextBillDateTemp As Integer
        Dim nextDateTemp As Date
        Dim billDate As Date

        Dim billDay As Integer = Date.Now.Day

        Dim billAndNext = My.Settings.ScheduledBillDates.Split(",")

        For i As Integer = 0 To billAndNext.Length
            billDateTemp = Convert.ToInt32(billAndNext(i))

            ' The first listed day on or after today is this month's next bill date; with "5,20"
            ' and today the 3rd, this gives the 5th.
            If billDay <= billDateTemp Then
                Return New Date(Date.Now.Year, Date.Now.Month, billDateTemp)
            End If

            If Not ((i + 1) >= billAndNext.Length) Then
                nextBillDateTemp = Convert.ToInt32(billAndNext(i + 1))

                If billDay > billDateTemp AndAlso billDay <= nextBillDateTemp Then
                    Return New Date(Date.Now.Year, Date.Now.Month, nextBillDateTemp)
                End If
            Else
                ' Past the last listed day, this returns the first listed day of next month;
                ' AddMonths carries the year over in December.
                nextDateTemp = Date.Now.AddMonths(1)
                Return New Date(nextDateTemp.Year, Date.Now.AddMonths(1).Month, Convert.ToInt32(billAndNext(0)))
            End If

        Next

        Return billDate
    End Function

    Public Shared Function GetBillingDays() As List(Of Integer)
        ' Returns the listed days in configured order; an entry that is not a number makes
        ' Convert.ToInt32 throw.
        Dim billingDays = My.Settings.ScheduledBillDates.Split(",")
        Dim dayNumbers As List(Of Integer) = New List(Of Integer)

        For Each day As String In billingDays
            dayNumbers.Add(Convert.ToInt32(day))
        Next

        Return dayNumbers
    End Function

    ''' <summary>
    ''' With "5,20" and a scheduled date of 20 June, the loop passes 5 and stops at 20, giving 5
    ''' June.
    ''' </summary>
    Public Shared Function GetPreviousBillDate(ByVal scheduledBillDate As Date) As Date
        Dim billDateTemp As Integer = 0
        Dim prevBillDateTemp As Integer = 0

        Dim billAndNext = My.Settings.ScheduledBillDates.Split(",")

        For i As Integer = 0 To billAndNext.Length - 1
            billDateTemp = Convert.ToInt32(billAndNext(i))

            ' A date moved off its listed day, such as to the Friday before a weekend, stops at the
            ' next listed day, so the previous one is the last listed day before the date.
            If scheduledBillDate.Day <= billDateTemp Then
                Exit For
            End If

            ' Holds the last listed day strictly before the scheduled day. It stays 0 if the first
            ' entry already reaches that day.
            prevBillDateTemp = billDateTemp
        Next

        ' Zero means the scheduled day is on or before the first entry, so the last entry of the
        ' previous month is used. With "1,15" and 1 March, this gives 15 February.
        If (prevBillDateTemp = 0) Then
            Return New Date(scheduledBillDate.AddMonths(-1).Year, scheduledBillDate.AddMonths(-1).Month, CInt(billAndNext.Last))
        Else
            Return New Date(scheduledBillDate.Year, scheduledBillDate.Month, prevBillDateTemp)
        End If
    End Function

    Public Shared Function GetNextCalculatedBillDate() As Date
        ' The scheduled date is only ever moved earlier, never later, so billing falls on a
        ' business day at or before the listed day.
        Dim nextBillDate As Date = GetNextScheduledBillDate()

        ' Nothing for a Date is the default 1 January 0001, which is what billDate holds in
        ' GetNextScheduledBillDate when no branch returns.
        If nextBillDate <> Nothing Then
            Dim currentDate As Date = New Date(nextBillDate.Ticks)
            Dim busDay As New BusinessDate

            ' Holidays are checked both before and after the weekend shift. A Monday holiday moves
            ' to Sunday and then to Friday, and that Friday is checked again. A Saturday bill day
            ' with a Friday holiday ends on Thursday.
            If busDay.IsHoliday(currentDate) Then currentDate = currentDate.AddDays(-1)
            If currentDate.DayOfWeek = DayOfWeek.Saturday Or currentDate.DayOfWeek = DayOfWeek.Sunday Then
                If currentDate.DayOfWeek = DayOfWeek.Saturday Then
                    currentDate = currentDate.AddDays(-1)
                Else
                    currentDate = currentDate.AddDays(-2)
                End If
            End If
            If busDay.IsHoliday(currentDate) Then currentDate = currentDate.AddDays(-1)

            Return currentDate
        Else
            Return Nothing
        End If

    End Function

#End Region

End Class
