''' <summary>
''' The main window that clsccnasecurity.callingmainform opens: it holds the ccnasecurity control,
''' and the commands for the correct answer and the flash card.
''' </summary>
Public Class frmciscoasdm

    Private Sub frmciscoasdm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ctlccnasecurity.initialize_controls()
    End Sub

    Private Sub frmciscoasdm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' A form opened from the tree disables the tree and "Configuration" until it closes.
        If blnisfrunning = False Then
            ctlccnasecurity.butconfigure.Enabled = True
        End If
    End Sub

    Private Sub frmciscoasdm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The host reads fetch_curwindowstate back as the window's state when it closed.
        gintwindstate = Me.WindowState
    End Sub

    ''' <summary>
    ''' Each command opens its form once: the form clears its flag when it closes.
    ''' </summary>
    Private Sub mnucorans_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnucorans.Click
        If blnrevcoransopen = False Then
            blnrevcoransopen = True
            Dim fcorans As New frmshowcorans
            fcorans.Show()
        End If
    End Sub

    Private Sub mnuflashcard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuflashcard.Click
        If blnflashcardopen = False Then
            blnflashcardopen = True
            Dim fflashcard As New frmhtmlflashcard
            fflashcard.Show()
        End If
    End Sub

End Class
