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
        Me.SuspendLayout()
        '
        'ctlccnasecurity
        '
        Me.ctlccnasecurity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlccnasecurity.Location = New System.Drawing.Point(0, 0)
        Me.ctlccnasecurity.Name = "ctlccnasecurity"
        Me.ctlccnasecurity.Size = New System.Drawing.Size(691, 414)
        Me.ctlccnasecurity.TabIndex = 0
        '
        'frmciscoasdm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(691, 414)
        Me.Controls.Add(Me.ctlccnasecurity)
        Me.Name = "frmciscoasdm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Firewall Device Manager"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ctlccnasecurity As dllccnasecurity.ccnasecurity
End Class
