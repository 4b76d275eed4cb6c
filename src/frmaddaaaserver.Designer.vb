<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmaddaaaserver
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmaddaaaserver))
        Me.lblservgroup = New System.Windows.Forms.Label
        Me.lblinterfacename = New System.Windows.Forms.Label
        Me.lblservipadd = New System.Windows.Forms.Label
        Me.txtserveripadd = New System.Windows.Forms.TextBox
        Me.cbointerfacename = New System.Windows.Forms.ComboBox
        Me.lblservergroup = New System.Windows.Forms.Label
        Me.lbltimeout = New System.Windows.Forms.Label
        Me.txttimeout = New System.Windows.Forms.TextBox
        Me.lblsec = New System.Windows.Forms.Label
        Me.butok = New System.Windows.Forms.Button
        Me.butcancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblservgroup
        '
        Me.lblservgroup.AutoSize = True
        Me.lblservgroup.Location = New System.Drawing.Point(20, 16)
        Me.lblservgroup.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblservgroup.Name = "lblservgroup"
        Me.lblservgroup.Size = New System.Drawing.Size(76, 13)
        Me.lblservgroup.TabIndex = 0
        Me.lblservgroup.Text = "Server Group :"
        '
        'lblinterfacename
        '
        Me.lblinterfacename.AutoSize = True
        Me.lblinterfacename.Location = New System.Drawing.Point(20, 43)
        Me.lblinterfacename.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblinterfacename.Name = "lblinterfacename"
        Me.lblinterfacename.Size = New System.Drawing.Size(86, 13)
        Me.lblinterfacename.TabIndex = 1
        Me.lblinterfacename.Text = "Interface Name :"
        '
        'lblservipadd
        '
        Me.lblservipadd.AutoSize = True
        Me.lblservipadd.Location = New System.Drawing.Point(20, 73)
        Me.lblservipadd.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblservipadd.Name = "lblservipadd"
        Me.lblservipadd.Size = New System.Drawing.Size(144, 13)
        Me.lblservipadd.TabIndex = 2
        Me.lblservipadd.Text = "Server Name or IP Address  :"
        '
        'txtserveripadd
        '
        Me.txtserveripadd.Location = New System.Drawing.Point(172, 70)
        Me.txtserveripadd.Name = "txtserveripadd"
        Me.txtserveripadd.Size = New System.Drawing.Size(283, 20)
        Me.txtserveripadd.TabIndex = 3
        '
        'cbointerfacename
        '
        Me.cbointerfacename.FormattingEnabled = True
        Me.cbointerfacename.Location = New System.Drawing.Point(172, 40)
        Me.cbointerfacename.Name = "cbointerfacename"
        Me.cbointerfacename.Size = New System.Drawing.Size(156, 21)
        Me.cbointerfacename.TabIndex = 4
        '
        'lblservergroup
        '
        Me.lblservergroup.AutoSize = True
        Me.lblservergroup.Location = New System.Drawing.Point(169, 16)
        Me.lblservergroup.Name = "lblservergroup"
        Me.lblservergroup.Size = New System.Drawing.Size(63, 13)
        Me.lblservergroup.TabIndex = 5
        Me.lblservergroup.Text = "servergroup"
        '
        'lbltimeout
        '
        Me.lbltimeout.AutoSize = True
        Me.lbltimeout.Location = New System.Drawing.Point(20, 105)
        Me.lbltimeout.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbltimeout.Name = "lbltimeout"
        Me.lbltimeout.Size = New System.Drawing.Size(51, 13)
        Me.lbltimeout.TabIndex = 6
        Me.lbltimeout.Text = "Timeout :"
        '
        'txttimeout
        '
        Me.txttimeout.Location = New System.Drawing.Point(172, 105)
        Me.txttimeout.Name = "txttimeout"
        Me.txttimeout.Size = New System.Drawing.Size(60, 20)
        Me.txttimeout.TabIndex = 7
        '
        'lblsec
        '
        Me.lblsec.AutoSize = True
        Me.lblsec.Location = New System.Drawing.Point(237, 112)
        Me.lblsec.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblsec.Name = "lblsec"
        Me.lblsec.Size = New System.Drawing.Size(47, 13)
        Me.lblsec.TabIndex = 8
        Me.lblsec.Text = "seconds"
        '
        'butok
        '
        Me.butok.Location = New System.Drawing.Point(364, 147)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(67, 28)
        Me.butok.TabIndex = 9
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'butcancel
        '
        Me.butcancel.Location = New System.Drawing.Point(437, 147)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(67, 28)
        Me.butcancel.TabIndex = 10
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'frmaddaaaserver
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(516, 186)
        Me.Controls.Add(Me.butcancel)
        Me.Controls.Add(Me.butok)
        Me.Controls.Add(Me.lblsec)
        Me.Controls.Add(Me.txttimeout)
        Me.Controls.Add(Me.lbltimeout)
        Me.Controls.Add(Me.lblservergroup)
        Me.Controls.Add(Me.cbointerfacename)
        Me.Controls.Add(Me.txtserveripadd)
        Me.Controls.Add(Me.lblservipadd)
        Me.Controls.Add(Me.lblinterfacename)
        Me.Controls.Add(Me.lblservgroup)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmaddaaaserver"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add AAA Server"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblservgroup As System.Windows.Forms.Label
    Friend WithEvents lblinterfacename As System.Windows.Forms.Label
    Friend WithEvents lblservipadd As System.Windows.Forms.Label
    Friend WithEvents txtserveripadd As System.Windows.Forms.TextBox
    Friend WithEvents cbointerfacename As System.Windows.Forms.ComboBox
    Friend WithEvents lblservergroup As System.Windows.Forms.Label
    Friend WithEvents lbltimeout As System.Windows.Forms.Label
    Friend WithEvents txttimeout As System.Windows.Forms.TextBox
    Friend WithEvents lblsec As System.Windows.Forms.Label
    Friend WithEvents butok As System.Windows.Forms.Button
    Friend WithEvents butcancel As System.Windows.Forms.Button
End Class
