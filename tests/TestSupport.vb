Imports System.Configuration
Imports System.IO
Imports System.Net
Imports Npgsql

' The tests share one set of databases, the stand-ins and the mail folder, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: TestFramework("RenbeVio.Accounting.Tests.ConfiguredTestFramework", "RenbeVio.Accounting.Tests")>

''' <summary>
''' Under vstest on Mono there is no entry assembly, so My.Settings would keep its compiled defaults
''' (the real service URLs): before any test runs, the library's applicationSettings of this config are
''' copied onto them.
''' </summary>
Public Class ConfiguredTestFramework
    Inherits Sdk.XunitTestFramework

    Public Sub New(ByVal messageSink As Abstractions.IMessageSink)
        MyBase.New(messageSink)
        Dim section = CType(ConfigurationManager.GetSection("applicationSettings/RenbeVio.Accounting.My.MySettings"), ClientSettingsSection)
        For Each setting As SettingElement In section.Settings
            RenbeVio.Accounting.My.MySettings.Default(setting.Name) = setting.Value.ValueXml.InnerText
        Next
    End Sub

End Class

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
    Public Function Unique(ByVal prefix As String) As String
        Return prefix & " " & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

End Module
