' Lists one kind of remote-access VPN setting per form instance, the kind being the mode string
' passed to the constructor: address pools, group policies, clientless or AnyConnect connection
' profiles, AnyConnect client profiles, AAA server groups, or the servers of one group. Load adds
' the grid columns and caption for the mode once. Activated then reloads the rows from that mode's
' table, keeping only rows with the current qid, userstatus yes and AnsCor No. Add and Edit open
' modeless child forms and set the shared flag blnbutendis, which keeps the buttons disabled and
' blocks a user close until the flag is false again. Edit on a server group opens a second
' instance of this form in servers mode.
Imports System.Data.OleDb
Public Class frmremotevpnconf
    ''' <summary>
    ''' The list mode from the constructor, which every handler branches on; a value outside the
    ''' seven modes gives a form with no columns, rows or caption, and Add and Edit do nothing.
    ''' </summary>
    Dim strtemptext As String
    Public Sub New(ByVal strtmptext As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        strtemptext = strtmptext
    End Sub
    ''' <summary>
    ''' Activated fires after Load and again each time this form regains focus, such as when an add
    ''' or edit dialog closes, so each list is reloaded here rather than in Load.
    ''' </summary>
    Private Sub frmremotevpnconf_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' The group and server lists share display_aaaservers, which picks its query by mode.
        If strtemptext = "ap" Then
            display_addresspooldet()
        ElseIf strtemptext = "gp" Then
            display_grouppolicydet()
        ElseIf strtemptext = "cp" Then
            display_clientlessconnprofile()
        ElseIf strtemptext = "ancp" Then
            display_anyconnectconnectionprofile()
        ElseIf strtemptext = "anyclprof" Then
            display_anyconnectclientprofile()
        ElseIf strtemptext = "aaasg" Or strtemptext = "aaasa" Then
            display_aaaservers()
        End If
        ' Add and edit are re-enabled only while no child form is open. Activated also runs right
        ' after Load, so this replaces the add and edit states Load chose for each mode.
        If blnbutendis = False Then
            butadd.Enabled = True
            butedit.Enabled = True
            butdelete.Enabled = False

        End If
    End Sub
    ''' <summary>
    ''' Returns the first column of the first row in the table named by rdevtble whose dev_name
    ''' equals rout_dev, sending Nothing as an empty string. With no match the function returns its
    ''' default, 0. The table name is joined into the SQL text, so only the device name is bound as
    ''' a parameter.
    ''' </summary>
    Private Function functoret_devnumfrom_routdevtable(ByVal rout_dev As String) As Integer
        Dim rsrouterdev As OleDbCommand = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        rsrouterdev.Parameters.AddWithValue("@dev_name", If(rout_dev, ""))
        Dim rsrdevrdr As OleDbDataReader
        rsrdevrdr = rsrouterdev.ExecuteReader
        If rsrdevrdr.HasRows Then
            rsrdevrdr.Read()
            functoret_devnumfrom_routdevtable = rsrdevrdr(0)
        End If
        rsrdevrdr.Close()
    End Function
    Private Sub display_addresspooldet()
        Dim x As Integer = 0
        ' Clearing first makes the added rows start at index 0, so the counter x names each new
        ' row; Load created exactly four columns for cells 0 to 3 in this mode.
        dgremotevpnconf.Rows.Clear()
        ' Unlike the other lists, qid is joined into the SQL text rather than bound. The first
        ' four fields of each Add_Addresspools row fill the four grid columns in order.
        Dim rsremvpn As OleDbCommand = New OleDbCommand("select * from Add_Addresspools where qid=" & gcurqid & " and userstatus=yes and AnsCor=No", con)
        Dim rdrremvpn As OleDbDataReader
        rdrremvpn = rsremvpn.ExecuteReader
        Do While rdrremvpn.Read()
            dgremotevpnconf.Rows.Add()
            dgremotevpnconf.Rows(x).Cells(0).Value = rdrremvpn(0)
            dgremotevpnconf.Rows(x).Cells(1).Value = rdrremvpn(1)
            dgremotevpnconf.Rows(x).Cells(2).Value = rdrremvpn(2)
            dgremotevpnconf.Rows(x).Cells(3).Value = rdrremvpn(3)
            x += 1
        Loop
        rdrremvpn.Close()
    End Sub
    ''' <summary>
    ''' Fills the grid with the rows of the query, by position: as many cells as the query has
    ''' columns, up to the grid's own. The query's last parameter is the current qid.
    ''' </summary>
    Private Sub fill_listrows(ByVal rsremvpn As OleDbCommand)
        dgremotevpnconf.Rows.Clear()
        ' OleDb binds ? markers by position, not by name. So the qid added here fills the last
        ' marker only if the caller has already added every earlier parameter, as
        ' display_clientlessconnprofile and display_aaaservers do.
        rsremvpn.Parameters.AddWithValue("@qid", gcurqid)
        Dim rdrremvpn As OleDbDataReader = rsremvpn.ExecuteReader
        Do While rdrremvpn.Read()
            ' Rows.Add returns the new row's index, so no running counter is needed.
            Dim x As Integer = dgremotevpnconf.Rows.Add()
            ' Copies min(fields, columns) cells. For group policies the query gives 3 fields to a
            ' 4-column grid, so cell 3 stays blank. A select * with more fields than the grid has
            ' columns drops the extra fields.
            For c As Integer = 0 To Math.Min(rdrremvpn.FieldCount, dgremotevpnconf.Columns.Count) - 1
                dgremotevpnconf.Rows(x).Cells(c).Value = rdrremvpn(c)
            Next
        Loop
        rdrremvpn.Close()
    End Sub
    Private Sub display_grouppolicydet()
        ' Name, type and tunneling protocols; nothing records the profiles/users assigned to it.
        fill_listrows(New OleDbCommand("select gpname,gptype,tunnelprot from group_policy where userstatus=yes and AnsCor=No and qid=?", con))
    End Sub
    ''' <summary>
    ''' Fills the profile columns from the Accprofile rows of this list's kind (proftype is "cp" or
    ''' "ancp", the list mode); the table's first columns are in the grid's order.
    ''' </summary>
    Private Sub display_clientlessconnprofile()
        ' proftype is added here, before fill_listrows adds qid, which matches the marker order
        ' proftype then qid.
        Dim rsremvpn As OleDbCommand = New OleDbCommand("select * from Accprofile where userstatus=yes and AnsCor=No and proftype=? and qid=?", con)
        rsremvpn.Parameters.AddWithValue("@proftype", strtemptext)
        fill_listrows(rsremvpn)
    End Sub
    Private Sub display_anyconnectconnectionprofile()
        ' Runs the same query as the clientless list. Because strtemptext is ancp here, the
        ' proftype parameter picks the AnyConnect rows. The sixth grid column takes the table's
        ' sixth field when the table has one.
        display_clientlessconnprofile()
    End Sub
    Private Sub display_anyconnectclientprofile()
        ' The grid has four columns, so only the first four clientprofile fields are shown, in
        ' table order.
        fill_listrows(New OleDbCommand("select * from clientprofile where userstatus=yes and AnsCor=No and qid=?", con))
    End Sub

    Private Sub frmremotevpnconf_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' blnclse only mirrors the decision. e.Cancel is written only when the close is refused,
        ' so an allowed close leaves e.Cancel as it was.
        Dim blnclse As Boolean = e.Cancel
        Select Case e.CloseReason
            Case Windows.Forms.CloseReason.UserClosing
                ' Closing by the user is refused while a child dialog is open, which keeps the
                ' dialog from outliving this list. Otherwise blnisfrunning is cleared so the form
                ' can be opened again; a servers list leaves it to its group list, still open.
                If blnbutendis = False Then
                    If strtemptext <> "aaasa" Then blnisfrunning = False
                    blnclse = False
                Else
                    blnclse = True
                    e.Cancel = blnclse
                End If
            ' Closes for other reasons pass through without clearing blnisfrunning or checking
            ' blnbutendis.
            Case Else

        End Select
    End Sub

    Private Sub frmremotevpnconf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Columns are added here rather than in Activated because Load runs once per instance;
        ' adding them on each activation would repeat them. Every branch leaves butdelete
        ' disabled.
        If strtemptext = "gp" Then
            lbltemptext.Text = "Group Policies"
            butadd.Enabled = True
            butedit.Enabled = True
            butdelete.Enabled = False
            populate_gridfor_grouppolicy()
        ElseIf strtemptext = "anyclprof" Then
            butedit.Enabled = True
            butdelete.Enabled = False
            lbltemptext.Text = "Any Connect Client Profile"
            populate_gridfor_anyconnectclientprofile()
        ElseIf strtemptext = "aaasg" Then
            butadd.Enabled = True
            butedit.Enabled = True
            butdelete.Enabled = False
            populate_gridfor_aaasg()
            lbltemptext.Text = "AAA Server Groups"
        ElseIf strtemptext = "aaasa" Then
            butadd.Enabled = True
            butedit.Enabled = False
            butdelete.Enabled = False
            populate_gridfor_aaasa()
        ElseIf strtemptext = "ap" Then
            ' Address pools and the three profile lists leave butadd in its designer state here.
            butedit.Enabled = False
            butdelete.Enabled = False
            lbltemptext.Text = "Address Pools"
            populate_gridfor_addresspools()
        ElseIf strtemptext = "cp" Then
            butedit.Enabled = True
            butdelete.Enabled = False
            lbltemptext.Text = "Clientless SSL VPN Connection Profile"
            populate_gridfor_clientless_connectionprofile()
        ElseIf strtemptext = "ancp" Then
            butedit.Enabled = True
            butdelete.Enabled = False
            lbltemptext.Text = "Any Connect Connection Profile"
            populate_gridfor_Anyconnect_connectionprofile()
        End If
    End Sub
    ''' <summary>
    ''' Each populate_gridfor routine adds text columns in the order the matching display query
    ''' returns fields, since rows are copied by position. Widths are set by index, which matches
    ''' the column just added only while the grid starts with no columns.
    ''' </summary>
    Private Sub populate_gridfor_addresspools()
        Dim dgc As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc.HeaderText = "Pool Name"
        dgremotevpnconf.Columns.Add(dgc)
        dgremotevpnconf.Columns.Item(0).Width = 125
        Dim dgc1 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc1.HeaderText = "Starting Address"
        dgremotevpnconf.Columns.Add(dgc1)
        dgremotevpnconf.Columns.Item(1).Width = 125
        Dim dgc2 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc2.HeaderText = "Ending IP Address"
        dgremotevpnconf.Columns.Add(dgc2)
        dgremotevpnconf.Columns.Item(2).Width = 125
        Dim dgc3 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc3.HeaderText = "Subnet Mask"
        dgremotevpnconf.Columns.Add(dgc3)
        dgremotevpnconf.Columns.Item(3).Width = 125
    End Sub
    ''' <summary>
    ''' Six columns for the six group fields, servgroup to maxfailatt, in the order
    ''' display_aaaservers selects them.
    ''' </summary>
    Private Sub populate_gridfor_aaasg()
        Dim dgc As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc.HeaderText = "Server Group"
        dgremotevpnconf.Columns.Add(dgc)
        dgremotevpnconf.Columns.Item(0).Width = 125
        Dim dgc1 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc1.HeaderText = "Protocol"
        dgremotevpnconf.Columns.Add(dgc1)
        dgremotevpnconf.Columns.Item(1).Width = 125
        Dim dgc2 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc2.HeaderText = "Accounting Mode"
        dgremotevpnconf.Columns.Add(dgc2)
        dgremotevpnconf.Columns.Item(2).Width = 125
        Dim dgc3 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc3.HeaderText = "Reactivation Mode"
        dgremotevpnconf.Columns.Add(dgc3)
        dgremotevpnconf.Columns.Item(3).Width = 125
        Dim dgc4 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc4.HeaderText = "Dead Time"
        dgremotevpnconf.Columns.Add(dgc4)
        dgremotevpnconf.Columns.Item(4).Width = 125
        Dim dgc5 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc5.HeaderText = "Max Failed Attempts"
        dgremotevpnconf.Columns.Add(dgc5)
        dgremotevpnconf.Columns.Item(5).Width = 125
    End Sub
    ''' <summary>
    ''' Three columns for servip, intname and timeout, the fields of the servers query.
    ''' </summary>
    Private Sub populate_gridfor_aaasa()
        Dim dgc As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc.HeaderText = "Server IP Address"
        dgremotevpnconf.Columns.Add(dgc)
        dgremotevpnconf.Columns.Item(0).Width = 125
        Dim dgc1 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc1.HeaderText = "Interface Name"
        dgremotevpnconf.Columns.Add(dgc1)
        dgremotevpnconf.Columns.Item(1).Width = 125
        Dim dgc2 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc2.HeaderText = "Timeout"
        dgremotevpnconf.Columns.Add(dgc2)
        dgremotevpnconf.Columns.Item(2).Width = 125
    End Sub
    ''' <summary>
    ''' The fourth column has no matching field in the group policy query, so fill_listrows leaves
    ''' its cells blank.
    ''' </summary>
    Private Sub populate_gridfor_grouppolicy()
        Dim dgc As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc.HeaderText = "Name"
        dgremotevpnconf.Columns.Add(dgc)
        dgremotevpnconf.Columns.Item(0).Width = 125
        Dim dgc1 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc1.HeaderText = "Type"
        dgremotevpnconf.Columns.Add(dgc1)
        dgremotevpnconf.Columns.Item(1).Width = 125
        Dim dgc2 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc2.HeaderText = "Tunneling Protocol"
        dgremotevpnconf.Columns.Add(dgc2)
        dgremotevpnconf.Columns.Item(2).Width = 125
        Dim dgc3 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc3.HeaderText = "Connection Profiles/Users Assigned to"
        dgremotevpnconf.Columns.Add(dgc3)
        dgremotevpnconf.Columns.Item(3).Width = 125
    End Sub
    ''' <summary>
    ''' Four columns, matched by position to the first four fields of clientprofile.
    ''' </summary>
    Private Sub populate_gridfor_anyconnectclientprofile()
        Dim dgc As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc.HeaderText = "Profile Name"
        dgremotevpnconf.Columns.Add(dgc)
        dgremotevpnconf.Columns.Item(0).Width = 125
        Dim dgc1 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc1.HeaderText = "Profile Usage"
        dgremotevpnconf.Columns.Add(dgc1)
        dgremotevpnconf.Columns.Item(1).Width = 125
        Dim dgc2 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc2.HeaderText = "Group Policy"
        dgremotevpnconf.Columns.Add(dgc2)
        dgremotevpnconf.Columns.Item(2).Width = 125
        Dim dgc3 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc3.HeaderText = "Profile Location"
        dgremotevpnconf.Columns.Add(dgc3)
        dgremotevpnconf.Columns.Item(3).Width = 125
    End Sub
    ''' <summary>
    ''' Five columns take the first five Accprofile fields of a clientless profile row.
    ''' </summary>
    Private Sub populate_gridfor_clientless_connectionprofile()
        Dim dgc As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc.HeaderText = "Profile Name"
        dgremotevpnconf.Columns.Add(dgc)
        dgremotevpnconf.Columns.Item(0).Width = 125
        Dim dgc1 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc1.HeaderText = "Authentication Method"
        dgremotevpnconf.Columns.Add(dgc1)
        dgremotevpnconf.Columns.Item(1).Width = 125
        Dim dgc2 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc2.HeaderText = "AAA Server Group"
        dgremotevpnconf.Columns.Add(dgc2)
        dgremotevpnconf.Columns.Item(2).Width = 125
        Dim dgc3 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc3.HeaderText = "Alias"
        dgremotevpnconf.Columns.Add(dgc3)
        dgremotevpnconf.Columns.Item(3).Width = 125
        Dim dgc4 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc4.HeaderText = "SSL VPN"
        dgremotevpnconf.Columns.Add(dgc4)
        dgremotevpnconf.Columns.Item(4).Width = 125
    End Sub
    ''' <summary>
    ''' Same five columns as the clientless list plus Group Policy, so AnyConnect rows show one more
    ''' Accprofile field.
    ''' </summary>
    Private Sub populate_gridfor_Anyconnect_connectionprofile()
        Dim dgc As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc.HeaderText = "Profile Name"
        dgremotevpnconf.Columns.Add(dgc)
        dgremotevpnconf.Columns.Item(0).Width = 125
        Dim dgc1 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc1.HeaderText = "Authentication Method"
        dgremotevpnconf.Columns.Add(dgc1)
        dgremotevpnconf.Columns.Item(1).Width = 125
        Dim dgc2 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc2.HeaderText = "AAA Server Group"
        dgremotevpnconf.Columns.Add(dgc2)
        dgremotevpnconf.Columns.Item(2).Width = 125
        Dim dgc3 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc3.HeaderText = "Alias"
        dgremotevpnconf.Columns.Add(dgc3)
        dgremotevpnconf.Columns.Item(3).Width = 125
        Dim dgc4 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc4.HeaderText = "SSL VPN"
        dgremotevpnconf.Columns.Add(dgc4)
        dgremotevpnconf.Columns.Item(4).Width = 125
        Dim dgc5 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        dgc5.HeaderText = "Group Policy"
        dgremotevpnconf.Columns.Add(dgc5)
        dgremotevpnconf.Columns.Item(5).Width = 125
    End Sub
    ''' <summary>
    ''' Every branch disables add and edit and sets the shared blnbutendis before it shows its form
    ''' modelessly. While the flag is true, Activated does not re-enable the buttons and FormClosing
    ''' refuses a user close. Forms that take a mode argument get "a" here and "e" from Edit.
    ''' </summary>
    Private Sub butadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butadd.Click
        If strtemptext = "ap" Then
            butadd.Enabled = False
            butedit.Enabled = False
            blnbutendis = True
            Dim fadd As frmaddippool = New frmaddippool("a")
            fadd.Show()
        ElseIf strtemptext = "gp" Then
            butadd.Enabled = False
            butedit.Enabled = False
            blnbutendis = True
            Dim fgrppol As frmaddgrouppolicy = New frmaddgrouppolicy("a")
            fgrppol.Show()
        ElseIf strtemptext = "cp" Then
            butadd.Enabled = False
            butedit.Enabled = False
            blnbutendis = True
            Dim fcp As frmclientlessvpn = New frmclientlessvpn("a")
            fcp.Show()
        ElseIf strtemptext = "ancp" Then
            butadd.Enabled = False
            butedit.Enabled = False
            blnbutendis = True
            Dim faddancp As frmeditanyconnectconnprofile = New frmeditanyconnectconnprofile("a")
            faddancp.Show()
        ElseIf strtemptext = "anyclprof" Then
            butadd.Enabled = False
            butedit.Enabled = False
            blnbutendis = True
            Dim anyprof As frmaddanyconnectclientprofile = New frmaddanyconnectclientprofile("a")
            anyprof.Show()
        ElseIf strtemptext = "aaasg" Then
            butadd.Enabled = False
            butedit.Enabled = False
            blnbutendis = True
            ' The two AAA forms are built without a mode argument.
            Dim faaasg As frmaddAAAservergroup = New frmaddAAAservergroup
            faaasg.Show()
        ElseIf strtemptext = "aaasa" Then
            butadd.Enabled = False
            butedit.Enabled = False
            blnbutendis = True
            ' The servers list names its group in its caption (see butedit).
            Dim faaasa As frmaddaaaserver = New frmaddaaaserver
            faaasa.lblservergroup.Text = lbltemptext.Text
            faaasa.Show()
        End If
    End Sub
    ''' <summary>
    ''' Fills the group list ("aaasg") or the list of the servers of the group named in lbltemptext
    ''' ("aaasa") from the user rows of aaaservtbl. A server row is one with a server address.
    ''' </summary>
    Private Sub display_aaaservers()
        ' Group rows are the ones with no server address; their settings fill the six group
        ' columns.
        Dim rsremvpn As OleDbCommand = New OleDbCommand("select servgroup,protocol,accmode,reactmode,deadtime,maxfailatt from aaaservtbl where servip is null and userstatus=yes and AnsCor=No and qid=?", con)
        If strtemptext = "aaasa" Then
            ' For the servers list the command is replaced. servgroup is added before
            ' fill_listrows adds qid, matching the marker order. For example, a caption of G lists
            ' the rows whose servgroup is G and whose servip is set.
            rsremvpn = New OleDbCommand("select servip,intname,timeout from aaaservtbl where servgroup=? and servip is not null and userstatus=yes and AnsCor=No and qid=?", con)
            rsremvpn.Parameters.AddWithValue("@servgroup", lbltemptext.Text)
        End If
        fill_listrows(rsremvpn)
    End Sub

    Private Sub butclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butclose.Click
        ' Close goes through FormClosing, so it is refused while blnbutendis is true.
        Me.Close()
    End Sub

    Private Sub butedit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butedit.Click
        If dgremotevpnconf.Rows.Count = 0 Then
            MsgBox("No rows", MsgBoxStyle.OkOnly, "CYDEVEX")
            Return
        End If
        Dim x As Integer = 0
        Dim seldg As Integer = -1
        ' Scans for the first selected row, so when several rows are selected the lowest index
        ' wins; seldg stays -1 when none is selected.
        For x = 0 To dgremotevpnconf.Rows.Count - 1
            If dgremotevpnconf.Rows(x).Selected = True Then
                seldg = x
                Exit For
            End If
        Next
        If seldg = -1 Then
            MsgBox("Please select a row for editing", MsgBoxStyle.OkOnly, "CYDEVEX")
            Return
        End If
        ' The edit forms get "e" and no row number. seldg is read only by the group branch below.
        If strtemptext = "ap" Then

            blnbutendis = True
            butadd.Enabled = False
            butedit.Enabled = False
            Dim fadd As frmaddippool = New frmaddippool("e")
            fadd.Show()
        ElseIf strtemptext = "gp" Then
            blnbutendis = True
            butadd.Enabled = False
            butedit.Enabled = False
            Dim fgrppol As frmaddgrouppolicy = New frmaddgrouppolicy("e")
            fgrppol.Show()
        ElseIf strtemptext = "cp" Then
            blnbutendis = True
            butadd.Enabled = False
            butedit.Enabled = False
            Dim fcp As frmclientlessvpn = New frmclientlessvpn("e")
            fcp.Show()
        ElseIf strtemptext = "ancp" Then
            blnbutendis = True
            butadd.Enabled = False
            butedit.Enabled = False
            Dim faddancp As frmeditanyconnectconnprofile = New frmeditanyconnectconnprofile("e")
            faddancp.Show()
        ElseIf strtemptext = "anyclprof" Then
            blnbutendis = True
            butadd.Enabled = False
            butedit.Enabled = False
            Dim anyprof As frmaddanyconnectclientprofile = New frmaddanyconnectclientprofile("e")
            anyprof.Show()
        ElseIf strtemptext = "aaasg" Then
            ' Edit on a group opens the list of its servers, a list and not a dialog, so there is
            ' no lock-out; the group name becomes that list's caption.
            Dim fservers As frmremotevpnconf = New frmremotevpnconf("aaasa")
            ' The caption is set before Show. In servers mode the new form's Load sets no caption
            ' and keeps this one, so its first Activated already filters by this group.
            fservers.lbltemptext.Text = dgremotevpnconf.Rows(seldg).Cells(0).Value
            fservers.Show()
        End If
    End Sub
End Class
