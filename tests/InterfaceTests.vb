''' <summary>
''' Checks the interface list against the lab's three Ethernet interfaces, its summary panel, and
''' the edit dialog opened from it. Accepted edits are checked in the grid after Activated is
''' raised, and in int_det through QueryLab. Refused edits are checked through the message that each
''' one shows.
''' </summary>
Public Class InterfaceTests

    <Fact>
    Public Sub TheListShowsTheDevicesInterfacesAndSummaryShowsTheSelectedOne()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim list As New frminterfaceandconnections
        list.Show()
        Dim grid As DataGridView = list.dginterfacecon
        ' Cells 0, 1 and 4 hold name, address and status; Ethernet0/2 has no address, so it shows
        ' UA and Down.
        Assert.Equal({"Ethernet0/0|209.165.200.226|Up", "Ethernet0/1|192.168.1.1|Up", "Ethernet0/2|UA|Down"}, grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "|" & r.Cells(1).Value & "|" & r.Cells(4).Value).ToArray())
        ' Summary reads the current row, so setting CurrentCell to row 1 picks Ethernet0/1.
        grid.CurrentCell = grid.Rows(1).Cells(0)
        list.butsummary.PerformClick()
        Assert.Equal("Ethernet0/1", list.lblinterfacename.Text)
        Assert.Equal("192.168.1.1/255.255.255.0", list.lblipaddsubnetmaskvalue.Text)
        Assert.Equal("UA", list.lblencapvalue.Text)
        Assert.True(list.lblintup.Visible And Not list.lblintdown.Visible)
        list.Close()
        mainform.Close()
    End Sub

    ''' <summary>Opens the list, selects Ethernet0/2 and opens its edit dialog as Edit does.</summary>
    Private Function EditEthernet02(ByRef list As frminterfaceandconnections) As frminterfacefeatureedit
        list = New frminterfaceandconnections
        list.Show()
        list.dginterfacecon.CurrentCell = list.dginterfacecon.Rows(2).Cells(0)
        list.butedit.PerformClick()
        Return Application.OpenForms.OfType(Of frminterfacefeatureedit).Single()
    End Function

    <Fact>
    Public Sub EditingAnAddressChangesTheList()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim list As frminterfaceandconnections = Nothing
        Dim edit As frminterfacefeatureedit = EditEthernet02(list)
        ' Before editing, Ethernet0/2 has an empty first octet and status Disable.
        Assert.Equal("|Disable", edit.txtipadd1.Text & "|" & edit.cbointstatus.Text)
        edit.txtipadd1.Text = "10" : edit.txtipadd2.Text = "0" : edit.txtipadd3.Text = "0" : edit.txtipadd4.Text = "1"
        edit.txtsubnetmask1.Text = "255" : edit.txtsubnetmask2.Text = "0" : edit.txtsubnetmask3.Text = "0" : edit.txtsubnetmask4.Text = "0"
        edit.cbointstatus.Text = "Enable"
        edit.txtbandwidth.Text = "1544" : edit.txtkeepalives.Text = "30"
        edit.butok.PerformClick()
        RaiseActivated(list)
        Assert.Equal("10.0.0.1|Up", list.dginterfacecon.Rows(2).Cells(1).Value & "|" & list.dginterfacecon.Rows(2).Cells(4).Value)
        ' The saved row holds the mask in dotted form and "up" for Enable, and it keeps clock_rate
        ' as UA.
        Assert.Equal("10.0.0.1|255.0.0.0|up|1544|30|UA", String.Join("|", QueryLab("select ip_address, mask_address, shutdown, bandwidth, keepalive, clock_rate from int_det where int_name='Ethernet0/2'").Rows(0).ItemArray))
        list.Close()
        edit = EditEthernet02(list)
        ' A reopened dialog shows the saved bandwidth and keepalive, but the clock rate box stays
        ' empty even though the row holds UA.
        Assert.Equal("1544|30|", edit.txtbandwidth.Text & "|" & edit.txtkeepalives.Text & "|" & edit.txtclockrate.Text)
        edit.Close()
        list.Close()
        mainform.Close()
    End Sub

    <Fact>
    Public Sub AnAddressInUseOrAKeepaliveOver3600IsRefused()
        Dim mainform As frmciscoasdm = StartMainWindow()
        QueryLab("insert into route_ip(ip, int_name, ref) values('209.165.200.225', 'Ethernet1', 3)")
        Dim list As frminterfaceandconnections = Nothing
        Dim edit As frminterfacefeatureedit = EditEthernet02(list)
        ' The empty second octet must fail the format check before the in-use check runs.
        edit.txtipadd1.Text = "209" : edit.txtipadd2.Text = "" : edit.txtipadd3.Text = "200" : edit.txtipadd4.Text = "225"
        edit.txtsubnetmask1.Text = "255" : edit.txtsubnetmask2.Text = "255" : edit.txtsubnetmask3.Text = "255" : edit.txtsubnetmask4.Text = "248"
        Assert.Contains("Enter valid IP address and subnet mask", AnswerMessageBox(Sub() edit.butok.PerformClick()))
        edit.txtipadd2.Text = "165"
        Assert.Contains("This address is already assigned", AnswerMessageBox(Sub() edit.butok.PerformClick()))
        ' A free address moves the check on to the keepalive, where 3601 is one over the 3600
        ' limit.
        edit.txtipadd4.Text = "230"
        edit.txtkeepalives.Text = "3601"
        Assert.Contains("keepalive must be between 0 to 3600", AnswerMessageBox(Sub() edit.butok.PerformClick()))
        ' The LIKE pattern matches .230, so an empty result shows that none of the refused
        ' attempts wrote the new address.
        Assert.Equal(0, QueryLab("select * from route_ip where ip like '209.165.200.23%'").Rows.Count)
        edit.Close()
        list.Close()
        mainform.Close()
    End Sub

End Class
