''' <summary>
''' Drives the group policy dialog both through its list form and on its own, checking what the grid
''' shows, what the dialog reloads on edit, and which names it refuses. The list is re-read only
''' after RaiseActivated. Each reopened dialog is fetched as the single open frmaddgrouppolicy, so a
''' dialog left open would fail the next lookup.
''' </summary>
Public Class GroupPolicyTests

    <Fact>
    Public Sub AddingAndEditingAGroupPolicyThroughTheList()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim list As New frmremotevpnconf("gp")
        list.Show()
        list.butadd.PerformClick()
        Dim dlg As frmaddgrouppolicy = Application.OpenForms.OfType(Of frmaddgrouppolicy).Single()
        dlg.txtname.Text = "GP1"
        dlg.chkclientless.Checked = True
        dlg.chkipsecikev2.Checked = True
        dlg.butok.PerformClick()
        RaiseActivated(list)
        Dim row As DataGridViewRow = list.dgremotevpnconf.Rows.Cast(Of DataGridViewRow).Single()
        ' The type defaults to Internal, the two checked protocols are joined with ", " and the
        ' fourth cell stays empty.
        Assert.Equal({"GP1", "Internal", "Clientless SSL VPN, IPsec IKEv2", Nothing}, row.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)).ToArray())
        row.Selected = True
        list.butedit.PerformClick()
        dlg = Application.OpenForms.OfType(Of frmaddgrouppolicy).Single()
        Assert.Equal("GP1", dlg.txtname.Text)
        Assert.True(dlg.chkipsecikev2.Checked)
        Assert.False(dlg.chksslvpnclient.Checked)
        dlg.cbotype.Text = "External"
        dlg.chkclientless.Checked = False
        dlg.chkipsecikev2.Checked = False
        dlg.butok.PerformClick()
        RaiseActivated(list)
        row = list.dgremotevpnconf.Rows.Cast(Of DataGridViewRow).Single()
        Assert.Equal("External", row.Cells(1).Value)
        row.Selected = True
        list.butedit.PerformClick()
        dlg = Application.OpenForms.OfType(Of frmaddgrouppolicy).Single()
        Assert.Equal("GP1", dlg.txtname.Text)
        ' Unchecking all three boxes must survive a save and reload as none checked.
        Assert.False(dlg.chkclientless.Checked Or dlg.chksslvpnclient.Checked Or dlg.chkipsecikev2.Checked)
        dlg.butok.PerformClick()
        RaiseActivated(list)
        Assert.True(list.butadd.Enabled)
        list.Close()
        mainform.Close()
    End Sub

    <Fact>
    Public Sub BadNamesAreRefusedAndAResultSavesNothing()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim dlg As New frmaddgrouppolicy("a")
        dlg.Show()
        ' Each name breaks one rule: it is empty, it contains a space, or it has 41 characters,
        ' one over the 40 limit.
        For Each badname As String In {"", "my gp", New String("a"c, 41)}
            dlg.txtname.Text = badname
            Assert.Contains("Enter valid group policy name,up to 40 characters", AnswerMessageBox(Sub() dlg.butok.PerformClick()))
        Next
        Assert.True(dlg.Visible)
        ' With gblnuserres set, a valid name still closes the dialog, yet group_policy must stay
        ' empty; the flag is put back to False for later tests.
        gblnuserres = True
        dlg.txtname.Text = "GP1"
        dlg.butok.PerformClick()
        gblnuserres = False
        Assert.False(dlg.Visible)
        Assert.Equal(0, QueryLab("select * from group_policy").Rows.Count)
        mainform.Close()
    End Sub

End Class
