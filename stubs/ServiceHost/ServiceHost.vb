' Stand-in for the start of a service by Windows' Service Control Manager, which this machine lacks; stubs/sc runs it.
' Started with no arguments, it runs the service exe named in SC_SERVICE_EXE, so that its Main takes the
' ServiceBase.Run branch, starts the services that ServiceBase.Run hands it, and stops them once SC_STOP_FILE exists.
Imports System.IO
Imports System.Reflection
Imports System.ServiceProcess
Imports System.Threading

Module ServiceHost
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    Sub Main()
        Dim hook As FieldInfo = GetType(ServiceBase).GetField("RunService", BindingFlags.Static Or BindingFlags.NonPublic)
        hook.SetValue(Nothing, [Delegate].CreateDelegate(hook.FieldType, GetType(ServiceHost).GetMethod("RunServices")))
        AppDomain.CurrentDomain.ExecuteAssembly(Environment.GetEnvironmentVariable("SC_SERVICE_EXE"))
    End Sub

    Public Sub RunServices(ByVal services As ServiceBase())
        For Each service As ServiceBase In services
            GetType(ServiceBase).GetMethod("OnStart", Flags).Invoke(service, New Object() {New String() {}})
        Next
        Do Until File.Exists(Environment.GetEnvironmentVariable("SC_STOP_FILE"))
            Thread.Sleep(200)
        Loop
        For Each service As ServiceBase In services
            GetType(ServiceBase).GetMethod("OnStop", Flags).Invoke(service, Nothing)
        Next
    End Sub
End Module
