''' <summary>
''' Lists the networks of the device's interfaces; OK gives the chosen one back to the opener.
''' </summary>
Public Class frmbrowsevpnsitetositelocalnetw

    ' Interfaces without an address are left out.
    Private Sub frmbrowsevpnsitetositelocalnetw_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cmdnet As New OleDbCommand("select ip,mask from " & riptbl & " where ip<>? and ref=(select dev_no from " & rdevtble & " where dev_name=?)", con)
        cmdnet.Parameters.AddWithValue("ip", "UA")
        cmdnet.Parameters.AddWithValue("dev_name", deviceused)
        Dim drnet As OleDbDataReader = cmdnet.ExecuteReader
        Do While drnet.Read()
            lstnetwork.Items.Add(subnetanding(drnet(0), drnet(1)))
        Loop
        drnet.Close()
    End Sub
End Class
