Imports System.Windows.Forms
Imports DNSUpdateGUI

<Collection("Programs")>
Public Class ServiceTests

    ''Install, Uninstall, Start, Stop
    Private Shared Function Buttons(ByVal form As MainForm) As Boolean()
        ' The order is the same as the comment above.
        Return {form.cmdInstall.Enabled, form.cmdUninstall.Enabled, form.cmdStart.Enabled, form.cmdStop.Enabled}
    End Function

    <Fact>
    Public Sub ManagerWindowRunsTheServiceThatUpdatesChangedHosts()
        ' One host with no last updated address, so the service's first check finds a change to
        ' send.
        WriteParams(60000, "DynDNS,svc.example.org,user,secret,,")
        Dim start As DateTime = DateTime.Now
        Using form As New MainForm
            form.Show()
            Application.DoEvents()
            ' With no service installed, only Install is enabled.
            Assert.Equal({True, False, False, False}, Buttons(form))

            form.cmdInstall.PerformClick()
            Assert.Equal({False, True, True, False}, Buttons(form))

            form.cmdStart.PerformClick()
            Assert.Equal({False, False, False, True}, Buttons(form))
            ' The first check comes about 5 s after start, and WaitFor polls for up to 150 × 200
            ' ms = 30 s; the log is the failure message.
            Assert.True(WaitFor(Function() LogSince(start).Contains("IP updated for host=svc.example.org  IP=127.0.0.1 Response=good 127.0.0.1")), LogSince(start))
            ' This is the text that OnStart writes, with the 60000 taken from the parameters file.
            Assert.Contains("sytaRoDNSUpdateService: Service started" & vbCrLf & "Check every 60000 mSecs" & vbCrLf & "Hosts found 1", LogSince(start))
            Assert.Contains("svc.example.org 127.0.0.1", File.ReadAllText(Records))
            ' The service writes the updated address back as the host's last field.
            Assert.Contains("DynDNS,svc.example.org,user,secret,,127.0.0.1", File.ReadAllText(ParamFile))

            form.cmdStop.PerformClick()
            ' Once stopped, the service is still installed, so the buttons return to the state
            ' they had after Install.
            Assert.Equal({False, True, True, False}, Buttons(form))
            Assert.Contains("sytaRoDNSUpdateService: Service stopped", LogSince(start))

            form.cmdUninstall.PerformClick()
            Assert.Equal({True, False, False, False}, Buttons(form))
        End Using
    End Sub

    <Fact>
    Public Sub CommandLineInstallsAndUninstalls()
        ' The same service name that the service's own Main passes to ServiceManager.
        Dim manager As New DNSUpdateService.ServiceManager("sytaRoDNSUpdater")
        For Each command As String In {"-install", "-uninstall"}
            ' With one argument, Main takes the command branch rather than running as a service.
            Dim info As New ProcessStartInfo("mono", "DNSUpdateService.exe " & command)
            info.UseShellExecute = False
            info.WorkingDirectory = BinDir
            Using p As Process = Process.Start(info)
                p.WaitForExit()
            End Using
            ' Installed after -install and gone after -uninstall.
            Assert.Equal(command = "-install", manager.IsServiceInstalled)
        Next
    End Sub

    <Fact>
    Public Sub StartingAServiceThatIsNotInstalledSaysSo()
        Dim start As DateTime = DateTime.Now
        Dim manager As New DNSUpdateService.ServiceManager("sytaRoDNSUpdater")

        ' This relies on the service not being installed at this point.
        manager.RunCommand(DNSUpdateService.ServiceManagerCommand.Start)

        Assert.False(manager.IsServiceRunning)
        ' RunCommand logs sc's failure under the source sytaRoServiceManager.
        Assert.Contains("sytaRoServiceManager: sc start sytaRoDNSUpdater" & vbCrLf & "[SC] OpenService FAILED 1060", LogSince(start))
    End Sub
End Class
