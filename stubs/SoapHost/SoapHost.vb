' Hosts two outside SOAP 1.1 services on http://127.0.0.1:8731/ (run: mono SoapHost.exe):
' /sage      a plain stand-in for the Sage Payments recurring billing web service. It keeps customers,
'            groups, schedules and payers in memory and answers new ids. Sales are declined unless
'            approval was switched on with POST /control/approve (body "true" or "false").
' /towmagic  a small working replacement for the TowMagic web service: GetJobImporterFaxCount counts
'            the user's fax jobs ("DDCallLog" rows with "SourceType" 1) in the DAAssistant database.
' The operation is the SOAP Body's first element; Sage answers are a DataSet (schema + diffgram).
Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml
Imports Npgsql

Module SoapHost
    Private ReadOnly SoapNs As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const SageNs As String = "https://www.sagepayments.net/web_services/vterm_extensions/RECURRING"
    Private Const TowMagicNs As String = "http://tows.example/"

    Private Class Payer
        Public CustomerId As Integer
        Public CardNumber As String
    End Class

    Private _approve As Boolean = False
    ''' <summary>
    ''' The ids and stored requests exist only in memory. Each kind numbers from 1, and everything
    ''' is lost when the host stops, unlike the real recurring billing service, which keeps its
    ''' customers, schedules and payers.
    ''' </summary>
    Private _lastId As New Dictionary(Of String, Integer)
    Private _stored As New Dictionary(Of String, XElement) ' "GROUP 1", "CUSTOMER 2", ... -> request
    Private _payers As New Dictionary(Of Integer, Payer)

    Sub Main()
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:8731/")
        listener.Start()
        Console.WriteLine("SoapHost listening on http://127.0.0.1:8731/ (/sage, /towmagic, /control/approve)")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                handle(context)
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            End Try
        Loop
    End Sub

    Private Sub handle(context As HttpListenerContext)
        Dim body As String
        Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
            body = reader.ReadToEnd()
        End Using
        Dim path As String = context.Request.Url.AbsolutePath.TrimEnd("/"c).ToLowerInvariant()

        If path = "/control/approve" AndAlso context.Request.HttpMethod = "POST" Then
            _approve = Boolean.Parse(body.Trim())
            reply(context, 200, "text/plain", _approve.ToString())
            Return
        End If
        If path <> "/sage" AndAlso path <> "/towmagic" Then
            reply(context, 404, "text/plain", "not found")
            Return
        End If

        Dim request As XElement = XDocument.Parse(body).Root.Element(SoapNs + "Body").Elements().First()
        Dim op As String = request.Name.LocalName
        Console.WriteLine("{0} {1}", path, op)
        Try
            Dim ns As String = If(path = "/sage", SageNs, TowMagicNs)
            reply(context, 200, "text/xml; charset=utf-8", envelope(Sub(w)
                                                                       w.WriteStartElement(op & "Response", ns)
                                                                       w.WriteStartElement(op & "Result", ns)
                                                                       If path = "/sage" Then
                                                                           Dim ds As DataSet = sage(op, request)
                                                                           ds.WriteXmlSchema(w)
                                                                           ds.WriteXml(w, XmlWriteMode.DiffGram)
                                                                       Else
                                                                           w.WriteString(towMagic(op, request).ToString())
                                                                       End If
                                                                       w.WriteEndElement()
                                                                       w.WriteEndElement()
                                                                   End Sub))
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            reply(context, 500, "text/xml; charset=utf-8", envelope(Sub(w)
                                                                       w.WriteStartElement("soap", "Fault", SoapNs.NamespaceName)
                                                                       w.WriteElementString("faultcode", "soap:Server")
                                                                       w.WriteElementString("faultstring", ex.Message)
                                                                       w.WriteEndElement()
                                                                   End Sub))
        End Try
    End Sub

    Private Function sage(op As String, request As XElement) As DataSet
        Dim arg = Function(name As String) CStr(request.Element(request.Name.Namespace + name))
        Select Case op
            Case "CREATE_RECURRING_GROUP"
                Return row("GROUP_ID", store("GROUP", request))
            Case "CREATE_RECURRING_CUSTOMER"
                Return row("CUSTOMER_ID", store("CUSTOMER", request))
            Case "CREATE_RECURRING_MONTHLY_SCHEDULE"
                Return row("SCHEDULE_ID", store("SCHEDULE", request))
            Case "CREATE_RECURRING_BANKCARD_PAYER", "CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTION"
                Dim id As Integer = store("PAYER", request)
                _payers(id) = New Payer With {.CustomerId = CInt(arg("CUSTOMER_ID")), .CardNumber = If(arg("CARDNUMBER"), "")}
                Return row("PAYER_ID", id)
            Case "UPDATE_RECURRING_BANKCARD_PAYER", "UPDATE_RECURRING_VIRTUALCHECK_PAYER"
                Dim id As Integer = CInt(arg("PAYER_ID"))
                If Not _payers.ContainsKey(id) Then Return row("SUCCESS", "0")
                _stored("PAYER " & id) = request
                If op = "UPDATE_RECURRING_BANKCARD_PAYER" Then _payers(id).CardNumber = arg("CARDNUMBER")
                Return row("SUCCESS", "1")
            Case "PAYER_BANKCARD_SALE", "PAYER_VIRTUALCHECK_SALE"
                Dim payer As Payer = Nothing
                ' A sale's outcome depends only on two things: that the payer id is known with a
                ' matching customer id, and the _approve switch. The amount and the card or check
                ' details are never checked, unlike a real gateway sale.
                Dim known As Boolean = _payers.TryGetValue(CInt(arg("PAYER_ID")), payer) AndAlso payer.CustomerId = CInt(arg("CUSTOMER_ID"))
                If Not known Then Return row("APPROVAL_INDICATOR", "X", "CODE", "000003", "MESSAGE", "DECLINED")
                If Not _approve Then Return row("APPROVAL_INDICATOR", "X", "CODE", "000002", "MESSAGE", "DECLINED")
                Return row("APPROVAL_INDICATOR", "A", "CODE", "000001", "MESSAGE", "APPROVED")
            Case "VIEW_RECURRING_PAYER_DETAIL"
                Dim payer As Payer = Nothing
                If Not _payers.TryGetValue(CInt(arg("PAYER_ID")), payer) OrElse payer.CustomerId <> CInt(arg("CUSTOMER_ID")) Then Return row()
                Dim card As String = payer.CardNumber
                If card.Length > 4 Then card = New String("*"c, card.Length - 4) & card.Substring(card.Length - 4)
                Return row("cardnumber", card)
        End Select
        Throw New NotSupportedException("Operation not served by this stand-in: " & op)
    End Function

    Private Function towMagic(op As String, request As XElement) As Integer
        If op <> "GetJobImporterFaxCount" Then Throw New NotSupportedException("Operation not served by this stand-in: " & op)
        Dim arg = Function(name As String) CStr(request.Element(request.Name.Namespace + name))
        Using conn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("DAAssistantEntities").ConnectionString)
            conn.Open()
            Using cmd As New NpgsqlCommand("SELECT COUNT(*) FROM ""DDCallLog"" WHERE ""SourceType"" = 1 AND ""User_ID"" = @user " &
                                           "AND ""DDDSPTime"" >= @start AND ""DDDSPTime"" < @end", conn)
                cmd.Parameters.AddWithValue("user", CInt(arg("userID")))
                cmd.Parameters.AddWithValue("start", XmlConvert.ToDateTime(arg("startDateTime"), XmlDateTimeSerializationMode.Local))
                cmd.Parameters.AddWithValue("end", XmlConvert.ToDateTime(arg("endDateTime"), XmlDateTimeSerializationMode.Local))
                Return CInt(cmd.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>Keeps the request under the next id of its kind and returns that id.</summary>
    Private Function store(kind As String, request As XElement) As Integer
        Dim id As Integer = If(_lastId.ContainsKey(kind), _lastId(kind), 0) + 1
        _lastId(kind) = id
        _stored(kind & " " & id) = request
        Return id
    End Function

    ''' <summary>A DataSet with one table holding one row of the given name/value pairs (none: no row).</summary>
    Private Function row(ParamArray cells() As Object) As DataSet
        Dim ds As New DataSet("NewDataSet")
        Dim table As DataTable = ds.Tables.Add("Table")
        For i As Integer = 0 To cells.Length - 1 Step 2
            table.Columns.Add(CStr(cells(i)), cells(i + 1).GetType())
        Next
        If cells.Length > 0 Then table.Rows.Add(Enumerable.Range(0, cells.Length \ 2).Select(Function(i) cells(2 * i + 1)).ToArray())
        ds.AcceptChanges()
        Return ds
    End Function

    Private Function envelope(writeBody As Action(Of XmlWriter)) As String
        Dim sb As New StringBuilder()
        Using w As XmlWriter = XmlWriter.Create(sb, New XmlWriterSettings With {.OmitXmlDeclaration = True})
            w.WriteStartElement("soap", "Envelope", SoapNs.NamespaceName)
            w.WriteStartElement("soap", "Body", SoapNs.NamespaceName)
            writeBody(w)
            w.WriteEndElement()
            w.WriteEndElement()
        End Using
        Return sb.ToString()
    End Function

    Private Sub reply(context As HttpListenerContext, status As Integer, contentType As String, text As String)
        Dim bytes As Byte() = New UTF8Encoding(False).GetBytes(text)
        context.Response.StatusCode = status
        context.Response.ContentType = contentType
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.OutputStream.Close()
    End Sub
End Module
