<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmaddanyconnectclientprofile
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
        Me.lblname = New System.Windows.Forms.Label
        Me.lblusage = New System.Windows.Forms.Label
        Me.lblgrouppolicy = New System.Windows.Forms.Label
        Me.lbllocation = New System.Windows.Forms.Label
        Me.txtname = New System.Windows.Forms.TextBox
        Me.cbousage = New System.Windows.Forms.ComboBox
        Me.cbogrouppolicy = New System.Windows.Forms.ComboBox
        Me.txtlocation = New System.Windows.Forms.TextBox
        Me.butok = New System.Windows.Forms.Button
        Me.butcancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblname
        '
        Me.lblname.AutoSize = True
        Me.lblname.Location = New System.Drawing.Point(20, 18)
        Me.lblname.Name = "lblname"
        Me.lblname.Text = "Profile Name :"
        '
        'lblusage
        '
        Me.lblusage.AutoSize = True
        Me.lblusage.Location = New System.Drawing.Point(20, 48)
        Me.lblusage.Name = "lblusage"
        Me.lblusage.Text = "Profile Usage :"
        '
        'lblgrouppolicy
        '
        Me.lblgrouppolicy.AutoSize = True
        Me.lblgrouppolicy.Location = New System.Drawing.Point(20, 78)
        Me.lblgrouppolicy.Name = "lblgrouppolicy"
        Me.lblgrouppolicy.Text = "Group Policy :"
        '
        'lbllocation
        '
        Me.lbllocation.AutoSize = True
        Me.lbllocation.Location = New System.Drawing.Point(20, 108)
        Me.lbllocation.Name = "lbllocation"
        Me.lbllocation.Text = "Profile Location :"
        '
        'txtname
        '
        Me.txtname.Location = New System.Drawing.Point(140, 15)
        Me.txtname.Name = "txtname"
        Me.txtname.Size = New System.Drawing.Size(200, 20)
        Me.txtname.TabIndex = 0
        '
        'cbousage
        '
        Me.cbousage.Items.AddRange(New Object() {"AnyConnect VPN Profile"})
        Me.cbousage.Location = New System.Drawing.Point(140, 45)
        Me.cbousage.Name = "cbousage"
        Me.cbousage.Size = New System.Drawing.Size(200, 21)
        Me.cbousage.TabIndex = 1
        Me.cbousage.Text = "AnyConnect VPN Profile"
        '
        'cbogrouppolicy
        '
        Me.cbogrouppolicy.Location = New System.Drawing.Point(140, 75)
        Me.cbogrouppolicy.Name = "cbogrouppolicy"
        Me.cbogrouppolicy.Size = New System.Drawing.Size(200, 21)
        Me.cbogrouppolicy.TabIndex = 2
        '
        'txtlocation
        '
        Me.txtlocation.Location = New System.Drawing.Point(140, 105)
        Me.txtlocation.Name = "txtlocation"
        Me.txtlocation.Size = New System.Drawing.Size(200, 20)
        Me.txtlocation.TabIndex = 3
        '
        'butok
        '
        Me.butok.Location = New System.Drawing.Point(214, 142)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(60, 25)
        Me.butok.TabIndex = 4
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'butcancel
        '
        Me.butcancel.Location = New System.Drawing.Point(280, 142)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(60, 25)
        Me.butcancel.TabIndex = 5
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'frmaddanyconnectclientprofile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(370, 182)
        Me.Controls.Add(Me.butcancel)
        Me.Controls.Add(Me.butok)
        Me.Controls.Add(Me.txtlocation)
        Me.Controls.Add(Me.cbogrouppolicy)
        Me.Controls.Add(Me.cbousage)
        Me.Controls.Add(Me.txtname)
        Me.Controls.Add(Me.lbllocation)
        Me.Controls.Add(Me.lblgrouppolicy)
        Me.Controls.Add(Me.lblusage)
        Me.Controls.Add(Me.lblname)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmaddanyconnectclientprofile"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add AnyConnect Client Profile"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblname As System.Windows.Forms.Label
    Friend WithEvents lblusage As System.Windows.Forms.Label
    Friend WithEvents lblgrouppolicy As System.Windows.Forms.Label
    Friend WithEvents lbllocation As System.Windows.Forms.Label
    Friend WithEvents txtname As System.Windows.Forms.TextBox
    Friend WithEvents cbousage As System.Windows.Forms.ComboBox
    Friend WithEvents cbogrouppolicy As System.Windows.Forms.ComboBox
    Friend WithEvents txtlocation As System.Windows.Forms.TextBox
    Friend WithEvents butok As System.Windows.Forms.Button
    Friend WithEvents butcancel As System.Windows.Forms.Button

End Class
