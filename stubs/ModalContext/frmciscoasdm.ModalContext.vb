' Mono-only mend (compiled off Windows, as the rest of stubs/) of Mono's handling of a modal window
' inside a modal window. The main window runs modally (callingmainform's ShowDialog); when a nested
' modal loop ends (a message box, Home, the local-network browser), Mono sets the main window's
' private field "context" to Nothing, and then activates the main window again each time a list or
' dialog comes forward. This keeps the context while it is set; when it is lost, it is put back and
' the window opened last that is still shown, the one the message box came from, comes forward.
Partial Class frmciscoasdm

    Private Shared ReadOnly contextfield As Reflection.FieldInfo = GetType(Form).GetField("context", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
    Private keptcontext As Object

    Private Sub frmciscoasdm_KeepModalContext(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If contextfield.GetValue(Me) IsNot Nothing Then
            keptcontext = contextfield.GetValue(Me)
        ElseIf keptcontext IsNot Nothing Then
            contextfield.SetValue(Me, keptcontext)
            Dim lastshown As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
            If lastshown IsNot Nothing AndAlso lastshown IsNot Me Then lastshown.Activate()
        End If
    End Sub

End Class
