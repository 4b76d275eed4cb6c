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
        mainform.ctlccnasecurity.initialize_controls()
        Assert.Equal(0, QueryLab("select * from Add_Addresspools").Rows.Count)
        Assert.Equal(3, QueryLab("select * from device").Rows.Count)
        mainform.Close()
    End Sub

End Class
