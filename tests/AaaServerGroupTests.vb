''' <summary>
''' Drives the AAA server group screens as a user would. A frmremotevpnconf list opened with "aaasg"
''' adds a group through frmaddAAAservergroup. Its Edit button then opens a second list for that
''' group's servers, where frmaddaaaserver adds a server. Results are read from the list grids after
''' Activated is raised. The second test fills fields one at a time so that each refusal is reached
''' in turn, and then checks that aaaservtbl is still empty.
''' </summary>
Public Class AaaServerGroupTests

    ''' <summary>Raises Activated as the list sees it on coming to the front, and returns its grid.</summary>
    Private Function Refresh(ByVal list As frmremotevpnconf) As DataGridView
        RaiseActivated(list)
        Return list.dgremotevpnconf
    End Function

    <Fact>
    Public Sub AddingAGroupAndThenAServerToItShowsBoth()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim groups As New frmremotevpnconf("aaasg")
        groups.Show()
        groups.butadd.PerformClick()
        ' Single throws unless the Add click left exactly one group dialog open, so a missing
        ' dialog and a duplicate dialog both fail here.
        Dim dlg As frmaddAAAservergroup = Application.OpenForms.OfType(Of frmaddAAAservergroup).Single()
        dlg.txtaaaservgroup.Text = "RAD1"
        dlg.cboprotocol.SelectedItem = "RADIUS"
        dlg.rdosimultaneous.Checked = True
        dlg.rdotimed.Checked = True
        dlg.txtdeadtime.Text = "10"
        dlg.txtmaxfailedatt.Text = "3"
        dlg.butok.PerformClick()
        Dim row As DataGridViewRow = Refresh(groups).Rows(0)
        ' The cells are compared in column order: the two radio choices appear as the words
        ' "Simultaneous" and "Timed", and the numbers appear as the text that was typed.
        Assert.Equal({"RAD1", "RADIUS", "Simultaneous", "Timed", "10", "3"}, row.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)).ToArray())
        row.Selected = True
        groups.butedit.PerformClick()
        ' Edit opens a second frmremotevpnconf, and the filter picks the one that is not the group
        ' list.
        Dim servers As frmremotevpnconf = Application.OpenForms.OfType(Of frmremotevpnconf).Single(Function(f) f IsNot groups)
        Assert.Equal("RAD1", servers.lbltemptext.Text)
        servers.butadd.PerformClick()
        Dim srv As frmaddaaaserver = Application.OpenForms.OfType(Of frmaddaaaserver).Single()
        Assert.Equal("RAD1", srv.lblservergroup.Text)
        ' The interface choices must include Ethernet0/1, which the test takes from the lab data.
        Assert.Contains("Ethernet0/1", srv.cbointerfacename.Items.Cast(Of String))
        srv.cbointerfacename.SelectedItem = "Ethernet0/1"
        srv.txtserveripadd.Text = "192.168.1.3"
        srv.txttimeout.Text = "10"
        srv.butok.PerformClick()
        Assert.Equal({"192.168.1.3", "Ethernet0/1", "10"}, Refresh(servers).Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)).ToArray())
        ' The group list still holds one row, so adding a server added no group.
        Assert.Equal(1, Refresh(groups).Rows.Count)
        servers.Close()
        groups.Close()
        mainform.Close()
    End Sub

    <Fact>
    Public Sub BadEntriesAreRefusedAndCancelSavesNothing()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim dlg As New frmaddAAAservergroup
        dlg.Show()
        Assert.Contains("Enter AAA server group name", AnswerMessageBox(Sub() dlg.butok.PerformClick()))
        dlg.txtaaaservgroup.Text = "TAC1"
        Assert.Contains("Select protocol from drop down", AnswerMessageBox(Sub() dlg.butok.PerformClick()))
        dlg.cboprotocol.SelectedItem = "TACACS+"
        dlg.txtdeadtime.Text = "1.5"
        ' "1.5" is refused because the dead time must be a whole number. The name and protocol are
        ' already valid, so this is the check that answers.
        Assert.Contains("Enter valid dead time", AnswerMessageBox(Sub() dlg.butok.PerformClick()))
        dlg.txtdeadtime.Text = "10"
        dlg.txtmaxfailedatt.Text = "-3"
        Assert.Contains("Enter valid max failed attempts", AnswerMessageBox(Sub() dlg.butok.PerformClick()))
        ' The flag is set to True first, so the assert below proves that Cancel set it to False.
        blnbutendis = True
        dlg.butcancel.PerformClick()
        Assert.False(blnbutendis)
        Dim srv As New frmaddaaaserver
        srv.Show()
        ' The last octet is 300, which is above 255, so the address is refused and the box is
        ' emptied.
        srv.txtserveripadd.Text = "192.168.1.300"
        Assert.Contains("Enter valid server IP address", AnswerMessageBox(Sub() srv.butok.PerformClick()))
        Assert.Equal("", srv.txtserveripadd.Text)
        srv.Close()
        Assert.Equal(0, QueryLab("select * from aaaservtbl").Rows.Count)
        mainform.Close()
    End Sub

End Class
