''' <summary>
''' Site-to-site VPN wizard page: the NAT exemption, before the summary.
''' </summary>
Public Class frmvpnwizard5

    Private Sub butback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butback.Click
        Me.Dispose()
        Dim fvpn As New frmvpnwizard3
        fvpn.Show()
    End Sub

    ' Answers are written only while gblnuserres is False; the row is inserted if no page saved one.
    Private Sub butnext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butnext.Click
        If gblnuserres = False Then
            Dim cmdvpn As New OleDbCommand("update sitetositevpnconf set natexempt=? where qid=? and userstatus=yes", con)
            cmdvpn.Parameters.AddWithValue("natexempt", chknatexempt.Checked)
            cmdvpn.Parameters.AddWithValue("qid", gcurqid)
            If cmdvpn.ExecuteNonQuery() = 0 Then
                cmdvpn.CommandText = "insert into sitetositevpnconf(natexempt,qid,userstatus,AnsCor) values(?,?,yes,no)"
                cmdvpn.ExecuteNonQuery()
            End If
        End If

        blnisfrunning = True
        Me.Dispose()
        Dim fvpn As New frmvpnwizard6
        fvpn.Show()
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmvpnwizard5_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            blnisfrunning = False
        End If
    End Sub

    ' Refills the check box from column 4 of the user's row for this question.
    Private Sub frmvpnwizard5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cmdvpn As New OleDbCommand("select * from sitetositevpnconf where qid=? and userstatus=yes and AnsCor=No", con)
        cmdvpn.Parameters.AddWithValue("qid", gcurqid)
        Dim drvpn As OleDbDataReader = cmdvpn.ExecuteReader
        If drvpn.Read() Then chknatexempt.Checked = drvpn(4)
        drvpn.Close()
    End Sub
End Class
