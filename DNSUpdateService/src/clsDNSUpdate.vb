Imports System.IO
Imports System.Xml
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports System.Net.NetworkInformation
Imports System.Reflection


''' <summary>
''' Holds one configured host; ReadParams fills it from one line of the parameter file and
''' SaveParams writes it back with the fields in the same order.
''' </summary>
Friend Class vHost

    ''' <summary>
    ''' Position of this host in vHosts, taken from the order of the host lines in the file.
    ''' </summary>
    Friend Index As Integer

    ''' <summary>
    ''' Picks the update URL in UpdateExternalIP by exact, case-sensitive match; a value that
    ''' matches no provider name leaves the URL empty, so the update fails and is logged.
    ''' </summary>
    Friend HostType As String
    Friend HostName As String
    Friend UserName As String
    Friend Pass As String
    ''' <summary>
    ''' Local address that this host's requests are bound to; Nothing lets the system choose the
    ''' outgoing interface.
    ''' </summary>
    Friend NetInfIP As IPAddress
    ''' <summary>
    ''' Address the provider last accepted; while the detected address equals it, CheckUpdateHost
    ''' sends no update.
    ''' </summary>
    Friend LastUpdatedIP As String

End Class


Friend Class clsDNSUpdate
    Friend ExternalIP As String
    
    ''' <summary>
    ''' Milliseconds, 300000 by default; ReadParams replaces it when the file's second line is
    ''' numeric.
    ''' </summary>
    Friend CheckInterval As Integer = 5 * 60 * 1000
    
    Private AdapterIndex As Integer
    ''' <summary>
    ''' Set just before each request and read by BindToWorkIPAddress when the connection is opened,
    ''' so it must hold the current host's address at that moment.
    ''' </summary>
    Private WorkIPAddress As System.Net.IPAddress = Nothing
    ''' <summary>
    ''' Filled by ReadAdapters; AddressesStr holds the same entries as "interface-name address"
    ''' text, in the same order.
    ''' </summary>
    Friend Addresses As New List(Of System.Net.IPAddress)
    Friend AddressesStr As New List(Of String)
    ''' <summary>
    ''' Starts empty (upper bound -1), so Length is 0 until ReadParams loads a host.
    ''' </summary>
    Friend vHosts() As vHost = New vHost(-1) {}


    ''' <summary>
    ''' In these templates UpdateExternalIP replaces $Host$ and $IP$; credentials travel through
    ''' request.Credentials, not in the URL.
    ''' </summary>
    Private NoIPUpdateURL As String = "https://dynupdate.no-ip.com/nic/update?hostname=$Host$&myip=$IP$"
    Private DynDNSUpdateURL As String = "https://members.dyndns.org/nic/update?hostname=$Host$&myip=$IP$"
    Private ChangeIPUpdateURL As String = "https://nic.ChangeIP.com/nic/update?hostname=$Host$&myip=$IP$"
    Private DNSDynamicUpdateURL As String = "https://www.dnsdynamic.org/api/?hostname=$Host$&myip=$IP$"
    Private HEdotNet As String = "https://dyn.dns.he.net/nic/update?hostname=$Host$&myip=$IP$"
    Private ZoneEdit As String = "https://dynamic.zoneedit.com/auth/dynamic.html?host=$Host$&dnsto=$IP$"
    Private DNSPark As String = "https://www.dnspark.net/api/dynamic/update.php?hostname=$Host$&ip=$IP$"
    Private DNSoMatic As String = "https://updates.dnsomatic.com/nic/update?hostname=$Host$&myip=$IP$"
    Private EasyDNS As String = "https://members.easydns.com/dyn/dyndns.php?hostname=$Host$&myip=$IP$"

    'GO Daddy API will require SOAP calls, which are complex

    Friend Function InitClass() As Boolean
        'eventlog
        If Not EventLog.SourceExists("sytaRoDNSUpdateService") Then
            ' Each source must exist before the first WriteEntry that names it.
            EventLog.CreateEventSource( _
                "sytaRoDNSUpdateService", "sytaRo")
        End If
        If Not EventLog.SourceExists("sytaRoServiceManager") Then
            EventLog.CreateEventSource( _
                "sytaRoServiceManager", "sytaRo")
        End If


        ReadAdapters()
        ReadParams()

        ' ReadParams catches its own errors, so a missing or malformed parameter file still ends
        ' here with True.
        Return True
    End Function

    Friend Function CheckUpdateHost(ByVal hostInx As Integer) As Boolean

        ' An index outside 0 to vHosts.Length-1 gives False with no request and no log entry.
        If hostInx < 0 Or hostInx >= vHosts.Length Then
            Return False
        End If
        Return CheckUpdateHost(vHosts(hostInx))
    End Function

    ''' <summary>
    ''' True when the provider already has the detected address or accepts it now; False when
    ''' detection or the update fails.
    ''' </summary>
    Friend Function CheckUpdateHost(ByRef myHost As vHost) As Boolean
        Dim ip As String = GetExternalIP(myHost)
        If ip = "" Then
            EventLog.WriteEntry("sytaRoDNSUpdateService", "Error: Can not get external IP for host=" & myHost.HostName & "  IP=" & ip, EventLogEntryType.Error)
            Return False
        End If
        ' An unchanged address sends nothing to the provider, so repeated checks do not resend the
        ' same update.
        If ip = myHost.LastUpdatedIP Then
            Return True
        Else
            Return UpdateExternalIP(myHost, ip)
        End If
    End Function

    ''' <summary>
    ''' Asks checkip.dyndns.com, through the host's bound interface, for the public address as that
    ''' service sees it; returns that address as text, or "" on any failure.
    ''' </summary>
    Friend Function GetExternalIP(ByRef myHost As vHost) As String
        WorkIPAddress = myHost.NetInfIP
        Dim CheckIp As String = "http://checkip.dyndns.com/"
        Dim request As HttpWebRequest = Nothing
        Dim responseFromServer As String = ""
        Dim response As HttpWebResponse
        Dim dataStream As Stream
        Dim reader As StreamReader

        Try
            'Try NTLM for local PC
            request = CType(WebRequest.Create(CheckIp), HttpWebRequest)

            ' A lease timeout of 0 and no keep-alive force a new connection for each request, so
            ' the bind delegate runs again and a host with a different NetInfIP is not served over
            ' a pooled connection bound to an earlier address.
            request.ServicePoint.ConnectionLeaseTimeout = 0
            request.KeepAlive = False
            ' The ServicePoint is shared by all requests to the same server, so this assignment
            ' replaces the delegate the previous request set.
            request.ServicePoint.BindIPEndPointDelegate = _
                New BindIPEndPoint(AddressOf BindToWorkIPAddress)

            request.Credentials = CredentialCache.DefaultCredentials


            response = CType(request.GetResponse(), HttpWebResponse)

            dataStream = response.GetResponseStream()
            reader = New StreamReader(dataStream)


            responseFromServer = reader.ReadToEnd()


            ' These closes run only on success; an exception jumps straight to Catch.
            reader.Close()
            dataStream.Close()

            response.Close()


        Catch ex As Exception
            Return ""
        Finally
            ' Runs on every path, including the Return in Catch, so each request is followed by a
            ' 100 ms pause.
            Threading.Thread.Sleep(100)
        End Try

        Dim dyndnsRes As String = ""
        ' A page that is not the expected "<body>label: address</body>" gives "", as a failed request does.
        Try
            Using xReader As XmlReader = XmlReader.Create(New StringReader(responseFromServer))
                ' If no body element exists, ReadElementContentAsString throws and the Catch
                ' returns "".
                xReader.ReadToFollowing("body")
                dyndnsRes = xReader.ReadElementContentAsString()
            End Using


            Return dyndnsRes.Split(":"c)(1).Trim
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' On acceptance it records ip as LastUpdatedIP and rewrites the parameter file; on any failure
    ''' LastUpdatedIP is unchanged, so the next check tries again.
    ''' </summary>
    Private Function UpdateExternalIP(ByRef myHost As vHost, ByVal ip As String) As Boolean
        WorkIPAddress = myHost.NetInfIP

        Dim URI As String = ""
        ' Separate Ifs with exact comparisons: "dyndns" matches none of them and URI stays "".
        If myHost.HostType = "DynDNS" Then URI = DynDNSUpdateURL
        If myHost.HostType = "NoIP" Then URI = NoIPUpdateURL
        If myHost.HostType = "ChangeIP" Then URI = ChangeIPUpdateURL
        If myHost.HostType = "DNSDynamic" Then URI = DNSDynamicUpdateURL

        If myHost.HostType = "HEdotNet" Then URI = HEdotNet
        If myHost.HostType = "ZoneEdit" Then URI = ZoneEdit
        If myHost.HostType = "DNSPark" Then URI = DNSPark
        If myHost.HostType = "DNSoMatic" Then URI = DNSoMatic
        If myHost.HostType = "EasyDNS" Then URI = EasyDNS


        'GO Daddy API will require SOAP calls, which are complex

        URI = URI.Replace("$User$", myHost.UserName)
        URI = URI.Replace("$Pass$", myHost.Pass)
        URI = URI.Replace("$Host$", myHost.HostName)
        URI = URI.Replace("$IP$", ip)

        Dim responseFromServer As String = ""


        Dim request As HttpWebRequest = Nothing
        Dim response As HttpWebResponse
        Dim dataStream As Stream
        Dim reader As StreamReader
        Try
            ' With URI "" Create throws a UriFormatException, which the Catch logs before it
            ' returns False.
            request = CType(WebRequest.Create(URI), HttpWebRequest)

            request.ServicePoint.ConnectionLeaseTimeout = 0
            request.KeepAlive = False
            request.ServicePoint.BindIPEndPointDelegate = _
                New BindIPEndPoint(AddressOf BindToWorkIPAddress)

            request.UserAgent = "sytaRoDNSUpdater"
            request.Accept = "*/*"

            ' Sent as HTTP authentication when the server asks for it.
            request.Credentials = New NetworkCredential(myHost.UserName, myHost.Pass)


            response = CType(request.GetResponse(), HttpWebResponse)

            dataStream = response.GetResponseStream()
            reader = New StreamReader(dataStream)


            responseFromServer = reader.ReadToEnd()


            reader.Close()
            dataStream.Close()

            response.Close()


        Catch ex As Exception
            ' Network failures and HTTP error statuses, which GetResponse raises as WebException,
            ' are logged in full.
            EventLog.WriteEntry("sytaRoDNSUpdateService", ex.ToString, EventLogEntryType.Error)
            Return False
        Finally
            Threading.Thread.Sleep(100)
        End Try

        ' Providers of the dyndns2 protocol answer a refused update with HTTP 200 and an error code as the body's first word.
        Select Case responseFromServer.Trim.Split(" "c)(0)
            Case "badauth", "!donator", "notfqdn", "nohost", "numhost", "abuse", "badagent", "dnserr", "911"
                EventLog.WriteEntry("sytaRoDNSUpdateService", "Error: IP not updated for host=" & myHost.HostName & "  IP=" & ip & " Response=" & responseFromServer, EventLogEntryType.Error)
                Return False
        End Select


        myHost.LastUpdatedIP = ip
        ' SaveParams writes the whole vHosts array, so the file is brought up to date for every
        ' host, not only this one.
        SaveParams()
        EventLog.WriteEntry("sytaRoDNSUpdateService", "IP updated for host=" & myHost.HostName & "  IP=" & ip & " Response=" & responseFromServer, EventLogEntryType.Information)

        Return True
    End Function

    ''' <summary>
    ''' Called by the framework while the socket is bound; Nothing lets the system choose, while an
    ''' endpoint with port 0 binds to WorkIPAddress on any free port.
    ''' </summary>
    Private Function BindToWorkIPAddress(ByVal servicePoint As ServicePoint, _
        ByVal remoteEndPoint As IPEndPoint, ByVal retryCount As Integer) As IPEndPoint

        If WorkIPAddress Is Nothing Then
            Return Nothing

        Else
            ' The framework calls again with a higher retryCount after a failed bind; once
            ' retryCount passes 5 the exception ends the request, and the caller's Catch handles
            ' it.
            If retryCount > 5 Then
                Throw New Exception("Adapter error")
            End If
            Return New IPEndPoint(WorkIPAddress, 0)
        End If
    End Function

    ''' <summary>
    ''' Appends to Addresses and AddressesStr without clearing them first.
    ''' </summary>
    Private Sub ReadAdapters()
        'Get internet NICs
        Dim inters() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces()
        If inters Is Nothing OrElse inters.Length < 1 Then
            MsgBox(" No network interfaces found", MsgBoxStyle.Critical)
            Return
        End If
        Dim str As String
        For Each netInf As NetworkInterface In inters
            str = ""

            Dim props As IPInterfaceProperties = netInf.GetIPProperties()
            Dim NICUnicastIPAddresses As System.Net.NetworkInformation.UnicastIPAddressInformationCollection = _
                props.UnicastAddresses

            For Each IP As System.Net.NetworkInformation.UnicastIPAddressInformation In NICUnicastIPAddresses
                ' Only IPv4 addresses marked DNS-eligible are kept; IPv6 addresses are skipped.
                If IP.Address.AddressFamily = Sockets.AddressFamily.InterNetwork And _
                        IP.IsDnsEligible Then
                    ' Use this array for validating the input IP address.
                    Addresses.Add(IP.Address)
                    AddressesStr.Add(netInf.Name & " " & IP.Address.ToString)
                End If
            Next
        Next
    End Sub

    Private Function GetParamFile() As String
        ' Resolved beside the executing assembly, so the file does not depend on the working
        ' directory.
        Return Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) & "\DNSUpdateParams.Ini"
    End Function

    Friend Sub ReadParams()
        ' Every exception, such as a missing file, a non-numeric count or fewer lines than n, is
        ' swallowed; hosts read before the error stay in vHosts.
        Try
            Dim paramFile As String = File.ReadAllText(GetParamFile)
            ' A file with any other header leaves CheckInterval and vHosts unchanged.
            If paramFile.StartsWith("version:001") Then
                ' Lines are split on CR only; Trim removes the LF that each CRLF leaves at the
                ' start of the next piece.
                If IsNumeric(paramFile.Split(ControlChars.Cr)(1).Trim) Then
                    CheckInterval = CInt(paramFile.Split(ControlChars.Cr)(1).Trim)
                End If
                Dim j As Integer = 3 '' skip 3 lines
                Dim cnt As Integer = 0
                ReDim vHosts(-1)
                Dim n As Integer = CInt(paramFile.Split(ControlChars.Cr)(j))
                Dim inLine As String = ""
                For y As Integer = 1 To n
                    ' The commas appended let a short line read its missing fields as blank, so no host is lost.
                    inLine = paramFile.Split(ControlChars.Cr)(y + j).Trim & ",,,,,"
                    Dim myHost As New vHost
                    myHost.HostType = inLine.Split(","c)(0).Trim
                    myHost.HostName = inLine.Split(","c)(1).Trim
                    myHost.UserName = inLine.Split(","c)(2).Trim
                    myHost.Pass = inLine.Split(","c)(3).Trim
                    myHost.NetInfIP = Nothing
                    ' An empty or invalid address leaves NetInfIP as Nothing, which
                    ' BindToWorkIPAddress treats as no binding.
                    Net.IPAddress.TryParse(inLine.Split(","c)(4).Trim, myHost.NetInfIP)
                    myHost.LastUpdatedIP = inLine.Split(","c)(5).Trim
                    myHost.Index = cnt
                    ' The array grows by one for each host, so Index always equals the host's
                    ' array position.
                    ReDim Preserve vHosts(cnt)
                    vHosts(cnt) = myHost
                    cnt += 1
                Next
            End If

        Catch ex As Exception
        End Try
    End Sub

    Friend Sub SaveParams()
        ' Writes the layout ReadParams expects, with CRLF line ends and an empty third line.
        Dim scache As String = "version:001" & vbCrLf
        scache &= CheckInterval & vbCrLf
        scache &= vbCrLf


        scache &= vHosts.Length & vbCrLf
        If vHosts.Length > 0 Then
            Dim x As Integer
            Dim s As String
            For x = 0 To vHosts.Length - 1
                With vHosts(x)
                    s = .HostType
                    s &= "," & .HostName
                    s &= "," & .UserName
                    s &= "," & .Pass
                    ' A host with no bound address gets an empty fifth field, which ReadParams
                    ' reads back as Nothing.
                    If .NetInfIP IsNot Nothing Then
                        s &= "," & .NetInfIP.ToString
                    Else
                        s &= ","
                    End If
                    s &= "," & .LastUpdatedIP
                    scache &= s & vbCrLf

                End With
            Next
        End If

        scache &= vbCrLf
        ' Replaces the whole file; write errors are not caught here and propagate to the caller.
        File.WriteAllText(GetParamFile, scache)

    End Sub
End Class
