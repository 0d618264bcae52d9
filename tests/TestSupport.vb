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
    ''' The mails written since the last ClearMail, as text with their headers.
    ''' </summary>
    Public Function Mails() As List(Of String)
        Directory.CreateDirectory(MailFolder)
        Return Directory.GetFiles(MailFolder, "*.eml").Select(Function(f) IO.File.ReadAllText(f)).ToList()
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
