' Reports whether the latest invoice charged to a payment method is anything other than Paid, and
' defines the exceptions for discount, Sage payment and pricing errors. LastTransactionFailed
' queries the account database directly and keeps no state. SagePaymentsException keeps the Sage
' code and text it was given and turns them into the message that callers read.
Imports RenbeVio.Accounting.Objects
Imports RenbeVio.Accounting.Data
Imports RenbeVio.Accounting.DataEntities
Imports RenbeVio.Accounting.Emails
Imports System.Net.Mail
Imports System.Random
Imports System.IO.Path
Imports System.IO.File

Partial Public Class AccountController

#Region "Shopping Cart"

    ''' <summary>
    ''' Returns true if the last line item with AccountPayentMethodId = paymentMethodId, the invoice was rejected
    ''' </summary>
    Public Shared Function LastTransactionFailed(ByVal paymentMethodId As Integer) As Boolean
        Using db As New AccountDBEntities
            Dim currentDate As DateTime = DateTime.Now
            ' Matches line items tied to the payment method either through their account service
            ' or directly, keeps only invoices dated before now, and takes the status of the
            ' newest one.
            Dim result = From lineItems In db.LineItems
                         Where (lineItems.AccountServices.AccountPaymentMethods.AccountPaymentMethodId = paymentMethodId OrElse lineItems.AccountPaymentMethods.AccountPaymentMethodId = paymentMethodId) AndAlso lineItems.Invoices.InvoiceDate < currentDate
                         Order By lineItems.Invoices.InvoiceDate Descending
                         Select lineItems.Invoices.InvoiceStatus
                         Take 1

            ' With no matching line item there is no history, so control falls through to the
            ' final return and the method reports no failure.
            If result.Count = 1 Then
                Dim invoiceStatus As Integer = result.First()

                ' Only Paid reads as success. Every other status, including unknown ones,
                ' counts as failed.
                Select Case invoiceStatus
                    Case Objects.InvoiceStatus.Paid
                        Return False
                    Case Else
                        Return True
                End Select
            End If
        End Using
        Return False
    End Function

#End Region

End Class

Public Class DiscountException
    Inherits Exception

    ''' <summary>
    ''' Exception for when we're attempting to apply a discount somewhere when there is no total to discount from
    ''' </summary>
    Public Sub New()
        ' The message is fixed, so callers cannot add detail about which line item had no total.
        MyBase.New("Total of the Line Item is 0 or less")
    End Sub

End Class

<Serializable()> _
Public Class SagePaymentsException
    Inherits Exception

    Private _sageErrorMessage As String
    Private _sageErrorCode As String

    Private _message As String = "Internal Error."

    Public Property SageErrorMessage() As String
        Get
            Return _sageErrorMessage
        End Get
        Set(ByVal value As String)
            _sageErrorMessage = value
        End Set
    End Property

    Public Property SageErrorCode() As String
        Get
            Return _sageErrorCode
        End Get
        Set(ByVal value As String)
            _sageErrorCode = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the text chosen by setMessage instead of the base exception message.
    ''' </summary>
    Public Overrides ReadOnly Property Message() As String
        Get
            Return _message
        End Get
    End Property

    Public Sub New(ByVal code As String, ByVal message As String)
        _sageErrorCode = code
        _sageErrorMessage = message
        ' This runs after _sageErrorMessage is assigned because two of the branches read that
        ' field.
        setMessage(code)
    End Sub

    Private Sub setMessage(ByVal errorCode As String)
        ' For example, code "12345" with message "Declined" gives "Payment Rejected: Declined",
        ' code "-1" passes the message through unchanged, and both listed all-digit codes give the
        ' generic service text.
        Select Case errorCode
            Case "-1"
                _message = _sageErrorMessage
            Case "000000", "999999"
                _message = "Sage Service Error."
            Case Else
                _message = String.Format("Payment Rejected: {0}", _sageErrorMessage)
                Return
        End Select
    End Sub
End Class
Public Class PricingException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
