''' <summary>
''' Dialog for one group policy of the current exercise ("a" adds, "e" edits).
''' </summary>
Public Class frmaddgrouppolicy

    Private strtemptext As String

    Sub New(ByVal strtmptext As String)
        InitializeComponent()
        strtemptext = strtmptext
    End Sub

    Private Sub frmaddgrouppolicy_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            blnbutendis = False
        End If
    End Sub

End Class
