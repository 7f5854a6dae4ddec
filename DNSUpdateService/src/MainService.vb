Imports System.ServiceProcess
Imports System.Timers
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MainService
    Inherits System.ServiceProcess.ServiceBase
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Holds the only live timer; SetTimer replaces it and StopTimer sets it back to Nothing, which
    ''' StopTimer also uses to return early when called twice.
    ''' </summary>
    Private _timer As Timer = Nothing

    Private clsUpdate As clsDNSUpdate
    ''' <summary>
    ''' Set by OnStart so that the first Elapsed, which comes after 5 seconds, swaps the timer for
    ''' one at CheckInterval; it is cleared before the swap so that this happens once.
    ''' </summary>
    Private isFirstTick As Boolean = False


    ''' <summary>
    ''' Keys are all lowercase because TryParseCommandLine lowercases the argument before the
    ''' lookup, so "-Install" and "-INSTALL" both give Install.
    ''' </summary>
    Private Shared _commands As Dictionary(Of String, ServiceManagerCommand) = New Dictionary(Of String, ServiceManagerCommand) From {{"-console", ServiceManagerCommand.Application}, {"-install", ServiceManagerCommand.Install}, {"-uninstall", ServiceManagerCommand.UnInstall}, {"-start", ServiceManagerCommand.Start}, {"-stop", ServiceManagerCommand.Stop}}

    Public Sub New()
        Me.InitializeComponent()

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If

        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    <MTAThread()> _
    Public Shared Sub Main()
        Dim args() As String = System.Environment.GetCommandLineArgs()

        'args(0) = path of process bin
        If args.Length = 1 Then
            ' No arguments. Run as a service
            Dim ServicesToRun() As System.ServiceProcess.ServiceBase
            ServicesToRun = New System.ServiceProcess.ServiceBase() {New MainService}
            ' Run hands the service to the Service Control Manager, which then calls OnStart and
            ' OnStop.
            System.ServiceProcess.ServiceBase.Run(ServicesToRun)
        Else
            ' Usage is process.exe -command
            Dim command As ServiceManagerCommand
            If Not TryParseCommandLine(args, command) Then
                PrintUsage() ' Wrong argument.
            Else
                ' Process the command.
                Select Case command
                    Case ServiceManagerCommand.Application
                        ' The -console command only shows this message, and the process ends
                        ' without starting the updater.
                        MsgBox("Not ready to start in console mode yet", MsgBoxStyle.Information)
                    Case Else
                        ' The name has to equal the ServiceName set in InitializeComponent,
                        ' because sc creates, starts and stops the service by that name.
                        Dim manager As New ServiceManager("sytaRoDNSUpdater")
                        manager.RunCommand(command)
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Succeeds only when exactly one argument follows the exe path and it is a key of _commands in
    ''' any case: {"x.exe","-Start"} gives Start, while {"x.exe","-start","y"} returns False with
    ''' command left Unknown.
    ''' </summary>
    Private Shared Function TryParseCommandLine(args As String(), ByRef command As ServiceManagerCommand) As Boolean

        command = ServiceManagerCommand.Unknown

        If args.Length <> 2 Then
            Return False
        End If

        Dim arg As String = args(1)
        If _commands.ContainsKey(arg.ToLower()) Then
            command = _commands(arg.ToLower())
            Return True
        End If

        Return False
    End Function

    Private Shared Sub PrintUsage()
        ' ManifestModule.Name is the file name of the exe without its folder, as the user would
        ' type it.
        Dim ProcessName As String = Reflection.Assembly.GetExecutingAssembly().ManifestModule.Name
        Dim usageInfo As String = " Usage:" & vbCrLf
        For Each cmd In _commands
            usageInfo &= " " & ProcessName & " " & cmd.Key & vbCrLf
        Next
        MsgBox(usageInfo, MsgBoxStyle.Information)
    End Sub


    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ServiceName = "sytaRoDNSUpdater"
    End Sub

    ''This method is responsible to start the updater service
    ''Works in fact as the service constructor
    Protected Overrides Sub OnStart(ByVal args() As String)
        ' InitClass runs before CheckInterval and vHosts are read for the log below, and before
        ' any tick can reach UpdateHosts.
        clsUpdate = New clsDNSUpdate
        clsUpdate.InitClass()

        Dim info As String = "Service started" & vbCrLf
        info &= "Check every " & clsUpdate.CheckInterval & " mSecs" & vbCrLf
        If clsUpdate.vHosts.Length > 0 Then
            info &= "Hosts found " & clsUpdate.vHosts.Length & vbCrLf
            For Each vh As vHost In clsUpdate.vHosts
                ' A host without an interface address logs an empty field in its place.
                info &= "Host:" & vh.Index & " " & vh.HostType & " " & vh.HostName & " " & If(vh.NetInfIP IsNot Nothing, vh.NetInfIP.ToString, "") & " LastUpdated:" & vh.LastUpdatedIP & " " & vbCrLf

            Next

        Else
            info &= "No hosts found" & vbCrLf
        End If
        EventLog.WriteEntry("sytaRoDNSUpdateService", info)

        ' The first tick comes 5000 ms after start whatever CheckInterval is, so hosts are checked
        ' soon after the service starts.
        isFirstTick = True
        SetTimer(5000.0)
    End Sub


    ''' <summary>
    ''' Any old timer is stopped and unhooked first, so only one Elapsed handler is ever attached;
    ''' the new Timer repeats until stopped.
    ''' </summary>
    Private Sub SetTimer(ByVal interval As Double)
        If _timer IsNot Nothing Then
            StopTimer()
        End If

        _timer = New System.Timers.Timer(interval)

        AddHandler _timer.Elapsed, AddressOf _timer_Elapsed

        _timer.Start()

    End Sub

    Private Sub StopTimer()
        If _timer Is Nothing Then
            Return
        End If

        _timer.Stop()

        ' Timers.Timer raises Elapsed on thread-pool threads, so a tick already under way can
        ' still reach UpdateHosts after this; UpdateHosts returns when clsUpdate is Nothing.
        RemoveHandler _timer.Elapsed, AddressOf _timer_Elapsed

        _timer = Nothing

    End Sub

    Private Sub UpdateHosts()
        If clsUpdate Is Nothing Then
            Return
        End If

        ' One tick at a time, so a check slower than the interval is not run twice at once on the same hosts.
        SyncLock Me
            If clsUpdate.vHosts.Length > 0 Then
                For j As Integer = 0 To clsUpdate.vHosts.Length - 1
                    ' Hosts are checked in index order, and the result of each check is not used
                    ' here.
                    clsUpdate.CheckUpdateHost(j)
                Next
            End If
        End SyncLock
    End Sub

    Private Sub _timer_Elapsed(sender As Object, e As ElapsedEventArgs)
        If isFirstTick Then
            isFirstTick = False
            ' For example, with a CheckInterval of 60000 the first check runs at 5 s and the later
            ' checks run every minute after that; this first tick still goes on to UpdateHosts.
            SetTimer(clsUpdate.CheckInterval)
        End If

        UpdateHosts()

    End Sub

    Protected Overrides Sub OnStop()
        StopTimer()
        ' Once clsUpdate is dropped, any later tick returns at once from UpdateHosts.
        clsUpdate = Nothing
        EventLog.WriteEntry("sytaRoDNSUpdateService", "Service stopped")
    End Sub

End Class
