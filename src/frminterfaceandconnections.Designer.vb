<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frminterfaceandconnections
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frminterfaceandconnections))
        Me.tableinterfaceconlayout = New System.Windows.Forms.TableLayoutPanel
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabpageeditinterface = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblencapvalue = New System.Windows.Forms.Label
        Me.lblaccessoutboundvalue = New System.Windows.Forms.Label
        Me.lblaccessinboundvalue = New System.Windows.Forms.Label
        Me.lblnatvalue = New System.Windows.Forms.Label
        Me.lblipaddsubnetmaskvalue = New System.Windows.Forms.Label
        Me.lblaccessoutbound = New System.Windows.Forms.Label
        Me.lblaccessinbound = New System.Windows.Forms.Label
        Me.lblnat = New System.Windows.Forms.Label
        Me.lblencapsulation = New System.Windows.Forms.Label
        Me.lblipaddsubnetmask = New System.Windows.Forms.Label
        Me.lblitemvalue = New System.Windows.Forms.Label
        Me.lblitemname = New System.Windows.Forms.Label
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.lblintdet = New System.Windows.Forms.Label
        Me.lblintdown = New System.Windows.Forms.Label
        Me.lblinterfacename = New System.Windows.Forms.Label
        Me.lblintup = New System.Windows.Forms.Label
        Me.dginterfacecon = New System.Windows.Forms.DataGridView
        Me.colinterface = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colip = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.coltype = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colslot = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colstatus = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.coldes = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.butsummary = New System.Windows.Forms.Button
        Me.butdelete = New System.Windows.Forms.Button
        Me.butadd = New System.Windows.Forms.Button
        Me.butedit = New System.Windows.Forms.Button
        Me.lblintlist = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label27 = New System.Windows.Forms.Label
        Me.tableinterfaceconlayout.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tabpageeditinterface.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        CType(Me.dginterfacecon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tableinterfaceconlayout
        '
        Me.tableinterfaceconlayout.ColumnCount = 1
        Me.tableinterfaceconlayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableinterfaceconlayout.Controls.Add(Me.TabControl1, 0, 1)
        Me.tableinterfaceconlayout.Controls.Add(Me.Panel1, 0, 0)
        Me.tableinterfaceconlayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableinterfaceconlayout.Location = New System.Drawing.Point(0, 0)
        Me.tableinterfaceconlayout.Name = "tableinterfaceconlayout"
        Me.tableinterfaceconlayout.RowCount = 2
        Me.tableinterfaceconlayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.578948!))
        Me.tableinterfaceconlayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 93.42105!))
        Me.tableinterfaceconlayout.Size = New System.Drawing.Size(793, 493)
        Me.tableinterfaceconlayout.TabIndex = 13
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabpageeditinterface)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(3, 35)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(787, 455)
        Me.TabControl1.TabIndex = 1
        '
        'tabpageeditinterface
        '
        Me.tabpageeditinterface.Controls.Add(Me.TableLayoutPanel4)
        Me.tabpageeditinterface.Location = New System.Drawing.Point(4, 25)
        Me.tabpageeditinterface.Name = "tabpageeditinterface"
        Me.tabpageeditinterface.Padding = New System.Windows.Forms.Padding(3)
        Me.tabpageeditinterface.Size = New System.Drawing.Size(779, 426)
        Me.tabpageeditinterface.TabIndex = 1
        Me.tabpageeditinterface.Text = "Edit Interface Connection"
        Me.tabpageeditinterface.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.Panel3, 0, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel3, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.dginterfacecon, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.Panel4, 0, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 4
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.1087!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 79.8913!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 170.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(773, 420)
        Me.TableLayoutPanel4.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lblencapvalue)
        Me.Panel3.Controls.Add(Me.lblaccessoutboundvalue)
        Me.Panel3.Controls.Add(Me.lblaccessinboundvalue)
        Me.Panel3.Controls.Add(Me.lblnatvalue)
        Me.Panel3.Controls.Add(Me.lblipaddsubnetmaskvalue)
        Me.Panel3.Controls.Add(Me.lblaccessoutbound)
        Me.Panel3.Controls.Add(Me.lblaccessinbound)
        Me.Panel3.Controls.Add(Me.lblnat)
        Me.Panel3.Controls.Add(Me.lblencapsulation)
        Me.Panel3.Controls.Add(Me.lblipaddsubnetmask)
        Me.Panel3.Controls.Add(Me.lblitemvalue)
        Me.Panel3.Controls.Add(Me.lblitemname)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 252)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(767, 165)
        Me.Panel3.TabIndex = 7
        '
        'lblencapvalue
        '
        Me.lblencapvalue.AutoSize = True
        Me.lblencapvalue.Location = New System.Drawing.Point(406, 54)
        Me.lblencapvalue.Name = "lblencapvalue"
        Me.lblencapvalue.Size = New System.Drawing.Size(92, 16)
        Me.lblencapvalue.TabIndex = 16
        Me.lblencapvalue.Text = "encapsulation"
        '
        'lblaccessoutboundvalue
        '
        Me.lblaccessoutboundvalue.AutoSize = True
        Me.lblaccessoutboundvalue.Location = New System.Drawing.Point(406, 130)
        Me.lblaccessoutboundvalue.Name = "lblaccessoutboundvalue"
        Me.lblaccessoutboundvalue.Size = New System.Drawing.Size(55, 16)
        Me.lblaccessoutboundvalue.TabIndex = 15
        Me.lblaccessoutboundvalue.Text = "<None>"
        '
        'lblaccessinboundvalue
        '
        Me.lblaccessinboundvalue.AutoSize = True
        Me.lblaccessinboundvalue.Location = New System.Drawing.Point(406, 104)
        Me.lblaccessinboundvalue.Name = "lblaccessinboundvalue"
        Me.lblaccessinboundvalue.Size = New System.Drawing.Size(55, 16)
        Me.lblaccessinboundvalue.TabIndex = 14
        Me.lblaccessinboundvalue.Text = "<None>"
        '
        'lblnatvalue
        '
        Me.lblnatvalue.AutoSize = True
        Me.lblnatvalue.Location = New System.Drawing.Point(406, 78)
        Me.lblnatvalue.Name = "lblnatvalue"
        Me.lblnatvalue.Size = New System.Drawing.Size(55, 16)
        Me.lblnatvalue.TabIndex = 13
        Me.lblnatvalue.Text = "<None>"
        '
        'lblipaddsubnetmaskvalue
        '
        Me.lblipaddsubnetmaskvalue.AutoSize = True
        Me.lblipaddsubnetmaskvalue.Location = New System.Drawing.Point(406, 34)
        Me.lblipaddsubnetmaskvalue.Name = "lblipaddsubnetmaskvalue"
        Me.lblipaddsubnetmaskvalue.Size = New System.Drawing.Size(43, 16)
        Me.lblipaddsubnetmaskvalue.TabIndex = 12
        Me.lblipaddsubnetmaskvalue.Text = "ipadd"
        '
        'lblaccessoutbound
        '
        Me.lblaccessoutbound.AutoSize = True
        Me.lblaccessoutbound.Location = New System.Drawing.Point(33, 133)
        Me.lblaccessoutbound.Name = "lblaccessoutbound"
        Me.lblaccessoutbound.Size = New System.Drawing.Size(150, 16)
        Me.lblaccessoutbound.TabIndex = 11
        Me.lblaccessoutbound.Text = "Access Rule - outbound"
        '
        'lblaccessinbound
        '
        Me.lblaccessinbound.AutoSize = True
        Me.lblaccessinbound.Location = New System.Drawing.Point(33, 103)
        Me.lblaccessinbound.Name = "lblaccessinbound"
        Me.lblaccessinbound.Size = New System.Drawing.Size(142, 16)
        Me.lblaccessinbound.TabIndex = 10
        Me.lblaccessinbound.Text = "Access Rule - inbound"
        '
        'lblnat
        '
        Me.lblnat.AutoSize = True
        Me.lblnat.Location = New System.Drawing.Point(33, 78)
        Me.lblnat.Name = "lblnat"
        Me.lblnat.Size = New System.Drawing.Size(36, 16)
        Me.lblnat.TabIndex = 9
        Me.lblnat.Text = "NAT"
        '
        'lblencapsulation
        '
        Me.lblencapsulation.AutoSize = True
        Me.lblencapsulation.Location = New System.Drawing.Point(32, 54)
        Me.lblencapsulation.Name = "lblencapsulation"
        Me.lblencapsulation.Size = New System.Drawing.Size(93, 16)
        Me.lblencapsulation.TabIndex = 8
        Me.lblencapsulation.Text = "Encapsulation"
        '
        'lblipaddsubnetmask
        '
        Me.lblipaddsubnetmask.AutoSize = True
        Me.lblipaddsubnetmask.Location = New System.Drawing.Point(29, 33)
        Me.lblipaddsubnetmask.Name = "lblipaddsubnetmask"
        Me.lblipaddsubnetmask.Size = New System.Drawing.Size(156, 16)
        Me.lblipaddsubnetmask.TabIndex = 6
        Me.lblipaddsubnetmask.Text = "IP Address/Subnet Mask"
        '
        'lblitemvalue
        '
        Me.lblitemvalue.AutoSize = True
        Me.lblitemvalue.Location = New System.Drawing.Point(406, 6)
        Me.lblitemvalue.Name = "lblitemvalue"
        Me.lblitemvalue.Size = New System.Drawing.Size(71, 16)
        Me.lblitemvalue.TabIndex = 5
        Me.lblitemvalue.Text = "Item Value"
        '
        'lblitemname
        '
        Me.lblitemname.AutoSize = True
        Me.lblitemname.Location = New System.Drawing.Point(32, 6)
        Me.lblitemname.Name = "lblitemname"
        Me.lblitemname.Size = New System.Drawing.Size(76, 16)
        Me.lblitemname.TabIndex = 0
        Me.lblitemname.Text = "Item Name "
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 4
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.04249!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 54.95751!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 155.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 164.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.lblintdet, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lblintdown, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lblinterfacename, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lblintup, 2, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 224)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(767, 22)
        Me.TableLayoutPanel3.TabIndex = 8
        '
        'lblintdet
        '
        Me.lblintdet.AutoSize = True
        Me.lblintdet.Location = New System.Drawing.Point(3, 0)
        Me.lblintdet.Name = "lblintdet"
        Me.lblintdet.Size = New System.Drawing.Size(150, 16)
        Me.lblintdet.TabIndex = 3
        Me.lblintdet.Text = "Details about interface  :"
        '
        'lblintdown
        '
        Me.lblintdown.AutoSize = True
        Me.lblintdown.Location = New System.Drawing.Point(605, 0)
        Me.lblintdown.Name = "lblintdown"
        Me.lblintdown.Size = New System.Drawing.Size(40, 16)
        Me.lblintdown.TabIndex = 6
        Me.lblintdown.Text = "down"
        Me.lblintdown.Visible = False
        '
        'lblinterfacename
        '
        Me.lblinterfacename.AutoSize = True
        Me.lblinterfacename.Location = New System.Drawing.Point(204, 0)
        Me.lblinterfacename.Name = "lblinterfacename"
        Me.lblinterfacename.Size = New System.Drawing.Size(93, 16)
        Me.lblinterfacename.TabIndex = 4
        Me.lblinterfacename.Text = "interfacename"
        '
        'lblintup
        '
        Me.lblintup.AutoSize = True
        Me.lblintup.Location = New System.Drawing.Point(450, 0)
        Me.lblintup.Name = "lblintup"
        Me.lblintup.Size = New System.Drawing.Size(23, 16)
        Me.lblintup.TabIndex = 5
        Me.lblintup.Text = "up"
        Me.lblintup.Visible = False
        '
        'dginterfacecon
        '
        Me.dginterfacecon.AllowUserToAddRows = False
        Me.dginterfacecon.AllowUserToDeleteRows = False
        Me.dginterfacecon.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dginterfacecon.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dginterfacecon.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colinterface, Me.colip, Me.coltype, Me.colslot, Me.colstatus, Me.coldes})
        Me.dginterfacecon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dginterfacecon.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dginterfacecon.Location = New System.Drawing.Point(3, 47)
        Me.dginterfacecon.Name = "dginterfacecon"
        Me.dginterfacecon.ReadOnly = True
        Me.dginterfacecon.Size = New System.Drawing.Size(767, 171)
        Me.dginterfacecon.TabIndex = 2
        '
        'colinterface
        '
        Me.colinterface.HeaderText = "Interface"
        Me.colinterface.Name = "colinterface"
        Me.colinterface.ReadOnly = True
        '
        'colip
        '
        Me.colip.HeaderText = "IP"
        Me.colip.Name = "colip"
        Me.colip.ReadOnly = True
        '
        'coltype
        '
        Me.coltype.HeaderText = "Type"
        Me.coltype.Name = "coltype"
        Me.coltype.ReadOnly = True
        '
        'colslot
        '
        Me.colslot.HeaderText = "Slot"
        Me.colslot.Name = "colslot"
        Me.colslot.ReadOnly = True
        '
        'colstatus
        '
        Me.colstatus.HeaderText = "Status"
        Me.colstatus.Name = "colstatus"
        Me.colstatus.ReadOnly = True
        '
        'coldes
        '
        Me.coldes.HeaderText = "Description"
        Me.coldes.Name = "coldes"
        Me.coldes.ReadOnly = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.butsummary)
        Me.Panel4.Controls.Add(Me.butdelete)
        Me.Panel4.Controls.Add(Me.butadd)
        Me.Panel4.Controls.Add(Me.butedit)
        Me.Panel4.Controls.Add(Me.lblintlist)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(3, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(767, 38)
        Me.Panel4.TabIndex = 3
        '
        'butsummary
        '
        Me.butsummary.Location = New System.Drawing.Point(292, 3)
        Me.butsummary.Name = "butsummary"
        Me.butsummary.Size = New System.Drawing.Size(79, 27)
        Me.butsummary.TabIndex = 4
        Me.butsummary.Text = "Summary"
        Me.butsummary.UseVisualStyleBackColor = True
        '
        'butdelete
        '
        Me.butdelete.Enabled = False
        Me.butdelete.Location = New System.Drawing.Point(605, 4)
        Me.butdelete.Name = "butdelete"
        Me.butdelete.Size = New System.Drawing.Size(58, 27)
        Me.butdelete.TabIndex = 3
        Me.butdelete.Text = "Delete"
        Me.butdelete.UseVisualStyleBackColor = True
        Me.butdelete.Visible = False
        '
        'butadd
        '
        Me.butadd.Location = New System.Drawing.Point(544, 3)
        Me.butadd.Name = "butadd"
        Me.butadd.Size = New System.Drawing.Size(55, 27)
        Me.butadd.TabIndex = 2
        Me.butadd.Text = "Add"
        Me.butadd.UseVisualStyleBackColor = True
        Me.butadd.Visible = False
        '
        'butedit
        '
        Me.butedit.Location = New System.Drawing.Point(196, 3)
        Me.butedit.Name = "butedit"
        Me.butedit.Size = New System.Drawing.Size(90, 27)
        Me.butedit.TabIndex = 1
        Me.butedit.Text = "Edit"
        Me.butedit.UseVisualStyleBackColor = True
        '
        'lblintlist
        '
        Me.lblintlist.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblintlist.AutoSize = True
        Me.lblintlist.Location = New System.Drawing.Point(12, 12)
        Me.lblintlist.Name = "lblintlist"
        Me.lblintlist.Size = New System.Drawing.Size(82, 16)
        Me.lblintlist.TabIndex = 0
        Me.lblintlist.Text = "Interface List"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel1.Controls.Add(Me.Label27)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(787, 26)
        Me.Panel1.TabIndex = 2
        '
        'Label27
        '
        Me.Label27.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.SystemColors.Window
        Me.Label27.Location = New System.Drawing.Point(3, 6)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(195, 16)
        Me.Label27.TabIndex = 0
        Me.Label27.Text = "Interfaces and Connections"
        '
        'frminterfaceandconnections
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(793, 493)
        Me.Controls.Add(Me.tableinterfaceconlayout)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frminterfaceandconnections"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Interfaces and Connections"
        Me.tableinterfaceconlayout.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tabpageeditinterface.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        CType(Me.dginterfacecon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tableinterfaceconlayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabpageeditinterface As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblencapvalue As System.Windows.Forms.Label
    Friend WithEvents lblaccessoutboundvalue As System.Windows.Forms.Label
    Friend WithEvents lblaccessinboundvalue As System.Windows.Forms.Label
    Friend WithEvents lblnatvalue As System.Windows.Forms.Label
    Friend WithEvents lblipaddsubnetmaskvalue As System.Windows.Forms.Label
    Friend WithEvents lblaccessoutbound As System.Windows.Forms.Label
    Friend WithEvents lblaccessinbound As System.Windows.Forms.Label
    Friend WithEvents lblnat As System.Windows.Forms.Label
    Friend WithEvents lblencapsulation As System.Windows.Forms.Label
    Friend WithEvents lblipaddsubnetmask As System.Windows.Forms.Label
    Friend WithEvents lblitemvalue As System.Windows.Forms.Label
    Friend WithEvents lblitemname As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblintdet As System.Windows.Forms.Label
    Friend WithEvents lblintdown As System.Windows.Forms.Label
    Friend WithEvents lblinterfacename As System.Windows.Forms.Label
    Friend WithEvents lblintup As System.Windows.Forms.Label
    Friend WithEvents dginterfacecon As System.Windows.Forms.DataGridView
    Friend WithEvents colinterface As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colip As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents coltype As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colslot As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colstatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents coldes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents butsummary As System.Windows.Forms.Button
    Friend WithEvents butdelete As System.Windows.Forms.Button
    Friend WithEvents butadd As System.Windows.Forms.Button
    Friend WithEvents butedit As System.Windows.Forms.Button
    Friend WithEvents lblintlist As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label27 As System.Windows.Forms.Label
End Class
