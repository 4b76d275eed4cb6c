<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmclientlessvpn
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmclientlessvpn))
        Me.lblname = New System.Windows.Forms.Label
        Me.lblalias = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cboservergroup = New System.Windows.Forms.ComboBox
        Me.chkuselocalservgroup = New System.Windows.Forms.CheckBox
        Me.lblaaaservgroup = New System.Windows.Forms.Label
        Me.rdoboth = New System.Windows.Forms.RadioButton
        Me.rdocertificate = New System.Windows.Forms.RadioButton
        Me.rdoaaa = New System.Windows.Forms.RadioButton
        Me.lblmethod = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cbodnservgroup = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtdnsdomname = New System.Windows.Forms.TextBox
        Me.txtdnsservadd = New System.Windows.Forms.TextBox
        Me.lbldomainname = New System.Windows.Forms.Label
        Me.lblservers = New System.Windows.Forms.Label
        Me.lblservgroup = New System.Windows.Forms.Label
        Me.txtname = New System.Windows.Forms.TextBox
        Me.txtaliasname = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cbogrouppolicy = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.chkenclsslvpn = New System.Windows.Forms.CheckBox
        Me.lblgrouppolicy = New System.Windows.Forms.Label
        Me.butok = New System.Windows.Forms.Button
        Me.butcancel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblname
        '
        Me.lblname.AutoSize = True
        Me.lblname.Location = New System.Drawing.Point(33, 9)
        Me.lblname.Name = "lblname"
        Me.lblname.Size = New System.Drawing.Size(41, 13)
        Me.lblname.TabIndex = 0
        Me.lblname.Text = "Name :"
        '
        'lblalias
        '
        Me.lblalias.AutoSize = True
        Me.lblalias.Location = New System.Drawing.Point(33, 37)
        Me.lblalias.Name = "lblalias"
        Me.lblalias.Size = New System.Drawing.Size(46, 13)
        Me.lblalias.TabIndex = 1
        Me.lblalias.Text = "Aliases :"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboservergroup)
        Me.GroupBox1.Controls.Add(Me.chkuselocalservgroup)
        Me.GroupBox1.Controls.Add(Me.lblaaaservgroup)
        Me.GroupBox1.Controls.Add(Me.rdoboth)
        Me.GroupBox1.Controls.Add(Me.rdocertificate)
        Me.GroupBox1.Controls.Add(Me.rdoaaa)
        Me.GroupBox1.Controls.Add(Me.lblmethod)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 60)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(438, 98)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Authentication"
        '
        'cboservergroup
        '
        Me.cboservergroup.FormattingEnabled = True
        Me.cboservergroup.Items.AddRange(New Object() {"Local"})
        Me.cboservergroup.Location = New System.Drawing.Point(134, 42)
        Me.cboservergroup.Name = "cboservergroup"
        Me.cboservergroup.Size = New System.Drawing.Size(255, 21)
        Me.cboservergroup.TabIndex = 8
        '
        'chkuselocalservgroup
        '
        Me.chkuselocalservgroup.AutoSize = True
        Me.chkuselocalservgroup.Location = New System.Drawing.Point(134, 71)
        Me.chkuselocalservgroup.Name = "chkuselocalservgroup"
        Me.chkuselocalservgroup.Size = New System.Drawing.Size(173, 17)
        Me.chkuselocalservgroup.TabIndex = 7
        Me.chkuselocalservgroup.Text = "Use LOCAL if server group fails"
        Me.chkuselocalservgroup.UseVisualStyleBackColor = True
        '
        'lblaaaservgroup
        '
        Me.lblaaaservgroup.AutoSize = True
        Me.lblaaaservgroup.Location = New System.Drawing.Point(22, 47)
        Me.lblaaaservgroup.Name = "lblaaaservgroup"
        Me.lblaaaservgroup.Size = New System.Drawing.Size(98, 13)
        Me.lblaaaservgroup.TabIndex = 6
        Me.lblaaaservgroup.Text = "AAA server Group :"
        '
        'rdoboth
        '
        Me.rdoboth.AutoSize = True
        Me.rdoboth.Location = New System.Drawing.Point(219, 16)
        Me.rdoboth.Name = "rdoboth"
        Me.rdoboth.Size = New System.Drawing.Size(47, 17)
        Me.rdoboth.TabIndex = 5
        Me.rdoboth.TabStop = True
        Me.rdoboth.Text = "Both"
        Me.rdoboth.UseVisualStyleBackColor = True
        '
        'rdocertificate
        '
        Me.rdocertificate.AutoSize = True
        Me.rdocertificate.Location = New System.Drawing.Point(141, 16)
        Me.rdocertificate.Name = "rdocertificate"
        Me.rdocertificate.Size = New System.Drawing.Size(72, 17)
        Me.rdocertificate.TabIndex = 4
        Me.rdocertificate.TabStop = True
        Me.rdocertificate.Text = "Certificate"
        Me.rdocertificate.UseVisualStyleBackColor = True
        '
        'rdoaaa
        '
        Me.rdoaaa.AutoSize = True
        Me.rdoaaa.Location = New System.Drawing.Point(89, 16)
        Me.rdoaaa.Name = "rdoaaa"
        Me.rdoaaa.Size = New System.Drawing.Size(46, 17)
        Me.rdoaaa.TabIndex = 3
        Me.rdoaaa.TabStop = True
        Me.rdoaaa.Text = "AAA"
        Me.rdoaaa.UseVisualStyleBackColor = True
        '
        'lblmethod
        '
        Me.lblmethod.AutoSize = True
        Me.lblmethod.Location = New System.Drawing.Point(24, 18)
        Me.lblmethod.Name = "lblmethod"
        Me.lblmethod.Size = New System.Drawing.Size(49, 13)
        Me.lblmethod.TabIndex = 2
        Me.lblmethod.Text = "Method :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbodnservgroup)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.txtdnsdomname)
        Me.GroupBox2.Controls.Add(Me.txtdnsservadd)
        Me.GroupBox2.Controls.Add(Me.lbldomainname)
        Me.GroupBox2.Controls.Add(Me.lblservers)
        Me.GroupBox2.Controls.Add(Me.lblservgroup)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 164)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(433, 113)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "DNS"
        '
        'cbodnservgroup
        '
        Me.cbodnservgroup.FormattingEnabled = True
        Me.cbodnservgroup.Location = New System.Drawing.Point(123, 12)
        Me.cbodnservgroup.Name = "cbodnservgroup"
        Me.cbodnservgroup.Size = New System.Drawing.Size(255, 21)
        Me.cbodnservgroup.TabIndex = 13
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(67, 38)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(315, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "(Following are the attributes of DNS server group selected above)"
        '
        'txtdnsdomname
        '
        Me.txtdnsdomname.Location = New System.Drawing.Point(152, 87)
        Me.txtdnsdomname.Name = "txtdnsdomname"
        Me.txtdnsdomname.Size = New System.Drawing.Size(190, 20)
        Me.txtdnsdomname.TabIndex = 11
        '
        'txtdnsservadd
        '
        Me.txtdnsservadd.Location = New System.Drawing.Point(152, 61)
        Me.txtdnsservadd.Name = "txtdnsservadd"
        Me.txtdnsservadd.Size = New System.Drawing.Size(190, 20)
        Me.txtdnsservadd.TabIndex = 10
        '
        'lbldomainname
        '
        Me.lbldomainname.AutoSize = True
        Me.lbldomainname.Location = New System.Drawing.Point(66, 90)
        Me.lbldomainname.Name = "lbldomainname"
        Me.lbldomainname.Size = New System.Drawing.Size(80, 13)
        Me.lbldomainname.TabIndex = 9
        Me.lbldomainname.Text = "Domain Name :"
        '
        'lblservers
        '
        Me.lblservers.AutoSize = True
        Me.lblservers.Location = New System.Drawing.Point(67, 61)
        Me.lblservers.Name = "lblservers"
        Me.lblservers.Size = New System.Drawing.Size(49, 13)
        Me.lblservers.TabIndex = 8
        Me.lblservers.Text = "Servers :"
        '
        'lblservgroup
        '
        Me.lblservgroup.AutoSize = True
        Me.lblservgroup.Location = New System.Drawing.Point(31, 16)
        Me.lblservgroup.Name = "lblservgroup"
        Me.lblservgroup.Size = New System.Drawing.Size(76, 13)
        Me.lblservgroup.TabIndex = 7
        Me.lblservgroup.Text = "Server Group :"
        '
        'txtname
        '
        Me.txtname.Location = New System.Drawing.Point(106, 8)
        Me.txtname.Name = "txtname"
        Me.txtname.Size = New System.Drawing.Size(190, 20)
        Me.txtname.TabIndex = 11
        '
        'txtaliasname
        '
        Me.txtaliasname.Location = New System.Drawing.Point(106, 34)
        Me.txtaliasname.Name = "txtaliasname"
        Me.txtaliasname.Size = New System.Drawing.Size(190, 20)
        Me.txtaliasname.TabIndex = 12
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cbogrouppolicy)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.chkenclsslvpn)
        Me.GroupBox3.Controls.Add(Me.lblgrouppolicy)
        Me.GroupBox3.Location = New System.Drawing.Point(14, 283)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(431, 89)
        Me.GroupBox3.TabIndex = 13
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Default Group policy"
        '
        'cbogrouppolicy
        '
        Me.cbogrouppolicy.FormattingEnabled = True
        Me.cbogrouppolicy.Location = New System.Drawing.Point(134, 15)
        Me.cbogrouppolicy.Name = "cbogrouppolicy"
        Me.cbogrouppolicy.Size = New System.Drawing.Size(255, 21)
        Me.cbogrouppolicy.TabIndex = 14
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(61, 43)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(311, 13)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "(Following field is an attribute of the group policy selected above)"
        '
        'chkenclsslvpn
        '
        Me.chkenclsslvpn.AutoSize = True
        Me.chkenclsslvpn.Location = New System.Drawing.Point(64, 66)
        Me.chkenclsslvpn.Name = "chkenclsslvpn"
        Me.chkenclsslvpn.Size = New System.Drawing.Size(194, 17)
        Me.chkenclsslvpn.TabIndex = 12
        Me.chkenclsslvpn.Text = "Enable clientless SSL VPN protocol"
        Me.chkenclsslvpn.UseVisualStyleBackColor = True
        '
        'lblgrouppolicy
        '
        Me.lblgrouppolicy.AutoSize = True
        Me.lblgrouppolicy.Location = New System.Drawing.Point(55, 18)
        Me.lblgrouppolicy.Name = "lblgrouppolicy"
        Me.lblgrouppolicy.Size = New System.Drawing.Size(73, 13)
        Me.lblgrouppolicy.TabIndex = 8
        Me.lblgrouppolicy.Text = "Group Policy :"
        '
        'butok
        '
        Me.butok.Location = New System.Drawing.Point(307, 378)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(67, 25)
        Me.butok.TabIndex = 14
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'butcancel
        '
        Me.butcancel.Location = New System.Drawing.Point(380, 378)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(67, 25)
        Me.butcancel.TabIndex = 15
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'frmclientlessvpn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(460, 412)
        Me.Controls.Add(Me.butcancel)
        Me.Controls.Add(Me.butok)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.txtaliasname)
        Me.Controls.Add(Me.txtname)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblalias)
        Me.Controls.Add(Me.lblname)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmclientlessvpn"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit Clientless SSL VPN Connection Profile"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblname As System.Windows.Forms.Label
    Friend WithEvents lblalias As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkuselocalservgroup As System.Windows.Forms.CheckBox
    Friend WithEvents lblaaaservgroup As System.Windows.Forms.Label
    Friend WithEvents rdoboth As System.Windows.Forms.RadioButton
    Friend WithEvents rdocertificate As System.Windows.Forms.RadioButton
    Friend WithEvents rdoaaa As System.Windows.Forms.RadioButton
    Friend WithEvents lblmethod As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtdnsdomname As System.Windows.Forms.TextBox
    Friend WithEvents txtdnsservadd As System.Windows.Forms.TextBox
    Friend WithEvents lbldomainname As System.Windows.Forms.Label
    Friend WithEvents lblservers As System.Windows.Forms.Label
    Friend WithEvents lblservgroup As System.Windows.Forms.Label
    Friend WithEvents txtname As System.Windows.Forms.TextBox
    Friend WithEvents txtaliasname As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkenclsslvpn As System.Windows.Forms.CheckBox
    Friend WithEvents lblgrouppolicy As System.Windows.Forms.Label
    Friend WithEvents butok As System.Windows.Forms.Button
    Friend WithEvents butcancel As System.Windows.Forms.Button
    Friend WithEvents cboservergroup As System.Windows.Forms.ComboBox
    Friend WithEvents cbodnservgroup As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cbogrouppolicy As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
