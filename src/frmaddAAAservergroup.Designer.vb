<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmaddAAAservergroup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmaddAAAservergroup))
        Me.lblaaaservgroup = New System.Windows.Forms.Label
        Me.lblprotocol = New System.Windows.Forms.Label
        Me.lblaccmode = New System.Windows.Forms.Label
        Me.lblreactmode = New System.Windows.Forms.Label
        Me.lbldeadtime = New System.Windows.Forms.Label
        Me.lblmaxfailedatt = New System.Windows.Forms.Label
        Me.butok = New System.Windows.Forms.Button
        Me.butcancel = New System.Windows.Forms.Button
        Me.txtaaaservgroup = New System.Windows.Forms.TextBox
        Me.cboprotocol = New System.Windows.Forms.ComboBox
        Me.rdosimultaneous = New System.Windows.Forms.RadioButton
        Me.rdosingle = New System.Windows.Forms.RadioButton
        Me.rdodepletion = New System.Windows.Forms.RadioButton
        Me.rdotimed = New System.Windows.Forms.RadioButton
        Me.txtdeadtime = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtmaxfailedatt = New System.Windows.Forms.TextBox
        Me.pnlaccmode = New System.Windows.Forms.Panel
        Me.pnlreactmode = New System.Windows.Forms.Panel
        Me.pnlaccmode.SuspendLayout()
        Me.pnlreactmode.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblaaaservgroup
        '
        Me.lblaaaservgroup.AutoSize = True
        Me.lblaaaservgroup.Location = New System.Drawing.Point(12, 11)
        Me.lblaaaservgroup.Name = "lblaaaservgroup"
        Me.lblaaaservgroup.Size = New System.Drawing.Size(100, 13)
        Me.lblaaaservgroup.TabIndex = 0
        Me.lblaaaservgroup.Text = "AAA Server Group :"
        '
        'lblprotocol
        '
        Me.lblprotocol.AutoSize = True
        Me.lblprotocol.Location = New System.Drawing.Point(12, 40)
        Me.lblprotocol.Name = "lblprotocol"
        Me.lblprotocol.Size = New System.Drawing.Size(52, 13)
        Me.lblprotocol.TabIndex = 1
        Me.lblprotocol.Text = "Protocol :"
        '
        'lblaccmode
        '
        Me.lblaccmode.AutoSize = True
        Me.lblaccmode.Location = New System.Drawing.Point(15, 72)
        Me.lblaccmode.Name = "lblaccmode"
        Me.lblaccmode.Size = New System.Drawing.Size(97, 13)
        Me.lblaccmode.TabIndex = 2
        Me.lblaccmode.Text = "Accounting Mode :"
        '
        'lblreactmode
        '
        Me.lblreactmode.AutoSize = True
        Me.lblreactmode.Location = New System.Drawing.Point(15, 106)
        Me.lblreactmode.Name = "lblreactmode"
        Me.lblreactmode.Size = New System.Drawing.Size(100, 13)
        Me.lblreactmode.TabIndex = 3
        Me.lblreactmode.Text = "Reactivation Mode:"
        '
        'lbldeadtime
        '
        Me.lbldeadtime.AutoSize = True
        Me.lbldeadtime.Location = New System.Drawing.Point(15, 137)
        Me.lbldeadtime.Name = "lbldeadtime"
        Me.lbldeadtime.Size = New System.Drawing.Size(65, 13)
        Me.lbldeadtime.TabIndex = 4
        Me.lbldeadtime.Text = "Dead Time :"
        '
        'lblmaxfailedatt
        '
        Me.lblmaxfailedatt.AutoSize = True
        Me.lblmaxfailedatt.Location = New System.Drawing.Point(15, 168)
        Me.lblmaxfailedatt.Name = "lblmaxfailedatt"
        Me.lblmaxfailedatt.Size = New System.Drawing.Size(108, 13)
        Me.lblmaxfailedatt.TabIndex = 5
        Me.lblmaxfailedatt.Text = "Max Failed Attempts :"
        '
        'butok
        '
        Me.butok.Location = New System.Drawing.Point(196, 201)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(67, 24)
        Me.butok.TabIndex = 6
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'butcancel
        '
        Me.butcancel.Location = New System.Drawing.Point(269, 201)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(67, 24)
        Me.butcancel.TabIndex = 7
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'txtaaaservgroup
        '
        Me.txtaaaservgroup.Location = New System.Drawing.Point(125, 10)
        Me.txtaaaservgroup.Name = "txtaaaservgroup"
        Me.txtaaaservgroup.Size = New System.Drawing.Size(186, 20)
        Me.txtaaaservgroup.TabIndex = 8
        '
        'cboprotocol
        '
        Me.cboprotocol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboprotocol.FormattingEnabled = True
        Me.cboprotocol.Items.AddRange(New Object() {"RADIUS", "TACACS+", "SDI", "NT", "Kerberos", "LDAP", "HTTP Form"})
        Me.cboprotocol.Location = New System.Drawing.Point(125, 36)
        Me.cboprotocol.Name = "cboprotocol"
        Me.cboprotocol.Size = New System.Drawing.Size(181, 21)
        Me.cboprotocol.TabIndex = 9
        '
        'rdosimultaneous
        '
        Me.rdosimultaneous.AutoSize = True
        Me.rdosimultaneous.Location = New System.Drawing.Point(3, 3)
        Me.rdosimultaneous.Name = "rdosimultaneous"
        Me.rdosimultaneous.Size = New System.Drawing.Size(88, 17)
        Me.rdosimultaneous.TabIndex = 10
        Me.rdosimultaneous.TabStop = True
        Me.rdosimultaneous.Text = "Simultaneous"
        Me.rdosimultaneous.UseVisualStyleBackColor = True
        '
        'rdosingle
        '
        Me.rdosingle.AutoSize = True
        Me.rdosingle.Checked = True
        Me.rdosingle.Location = New System.Drawing.Point(109, 3)
        Me.rdosingle.Name = "rdosingle"
        Me.rdosingle.Size = New System.Drawing.Size(54, 17)
        Me.rdosingle.TabIndex = 11
        Me.rdosingle.TabStop = True
        Me.rdosingle.Text = "Single"
        Me.rdosingle.UseVisualStyleBackColor = True
        '
        'rdodepletion
        '
        Me.rdodepletion.AutoSize = True
        Me.rdodepletion.Checked = True
        Me.rdodepletion.Location = New System.Drawing.Point(3, 3)
        Me.rdodepletion.Name = "rdodepletion"
        Me.rdodepletion.Size = New System.Drawing.Size(70, 17)
        Me.rdodepletion.TabIndex = 12
        Me.rdodepletion.TabStop = True
        Me.rdodepletion.Text = "Depletion"
        Me.rdodepletion.UseVisualStyleBackColor = True
        '
        'rdotimed
        '
        Me.rdotimed.AutoSize = True
        Me.rdotimed.Location = New System.Drawing.Point(109, 3)
        Me.rdotimed.Name = "rdotimed"
        Me.rdotimed.Size = New System.Drawing.Size(54, 17)
        Me.rdotimed.TabIndex = 13
        Me.rdotimed.TabStop = True
        Me.rdotimed.Text = "Timed"
        Me.rdotimed.UseVisualStyleBackColor = True
        '
        'txtdeadtime
        '
        Me.txtdeadtime.Location = New System.Drawing.Point(131, 132)
        Me.txtdeadtime.Name = "txtdeadtime"
        Me.txtdeadtime.Size = New System.Drawing.Size(86, 20)
        Me.txtdeadtime.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(223, 135)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(43, 13)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "minutes"
        '
        'txtmaxfailedatt
        '
        Me.txtmaxfailedatt.Location = New System.Drawing.Point(132, 163)
        Me.txtmaxfailedatt.Name = "txtmaxfailedatt"
        Me.txtmaxfailedatt.Size = New System.Drawing.Size(45, 20)
        Me.txtmaxfailedatt.TabIndex = 16
        '
        'pnlaccmode
        '
        Me.pnlaccmode.Controls.Add(Me.rdosimultaneous)
        Me.pnlaccmode.Controls.Add(Me.rdosingle)
        Me.pnlaccmode.Location = New System.Drawing.Point(125, 67)
        Me.pnlaccmode.Name = "pnlaccmode"
        Me.pnlaccmode.Size = New System.Drawing.Size(200, 23)
        Me.pnlaccmode.TabIndex = 10
        '
        'pnlreactmode
        '
        Me.pnlreactmode.Controls.Add(Me.rdodepletion)
        Me.pnlreactmode.Controls.Add(Me.rdotimed)
        Me.pnlreactmode.Location = New System.Drawing.Point(125, 101)
        Me.pnlreactmode.Name = "pnlreactmode"
        Me.pnlreactmode.Size = New System.Drawing.Size(200, 23)
        Me.pnlreactmode.TabIndex = 12
        '
        'frmaddAAAservergroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(348, 239)
        Me.Controls.Add(Me.txtmaxfailedatt)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtdeadtime)
        Me.Controls.Add(Me.pnlreactmode)
        Me.Controls.Add(Me.pnlaccmode)
        Me.Controls.Add(Me.cboprotocol)
        Me.Controls.Add(Me.txtaaaservgroup)
        Me.Controls.Add(Me.butcancel)
        Me.Controls.Add(Me.butok)
        Me.Controls.Add(Me.lblmaxfailedatt)
        Me.Controls.Add(Me.lbldeadtime)
        Me.Controls.Add(Me.lblreactmode)
        Me.Controls.Add(Me.lblaccmode)
        Me.Controls.Add(Me.lblprotocol)
        Me.Controls.Add(Me.lblaaaservgroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmaddAAAservergroup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add AAA Server Group"
        Me.pnlaccmode.ResumeLayout(False)
        Me.pnlaccmode.PerformLayout()
        Me.pnlreactmode.ResumeLayout(False)
        Me.pnlreactmode.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblaaaservgroup As System.Windows.Forms.Label
    Friend WithEvents lblprotocol As System.Windows.Forms.Label
    Friend WithEvents lblaccmode As System.Windows.Forms.Label
    Friend WithEvents lblreactmode As System.Windows.Forms.Label
    Friend WithEvents lbldeadtime As System.Windows.Forms.Label
    Friend WithEvents lblmaxfailedatt As System.Windows.Forms.Label
    Friend WithEvents butok As System.Windows.Forms.Button
    Friend WithEvents butcancel As System.Windows.Forms.Button
    Friend WithEvents txtaaaservgroup As System.Windows.Forms.TextBox
    Friend WithEvents cboprotocol As System.Windows.Forms.ComboBox
    Friend WithEvents rdosimultaneous As System.Windows.Forms.RadioButton
    Friend WithEvents rdosingle As System.Windows.Forms.RadioButton
    Friend WithEvents rdodepletion As System.Windows.Forms.RadioButton
    Friend WithEvents rdotimed As System.Windows.Forms.RadioButton
    Friend WithEvents txtdeadtime As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtmaxfailedatt As System.Windows.Forms.TextBox
    Friend WithEvents pnlaccmode As System.Windows.Forms.Panel
    Friend WithEvents pnlreactmode As System.Windows.Forms.Panel
End Class
