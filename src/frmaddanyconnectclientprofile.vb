''' <summary>
''' Dialog for one AnyConnect client profile of the current exercise ("a" adds, "e" edits).
''' </summary>
Public Class frmaddanyconnectclientprofile

    Private strtemptext As String

    Sub New(ByVal strtmptext As String)
        InitializeComponent()
        strtemptext = strtmptext
    End Sub

    Private Sub frmaddanyconnectclientprofile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            blnbutendis = False
        End If
    End Sub

End Class
