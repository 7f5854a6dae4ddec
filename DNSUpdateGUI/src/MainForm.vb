' Windows Forms front end that edits a host list in DataTable1, shown through Grid1, and drives a
' Windows service through ServiceManager. Every handler works on the one clDNS instance: Load
' calls InitClass and then fills the grid, the interface list and the interval box from it, and
' Save rebuilds clDNS.vHosts from the grid rows before SaveParams. The two action buttons call
' Save first, then loop over vHosts by index. Each service button sends one command and then
' re-reads the service state to set which buttons are enabled.
Imports DNSUpdateGUI.clsDNSUpdate
Imports System.ServiceProcess

Public Class MainForm

    ''' <summary>
    ''' The shared settings object; Save overwrites its vHosts, so code that reads vHosts after an
    ''' edit must call Save first.
    ''' </summary>
    Private clDNS As New clsDNSUpdate

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Saving first keeps vHosts in row order, so vHosts(ar) and DataTable1.Rows(ar) refer to the
    ''' same host when the result is written back; an empty IP is shown as "N/A".
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim ip As String
        Dim ar As Integer

        'Save data
        Save()

        'Show data
        With clDNS
            If .vHosts.Length > 0 Then
                For ar = 0 To clDNS.vHosts.Length - 1
                    ip = .GetExternalIP(clDNS.vHosts(ar))
                    DataTable1.Rows(ar).Item("ExternalIP") = IIf(ip <> "", ip, "N/A")
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds vHosts from scratch, one element per grid row, growing the array with ReDim
    ''' Preserve; Index records the row position, e.g. the third row gets Index 2.
    ''' </summary>
    Private Sub Save()
        Dim rs As DataRow
        Dim arr As Integer = 0

        With clDNS
            .vHosts = New vHost() {}

            For Each rs In DataTable1.Rows
                Dim vh As New vHost
                With vh
                    ' Appending "" turns a null cell into an empty string, so blank cells never
                    ' reach vHost as DBNull.
                    .HostType = rs("HostType") & ""
                    .HostName = rs("HostName") & ""
                    .UserName = rs("UserName") & ""
                    .Pass = rs("Password") & ""
                    .NetInfIP = Nothing
                    ' Text that does not parse, including an empty cell, leaves NetInfIP as
                    ' Nothing.
                    Net.IPAddress.TryParse(rs("NetInterfaceIP") & "", .NetInfIP)
                    .Index = arr
                End With

                ReDim Preserve .vHosts(arr)
                .vHosts(arr) = vh

                arr += 1
            Next

            .SaveParams()
        End With
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' The box holds seconds and CheckInterval holds milliseconds, e.g. 60 becomes 60000 and 1.5 becomes 1500.
        ' Non-numeric text keeps the previous interval.
        If IsNumeric(txtCheckEvery.Text) Then clDNS.CheckInterval = CInt(txtCheckEvery.Text * 1000)

        Save()

        Dim msg As String = "Configuration saved" & vbCr & vbLf

        ' cmdStop is enabled only while the service runs, so this note appears only then.
        If cmdStop.Enabled Then msg &= "Service must be stopped and then start manually for any of the changes saved to take effect"

        MsgBox(msg, MsgBoxStyle.Information)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' InitClass runs before anything reads Addresses, CheckInterval or vHosts.
        clDNS.InitClass()

        Dim dt As DataTable = DataTable1
        Dim NetIP As Net.IPAddress
        Dim dr As DataRow
        Dim vh As vHost

        If clDNS.Addresses.Count > 0 Then
            Dim colPasswd As DataGridViewTextBoxColumn = Grid1.Columns("PasswordDataGridViewTextBoxColumn")
            Dim colNetIP As DataGridViewComboBoxColumn = Grid1.Columns("NetInterfaceIPDataGridViewTextBoxColumn")

            ' A blank entry lets a host have no interface, as a saved host may.
            colNetIP.Items.Add("")
            For Each NetIP In clDNS.Addresses
                colNetIP.Items.Add(NetIP.ToString)
            Next
        End If

        ' Milliseconds back to seconds, e.g. 60000 shows as 60.
        txtCheckEvery.Text = clDNS.CheckInterval / 1000

        ' Mono's grid drops the last row added while its new-row line shows, so that line is hidden meanwhile.
        Grid1.AllowUserToAddRows = False
        If clDNS.vHosts.Length > 0 Then
            For Each vh In clDNS.vHosts
                dr = dt.NewRow
                dr("HostType") = vh.HostType
                dr("HostName") = vh.HostName
                dr("UserName") = vh.UserName
                dr("Password") = vh.Pass
                ' Starts blank and is set only when the host has an interface address, matching
                ' the blank entry in the combo list.
                dr("NetInterfaceIP") = ""

                If vh.NetInfIP IsNot Nothing Then
                    dr("NetInterfaceIP") = vh.NetInfIP.ToString
                End If

                ' Left blank until Button1 looks up the external address.
                dr("ExternalIP") = ""

                dt.Rows.Add(dr)
            Next
        End If
        Grid1.AllowUserToAddRows = True

        SetButtons()
    End Sub

    ''' <summary>
    ''' Enables only the valid actions: not installed allows Install; installed and stopped allows
    ''' Start and Uninstall; running allows only Stop.
    ''' </summary>
    Private Sub SetButtons()
        Dim mgr As New ServiceManager("sytaRoDNSUpdater", "DNSUpdateService.exe")

        If mgr.IsServiceInstalled Then
            cmdInstall.Enabled = False

            If mgr.IsServiceRunning Then
                cmdStart.Enabled = False
                cmdStop.Enabled = True
                cmdUninstall.Enabled = False
            Else
                cmdStart.Enabled = True
                cmdStop.Enabled = False
                cmdUninstall.Enabled = True
            End If
        Else
            cmdInstall.Enabled = True
            cmdUninstall.Enabled = False
            cmdStart.Enabled = False
            cmdStop.Enabled = False
        End If

        mgr = Nothing
    End Sub

    Private Sub Test()
        Dim serv As New ServiceProcess.ServiceController
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim ar As Integer = 0

        With clDNS
            If .vHosts.Length > 0 Then
                For ar = 0 To clDNS.vHosts.Length - 1
                    clDNS.CheckUpdateHost(clDNS.vHosts(ar))
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Waits by pumping messages until the time passes, e.g. sec 2 gives 2000 ms, so the form keeps
    ''' repainting.
    ''' </summary>
    Private Sub WaitSeconds(ByVal sec As Object)
        Dim ms As Integer = sec * 1000
        Dim t As Integer = Environment.TickCount

        Do While (Environment.TickCount - t) < ms
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' The form is disabled during the command so no second command can start, and SetButtons then
    ''' reflects the service's actual state.
    ''' </summary>
    Private Sub RunCommand(ByVal cmd As ServiceManagerCommand)
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor

        Dim mgr As New ServiceManager("sytaRoDNSUpdater", "DNSUpdateService.exe")

        mgr.RunCommand(cmd)

        mgr = Nothing

        SetButtons()

        Me.Cursor = Cursors.Default
        Me.Enabled = True
    End Sub

    Private Sub cmdInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInstall.Click
        RunCommand(ServiceManagerCommand.Install)
    End Sub

    Private Sub cmdUninstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUninstall.Click
        RunCommand(ServiceManagerCommand.UnInstall)
    End Sub

    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        RunCommand(ServiceManagerCommand.Start)
    End Sub

    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        RunCommand(ServiceManagerCommand.Stop)
    End Sub

    Private Sub txtCheckEvery_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCheckEvery.TextChanged

    End Sub

    ''' <summary>
    ''' Cancelling keeps focus in the box until it holds a number.
    ''' </summary>
    Private Sub txtCheckEvery_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCheckEvery.Validating
        If IsNumeric(txtCheckEvery.Text) = False Then
            MsgBox("You must enter a valid number in the field", MsgBoxStyle.Critical)

            e.Cancel = True
        End If
    End Sub

End Class
