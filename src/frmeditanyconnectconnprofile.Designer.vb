<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmeditanyconnectconnprofile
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmeditanyconnectconnprofile))
        Me.txtalias = New System.Windows.Forms.TextBox()
        Me.txtname = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblname = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboservergroup = New System.Windows.Forms.ComboBox()
        Me.chklocalservgroup = New System.Windows.Forms.CheckBox()
        Me.lblaaaservgroup = New System.Windows.Forms.Label()
        Me.rdoboth = New System.Windows.Forms.RadioButton()
        Me.rdocertificate = New System.Windows.Forms.RadioButton()
        Me.rdoaaa = New System.Windows.Forms.RadioButton()
        Me.lblmethod = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtclientaddrpools = New System.Windows.Forms.TextBox()
        Me.lblclientaddpools = New System.Windows.Forms.Label()
        Me.rdodhcpsubnet = New System.Windows.Forms.RadioButton()
        Me.rdodhcplink = New System.Windows.Forms.RadioButton()
        Me.rdonone = New System.Windows.Forms.RadioButton()
        Me.txtdhcpservers = New System.Windows.Forms.TextBox()
        Me.lbldhcpservers = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtdomainname = New System.Windows.Forms.TextBox()
        Me.txtwinservers = New System.Windows.Forms.TextBox()
        Me.txtdnsservers = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.chkipsecclientprot = New System.Windows.Forms.CheckBox()
        Me.chksslvpnclient = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cbogrouppolicy = New System.Windows.Forms.ComboBox()
        Me.lblgrouppolicy = New System.Windows.Forms.Label()
        Me.butok = New System.Windows.Forms.Button()
        Me.butcancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtalias
        '
        Me.txtalias.Location = New System.Drawing.Point(107, 34)
        Me.txtalias.Name = "txtalias"
        Me.txtalias.Size = New System.Drawing.Size(190, 20)
        Me.txtalias.TabIndex = 16
        '
        'txtname
        '
        Me.txtname.Location = New System.Drawing.Point(107, 8)
        Me.txtname.Name = "txtname"
        Me.txtname.Size = New System.Drawing.Size(190, 20)
        Me.txtname.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(34, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Aliases :"
        '
        'lblname
        '
        Me.lblname.AutoSize = True
        Me.lblname.Location = New System.Drawing.Point(34, 9)
        Me.lblname.Name = "lblname"
        Me.lblname.Size = New System.Drawing.Size(41, 13)
        Me.lblname.TabIndex = 13
        Me.lblname.Text = "Name :"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboservergroup)
        Me.GroupBox1.Controls.Add(Me.chklocalservgroup)
        Me.GroupBox1.Controls.Add(Me.lblaaaservgroup)
        Me.GroupBox1.Controls.Add(Me.rdoboth)
        Me.GroupBox1.Controls.Add(Me.rdocertificate)
        Me.GroupBox1.Controls.Add(Me.rdoaaa)
        Me.GroupBox1.Controls.Add(Me.lblmethod)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 59)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(528, 89)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Authentication"
        '
        'cboservergroup
        '
        Me.cboservergroup.FormattingEnabled = True
        Me.cboservergroup.Items.AddRange(New Object() {"Local"})
        Me.cboservergroup.Location = New System.Drawing.Point(123, 43)
        Me.cboservergroup.Name = "cboservergroup"
        Me.cboservergroup.Size = New System.Drawing.Size(255, 21)
        Me.cboservergroup.TabIndex = 8
        '
        'chklocalservgroup
        '
        Me.chklocalservgroup.AutoSize = True
        Me.chklocalservgroup.Location = New System.Drawing.Point(123, 70)
        Me.chklocalservgroup.Name = "chklocalservgroup"
        Me.chklocalservgroup.Size = New System.Drawing.Size(173, 17)
        Me.chklocalservgroup.TabIndex = 7
        Me.chklocalservgroup.Text = "Use LOCAL if server group fails"
        Me.chklocalservgroup.UseVisualStyleBackColor = True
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
        Me.rdoboth.Location = New System.Drawing.Point(254, 19)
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
        Me.rdocertificate.Location = New System.Drawing.Point(176, 18)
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
        Me.rdoaaa.Location = New System.Drawing.Point(124, 17)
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
        Me.lblmethod.Location = New System.Drawing.Point(24, 20)
        Me.lblmethod.Name = "lblmethod"
        Me.lblmethod.Size = New System.Drawing.Size(49, 13)
        Me.lblmethod.TabIndex = 2
        Me.lblmethod.Text = "Method :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtclientaddrpools)
        Me.GroupBox2.Controls.Add(Me.lblclientaddpools)
        Me.GroupBox2.Controls.Add(Me.rdodhcpsubnet)
        Me.GroupBox2.Controls.Add(Me.rdodhcplink)
        Me.GroupBox2.Controls.Add(Me.rdonone)
        Me.GroupBox2.Controls.Add(Me.txtdhcpservers)
        Me.GroupBox2.Controls.Add(Me.lbldhcpservers)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 153)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(528, 98)
        Me.GroupBox2.TabIndex = 18
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Client Address Assignment"
        '
        'txtclientaddrpools
        '
        Me.txtclientaddrpools.Location = New System.Drawing.Point(145, 73)
        Me.txtclientaddrpools.Name = "txtclientaddrpools"
        Me.txtclientaddrpools.Size = New System.Drawing.Size(190, 20)
        Me.txtclientaddrpools.TabIndex = 21
        '
        'lblclientaddpools
        '
        Me.lblclientaddpools.AutoSize = True
        Me.lblclientaddpools.Location = New System.Drawing.Point(30, 75)
        Me.lblclientaddpools.Name = "lblclientaddpools"
        Me.lblclientaddpools.Size = New System.Drawing.Size(109, 13)
        Me.lblclientaddpools.TabIndex = 20
        Me.lblclientaddpools.Text = "Client Address Pools :"
        '
        'rdodhcpsubnet
        '
        Me.rdodhcpsubnet.AutoSize = True
        Me.rdodhcpsubnet.Location = New System.Drawing.Point(301, 50)
        Me.rdodhcpsubnet.Name = "rdodhcpsubnet"
        Me.rdodhcpsubnet.Size = New System.Drawing.Size(92, 17)
        Me.rdodhcpsubnet.TabIndex = 19
        Me.rdodhcpsubnet.TabStop = True
        Me.rdodhcpsubnet.Text = "DHCP Subnet"
        Me.rdodhcpsubnet.UseVisualStyleBackColor = True
        '
        'rdodhcplink
        '
        Me.rdodhcplink.AutoSize = True
        Me.rdodhcplink.Location = New System.Drawing.Point(207, 50)
        Me.rdodhcplink.Name = "rdodhcplink"
        Me.rdodhcplink.Size = New System.Drawing.Size(78, 17)
        Me.rdodhcplink.TabIndex = 18
        Me.rdodhcplink.TabStop = True
        Me.rdodhcplink.Text = "DHCP Link"
        Me.rdodhcplink.UseVisualStyleBackColor = True
        '
        'rdonone
        '
        Me.rdonone.AutoSize = True
        Me.rdonone.Location = New System.Drawing.Point(145, 49)
        Me.rdonone.Name = "rdonone"
        Me.rdonone.Size = New System.Drawing.Size(51, 17)
        Me.rdonone.TabIndex = 17
        Me.rdonone.TabStop = True
        Me.rdonone.Text = "None"
        Me.rdonone.UseVisualStyleBackColor = True
        '
        'txtdhcpservers
        '
        Me.txtdhcpservers.Location = New System.Drawing.Point(145, 24)
        Me.txtdhcpservers.Name = "txtdhcpservers"
        Me.txtdhcpservers.Size = New System.Drawing.Size(349, 20)
        Me.txtdhcpservers.TabIndex = 16
        '
        'lbldhcpservers
        '
        Me.lbldhcpservers.AutoSize = True
        Me.lbldhcpservers.Location = New System.Drawing.Point(30, 26)
        Me.lbldhcpservers.Name = "lbldhcpservers"
        Me.lbldhcpservers.Size = New System.Drawing.Size(82, 13)
        Me.lbldhcpservers.TabIndex = 3
        Me.lbldhcpservers.Text = "DHCP Servers :"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtdomainname)
        Me.GroupBox3.Controls.Add(Me.txtwinservers)
        Me.GroupBox3.Controls.Add(Me.txtdnsservers)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.chkipsecclientprot)
        Me.GroupBox3.Controls.Add(Me.chksslvpnclient)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.cbogrouppolicy)
        Me.GroupBox3.Controls.Add(Me.lblgrouppolicy)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 254)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(527, 184)
        Me.GroupBox3.TabIndex = 19
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Default Group Policy"
        '
        'txtdomainname
        '
        Me.txtdomainname.Location = New System.Drawing.Point(126, 159)
        Me.txtdomainname.Name = "txtdomainname"
        Me.txtdomainname.Size = New System.Drawing.Size(190, 20)
        Me.txtdomainname.TabIndex = 24
        '
        'txtwinservers
        '
        Me.txtwinservers.Location = New System.Drawing.Point(126, 136)
        Me.txtwinservers.Name = "txtwinservers"
        Me.txtwinservers.Size = New System.Drawing.Size(190, 20)
        Me.txtwinservers.TabIndex = 23
        '
        'txtdnsservers
        '
        Me.txtdnsservers.Location = New System.Drawing.Point(126, 110)
        Me.txtdnsservers.Name = "txtdnsservers"
        Me.txtdnsservers.Size = New System.Drawing.Size(190, 20)
        Me.txtdnsservers.TabIndex = 22
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(30, 159)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(80, 13)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "Domain Name :"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(30, 136)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(81, 13)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = "WINS Servers :"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(30, 113)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(75, 13)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "DNS Servers :"
        '
        'chkipsecclientprot
        '
        Me.chkipsecclientprot.AutoSize = True
        Me.chkipsecclientprot.Location = New System.Drawing.Point(59, 88)
        Me.chkipsecclientprot.Name = "chkipsecclientprot"
        Me.chkipsecclientprot.Size = New System.Drawing.Size(193, 17)
        Me.chkipsecclientprot.TabIndex = 18
        Me.chkipsecclientprot.Text = "Enable IPsec(IKEv2) client protocol"
        Me.chkipsecclientprot.UseVisualStyleBackColor = True
        '
        'chksslvpnclient
        '
        Me.chksslvpnclient.AutoSize = True
        Me.chksslvpnclient.Location = New System.Drawing.Point(59, 66)
        Me.chksslvpnclient.Name = "chksslvpnclient"
        Me.chksslvpnclient.Size = New System.Drawing.Size(176, 17)
        Me.chksslvpnclient.TabIndex = 17
        Me.chksslvpnclient.Text = "Enable SSL VPN client protocol"
        Me.chksslvpnclient.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(51, 42)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(314, 13)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "(Following field is an attribute of the group policy selected above.)"
        '
        'cbogrouppolicy
        '
        Me.cbogrouppolicy.FormattingEnabled = True
        Me.cbogrouppolicy.Location = New System.Drawing.Point(159, 16)
        Me.cbogrouppolicy.Name = "cbogrouppolicy"
        Me.cbogrouppolicy.Size = New System.Drawing.Size(197, 21)
        Me.cbogrouppolicy.TabIndex = 15
        '
        'lblgrouppolicy
        '
        Me.lblgrouppolicy.AutoSize = True
        Me.lblgrouppolicy.Location = New System.Drawing.Point(64, 20)
        Me.lblgrouppolicy.Name = "lblgrouppolicy"
        Me.lblgrouppolicy.Size = New System.Drawing.Size(73, 13)
        Me.lblgrouppolicy.TabIndex = 14
        Me.lblgrouppolicy.Text = "Group Policy :"
        '
        'butok
        '
        Me.butok.Location = New System.Drawing.Point(403, 447)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(65, 26)
        Me.butok.TabIndex = 20
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'butcancel
        '
        Me.butcancel.Location = New System.Drawing.Point(474, 447)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(65, 26)
        Me.butcancel.TabIndex = 21
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'frmeditanyconnectconnprofile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(552, 485)
        Me.Controls.Add(Me.butcancel)
        Me.Controls.Add(Me.butok)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtalias)
        Me.Controls.Add(Me.txtname)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblname)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmeditanyconnectconnprofile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit AnyConnect Connection Profile"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtalias As System.Windows.Forms.TextBox
    Friend WithEvents txtname As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblname As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cboservergroup As System.Windows.Forms.ComboBox
    Friend WithEvents chklocalservgroup As System.Windows.Forms.CheckBox
    Friend WithEvents lblaaaservgroup As System.Windows.Forms.Label
    Friend WithEvents rdoboth As System.Windows.Forms.RadioButton
    Friend WithEvents rdocertificate As System.Windows.Forms.RadioButton
    Friend WithEvents rdoaaa As System.Windows.Forms.RadioButton
    Friend WithEvents lblmethod As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtclientaddrpools As System.Windows.Forms.TextBox
    Friend WithEvents lblclientaddpools As System.Windows.Forms.Label
    Friend WithEvents rdodhcpsubnet As System.Windows.Forms.RadioButton
    Friend WithEvents rdodhcplink As System.Windows.Forms.RadioButton
    Friend WithEvents rdonone As System.Windows.Forms.RadioButton
    Friend WithEvents txtdhcpservers As System.Windows.Forms.TextBox
    Friend WithEvents lbldhcpservers As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cbogrouppolicy As System.Windows.Forms.ComboBox
    Friend WithEvents lblgrouppolicy As System.Windows.Forms.Label
    Friend WithEvents txtdomainname As System.Windows.Forms.TextBox
    Friend WithEvents txtwinservers As System.Windows.Forms.TextBox
    Friend WithEvents txtdnsservers As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkipsecclientprot As System.Windows.Forms.CheckBox
    Friend WithEvents chksslvpnclient As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents butok As System.Windows.Forms.Button
    Friend WithEvents butcancel As System.Windows.Forms.Button
End Class
