Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms

''' What the tests share: the folder that both programs and the tests run from, with its DNSUpdateParams.Ini,
''' the event log "sytaRo", and the web stand-in, started on the port that http_proxy names.
Friend Module TestEnvironment
    Friend ReadOnly BinDir As String = Path.GetDirectoryName(GetType(TestEnvironment).Assembly.Location)
    Friend ReadOnly ParamFile As String = Path.Combine(BinDir, "DNSUpdateParams.Ini")
    Friend ReadOnly Records As String = Path.Combine(BinDir, "webstub-records")
    Friend ReadOnly WebStubTls As String = Path.Combine(BinDir, "webstub-tls")

    ''Writes DNSUpdateParams.Ini with one "Type,Host,User,Password,InterfaceIP,LastUpdatedIP" line a host
    Friend Sub WriteParams(ByVal interval As Integer, ByVal ParamArray hosts As String())
        File.WriteAllText(ParamFile, "version:001" & vbCrLf & interval & vbCrLf & vbCrLf & hosts.Length & vbCrLf & String.Join(vbCrLf, hosts) & vbCrLf & vbCrLf)
    End Sub

    Friend Function LogSince(ByVal start As DateTime) As String
        Return String.Join(vbLf, New EventLog("sytaRo").Entries.Cast(Of EventLogEntry)().Where(Function(e) e.TimeGenerated >= start).Select(Function(e) e.Source & ": " & e.Message))
    End Function

    Friend Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 150
            If condition() Then Return True
            Thread.Sleep(200)
        Next
        Return False
    End Function

    ''Clicks a button whose handler shows a message box, and closes the box
    Friend Sub ClickPastMessage(ByVal button As Button)
        Using closer As New System.Windows.Forms.Timer With {.Interval = 300}
            AddHandler closer.Tick, Sub() Application.OpenForms.Cast(Of Form)().Last().Close()
            closer.Start()
            button.PerformClick()
        End Using
    End Sub
End Module

''' The web stand-in, with the account user:secret and its CA trusted, for all the tests, which run one at a time
Public Class WebStub
    Implements IDisposable
    Private Server As Process
    Private ReadOnly Port As Integer = New Uri(Environment.GetEnvironmentVariable("http_proxy")).Port

    Public Sub New()
        File.Delete(Records)
        File.WriteAllText(Path.Combine(BinDir, "webstub-accounts"), "user:secret" & vbLf)
        Start()
        ' The update servers answer over https with certificates from the stand-in's CA, which Mono must trust.
        Process.Start("cert-sync", "--user " & Path.Combine(WebStubTls, "ca.pem")).WaitForExit()
    End Sub

    Friend Sub Start()
        Dim info As New ProcessStartInfo("python3", Path.GetFullPath(Path.Combine(BinDir, "..", "..", "..", "..", "stubs", "webstub.py")) & " " & Port)
        info.UseShellExecute = False
        info.EnvironmentVariables("WEBSTUB_ACCOUNTS") = Path.Combine(BinDir, "webstub-accounts")
        info.EnvironmentVariables("WEBSTUB_RECORDS") = Records
        info.EnvironmentVariables("WEBSTUB_TLS") = WebStubTls
        Server = Process.Start(info)
        WaitFor(Function() Listening())
    End Sub

    Friend Sub [Stop]()
        Server.Kill()
        Server.WaitForExit()
        WaitFor(Function() Not Listening())
    End Sub

    Private Function Listening() As Boolean
        Try
            Using client As New TcpClient("127.0.0.1", Port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
    End Sub
End Class

<CollectionDefinition("Programs")>
Public Class ProgramsCollection
    Implements ICollectionFixture(Of WebStub)
End Class
