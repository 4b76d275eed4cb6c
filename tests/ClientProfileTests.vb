''' <summary>
''' Tests the AnyConnect client profile list opened with "anyclprof" and its
''' frmaddanyconnectclientprofile dialog. A saved group policy "GP1" must be the only policy the
''' dialog offers. The added profile must be listed and reloaded by Edit. A badly formed name must
''' be refused with nothing stored.
''' </summary>
Public Class ClientProfileTests

    <Fact>
    Public Sub AddedClientProfileIsListedWithASavedGroupPolicy()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim gp As New frmaddgrouppolicy("a")
        gp.Show()
        gp.txtname.Text = "GP1"
        gp.butok.PerformClick()
        Dim list As New frmremotevpnconf("anyclprof")
        list.Show()
        list.butadd.PerformClick()
        Dim dlg As frmaddanyconnectclientprofile = Application.OpenForms.OfType(Of frmaddanyconnectclientprofile).Single()
        ' The combo holds exactly the saved policies, which here is GP1 alone.
        Assert.Equal({"GP1"}, dlg.cbogrouppolicy.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray())
        dlg.txtname.Text = "Prof1"
        dlg.cbogrouppolicy.SelectedIndex = 0
        dlg.txtlocation.Text = "disk0:/Prof1.xml"
        dlg.butok.PerformClick()
        RaiseActivated(list)
        Dim row As DataGridViewRow = list.dgremotevpnconf.Rows.Cast(Of DataGridViewRow).Single()
        ' The second column shows the fixed type "AnyConnect VPN Profile", which the dialog never
        ' asked for.
        Assert.Equal({"Prof1", "AnyConnect VPN Profile", "GP1", "disk0:/Prof1.xml"}, row.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)).ToArray())
        row.Selected = True
        list.butedit.PerformClick()
        dlg = Application.OpenForms.OfType(Of frmaddanyconnectclientprofile).Single()
        Assert.Equal("GP1", dlg.cbogrouppolicy.Text)
        Assert.Equal("disk0:/Prof1.xml", dlg.txtlocation.Text)
        dlg.butcancel.PerformClick()
        list.Close()
        mainform.Close()
    End Sub

    <Fact>
    Public Sub BadProfileNameIsRefusedAndNothingIsSaved()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim dlg As New frmaddanyconnectclientprofile("a")
        dlg.Show()
        dlg.txtname.Text = "Prof-1"
        ' "Prof-1" is refused with the name message, and the dialog stays open.
        Assert.Contains("Enter valid profile name,up to 40 characters", AnswerMessageBox(Sub() dlg.butok.PerformClick()))
        Assert.True(dlg.Visible)
        Assert.Equal(0, QueryLab("select * from clientprofile").Rows.Count)
        dlg.Close()
        mainform.Close()
    End Sub

End Class
