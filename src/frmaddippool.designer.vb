<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmaddippool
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmaddippool))
        Me.lblpoolname = New System.Windows.Forms.Label
        Me.lblstaddress = New System.Windows.Forms.Label
        Me.lblendaddress = New System.Windows.Forms.Label
        Me.lblsubnetmask = New System.Windows.Forms.Label
        Me.butok = New System.Windows.Forms.Button
        Me.butcancel = New System.Windows.Forms.Button
        Me.txtpoolname = New System.Windows.Forms.TextBox
        Me.txtstartingaddress = New System.Windows.Forms.TextBox
        Me.txtendingaddress = New System.Windows.Forms.TextBox
        Me.txtsubnetmask = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblpoolname
        '
        Me.lblpoolname.AutoSize = True
        Me.lblpoolname.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpoolname.Location = New System.Drawing.Point(43, 20)
        Me.lblpoolname.Name = "lblpoolname"
        Me.lblpoolname.Size = New System.Drawing.Size(51, 16)
        Me.lblpoolname.TabIndex = 0
        Me.lblpoolname.Text = "Name :"
        '
        'lblstaddress
        '
        Me.lblstaddress.AutoSize = True
        Me.lblstaddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblstaddress.Location = New System.Drawing.Point(43, 52)
        Me.lblstaddress.Name = "lblstaddress"
        Me.lblstaddress.Size = New System.Drawing.Size(128, 16)
        Me.lblstaddress.TabIndex = 1
        Me.lblstaddress.Text = "Starting IP Address :"
        '
        'lblendaddress
        '
        Me.lblendaddress.AutoSize = True
        Me.lblendaddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblendaddress.Location = New System.Drawing.Point(43, 89)
        Me.lblendaddress.Name = "lblendaddress"
        Me.lblendaddress.Size = New System.Drawing.Size(125, 16)
        Me.lblendaddress.TabIndex = 2
        Me.lblendaddress.Text = "Ending IP Address :"
        '
        'lblsubnetmask
        '
        Me.lblsubnetmask.AutoSize = True
        Me.lblsubnetmask.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblsubnetmask.Location = New System.Drawing.Point(43, 122)
        Me.lblsubnetmask.Name = "lblsubnetmask"
        Me.lblsubnetmask.Size = New System.Drawing.Size(92, 16)
        Me.lblsubnetmask.TabIndex = 3
        Me.lblsubnetmask.Text = "Subnet Mask :"
        '
        'butok
        '
        Me.butok.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butok.Location = New System.Drawing.Point(226, 169)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(60, 27)
        Me.butok.TabIndex = 4
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'butcancel
        '
        Me.butcancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butcancel.Location = New System.Drawing.Point(292, 169)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(60, 27)
        Me.butcancel.TabIndex = 5
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'txtpoolname
        '
        Me.txtpoolname.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtpoolname.Location = New System.Drawing.Point(170, 17)
        Me.txtpoolname.Name = "txtpoolname"
        Me.txtpoolname.Size = New System.Drawing.Size(182, 22)
        Me.txtpoolname.TabIndex = 6
        '
        'txtstartingaddress
        '
        Me.txtstartingaddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtstartingaddress.Location = New System.Drawing.Point(172, 47)
        Me.txtstartingaddress.Name = "txtstartingaddress"
        Me.txtstartingaddress.Size = New System.Drawing.Size(179, 22)
        Me.txtstartingaddress.TabIndex = 7
        '
        'txtendingaddress
        '
        Me.txtendingaddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtendingaddress.Location = New System.Drawing.Point(173, 86)
        Me.txtendingaddress.Name = "txtendingaddress"
        Me.txtendingaddress.Size = New System.Drawing.Size(179, 22)
        Me.txtendingaddress.TabIndex = 8
        '
        'txtsubnetmask
        '
        Me.txtsubnetmask.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtsubnetmask.Location = New System.Drawing.Point(173, 119)
        Me.txtsubnetmask.Name = "txtsubnetmask"
        Me.txtsubnetmask.Size = New System.Drawing.Size(179, 22)
        Me.txtsubnetmask.TabIndex = 9
        '
        'frmaddippool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(401, 208)
        Me.Controls.Add(Me.txtsubnetmask)
        Me.Controls.Add(Me.txtendingaddress)
        Me.Controls.Add(Me.txtstartingaddress)
        Me.Controls.Add(Me.txtpoolname)
        Me.Controls.Add(Me.butcancel)
        Me.Controls.Add(Me.butok)
        Me.Controls.Add(Me.lblsubnetmask)
        Me.Controls.Add(Me.lblendaddress)
        Me.Controls.Add(Me.lblstaddress)
        Me.Controls.Add(Me.lblpoolname)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmaddippool"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add IP Pool"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblpoolname As System.Windows.Forms.Label
    Friend WithEvents lblstaddress As System.Windows.Forms.Label
    Friend WithEvents lblendaddress As System.Windows.Forms.Label
    Friend WithEvents lblsubnetmask As System.Windows.Forms.Label
    Friend WithEvents butok As System.Windows.Forms.Button
    Friend WithEvents butcancel As System.Windows.Forms.Button
    Friend WithEvents txtpoolname As System.Windows.Forms.TextBox
    Friend WithEvents txtstartingaddress As System.Windows.Forms.TextBox
    Friend WithEvents txtendingaddress As System.Windows.Forms.TextBox
    Friend WithEvents txtsubnetmask As System.Windows.Forms.TextBox


End Class
