''' <summary>
''' Display only: the grid is read-only and users cannot add or delete rows.
''' </summary>
Public Class frmsitetisiteconnectionprofile

    ''' <summary>
    ''' Activated fires again when the wizard closes, so the saved connection is listed here. The
    ''' peer IP is the name; both IKE versions are allowed, as the wizard's summary says.
    ''' </summary>
    Private Sub frmsitetisiteconnectionprofile_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        DataGridView1.Rows.Clear()
        Dim cmdvpn As New OleDbCommand("select * from sitetositevpnconf where qid=? and userstatus=yes and AnsCor=No", con)
        cmdvpn.Parameters.AddWithValue("qid", gcurqid)
        Dim drvpn As OleDbDataReader = cmdvpn.ExecuteReader
        Do While drvpn.Read()
            DataGridView1.Rows.Add(drvpn(0), drvpn(1), drvpn(2), drvpn(3), True, True, drvpn(4))
        Loop
        drvpn.Close()
    End Sub

    ' The wizard keeps one connection per question, so Add and Edit both open it at its first page.
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click, Button1.Click
        Dim fvpn As New frmvpnwizard1
        fvpn.Show()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub frmsitetisiteconnectionprofile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            blnisfrunning = False
        End If
    End Sub
End Class
