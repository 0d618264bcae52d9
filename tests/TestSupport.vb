Imports System.IO
Imports System.Net
Imports Npgsql

' The tests share one set of databases, the stand-ins and the mail folder, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: TestHostSettings>

''' <summary>
''' What the tests need around the library: SQL on the test databases, the mail pickup folder and
''' the Sage stand-in's approval switch.
''' </summary>
Public Module TestSupport

    Public ReadOnly MailFolder As String = "/tmp/renbevio/mail-tests"

    ''' <summary>
    ''' Runs SQL on one of the four databases (accountdb, daassistant, daadmin, dacompany) and returns
    ''' the first column of the first row. Values go in as @p0, @p1, ...
    ''' </summary>
    Public Function Sql(ByVal database As String, ByVal text As String, ByVal ParamArray values() As Object) As Object
        Using connection As New NpgsqlConnection("Host=127.0.0.1;Port=54329;Username=postgres;Database=" & database)
            connection.Open()
            Using command As New NpgsqlCommand(text, connection)
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
                Next
                Return command.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Empties the mail pickup folder.
    ''' </summary>
    Public Sub ClearMail()
        Directory.CreateDirectory(MailFolder)
        For Each file In Directory.GetFiles(MailFolder)
            IO.File.Delete(file)
        Next
    End Sub

    ''' <summary>
    ''' The mails written since the last ClearMail, as text with their headers. A body that is not
    ''' plain ASCII (e.g. with the invariant currency sign of ToString("C")) is written base64 and
    ''' comes back decoded.
    ''' </summary>
    Public Function Mails() As List(Of String)
        Directory.CreateDirectory(MailFolder)
        Return Directory.GetFiles(MailFolder, "*.eml").Select(Function(f) decoded(IO.File.ReadAllText(f))).ToList()
    End Function

    Private Function decoded(ByVal mail As String) As String
        Dim body As Integer = mail.IndexOf(vbCrLf & vbCrLf) + 4
        If body < 4 OrElse Not mail.Substring(0, body).Contains("Content-Transfer-Encoding: base64") Then Return mail
        Return mail.Substring(0, body) & Text.Encoding.UTF8.GetString(Convert.FromBase64String(mail.Substring(body)))
    End Function

    ''' <summary>
    ''' Tells the Sage stand-in to approve (True) or decline (False) the sales that follow.
    ''' </summary>
    Public Sub ApproveSales(ByVal approve As Boolean)
        Using client As New WebClient()
            client.UploadString("http://127.0.0.1:8731/control/approve", If(approve, "true", "false"))
        End Using
    End Sub

    ''' <summary>
    ''' A name no other test run has used.
    ''' </summary>
    ''' <summary>
    ''' Runs the action under the named culture, then gives the thread its own culture back.
    ''' </summary>
    Public Sub InCulture(ByVal name As String, ByVal action As Action)
        Dim own As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(name)
        Try
            action()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = own
        End Try
    End Sub

    Public Function Unique(ByVal prefix As String) As String
        Return prefix & " " & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

End Module

''' <summary>
''' Under Mono the test host's AppDomain has no entry assembly, so My.Settings reads its defaults
''' (the real gateway URLs) instead of App.config's applicationSettings. Before the first test
''' this copies them from App.config. (A SOAP call starts System.Web, whose configuration then
''' reads System.Web.dll.config, a copy of App.config: see the .vbproj.)
''' </summary>
<AttributeUsage(AttributeTargets.Assembly)>
Public Class TestHostSettingsAttribute
    Inherits Xunit.Sdk.BeforeAfterTestAttribute

    Private Shared _copied As Boolean

    Public Overrides Sub Before(ByVal methodUnderTest As Reflection.MethodInfo)
        If _copied Then Return
        Dim settings As RenbeVio.Accounting.My.MySettings = RenbeVio.Accounting.My.MySettings.Default
        Dim section = CType(System.Configuration.ConfigurationManager.GetSection("applicationSettings/RenbeVio.Accounting.My.MySettings"), System.Configuration.ClientSettingsSection)
        For Each setting As System.Configuration.SettingElement In section.Settings
            settings(setting.Name) = Convert.ChangeType(setting.Value.ValueXml.InnerText, settings.Properties(setting.Name).PropertyType, Globalization.CultureInfo.InvariantCulture)
        Next
        _copied = True
    End Sub

End Class

''' <summary>
''' Accounts for the data-layer tests, built the way the web site fills them in.
''' </summary>
Public Module AccountFixtures

    ''' <summary>
    ''' A new account (not added yet) with one active service of the given catalogue service, paid
    ''' by a VISA card. The gateway needs the merchant credentials, so they are stored first.
    ''' </summary>
    Public Function NewAccount(ByVal service As Service, Optional ByVal cardNumber As String = "4111111111111111") As Account
        AccountController.InsertMerchantCredentials("merchant-1", "key-1")
        Dim account As New Account With {.CompanyName = Unique("Company"), .UserName = Unique("user"), .Password = "secret"}
        account.CompanyContact = New Contact With {.FirstName = "Pat", .LastName = "Doe", .EmailAddress = "pat@example.com", .PrimaryPhone = "5551234567"}
        account.CompanyAddress = New Address With {.Line1 = "1 Main St", .City = "Springfield", .State = "IL", .ZipCode = "62701", .Country = "US"}
        account.AccountServices.Add(New AccountService With {.Service = service, .InitialBillDate = Date.Today, .PaymentMethod = NewCard(cardNumber)})
        Return account
    End Function

    Public Function NewCard(ByVal cardNumber As String) As PaymentMethod
        Return New PaymentMethod With {.PaymentMethodType = PaymentMethodType.VISA,
            .CreditCard = New CreditCard With {.CardNumber = cardNumber, .ExpirationMonth = 12, .ExpirationYear = Date.Today.Year + 1},
            .BillingContact = New Contact With {.FirstName = "Pat", .LastName = "Doe", .EmailAddress = "pat@example.com"},
            .BillingAddress = New Address With {.Line1 = "1 Main St", .City = "Springfield", .State = "IL", .ZipCode = "62701", .Country = "US"}}
    End Function

    ''' <summary>
    ''' A catalogue service of its own, added through AddService.
    ''' </summary>
    Public Function NewService() As Service
        Dim service As New Service With {.ServiceName = Unique("Service"), .DisplayText = Unique("Display")}
        AccountController.AddService(service)
        Return service
    End Function

End Module
