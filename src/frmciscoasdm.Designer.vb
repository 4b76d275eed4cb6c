<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmciscoasdm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ctlccnasecurity = New dllccnasecurity.ccnasecurity
        Me.mnumain = New System.Windows.Forms.MenuStrip
        Me.mnucorans = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuflashcard = New System.Windows.Forms.ToolStripMenuItem
        Me.mnumain.SuspendLayout()
        Me.SuspendLayout()
        '
        'ctlccnasecurity
        '
        Me.ctlccnasecurity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlccnasecurity.Location = New System.Drawing.Point(0, 24)
        Me.ctlccnasecurity.Name = "ctlccnasecurity"
        Me.ctlccnasecurity.Size = New System.Drawing.Size(691, 414)
        Me.ctlccnasecurity.TabIndex = 0
        '
        'mnumain
        '
        Me.mnumain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnucorans, Me.mnuflashcard})
        Me.mnumain.Location = New System.Drawing.Point(0, 0)
        Me.mnumain.Name = "mnumain"
        Me.mnumain.Size = New System.Drawing.Size(691, 24)
        Me.mnumain.TabIndex = 1
        '
        'mnucorans
        '
        Me.mnucorans.Name = "mnucorans"
        Me.mnucorans.Size = New System.Drawing.Size(102, 20)
        Me.mnucorans.Text = "Correct Answer"
        '
        'mnuflashcard
        '
        Me.mnuflashcard.Name = "mnuflashcard"
        Me.mnuflashcard.Size = New System.Drawing.Size(71, 20)
        Me.mnuflashcard.Text = "Flashcard"
        '
        'frmciscoasdm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(691, 438)
        Me.Controls.Add(Me.ctlccnasecurity)
        Me.Controls.Add(Me.mnumain)
        Me.MainMenuStrip = Me.mnumain
        Me.Name = "frmciscoasdm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Firewall Device Manager"
        Me.mnumain.ResumeLayout(False)
        Me.mnumain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ctlccnasecurity As dllccnasecurity.ccnasecurity
    Friend WithEvents mnumain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnucorans As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuflashcard As System.Windows.Forms.ToolStripMenuItem
End Class
