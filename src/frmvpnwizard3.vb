''' <summary>
''' Site-to-site VPN wizard page: the traffic to protect.
''' </summary>
Public Class frmvpnwizard3

    Private Sub butback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butback.Click
        Me.Dispose()
        Dim fvpn As New frmvpnwizard2
        fvpn.Show()
    End Sub

    ' No class frmvpnwizard4 exists, so Next goes on to the NAT exemption page.
    Private Sub butnext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butnext.Click
        If CheckValidate(txtlocalnetwork.Text) = False Then
            MsgBox("Invalid Local Network", MsgBoxStyle.OkOnly, "VPN")
            Exit Sub
        ElseIf CheckValidate(txtremotenetwork.Text) = False Then
            MsgBox("Invalid Remote Network", MsgBoxStyle.OkOnly, "VPN")
            Exit Sub
        End If

        ' Answers are written only while gblnuserres is False; the row is inserted if wizard2 saved none.
        If gblnuserres = False Then
            Dim cmdvpn As New OleDbCommand("update sitetositevpnconf set localnetwork=?,remotenetwork=? where qid=? and userstatus=yes", con)
            cmdvpn.Parameters.AddWithValue("localnetwork", txtlocalnetwork.Text)
            cmdvpn.Parameters.AddWithValue("remotenetwork", txtremotenetwork.Text)
            cmdvpn.Parameters.AddWithValue("qid", gcurqid)
            If cmdvpn.ExecuteNonQuery() = 0 Then
                cmdvpn.CommandText = "insert into sitetositevpnconf(localnetwork,remotenetwork,qid,userstatus,AnsCor) values(?,?,?,yes,no)"
                cmdvpn.ExecuteNonQuery()
            End If
        End If

        blnisfrunning = True
        Me.Dispose()
        Dim fvpn As New frmvpnwizard5
        fvpn.Show()
    End Sub

    ' The chosen network of the device's interfaces comes back as the local network.
    Private Sub butbrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butbrowse.Click
        Dim fbrowse As New frmbrowsevpnsitetositelocalnetw
        If fbrowse.ShowDialog() = DialogResult.OK And fbrowse.lstnetwork.SelectedIndex >= 0 Then txtlocalnetwork.Text = fbrowse.lstnetwork.Text
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmvpnwizard3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            blnisfrunning = False
        End If
    End Sub

    ' Refills the fields from columns 2 and 3 of the user's row for this question.
    Private Sub frmvpnwizard3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cmdvpn As New OleDbCommand("select * from sitetositevpnconf where qid=? and userstatus=yes and AnsCor=No", con)
        cmdvpn.Parameters.AddWithValue("qid", gcurqid)
        Dim drvpn As OleDbDataReader = cmdvpn.ExecuteReader
        If drvpn.Read() Then
            txtlocalnetwork.Text = IIf(IsDBNull(drvpn(2)), "", drvpn(2))
            txtremotenetwork.Text = IIf(IsDBNull(drvpn(3)), "", drvpn(3))
        End If
        drvpn.Close()
    End Sub
End Class
