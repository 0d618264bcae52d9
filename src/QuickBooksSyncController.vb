' Pushes billing-system invoices into QuickBooks and records payments against them, using IBizQB
' components set up from the two strings given to the constructor. SyncInvoices is the entry
' point. It selects invoices that changed since the stored cutoff, that still lack a QuickBooks
' number, or that are paid without a recorded payment, and it skips void ones. For each one,
' createInvoice runs first when no QuickBooks number exists, so the number it stores is there when
' createRecievePayment looks the invoice up through isInvoicePaid. Both steps save the changed
' invoice through AccountController.
Imports RenbeVio.Accounting.Objects

Public Class QuickBooksSyncController

    ''' <summary>
    ''' Config string applied through Config to each IBizQB component before it is used.
    ''' </summary>
    Private _qbConfig As String
    Private _qbConnection As String
    ''' <summary>
    ''' Cutoff read once in the constructor and never changed by this class, so every SyncInvoices
    ''' call on one instance compares against the same date.
    ''' </summary>
    Private _lastSync As DateTime

    Public Sub New(qbConfig As String, qbConnection As String)
        _qbConfig = qbConfig
        _qbConnection = qbConnection
        _lastSync = AccountController.GetLastSyncDate()
    End Sub

    ''' <summary>
    ''' Maps the enum to the payment method name sent with a received payment; None and any unlisted
    ''' value give an empty string.
    ''' </summary>
    Private Function getPaymentMethodName(ByVal paymentMethodType As PaymentMethodType) As String
        Select Case paymentMethodType
            Case PaymentMethodType.AmericanExpress
                Return "American Express"
            Case PaymentMethodType.Discover
                Return "Discover"
            Case PaymentMethodType.EFT
                Return "EFT"
            Case PaymentMethodType.MasterCard
                Return "Master Card"
            Case PaymentMethodType.None
                Return String.Empty
            Case PaymentMethodType.VISA
                Return "VISA"
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Searches QuickBooks by the invoice's stored QuickBooks number and loads the first search
    ''' result into an IBizQB Invoice to read IsPaid, so createInvoice must have stored that number
    ''' beforehand.
    ''' </summary>
    Private Function isInvoicePaid(ByVal invoice As Invoice) As Boolean
        Dim inv As New nsoftware.IBizQB.Invoice
        Dim invoiceSearch As New nsoftware.IBizQB.Objsearch
        invoiceSearch.Reset()
        invoiceSearch.Config(_qbConfig)

        invoiceSearch.QBConnectionString = _qbConnection
        invoiceSearch.QueryType = nsoftware.IBizQB.ObjsearchQueryTypes.InvoiceSearch
        invoiceSearch.RefNumber = invoice.QuickBooksInvoiceNumber
        invoiceSearch.Search()

        inv.QBResponseAggregate = invoiceSearch.ResultAggregate(0)

        Return inv.IsPaid
    End Function

    ''' <summary>
    ''' Adds a received payment in QuickBooks, then flags the invoice as having its payment recorded
    ''' and saves it. The flag is set even when QuickBooks already shows the invoice paid, so a
    ''' later pass neither searches nor adds a payment for it again.
    ''' </summary>
    Private Sub createRecievePayment(ByRef invoice As Invoice)
        If invoice.QuickBooksPaymentRecorded Then Return

        'find if paid
        If Not isInvoicePaid(invoice) Then

            Dim recievePayment As New nsoftware.IBizQB.Receivepayment
            Dim paymentDate As String = String.Empty
            ' Uses the date of the first successful transaction, or today when no transaction
            ' succeeded.
            Dim paidTransaction = invoice.Transactions.Find(Function(t) t.IsSuccessful)
            If Not paidTransaction Is Nothing Then
                paymentDate = paidTransaction.TransactionDate.ToString("MM/dd/yyyy")
            Else
                paymentDate = DateTime.Now.ToString("MM/dd/yyyy")
            End If

            'recievePayment
            recievePayment.Reset()
            recievePayment.QBConnectionString = _qbConnection
            recievePayment.Config(_qbConfig)
            recievePayment.CustomerId = invoice.Account.QuickBooksAccountId
            recievePayment.TransactionDate = paymentDate
            ' IBizQB takes the amount in whole cents, so an InvoiceTotal of 49.99 is sent as 4999.
            recievePayment.Amount = Convert.ToInt32(invoice.InvoiceTotal * 100)
            recievePayment.Memo = "This recieve payment was created through the billing system."
            recievePayment.ApplyTo = nsoftware.IBizQB.ReceivepaymentApplyTos.ApplyToRefNumber
            recievePayment.RefNumber = invoice.QuickBooksInvoiceNumber
            recievePayment.PaymentMethodName = getPaymentMethodName(invoice.PaymentMethod.PaymentMethodType)
            recievePayment.Add()
        End If

        invoice.QuickBooksPaymentRecorded = True
        AccountController.SaveInvoice(invoice)
    End Sub

    ''' <summary>
    ''' Builds the QuickBooks invoice from the line items. It then stores the number QuickBooks
    ''' assigns and saves the invoice, so later passes skip creation.
    ''' </summary>
    Private Sub createInvoice(ByRef invoice As Invoice)
        Dim inv As New nsoftware.IBizQB.Invoice
        inv.Reset()
        inv.Config(_qbConfig)

        inv.QBConnectionString = _qbConnection
        inv.CustomerId = invoice.Account.QuickBooksAccountId
        inv.TransactionDate = invoice.InvoiceDate.ToString("MM/dd/yyyy")
        inv.ItemCount = invoice.LineItems.Count
        Dim divideAmount As Boolean = False
        Dim divideTotal As Integer = 0

        Dim count As Integer = 0
        Dim chargeTotal As Decimal = 0

        For Each lItem As LineItem In invoice.LineItems
            chargeTotal += lItem.Price
        Next

        ' When the items add up to more than the invoice total, each item is divided by the ratio
        ' of sum to total, rounded to an integer. For example, items summing 300 against a total
        ' of 100 give a ratio of 3, so a 150 item is sent as 5000 cents. Convert.ToInt32 rounds
        ' halves to even, so a ratio of 2.5 becomes 2.
        If chargeTotal > invoice.InvoiceTotal Then
            divideAmount = True
            divideTotal = Convert.ToInt32(chargeTotal / invoice.InvoiceTotal)
        End If

        For Each lItem As LineItem In invoice.LineItems
            inv.ItemId(count) = lItem.QuickBooksProductId

            If divideAmount Then
                inv.ItemAmount(count) = Convert.ToInt32((lItem.Price / divideTotal) * 100)
                ' Memo is reassigned for every item, but all items take the same branch, so it
                ' ends as one of the two texts.
                inv.Memo = "This invoice belongs to a set of recurring charges."
            Else
                inv.ItemAmount(count) = Convert.ToInt32((lItem.Price) * 100)
                inv.Memo = "This invoice was created through the billing system."
            End If

            count += 1
        Next

        inv.Add()

        ' After Add, RefNumber holds the number QuickBooks assigned.
        invoice.QuickBooksInvoiceNumber = inv.RefNumber
        AccountController.SaveInvoice(invoice)
    End Sub

    ''' <summary>
    ''' Runs one sync pass and returns True when it completes. Any exception is rethrown and ends
    ''' the pass at that invoice, while invoices handled before it keep their saved changes.
    ''' </summary>
    Public Function SyncInvoices() As Boolean
        Try
            Dim ctx As New DataEntities.AccountDBEntities
            Dim lastSync As DateTime = _lastSync
            'get invoices
            Dim qInvoices = From invoice In ctx.Invoices
                            Where ((invoice.InvoiceDate > lastSync Or (invoice.UpdatedDate.HasValue AndAlso invoice.UpdatedDate.Value > lastSync)) Or
                                   String.IsNullOrEmpty(invoice.QBInvoiceNumber) Or
                                   (invoice.QBPaymentRecord.HasValue AndAlso invoice.QBPaymentRecord.Value = False AndAlso invoice.InvoiceStatus = CInt(InvoiceStatus.Paid))) And
                                  invoice.InvoiceStatus <> CInt(InvoiceStatus.Void)
                            Select invoice.InvoiceId
                            Distinct
            'create invoice to quick books
            If qInvoices.Count > 0 Then
                ' Each id is reloaded through AccountController to get the Invoice object the
                ' create methods take.
                For Each id As Integer In qInvoices
                    Try
                        Dim bInvoice As Invoice = AccountController.GetInvoiceById(id)
                        ' Creation comes before the payment check so that a new invoice already
                        ' has the number createRecievePayment searches by.
                        If bInvoice.QuickBooksInvoiceNumber = "" Then
                            createInvoice(bInvoice)
                        End If

                        'check if invoice is paid. if yes, create recieve payment for invoice
                        If bInvoice.InvoiceStatus = InvoiceStatus.Paid AndAlso Not bInvoice.QuickBooksPaymentRecorded Then
                            createRecievePayment(bInvoice)
                        End If
                    Catch ex As Exception
                        Throw ex
                    End Try
                Next
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return True
    End Function

End Class
