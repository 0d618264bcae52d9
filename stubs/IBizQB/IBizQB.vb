' Plain stand-in for nsoftware.IBizQB, a commercial QuickBooks component, with only the members
' QuickBooksSyncController calls. The QuickBooks company is an XML file named by QBConnectionString
' (created when missing) that keeps the invoices added and the payments received, amounts in cents:
' <Company><Invoice RefNumber CustomerId TransactionDate Memo><Item ItemId Amount/></Invoice>
' <Payment RefNumber CustomerId TransactionDate Amount Memo ApplyTo PaymentMethodName/></Company>
Imports System.IO
Imports System.Xml.Linq

Public Enum ObjsearchQueryTypes
    InvoiceSearch = 4
End Enum

Public Enum ReceivepaymentApplyTos
    ApplyToRefNumber = 0
End Enum

Friend Module CompanyFile

    Public Function Load(path As String) As XDocument
        If Not File.Exists(path) Then
            Dim doc As New XDocument(New XElement("Company"))
            doc.Save(path)
        End If
        Return XDocument.Load(path)
    End Function

    ''' <summary>
    ''' The invoice's XML, carrying IsPaid: whether the payments recorded against its RefNumber
    ''' add up to at least the sum of its item amounts.
    ''' </summary>
    Public Function Aggregate(doc As XDocument, invoice As XElement) As String
        Dim ref As String = invoice.@RefNumber
        Dim total As Long = invoice.<Item>.Sum(Function(i) CLng(i.@Amount))
        Dim paid As Long = doc.Root.<Payment>.Where(Function(p) p.@RefNumber = ref).Sum(Function(p) CLng(p.@Amount))
        Dim result As New XElement(invoice)
        result.SetAttributeValue("IsPaid", paid >= total)
        Return result.ToString()
    End Function

End Module

Public Class Invoice
    Private _itemIds As New List(Of String)
    Private _itemAmounts As New List(Of Integer)

    Public Property QBConnectionString As String
    Public Property CustomerId As String
    Public Property TransactionDate As String
    Public Property Memo As String
    Public Property RefNumber As String
    Public ReadOnly Property IsPaid As Boolean

    Public Sub Reset()
        QBConnectionString = Nothing : CustomerId = Nothing : TransactionDate = Nothing
        Memo = Nothing : RefNumber = Nothing : _IsPaid = False
        ItemCount = 0
    End Sub

    ''' <summary>
    ''' Ignores its argument and always returns an empty string, so no setting takes effect or can
    ''' be read back; in the IBizQB component, Config sets a name=value setting or returns the value
    ''' of a named one.
    ''' </summary>
    Public Function Config(configurationString As String) As String
        Return String.Empty
    End Function

    Public Property ItemCount As Integer
        Get
            Return _itemIds.Count
        End Get
        Set(value As Integer)
            While _itemIds.Count < value
                _itemIds.Add(Nothing) : _itemAmounts.Add(0)
            End While
            _itemIds.RemoveRange(value, _itemIds.Count - value)
            _itemAmounts.RemoveRange(value, _itemAmounts.Count - value)
        End Set
    End Property

    Public Property ItemId(index As Integer) As String
        Get
            Return _itemIds(index)
        End Get
        Set(value As String)
            _itemIds(index) = value
        End Set
    End Property

    ''' <summary>Whole cents.</summary>
    Public Property ItemAmount(index As Integer) As Integer
        Get
            Return _itemAmounts(index)
        End Get
        Set(value As Integer)
            _itemAmounts(index) = value
        End Set
    End Property

    ''' <summary>
    ''' The invoice as XML (what Objsearch.ResultAggregate returns); setting it loads the invoice.
    ''' </summary>
    Public Property QBResponseAggregate As String
        Get
            Return toXml().ToString()
        End Get
        Set(value As String)
            Dim x As XElement = XElement.Parse(value)
            RefNumber = x.@RefNumber : CustomerId = x.@CustomerId
            TransactionDate = x.@TransactionDate : Memo = x.@Memo
            _IsPaid = x.@IsPaid IsNot Nothing AndAlso CBool(x.@IsPaid)
            _itemIds = x.<Item>.Select(Function(i) i.@ItemId).ToList()
            _itemAmounts = x.<Item>.Select(Function(i) CInt(i.@Amount)).ToList()
        End Set
    End Property

    ''' <summary>Stores the invoice in the company file under the next reference number.</summary>
    Public Sub Add()
        Dim doc As XDocument = CompanyFile.Load(QBConnectionString)
        Dim last As Integer = doc.Root.<Invoice>.Select(Function(i) CInt(i.@RefNumber)).DefaultIfEmpty(0).Max()
        RefNumber = (last + 1).ToString()
        doc.Root.Add(toXml())
        doc.Save(QBConnectionString)
    End Sub

    Private Function toXml() As XElement
        Dim x As New XElement("Invoice", New XAttribute("RefNumber", If(RefNumber, "")),
                              New XAttribute("CustomerId", If(CustomerId, "")),
                              New XAttribute("TransactionDate", If(TransactionDate, "")),
                              New XAttribute("Memo", If(Memo, "")))
        For i As Integer = 0 To _itemIds.Count - 1
            x.Add(New XElement("Item", New XAttribute("ItemId", If(_itemIds(i), "")), New XAttribute("Amount", _itemAmounts(i))))
        Next
        Return x
    End Function
End Class

Public Class Objsearch
    Private _results As New List(Of String)

    Public Property QBConnectionString As String
    Public Property QueryType As ObjsearchQueryTypes
    Public Property RefNumber As String

    Public Sub Reset()
        QBConnectionString = Nothing : QueryType = ObjsearchQueryTypes.InvoiceSearch : RefNumber = Nothing
        _results.Clear()
    End Sub

    ''' <summary>
    ''' As in Invoice.Config, the argument is ignored and the result is always empty.
    ''' </summary>
    Public Function Config(configurationString As String) As String
        Return String.Empty
    End Function

    ''' <summary>Finds the stored invoices with RefNumber.</summary>
    Public Sub Search()
        Dim doc As XDocument = CompanyFile.Load(QBConnectionString)
        _results = doc.Root.<Invoice>.Where(Function(i) i.@RefNumber = RefNumber).Select(Function(i) CompanyFile.Aggregate(doc, i)).ToList()
    End Sub

    Public ReadOnly Property ResultAggregate(index As Integer) As String
        Get
            Return _results(index)
        End Get
    End Property
End Class

Public Class Receivepayment
    Public Property QBConnectionString As String
    Public Property CustomerId As String
    Public Property TransactionDate As String
    ''' <summary>Whole cents.</summary>
    Public Property Amount As Integer
    Public Property Memo As String
    Public Property ApplyTo As ReceivepaymentApplyTos
    Public Property RefNumber As String
    Public Property PaymentMethodName As String

    Public Sub Reset()
        QBConnectionString = Nothing : CustomerId = Nothing : TransactionDate = Nothing : Amount = 0
        Memo = Nothing : ApplyTo = ReceivepaymentApplyTos.ApplyToRefNumber : RefNumber = Nothing : PaymentMethodName = Nothing
    End Sub

    ''' <summary>
    ''' As in Invoice.Config, the argument is ignored and the result is always empty.
    ''' </summary>
    Public Function Config(configurationString As String) As String
        Return String.Empty
    End Function

    ''' <summary>Records the payment against RefNumber in the company file.</summary>
    Public Sub Add()
        Dim doc As XDocument = CompanyFile.Load(QBConnectionString)
        doc.Root.Add(New XElement("Payment", New XAttribute("RefNumber", If(RefNumber, "")),
                                  New XAttribute("CustomerId", If(CustomerId, "")),
                                  New XAttribute("TransactionDate", If(TransactionDate, "")),
                                  New XAttribute("Amount", Amount),
                                  New XAttribute("Memo", If(Memo, "")),
                                  New XAttribute("ApplyTo", ApplyTo.ToString()),
                                  New XAttribute("PaymentMethodName", If(PaymentMethodName, ""))))
        doc.Save(QBConnectionString)
    End Sub
End Class
