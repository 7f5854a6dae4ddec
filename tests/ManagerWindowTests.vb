Imports System.Windows.Forms
Imports DNSUpdateGUI

<Collection("Programs")>
Public Class ManagerWindowTests

    Private Shared Function ShownHosts(ByVal form As MainForm, ByVal column As String) As String()
        Return form.Grid1.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(column).Value)).ToArray()
    End Function

    <Fact>
    Public Sub OpensWithEverySavedHostAndTheIntervalInSeconds()
        ' 90000 ms of interval; the third host has no interface address.
        WriteParams(90000, "DynDNS,h1.example.org,user,secret,127.0.0.1,", "NoIP,h2.example.org,user,secret,127.0.0.1,", "ChangeIP,h3.example.org,user,secret,,")
        Using form As New MainForm
            form.Show()
            Application.DoEvents()

            ' The interval is shown in seconds: 90000 / 1000 = 90.
            Assert.Equal("90", form.txtCheckEvery.Text)
            Assert.Equal({"h1.example.org", "h2.example.org", "h3.example.org"}, ShownHosts(form, "HostNameDataGridViewTextBoxColumn"))
            ' A host without an interface address shows an empty cell.
            Assert.Equal({"127.0.0.1", "127.0.0.1", ""}, ShownHosts(form, "NetInterfaceIPDataGridViewTextBoxColumn"))
            Assert.Contains("127.0.0.1", form.NetInterfaceIPDataGridViewTextBoxColumn.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub SaveParametersWritesTheIntervalInMillisecondsAndTheRowsLeft()
        WriteParams(90000, "DynDNS,h1.example.org,user,secret,,", "NoIP,h2.example.org,user,secret,,")
        Using form As New MainForm
            form.Show()
            Application.DoEvents()
            form.txtCheckEvery.Text = "45"
            form.DataTable1.Rows(0).Delete()

            ' Saving shows a message box, which would otherwise block the test.
            ClickPastMessage(form.cmdSave)
        End Using

        ' The saved file has the same layout that WriteParams writes: 45 s × 1000 = 45000, a count
        ' of 1 for the only row left, and two empty parts after the final two line breaks.
        Assert.Equal({"version:001", "45000", "", "1", "NoIP,h2.example.org,user,secret,,", "", ""}, File.ReadAllText(ParamFile).Split({vbCrLf}, StringSplitOptions.None))
    End Sub

    <Fact>
    Public Sub GetPublicIPsShowsEachHostsAddressThroughItsInterface()
        WriteParams(60000, "DynDNS,h1.example.org,user,secret,127.0.0.2,", "NoIP,h2.example.org,user,secret,,")
        Using form As New MainForm
            form.Show()
            Application.DoEvents()
            ' The user name is changed before the click so that the test can check that the click
            ' also saves the edit.
            form.DataTable1.Rows(1)("UserName") = "other"

            form.Button1.PerformClick()

            Assert.Equal({"127.0.0.2", "127.0.0.1"}, ShownHosts(form, "ExternalIPDataGridViewTextBoxColumn"))
        End Using
        Assert.Contains("NoIP,h2.example.org,other,secret,,", File.ReadAllText(ParamFile))
    End Sub
End Class
