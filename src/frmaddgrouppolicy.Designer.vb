<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmaddgrouppolicy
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
        Me.lbltype = New System.Windows.Forms.Label
        Me.lbltunnel = New System.Windows.Forms.Label
        Me.lbldnsservers = New System.Windows.Forms.Label
        Me.lblwinservers = New System.Windows.Forms.Label
        Me.lbldomainname = New System.Windows.Forms.Label
        Me.txtname = New System.Windows.Forms.TextBox
        Me.cbotype = New System.Windows.Forms.ComboBox
        Me.chkclientless = New System.Windows.Forms.CheckBox
        Me.chksslvpnclient = New System.Windows.Forms.CheckBox
        Me.chkipsecikev2 = New System.Windows.Forms.CheckBox
        Me.txtdnsservers = New System.Windows.Forms.TextBox
        Me.txtwinservers = New System.Windows.Forms.TextBox
        Me.txtdomainname = New System.Windows.Forms.TextBox
        Me.butok = New System.Windows.Forms.Button
        Me.butcancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblname
        '
        Me.lblname.AutoSize = True
        Me.lblname.Location = New System.Drawing.Point(20, 18)
        Me.lblname.Name = "lblname"
        Me.lblname.Text = "Name :"
        '
        'lbltype
        '
        Me.lbltype.AutoSize = True
        Me.lbltype.Location = New System.Drawing.Point(20, 48)
        Me.lbltype.Name = "lbltype"
        Me.lbltype.Text = "Type :"
        '
        'lbltunnel
        '
        Me.lbltunnel.AutoSize = True
        Me.lbltunnel.Location = New System.Drawing.Point(20, 78)
        Me.lbltunnel.Name = "lbltunnel"
        Me.lbltunnel.Text = "Tunneling Protocols :"
        '
        'lbldnsservers
        '
        Me.lbldnsservers.AutoSize = True
        Me.lbldnsservers.Location = New System.Drawing.Point(20, 158)
        Me.lbldnsservers.Name = "lbldnsservers"
        Me.lbldnsservers.Text = "DNS Servers :"
        '
        'lblwinservers
        '
        Me.lblwinservers.AutoSize = True
        Me.lblwinservers.Location = New System.Drawing.Point(20, 188)
        Me.lblwinservers.Name = "lblwinservers"
        Me.lblwinservers.Text = "WINS Servers :"
        '
        'lbldomainname
        '
        Me.lbldomainname.AutoSize = True
        Me.lbldomainname.Location = New System.Drawing.Point(20, 218)
        Me.lbldomainname.Name = "lbldomainname"
        Me.lbldomainname.Text = "Domain Name :"
        '
        'txtname
        '
        Me.txtname.Location = New System.Drawing.Point(140, 15)
        Me.txtname.Name = "txtname"
        Me.txtname.Size = New System.Drawing.Size(200, 20)
        Me.txtname.TabIndex = 0
        '
        'cbotype
        '
        Me.cbotype.Items.AddRange(New Object() {"Internal", "External"})
        Me.cbotype.Location = New System.Drawing.Point(140, 45)
        Me.cbotype.Name = "cbotype"
        Me.cbotype.Size = New System.Drawing.Size(200, 21)
        Me.cbotype.TabIndex = 1
        Me.cbotype.Text = "Internal"
        '
        'chkclientless
        '
        Me.chkclientless.AutoSize = True
        Me.chkclientless.Location = New System.Drawing.Point(140, 77)
        Me.chkclientless.Name = "chkclientless"
        Me.chkclientless.TabIndex = 2
        Me.chkclientless.Text = "Clientless SSL VPN"
        '
        'chksslvpnclient
        '
        Me.chksslvpnclient.AutoSize = True
        Me.chksslvpnclient.Location = New System.Drawing.Point(140, 100)
        Me.chksslvpnclient.Name = "chksslvpnclient"
        Me.chksslvpnclient.TabIndex = 3
        Me.chksslvpnclient.Text = "SSL VPN Client"
        '
        'chkipsecikev2
        '
        Me.chkipsecikev2.AutoSize = True
        Me.chkipsecikev2.Location = New System.Drawing.Point(140, 123)
        Me.chkipsecikev2.Name = "chkipsecikev2"
        Me.chkipsecikev2.TabIndex = 4
        Me.chkipsecikev2.Text = "IPsec IKEv2"
        '
        'txtdnsservers
        '
        Me.txtdnsservers.Location = New System.Drawing.Point(140, 155)
        Me.txtdnsservers.Name = "txtdnsservers"
        Me.txtdnsservers.Size = New System.Drawing.Size(200, 20)
        Me.txtdnsservers.TabIndex = 5
        '
        'txtwinservers
        '
        Me.txtwinservers.Location = New System.Drawing.Point(140, 185)
        Me.txtwinservers.Name = "txtwinservers"
        Me.txtwinservers.Size = New System.Drawing.Size(200, 20)
        Me.txtwinservers.TabIndex = 6
        '
        'txtdomainname
        '
        Me.txtdomainname.Location = New System.Drawing.Point(140, 215)
        Me.txtdomainname.Name = "txtdomainname"
        Me.txtdomainname.Size = New System.Drawing.Size(200, 20)
        Me.txtdomainname.TabIndex = 7
        '
        'butok
        '
        Me.butok.Location = New System.Drawing.Point(214, 252)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(60, 25)
        Me.butok.TabIndex = 8
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'butcancel
        '
        Me.butcancel.Location = New System.Drawing.Point(280, 252)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(60, 25)
        Me.butcancel.TabIndex = 9
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'frmaddgrouppolicy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(370, 292)
        Me.Controls.Add(Me.butcancel)
        Me.Controls.Add(Me.butok)
        Me.Controls.Add(Me.txtdomainname)
        Me.Controls.Add(Me.txtwinservers)
        Me.Controls.Add(Me.txtdnsservers)
        Me.Controls.Add(Me.chkipsecikev2)
        Me.Controls.Add(Me.chksslvpnclient)
        Me.Controls.Add(Me.chkclientless)
        Me.Controls.Add(Me.cbotype)
        Me.Controls.Add(Me.txtname)
        Me.Controls.Add(Me.lbldomainname)
        Me.Controls.Add(Me.lblwinservers)
        Me.Controls.Add(Me.lbldnsservers)
        Me.Controls.Add(Me.lbltunnel)
        Me.Controls.Add(Me.lbltype)
        Me.Controls.Add(Me.lblname)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmaddgrouppolicy"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Group Policy"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblname As System.Windows.Forms.Label
    Friend WithEvents lbltype As System.Windows.Forms.Label
    Friend WithEvents lbltunnel As System.Windows.Forms.Label
    Friend WithEvents lbldnsservers As System.Windows.Forms.Label
    Friend WithEvents lblwinservers As System.Windows.Forms.Label
    Friend WithEvents lbldomainname As System.Windows.Forms.Label
    Friend WithEvents txtname As System.Windows.Forms.TextBox
    Friend WithEvents cbotype As System.Windows.Forms.ComboBox
    Friend WithEvents chkclientless As System.Windows.Forms.CheckBox
    Friend WithEvents chksslvpnclient As System.Windows.Forms.CheckBox
    Friend WithEvents chkipsecikev2 As System.Windows.Forms.CheckBox
    Friend WithEvents txtdnsservers As System.Windows.Forms.TextBox
    Friend WithEvents txtwinservers As System.Windows.Forms.TextBox
    Friend WithEvents txtdomainname As System.Windows.Forms.TextBox
    Friend WithEvents butok As System.Windows.Forms.Button
    Friend WithEvents butcancel As System.Windows.Forms.Button

End Class
