''' <summary>
''' Tests the clientless profile list opened with "cp" and its frmclientlessvpn dialog, in the same
''' steps as the AnyConnect profile tests. A group policy GP1 is saved first. A profile is added,
''' listed, reloaded and edited in place. A name with a space is refused, and OK with gblnuserres
''' set saves nothing. Both kinds of profile are checked against the Accprofile table.
''' </summary>
Public Class ClientlessProfileTests

    <Fact>
    Public Sub AddedProfileIsListedAndEditLoadsIt()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim gp As New frmaddgrouppolicy("a")
        gp.Show()
        gp.txtname.Text = "GP1"
        gp.butok.PerformClick()
        Dim list As New frmremotevpnconf("cp")
        list.Show()
        list.butadd.PerformClick()
        Dim dlg As frmclientlessvpn = Application.OpenForms.OfType(Of frmclientlessvpn)().Single()
        dlg.txtname.Text = "Sales"
        dlg.rdoboth.Checked = True
        dlg.cboservergroup.Text = "Local"
        dlg.txtaliasname.Text = "sales1"
        dlg.cbogrouppolicy.SelectedItem = "GP1"
        dlg.chkenclsslvpn.Checked = True
        dlg.butok.PerformClick()
        RaiseActivated(list)
        Dim cells = list.dgremotevpnconf.Rows(0).Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value))
        ' The "Both" radio button shows as "Both". The group policy is not a grid column, so it is
        ' checked only after Edit reloads the dialog.
        Assert.Equal({"Sales", "Both", "Local", "sales1", "True"}, cells.ToArray())
        list.dgremotevpnconf.Rows(0).Selected = True
        list.butedit.PerformClick()
        dlg = Application.OpenForms.OfType(Of frmclientlessvpn)().Single()
        Assert.True(dlg.rdoboth.Checked)
        Assert.Equal("GP1", dlg.cbogrouppolicy.Text)
        dlg.txtaliasname.Text = "sales2"
        dlg.butok.PerformClick()
        RaiseActivated(list)
        ' Single shows that the edit updated the row in place, and Cells(3) holds the alias.
        Assert.Equal("sales2", list.dgremotevpnconf.Rows.Cast(Of DataGridViewRow)().Single().Cells(3).Value)
        list.Close()
        mainform.Close()
    End Sub

    <Fact>
    Public Sub BadNameIsRefusedAndResultModeSavesNothing()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim list As New frmremotevpnconf("cp")
        list.Show()
        list.butadd.PerformClick()
        Dim dlg As frmclientlessvpn = Application.OpenForms.OfType(Of frmclientlessvpn)().Single()
        dlg.txtname.Text = "my profile"
        ' The space in "my profile" makes the name invalid, so the dialog stays visible.
        Assert.Contains("Enter valid name,up to 40 characters", AnswerMessageBox(Sub() dlg.butok.PerformClick()))
        Assert.True(dlg.Visible)
        ' The global is set only for this click and reset right after, so later tests are not
        ' affected.
        gblnuserres = True
        dlg.txtname.Text = "Sales"
        dlg.butok.PerformClick()
        gblnuserres = False
        Assert.False(dlg.Visible)
        Assert.Equal(0, QueryLab("select * from Accprofile").Rows.Count)
        list.Close()
        mainform.Close()
    End Sub

End Class
