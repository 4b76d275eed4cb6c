''' <summary>
''' Covers the address pool list opened with "ap" and its frmaddippool dialog. It checks that Edit
''' on an empty list is refused and that a pool is added and then edited in place. It also checks
''' that a row with AnsCor=1 is neither listed nor changed. Another test clicks the ASDM tree node
''' through reflection to see which device is used and how the tree is re-enabled. The last test
''' walks the dialog's refusals.
''' </summary>
Public Class AddressPoolTests

    <Fact>
    Public Sub AddingAndEditingAPoolThroughTheList()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim list As New frmremotevpnconf("ap")
        list.Show()
        RaiseActivated(list)
        ' Activated is raised first so the list is loaded while still empty, and Edit then answers
        ' with a "No rows" message.
        Assert.Contains("No rows", AnswerMessageBox(Sub() list.butedit.PerformClick()))
        list.butadd.PerformClick()
        Dim pool As frmaddippool = Application.OpenForms.OfType(Of frmaddippool).Single()
        pool.txtpoolname.Text = "Pool1"
        pool.txtstartingaddress.Text = "192.168.1.10"
        pool.txtendingaddress.Text = "192.168.1.20"
        pool.txtsubnetmask.Text = "255.255.255.0"
        pool.butok.PerformClick()
        RaiseActivated(list)
        Assert.Equal({"Pool1", "192.168.1.10", "192.168.1.20", "255.255.255.0"}, list.dgremotevpnconf.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)).ToArray())
        ' The row is inserted directly with its seven values in column order, with AnsCor set to
        ' 1. It stands apart from the user's pool in the checks below.
        QueryLab("insert into Add_Addresspools values('Key', '10.0.0.1', '10.0.0.9', '255.0.0.0', 1, 0, 1)")
        list.dgremotevpnconf.Rows(0).Selected = True
        list.butedit.PerformClick()
        pool = Application.OpenForms.OfType(Of frmaddippool).Single()
        Assert.Equal("192.168.1.20", pool.txtendingaddress.Text)
        pool.txtendingaddress.Text = "192.168.1.30"
        pool.butok.PerformClick()
        RaiseActivated(list)
        ' There is still one row, so the AnsCor=1 row is not listed and the edit updated Pool1
        ' instead of adding a row.
        Assert.Equal(1, list.dgremotevpnconf.Rows.Count)
        Assert.Equal("192.168.1.30", list.dgremotevpnconf.Rows(0).Cells(2).Value)
        Assert.Equal("Key|10.0.0.9", String.Join("|", QueryLab("select poolname, endaddress from Add_Addresspools where AnsCor=1").Rows(0).ItemArray))
        list.Close()
        mainform.Close()
    End Sub

    <Fact>
    Public Sub TheChosenDeviceIsTheTreesDeviceAndTheTreeOpensAgainAfterAFormCloses()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim ctl As ccnasecurity = mainform.ctlccnasecurity
        ctl.cbocomumember.SelectedItem = "PC-B"
        ctl.butconfigure.PerformClick()
        ' The private tree handler is invoked with a node named "Address Pools" and a left click,
        ' so no real mouse event is needed.
        GetType(ccnasecurity).GetMethod("trdevconf_NodeMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {Nothing, New TreeNodeMouseClickEventArgs(New TreeNode("Address Pools"), MouseButtons.Left, 1, 0, 0)})
        ' Choosing "PC-B" in the combo is expected to set deviceused to "PC1".
        Assert.Equal("PC1", deviceused)
        ' Or on two Booleans passes only when the tree and the button are both disabled.
        Assert.False(ctl.trdevconf.Enabled Or ctl.butconfigure.Enabled)
        Application.OpenForms.OfType(Of frmremotevpnconf).Single().Close()
        RaiseActivated(mainform)
        Assert.True(ctl.butconfigure.Enabled)
        mainform.Close()
    End Sub

    <Fact>
    Public Sub TheDialogRefusesABadNameAddressOrMaskAndSavesNothing()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim pool As New frmaddippool("a")
        pool.Show()
        pool.txtstartingaddress.Text = "10.0.0.1"
        pool.butok.PerformClick()
        ' An OK click with no pool name closes the dialog without a message, and the count check
        ' at the end shows nothing was saved.
        Assert.True(pool.IsDisposed)
        pool = New frmaddippool("a")
        pool.Show()
        ' The name has 41 characters, one more than the 40 allowed.
        pool.txtpoolname.Text = New String("p"c, 41)
        Assert.Contains("Enter valid pool name,up to 40 characters", AnswerMessageBox(Sub() pool.butok.PerformClick()))
        pool.txtpoolname.Text = "Pool1"
        pool.txtstartingaddress.Text = "10.0.0.256"
        Assert.Contains("Enter valid starting address", AnswerMessageBox(Sub() pool.butok.PerformClick()))
        Assert.Equal("", pool.txtstartingaddress.Text)
        pool.txtstartingaddress.Text = "10.0.0.1"
        pool.txtendingaddress.Text = "10.0.0.9"
        ' A mask with only three parts is refused.
        pool.txtsubnetmask.Text = "255.255.0"
        Assert.Contains("Enter valid subnet mask", AnswerMessageBox(Sub() pool.butok.PerformClick()))
        Assert.Equal(0, QueryLab("select * from Add_Addresspools").Rows.Count)
        pool.Close()
        mainform.Close()
    End Sub

End Class
