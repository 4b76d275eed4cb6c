''' <summary>
''' Site-to-site VPN wizard page: the NAT exemption, before the summary.
''' </summary>
Public Class frmvpnwizard5


    Private Sub frmvpnwizard5_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            blnisfrunning = False
        End If
    End Sub

End Class
