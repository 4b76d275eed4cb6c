''' <summary>
''' Controls and layout are declared in this class's Designer partial.
''' </summary>
Public Class frmaddAAAservergroup

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click

    End Sub
End Class
