''' <summary>
''' Checks what initialize_controls does when the lab is loaded again. It empties tables that hold
''' earlier answers while reading the devices back in, and it reads a lab file whose routing section
''' is missing.
''' </summary>
Public Class LabLoadingTests

    <Fact>
    Public Sub LoadingTheLabClearsTheAnswersOfTheLastSession()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim pools As New frmaddippool("a")
        pools.Show()
        pools.txtpoolname.Text = "old"
        pools.txtstartingaddress.Text = "10.0.0.1"
        pools.txtendingaddress.Text = "10.0.0.9"
        pools.txtsubnetmask.Text = "255.255.255.0"
        pools.butok.PerformClick()
        Assert.Equal(1, QueryLab("select * from Add_Addresspools").Rows.Count)
        ' Reloading drops the saved pool and reads the three devices again.
        mainform.ctlccnasecurity.initialize_controls()
        Assert.Equal(0, QueryLab("select * from Add_Addresspools").Rows.Count)
        Assert.Equal(3, QueryLab("select * from device").Rows.Count)
        mainform.Close()
    End Sub

    <Fact>
    Public Sub ALabWithoutRoutingSectionLoadsItsOspfRowsAndTwoDigitBgpDevices()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim lab As String = Path.Combine(gstrpath, "defaultr.exp")
        Dim text As String = File.ReadAllText(lab)
        Dim routing As Integer = text.IndexOf("<routing information>")
        ' Cuts everything from "<routing information>" up to "<ospf information>" and appends a
        ' bgp section whose device number has two digits.
        File.WriteAllText(lab, text.Remove(routing, text.IndexOf("<ospf information>") - routing) & "<bgp information>" & vbLf & "<12>" & vbLf & "<R12>" & vbLf)
        mainform.ctlccnasecurity.initialize_controls()
        ' With no routing section the RIP table stays empty while the five OSPF rows still load,
        ' and the device number 12 is stored with both digits.
        Assert.Equal(0, QueryLab("select * from " & riptbl).Rows.Count)
        Assert.Equal(5, QueryLab("select * from " & osiptbl).Rows.Count)
        Assert.Equal("12|R12", String.Join("|", QueryLab("select dev_no, dev_name from " & bgpdevtbl).Rows(0).ItemArray))
        mainform.Close()
    End Sub

End Class
