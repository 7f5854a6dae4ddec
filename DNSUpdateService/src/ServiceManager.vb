Imports System.IO
Imports System.Reflection

Friend Enum ServiceManagerCommand
    Unknown
    Application
    Install
    UnInstall
    Start
    [Stop]
End Enum

''Installs, removes, starts, stops and queries a service through the Service Control Manager's command line, sc
Friend Class ServiceManager
    Private ServiceName As String
    Private ExePath As String

    ''The service's own exe
    Friend Sub New(ByVal serviceName As String)
        Me.New(serviceName, Path.GetFileName([Assembly].GetExecutingAssembly().Location))
    End Sub

    ''The exe of that name in the calling program's folder
    Friend Sub New(ByVal serviceName As String, ByVal exeName As String)
        Me.ServiceName = serviceName
        ' The exe is looked for next to the running assembly, and this full path becomes sc's
        ' binPath.
        ExePath = Path.Combine(Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location), exeName)
    End Sub

    Friend Function IsServiceInstalled() As Boolean
        ' For a name that does not exist, sc query answers "OpenService FAILED 1060"; any other
        ' output is taken as installed.
        Return Not RunSC("query " & ServiceName).Contains("1060")
    End Function

    Friend Function IsServiceRunning() As Boolean
        ' True only when sc reports the service's state as RUNNING.
        Return RunSC("query " & ServiceName).Contains("RUNNING")
    End Function

    Friend Sub RunCommand(ByVal command As ServiceManagerCommand)
        Dim args As String
        Select Case command
            Case ServiceManagerCommand.Install
                ' sc needs the space after "binPath=" and "start="; "auto" makes the service start
                ' with Windows.
                args = "create " & ServiceName & " binPath= """ & ExePath & """ start= auto"
            Case ServiceManagerCommand.UnInstall
                args = "delete " & ServiceName
            Case ServiceManagerCommand.Start
                args = "start " & ServiceName
            Case ServiceManagerCommand.Stop
                args = "stop " & ServiceName
            Case Else
                ' Unknown and Application reach sc with nothing, and nothing is logged for them.
                Return
        End Select

        Using log As New EventLog("sytaRo", ".", "sytaRoServiceManager")
            ' sc's own output follows the command, so failures such as an uninstalled service end
            ' up in the log.
            log.WriteEntry("sc " & args & vbCrLf & RunSC(args))
        End Using
    End Sub

    Private Function RunSC(ByVal args As String) As String
        Dim info As New ProcessStartInfo("sc", args)
        info.UseShellExecute = False
        info.CreateNoWindow = True
        info.RedirectStandardOutput = True

        Using p As Process = Process.Start(info)
            ' The output is read to the end before WaitForExit, so a full output pipe cannot leave
            ' both processes waiting on each other.
            Dim answer As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return answer
        End Using
    End Function
End Class
