' First wizard page: Next disposes this form and opens frmvpnwizard2, while Cancel closes it, and
' a close the user starts sets blnisfrunning to False.
Imports System.Windows.Forms
Imports System.Data.OleDb
Public Class frmvpnwizard1

    Private Sub butnext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butnext.Click
        Me.Dispose()
        Dim fvpn As New frmvpnwizard2
        fvpn.Show()
    End Sub
    Private Sub frmvpnwizard1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            ' Other close reasons, such as application exit, leave blnisfrunning unchanged.
            Case windows.forms.CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
End Class
