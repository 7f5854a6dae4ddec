Imports System.Net
Imports DNSUpdateService

<Collection("Programs")>
Public Class UpdateTests
    Private ReadOnly Web As WebStub

    Public Sub New(ByVal web As WebStub)
        Me.Web = web
    End Sub

    <Fact>
    Public Sub SavedParametersReadBack()
        ' Saving and then reading into a fresh object checks the round trip through
        ' DNSUpdateParams.Ini.
        Dim saved As New clsDNSUpdate With {.CheckInterval = 12345}
        saved.vHosts = {New vHost With {.HostType = "ZoneEdit", .HostName = "a.example.org", .UserName = "user", .Pass = "secret", .NetInfIP = IPAddress.Parse("127.0.0.2"), .LastUpdatedIP = "127.0.0.9"},
                        New vHost With {.HostType = "NoIP", .HostName = "b.example.org", .UserName = "u2", .Pass = "p2", .LastUpdatedIP = ""}}
        saved.SaveParams()

        Dim read As New clsDNSUpdate
        ' Evaluated again after each ReadParams; a host with no interface address joins an empty
        ' field, which gives the trailing spaces below.
        Dim readHosts = Function() read.vHosts.Select(Function(h) String.Join(" ", h.Index, h.HostType, h.HostName, h.UserName, h.Pass, h.NetInfIP, h.LastUpdatedIP))
        read.ReadParams()

        Assert.Equal(12345, read.CheckInterval)
        ' Index follows line order from 0; b.example.org has no interface address and an empty
        ' last address, hence its two trailing spaces.
        Assert.Equal({"0 ZoneEdit a.example.org user secret 127.0.0.2 127.0.0.9", "1 NoIP b.example.org u2 p2  "},
                     readHosts())

        ' A short line reads as blank fields and the hosts after it are kept.
        WriteParams(60000, "NoIP,short.example.org,u2", "DynDNS,c.example.org,user,secret,,127.0.0.3")
        ' Reading again replaces the hosts from the first read.
        read.ReadParams()
        ' The missing password, interface address and last address read as blanks, which gives
        ' three trailing spaces.
        Assert.Equal({"0 NoIP short.example.org u2   ", "1 DynDNS c.example.org user secret  127.0.0.3"},
                     readHosts())
    End Sub

    <Fact>
    Public Sub ChangedAddressIsUpdatedOnceThenLeft()
        WriteParams(60000, "EasyDNS,new.example.org,user,secret,,")
        Dim dns As New clsDNSUpdate
        dns.InitClass()

        Assert.True(dns.CheckUpdateHost(0))
        Assert.Contains("new.example.org 127.0.0.1", File.ReadAllText(Records))
        Assert.Contains("EasyDNS,new.example.org,user,secret,,127.0.0.1", File.ReadAllText(ParamFile))

        File.Delete(Records)
        Assert.True(dns.CheckUpdateHost(0))
        ' The address is unchanged, so the check still succeeds but sends nothing, and the records
        ' file is not made again.
        Assert.False(File.Exists(Records))
    End Sub

    <Fact>
    Public Sub WrongPasswordIsNotUpdated()
        WriteParams(60000, "DNSPark,wrong.example.org,user,bad,,")
        Dim start As DateTime = DateTime.Now
        Dim dns As New clsDNSUpdate
        dns.InitClass()

        Assert.False(dns.CheckUpdateHost(0))
        ' The last address stays empty, both in memory and in the file.
        Assert.Equal("", dns.vHosts(0).LastUpdatedIP)
        Assert.Contains("Error: IP not updated for host=wrong.example.org  IP=127.0.0.1 Response=badauth", LogSince(start))
        Assert.Contains("DNSPark,wrong.example.org,user,bad,,", File.ReadAllText(ParamFile))
    End Sub

    <Fact>
    Public Sub PublicAddressIsAskedThroughTheHostsInterface()
        Dim dns As New clsDNSUpdate
        Assert.Equal("127.0.0.2", dns.GetExternalIP(New vHost With {.NetInfIP = IPAddress.Parse("127.0.0.2")}))
    End Sub

    <Fact>
    Public Sub NoServerGivesNoAddressAndNoUpdate()
        WriteParams(60000, "DynDNS,down.example.org,user,secret,,")
        Dim dns As New clsDNSUpdate
        dns.InitClass()
        ' With no server, both the address lookup and the update fail; Finally restarts it for the
        ' later tests that share it.
        Web.Stop()
        Try
            Assert.Equal("", dns.GetExternalIP(dns.vHosts(0)))
            Assert.False(dns.CheckUpdateHost(0))
        Finally
            Web.Start()
        End Try
    End Sub
End Class
