' Fills a wizard page's labels from the first sitetositevpnconf row for the current gcurqid; Back
' reopens frmvpnwizard5, and Next or Cancel close the form.
Imports System.Data.OleDb
Public Class frmvpnwizard6

    Private Sub butnext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butnext.Click
        Me.Close()
    End Sub

    Private Sub butback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butback.Click
        ' A new frmvpnwizard5 is created each time, and this form is disposed rather than kept.
        Me.Dispose()
        Dim s2svpn As New frmvpnwizard5
        s2svpn.Show()
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmvpnwizard6_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close by the user clears blnisfrunning.
        If e.CloseReason = CloseReason.UserClosing Then
            blnisfrunning = False
        End If
    End Sub

    Private Sub frmvpnwizard6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' we retrieve the data here and show relevant information to user
        Dim objcommand As New OleDbCommand("select * from sitetositevpnconf where qid=?" & " and userstatus=" & "yes" & " and Anscor=" & "No", con)
        ' OleDb binds parameters by position, so this value fills the single ? placeholder and the
        ' @qid name plays no part.
        objcommand.Parameters.AddWithValue("@qid", gcurqid)
        Dim lobjreader As OleDbDataReader
        lobjreader = objcommand.ExecuteReader

        If lobjreader.HasRows Then
            ' Only the first matching row is used.
            lobjreader.Read()
            ' Columns are read by position (0, 1, 3), so the table's column order decides each
            ' label; nulls show "UA".
            lblpeeripaddress.Text = IIf(IsDBNull(lobjreader(0)), "UA", lobjreader(0))
            lblvpnaccessinterface.Text = IIf(IsDBNull(lobjreader(1)), "UA", lobjreader(1))
            lblprottraffic.Text = IIf(IsDBNull(lobjreader(3)), "UA", lobjreader(3))

        End If
        lobjreader.Close()
    End Sub
End Class
