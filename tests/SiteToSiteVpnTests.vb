''' <summary>
''' Walks the site-to-site VPN wizard from the tree node through pages 1, 2, 3, 5 and 6, then checks
''' the saved row and the list grid; a second test feeds bad addresses to pages 2 and 3. Each page
''' is found by type with Page, so only one form of each type may be open at every step.
''' </summary>
Public Class SiteToSiteVpnTests

    ''' <summary>
    ''' DoEvents lets pending shows and closes run first; Single fails if none or several forms of T
    ''' are open.
    ''' </summary>
    Private Shared Function Page(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T).Single()
    End Function

    <Fact>
    Public Sub AddingAConnectionThroughTheWizardListsIt()
        Dim mainform As frmciscoasdm = StartMainWindow()
        ' Invokes the private tree click handler through reflection with a made-up left click on
        ' the "IPSec Connection Profiles" node, which opens the list.
        GetType(ccnasecurity).GetMethod("trdevconf_NodeMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mainform.ctlccnasecurity, {Nothing, New TreeNodeMouseClickEventArgs(New TreeNode("IPSec Connection Profiles"), MouseButtons.Left, 1, 0, 0)})
        Dim list As frmsitetisiteconnectionprofile = Page(Of frmsitetisiteconnectionprofile)()
        list.Button3.PerformClick()
        Page(Of frmvpnwizard1)().butnext.PerformClick()
        Dim w2 As frmvpnwizard2 = Page(Of frmvpnwizard2)()
        w2.txtpeeripadd.Text = "209.165.201.1"
        w2.cboaccinterface.Text = "Outside"
        w2.butnext.PerformClick()
        Dim w3 As frmvpnwizard3 = Page(Of frmvpnwizard3)()
        Dim networks() As Object = Nothing
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim b As frmbrowsevpnsitetositelocalnetw = Application.OpenForms.OfType(Of frmbrowsevpnsitetositelocalnetw).FirstOrDefault()
                               If b Is Nothing Then Return
                               t.Stop()
                               networks = b.lstnetwork.Items.Cast(Of Object).ToArray()
                               b.lstnetwork.SelectedItem = "192.168.1.0"
                               b.butok.PerformClick()
                           End Sub
        t.Start()
        w3.butbrowse.PerformClick()
        Assert.Equal({"209.165.200.224", "192.168.1.0"}, networks)
        Assert.Equal("192.168.1.0", w3.txtlocalnetwork.Text)
        w3.txtremotenetwork.Text = "10.2.2.0"
        w3.butnext.PerformClick()
        ' Next on page 3 leads straight to page 5.
        Page(Of frmvpnwizard5)().chknatexempt.Checked = True
        Page(Of frmvpnwizard5)().butnext.PerformClick()
        ' Going back from page 6 must keep the NAT exemption box checked.
        Page(Of frmvpnwizard6)().butback.PerformClick()
        Assert.True(Page(Of frmvpnwizard5)().chknatexempt.Checked)
        Page(Of frmvpnwizard5)().butnext.PerformClick()
        Dim w6 As frmvpnwizard6 = Page(Of frmvpnwizard6)()
        Assert.Equal({"209.165.201.1", "Outside", "10.2.2.0"}, {w6.lblpeeripaddress.Text, w6.lblvpnaccessinterface.Text, w6.lblprottraffic.Text})
        ' Finishing on page 6 writes one sitetositevpnconf row; the grid shows it only after
        ' activation.
        w6.butnext.PerformClick()
        Assert.Equal(1, QueryLab("select * from sitetositevpnconf").Rows.Count)
        RaiseActivated(list)
        Assert.Equal({"209.165.201.1", "Outside", "192.168.1.0", "10.2.2.0", "True", "True", "True"}, list.DataGridView1.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)).ToArray())
        list.Button1.PerformClick()
        Page(Of frmvpnwizard1)().Close()
        list.Button2.PerformClick()
        Assert.False(blnisfrunning)
        mainform.Close()
    End Sub

    <Fact>
    Public Sub BadPeerAddressAndBadNetworksAreRefused()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim w2 As New frmvpnwizard2
        w2.Show()
        ' The peer address has only three octets.
        w2.txtpeeripadd.Text = "209.165.201"
        Assert.Contains("Invalid Peer IP address", AnswerMessageBox(Sub() w2.butnext.PerformClick()))
        w2.Close()
        Dim w3 As New frmvpnwizard3
        w3.Show()
        w3.txtlocalnetwork.Text = "192.168.1"
        w3.txtremotenetwork.Text = "10.2.2.0"
        Assert.Contains("Invalid Local Network", AnswerMessageBox(Sub() w3.butnext.PerformClick()))
        w3.txtlocalnetwork.Text = "192.168.1.0"
        ' 256 lies outside an octet's range of 0 to 255.
        w3.txtremotenetwork.Text = "10.2.2.256"
        Assert.Contains("Invalid Remote Network", AnswerMessageBox(Sub() w3.butnext.PerformClick()))
        ' None of the refused pages may save a row.
        Assert.Equal(0, QueryLab("select * from sitetositevpnconf").Rows.Count)
        w3.Close()
        mainform.Close()
    End Sub

End Class
