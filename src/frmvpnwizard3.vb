''' <summary>
''' Site-to-site VPN wizard page: the traffic to protect.
''' </summary>
Public Class frmvpnwizard3


    Private Sub frmvpnwizard3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            blnisfrunning = False
        End If
    End Sub

End Class
