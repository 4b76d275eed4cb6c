''' <summary>
''' Tests the connection profile list opened with "ancp" and its frmeditanyconnectconnprofile
''' dialog. A group policy "GP1" is saved first so the dialog's policy combo can offer it. Then a
''' profile is added, listed, reloaded by Edit and updated in place. The second test checks a
''' refused name and shows that an OK click with gblnuserres set closes the dialog but writes
''' nothing to Accprofile.
''' </summary>
Public Class AnyConnectProfileTests

    <Fact>
    Public Sub AddedProfileIsListedAndEditLoadsIt()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim gp As New frmaddgrouppolicy("a")
        gp.Show()
        gp.txtname.Text = "GP1"
        gp.butok.PerformClick()
        Dim list As New frmremotevpnconf("ancp")
        list.Show()
        list.butadd.PerformClick()
        Dim dlg As frmeditanyconnectconnprofile = Application.OpenForms.OfType(Of frmeditanyconnectconnprofile)().Single()
        dlg.txtname.Text = "Remote"
        dlg.rdoaaa.Checked = True
        dlg.cboservergroup.Text = "Local"
        dlg.txtalias.Text = "remote1"
        dlg.rdodhcplink.Checked = True
        dlg.txtclientaddrpools.Text = "Pool1"
        dlg.cbogrouppolicy.SelectedItem = "GP1"
        dlg.chksslvpnclient.Checked = True
        dlg.butok.PerformClick()
        RaiseActivated(list)
        Dim cells = list.dgremotevpnconf.Rows(0).Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value))
        ' The DHCP link choice and the client address pool are not among these grid columns. They
        ' are checked after Edit reloads the dialog.
        Assert.Equal({"Remote", "AAA", "Local", "remote1", "True", "GP1"}, cells.ToArray())
        list.dgremotevpnconf.Rows(0).Selected = True
        list.butedit.PerformClick()
        dlg = Application.OpenForms.OfType(Of frmeditanyconnectconnprofile)().Single()
        Assert.True(dlg.rdodhcplink.Checked)
        Assert.Equal("Pool1", dlg.txtclientaddrpools.Text)
        dlg.txtalias.Text = "remote2"
        dlg.butok.PerformClick()
        RaiseActivated(list)
        ' Single proves that the edit replaced the row instead of adding one, and Cells(3) is the
        ' alias column.
        Assert.Equal("remote2", list.dgremotevpnconf.Rows.Cast(Of DataGridViewRow)().Single().Cells(3).Value)
        list.Close()
        mainform.Close()
    End Sub

    <Fact>
    Public Sub BadNameIsRefusedAndResultModeSavesNothing()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim list As New frmremotevpnconf("ancp")
        list.Show()
        list.butadd.PerformClick()
        Dim dlg As frmeditanyconnectconnprofile = Application.OpenForms.OfType(Of frmeditanyconnectconnprofile)().Single()
        dlg.txtname.Text = "grp_1"
        Assert.Contains("Enter valid name,up to 40 characters", AnswerMessageBox(Sub() dlg.butok.PerformClick()))
        ' After the refusal the dialog stays open for a corrected name.
        Assert.True(dlg.Visible)
        ' The global is set only for this one click and cleared right after, so other tests see it
        ' as False.
        gblnuserres = True
        dlg.txtname.Text = "Remote"
        dlg.butok.PerformClick()
        gblnuserres = False
        Assert.False(dlg.Visible)
        Assert.Equal(0, QueryLab("select * from Accprofile").Rows.Count)
        list.Close()
        mainform.Close()
    End Sub

End Class
