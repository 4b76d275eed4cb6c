''' <summary>
''' Opens the network diagram and the Home dashboard from the ASDM control and checks what they
''' show, taken from the lab files. DialogOpenedBy starts a timer before the click, and each tick
''' closes the newest open form and hands it back. That lets the assertions read a dialog after it
''' has closed. The last test edits defaultr.exp and reloads the control to show how values the lab
''' does not give appear.
''' </summary>
Public Class DiagramAndHomeTests

    ''' <summary>Clicks the button and closes the dialog it opens; the closed dialog keeps what it showed.</summary>
    Private Function DialogOpenedBy(ByVal button As Button) As Form
        Dim opened As Form = Nothing
        ' The 100 ms timer fires from the message loop after the click. If the click returns
        ' before any tick, opened stays Nothing.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' The timer is stopped first so the handler closes only one form.
                               t.Stop()
                               opened = Application.OpenForms(Application.OpenForms.Count - 1)
                               opened.Close()
                           End Sub
        t.Start()
        button.PerformClick()
        Return opened
    End Function

    <Fact>
    Public Sub NetworkDiagramShowsThePictureTheDescriptionAndEveryInterface()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim dgm As frmnetworkdgm = DialogOpenedBy(mainform.ctlccnasecurity.cmdnetwdgm)
        ' Each row is the address, the interface and the device joined with "|". Ethernet0/2 has
        ' no address, so it shows "Not Set".
        Assert.Equal({"209.165.200.226|Ethernet0/0|CCNAS-ASA", "192.168.1.1|Ethernet0/1|CCNAS-ASA",
                      "Not Set|Ethernet0/2|CCNAS-ASA", "209.165.200.225|FastEthernet0/0|R1", "192.168.1.3|Ethernet0|PC-B"},
                     dgm.dgcommunityinfo.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).ToArray())
        Assert.StartsWith("CCNA Security ASA lab: the firewall CCNAS-ASA", dgm.txtNetDesc.Text)
        Assert.DoesNotContain("#", dgm.txtNetDesc.Text)
        Assert.Equal(320, dgm.picnetdgm.Image.Width)
        mainform.Close()
    End Sub

    <Fact>
    Public Sub HomeShowsTheChosenDevicesDashboard()
        Dim mainform As frmciscoasdm = StartMainWindow()
        mainform.ctlccnasecurity.cbocomumember.SelectedItem = "R1"
        Dim home As frmdashboardinfo = DialogOpenedBy(mainform.ctlccnasecurity.buthome)
        Assert.Equal("2620", home.lblmodeltype.Text)
        Assert.Equal("FTX1524A1CD", home.lbltotflashcapacity.Text)
        Assert.Equal("15.1(4)M3", home.Label9.Text)
        ' The dashboard must open with its top-left corner inside the main window.
        Assert.True(mainform.Bounds.Contains(home.Location))
        mainform.Close()
    End Sub

    <Fact>
    Public Sub HomeShowsNotSetForAValueTheLabDoesNotGive()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim lab As String = Path.Combine(gstrpath, "defaultr.exp")
        ' This removes the serial_number line and turns "BIOS 2.1" into "UA", and
        ' initialize_controls then reloads the lab. The dashboard should then show "Not Set" in
        ' two labels.
        File.WriteAllText(lab, File.ReadAllText(lab).Replace("serial_number:PCB0001" & vbLf, "").Replace("BIOS 2.1", "UA"))
        mainform.ctlccnasecurity.initialize_controls()
        mainform.ctlccnasecurity.cbocomumember.SelectedItem = "PC-B"
        Dim home As frmdashboardinfo = DialogOpenedBy(mainform.ctlccnasecurity.buthome)
        Assert.Equal({"PC", "1.0", "Not Set", "Not Set"}, {home.lblmodeltype.Text, home.lbltotmemory.Text, home.lbltotflashcapacity.Text, home.Label7.Text})
        mainform.Close()
    End Sub

End Class
