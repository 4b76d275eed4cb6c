Imports System.Data.OleDb
Imports System.IO

Public Class ccnasecurity

#Region "public_property_declarations"
    Public Property get_applicationpath() As String
        Get
            Return gstrpath
        End Get
        Set(ByVal value As String)
            gstrpath = value
        End Set
    End Property
#End Region
#Region "public_sub_functions"

    ''This procedure is called from the host application and it is called in the 
    ''form load event of the host application.
    Public Sub initialize_controls()
        procto_accdatabase()
        blnisfrunning = False
        blnbutendis = False
        fetch_defdetails()
        trdevconf.Enabled = False
        ''To define strmanageip dimension so that it can be used in other procedures further in this module
        ReDim strmanageip(0)
        fetchdevice_detailsincommunity()
        filldevin_combobox()
    End Sub

#End Region
#Region "private_sub_functions"

#Region "initialize_controls()"
    Private Sub fetch_defdetails()
        proctosetdeftblnametovariable()
        ndgmpath = gstrpath + "\defaultr.jpg"
        expfilepath = "\defaultr.exp"
        loadexpfile()

        prompt = ">"
        prompt1 = device + ">"
        startpmt = True

    End Sub

    Private Sub filldevin_combobox()
        Dim r As Integer = 0
        Dim c As Integer = 0
        Dim datatable As New DataTable
        Dim hostnamecol As String = ""
        cbocomumember.Items.Clear()
        Dim comm As OleDbCommand = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'HostName'", con)
        Dim reader As OleDbDataReader = comm.ExecuteReader
        reader.Read()
        r = reader.FieldCount
        If rvblestble = "routervariables" Then
            For c = 1 To (r - 1)
                cbocomumember.Items.Add(reader(c))

            Next
        Else
            For c = 2 To r Step 2
                cbocomumember.Items.Add(reader(c))

            Next
        End If

        reader.Close()
        Dim comm1 As OleDbDataAdapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        comm1.Fill(datatable)
        For Each dr As DataRow In datatable.Rows
            For Each dc As DataColumn In datatable.Columns
                If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                    hostnamecol = dr(dc)
                    Exit For
                End If
            Next
        Next
        datatable.Rows.Clear()
        cbocomumember.Text = hostnamecol
    End Sub

    ''This procedure will read all the records in the table named, riptbl, and for each record fetches the name and the 
    ''hostname of the device from the tables, rdevtble and rvblestble, in the database.
    Private Sub fetchdevice_detailsincommunity()
        Dim u As Integer = 0
        Dim devindex As Integer
        Dim intrefid As Integer
        Dim hostcommu As String = ""
        Dim intipadd As String
        Dim intname As String
        Dim devname As String = ""

        ''Properties of all the commands in this procedure are set to make direct connection to the database updation.
        devindex = functoret_devindex()
        Dim command As OleDbCommand = New OleDbCommand("select * from " & riptbl, con)

        Dim reader As OleDbDataReader = command.ExecuteReader
        ''Reading the values of the columns in all the records. 
        While reader.Read()
            '' It stores the value obtained from the column, 'ref', in the table, riptbl, in the variable,intrefid, of type integer.
            intrefid = reader(11)
            devname = fetch_devname(intrefid)
            '' Value of the column, 'int_ipaddr', is store in the variable, intipadd, of the type string.
            intipadd = reader(3)
            intname = reader(2)
            ''Hostname of the device is stored in the variable, hostcommu, of the type string.
            hostcommu = fetchhostname(intrefid)

            If intipadd = "UA" Then
                intipadd = "Not Set"
                If InStr(UCase(intname), "ETHERNET") > 0 Or InStr(UCase(intname), "FASTETHERNET") > 0 Then


                    ''It stores the value obtained from the function, 'fnd_dhcp_add()' in the variable, intipadd, of type string.
                    intipadd = fnd_dhcp_add(intname, devname)

                    If intipadd = "UA" Then
                        intipadd = "Not Set"
                    End If


                End If
            End If

            u = u + 1
        End While
        ''Reader is closed here.
        reader.Close()

    End Sub


    ''It passes the argument, intrefid, which is variable of type integer, to the function, it is used to fetch the name of the device.
    ''The value of the 'hostname' record in the table, rvblestble, from the column having the name of the device, is stored 
    ''in the variable, returnvalue, of type string.
    Private Function fetchhostname(ByVal intrefid As Integer) As String
        Dim datatable As New DataTable
        Dim returnvalue As String = ""
        Dim devname As String = fetch_devname(intrefid)
        Dim comm1 As OleDbDataAdapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        ''Command is executed here
        comm1.Fill(datatable)
        For Each dr As DataRow In datatable.Rows
            For Each dc As DataColumn In datatable.Columns
                If StrComp(dc.ColumnName, devname, vbTextCompare) = 0 Then
                    returnvalue = dr(dc)
                    Exit For
                End If
            Next
        Next

        Return returnvalue

    End Function

    ''It passes the argument to the function, it, the argument is variable of type integer. Based on the passed variable, the value of the column,
    '''dev_name', from the record in the table, rdevtbl, whose value of the column, 'dev_no', equals passed variable, is stored in the variable,
    ''returnvalue, of type string.
    Private Function fetch_devname(ByVal intrefid As Integer) As String
        Dim returnvalue As String = ""
        Dim comm As OleDbCommand = New OleDbCommand("SELECT * from " & rdevtble & " where dev_no = " & intrefid, con)
        Dim reader As OleDbDataReader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            returnvalue = reader(1)
        End If
        reader.Close()
        Return returnvalue
    End Function


    ''The value of the column, 'dev_no', is fetched from the first record in the table, rdevtbl, where value in the column, 'dev_name'
    ''equals the variable deviceused, it is of type string, and stored in the variable returnvalue of type integer.
    Private Function functoret_devindex() As Integer
        Dim returnvalue As Integer
        Dim comm As OleDbCommand = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        comm.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim reader As OleDbDataReader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            returnvalue = reader(0)
        End If
        reader.Close()
        Return returnvalue

    End Function

    Private Sub proctosetdeftblnametovariable()
        rvblestble = "routervariables_def"
        rdevtble = "rout_dev_def"
        riptbl = "route_ip_def"

        osdevtble = "ospf_dev_def"
        osiptbl = "ospf_ip_def"
        eidevtble = "eigrp_dev_def"
        eiiptbl = "eigrp_ip_def"
        tbl_nat_dev = "nat_dev_def"
        tbl_nat_inout = "nat_inout_def"
        frdevtble = "frame_device_def"
        friptble = "frame_ip_def"
        frmaptble = "frame_map_def"
        bgpdevtbl = "bgp_dev_def"
        bgpiptbl = "bgp_ip_def"


    End Sub

    ''This procedure is called here to load default router configuration from the file.Its path is stored in the variable, fpath.
    Private Sub loadexpfile()

        Dim fpath As String = gstrpath + expfilepath

        current_configfile = fpath
        assigndeftableto_variables()

        delete_tableentries()

        ''ReDim statement is used here for defining an array with no known size.
        ReDim ipaddarr(0)
        ReDim redist_prot(0)
        ''Routervariables table is created here.
        insertdatato_routervartable()
        delcolumn()
        openfile(fpath)
        fetch_netdesfromfile(fpath)
        subint_fromfile(fpath)

        spanningtreeswmacaddr_fromfile(fpath)
        devcoordinates_fromfile(fpath)
        devconntype_fromfile(fpath)
        bgptableinfo_fromfile(fpath)
        fetch_netdgmpathfromlabpath(fpath)
        fetchthedevusedandind()
        updateintstatefor_pc()
        populate_arptable()
        rempcswitchfrom_inttbl()
        fetchdatafrom_ethiplisttable()

        add_sw_riplist()

        outputdisp = False
        buffer1 = ""
        response = "nill"
        moredisp = False

    End Sub
    Private Sub bgptableinfo_fromfile(ByVal fname As String)
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim fieldno As Integer
        Dim index As Integer
        Dim rcol1 As String = ""
        Dim rcol2 As String = ""
        Dim returnvalue As String
        Dim [type]() As String
        Dim i As Integer
        Dim strline As String
        Dim devno As String = ""
        Dim devname As String = ""
        Dim fs As FileStream
        Dim sr As StreamReader
        If File.Exists(fname) Then
            fs = New FileStream(fname, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            Do Until sr.Peek = -1
                strline = sr.ReadLine
                strline = Trim(strline)
                If strline = "<bgp information>" Then
                    Exit Do
                End If
            Loop
            devno = ""
            rcol2 = ""
            comm = New OleDbCommand("select * from " & bgpiptbl, con)
            reader = comm.ExecuteReader
            reader.Read()

            fieldno = reader.FieldCount - 1
            ReDim [type](fieldno)
            For i = 0 To fieldno
                rcol2 = rcol2 + reader.GetName(i) + ","
                [type](i) = reader.GetFieldType(i).ToString
            Next
            reader.Close()
            rcol2 = Strings.Left(rcol2, Len(rcol2) - 1)
            index = 0
            Do While sr.Peek <> -1
                strline = sr.ReadLine
                strline = Trim(strline)
                If strline = "<switchmacaddress>" And Trim(rcol1) <> "" Then
                    rcol1 = Strings.Left(rcol1, Len(rcol1) - 1)
                    comm = New OleDbCommand("insert into " & bgpiptbl & "(" & rcol2 & ") values(" & rcol1 & ")", con)
                    comm.ExecuteNonQuery()
                    rcol1 = ""
                    index = 0
                    Exit Do
                End If

                i = InStr(strline, "<R") Or InStr(strline, "<PC") Or InStr(strline, "<SW") Or InStr(strline, "<WS") Or InStr(strline, "<2950")
                If i = 0 Then
                    i = InStr(strline, "<")
                    If i > 0 Then
                        If Trim(rcol1) <> "" Then
                            rcol1 = Strings.Left(rcol1, Len(rcol1) - 1)
                            comm = New OleDbCommand("insert into " & bgpiptbl & "(" & rcol2 & ") values(" & rcol1 & ")", con)
                            comm.ExecuteNonQuery()
                            index = 0
                            devname = CStr(Val(Mid(strline, 2))) + ","

                            devno = devname
                            devno = Strings.Left(devno, Len(devno) - 1)
                            rcol1 = ""
                        Else
                            devname = CStr(Val(Mid(strline, 2))) + ","
                            devno = devname
                            devno = Strings.Left(devno, Len(devno) - 1)
                        End If
                    Else
                        returnvalue = configstr(strline, [type](index))
                        rcol1 = rcol1 + returnvalue + ","
                        index = index + 1
                    End If
                Else
                    comm = New OleDbCommand("select * from " & bgpdevtbl & " where dev_no = ? ", con)
                    comm.Parameters.AddWithValue("?", devno)
                    reader = comm.ExecuteReader
                    strline = Strings.Left(strline, Len(strline) - 1)
                    strline = Strings.Right(strline, Len(strline) - 1)

                    If reader.HasRows = False Then
                        comm = New OleDbCommand("INSERT INTO " & bgpdevtbl & " (dev_no,dev_name) VALUES (?, ?)", con)
                        comm.Parameters.AddWithValue("?", devno)
                        comm.Parameters.AddWithValue("?", strline)
                        comm.ExecuteNonQuery()
                        devname = ""
                    End If
                    reader.Close()
                End If
            Loop
            sr.Close()
        End If
        procto_addnexthopdet()
    End Sub
    ''This procedure reads the joined records of the tables, bgpdevtbl and bgpiptbl. For each record whose next hop device and 
    ''interface are set (not 'UA'), the ip address and mask of that interface are fetched and stored in the columns, 'next_hopip' 
    ''and 'next_hopmask', of the record. Empty values are replaced by 'UA'.
    Private Sub procto_addnexthopdet()
        Dim comm As OleDbCommand
        Dim refno As Integer
        Dim hname As String
        Dim reader As OleDbDataReader
        Dim reader1 As OleDbDataReader
        Dim strintname As String
        Dim strintip As String
        Dim nexthopip As String
        Dim nexthopmask As String

        comm = New OleDbCommand("SELECT * FROM " & bgpdevtbl & " INNER JOIN " & bgpiptbl & " ON [" & bgpdevtbl & "].[dev_no]=[" & bgpiptbl & "].[ref] ", con)
        reader = comm.ExecuteReader
        Do While reader.Read
            If reader(7) <> "UA" And reader(8) <> "UA" Then
                refno = reader(0)
                hname = reader(4)
                strintname = reader(7)
                strintip = reader(8)
                comm = New OleDbCommand("SELECT [" & bgpiptbl & "].[ip_add],[" & bgpiptbl & "].[mask_add] FROM " & bgpdevtbl & " INNER JOIN " & bgpiptbl & " ON [" & bgpdevtbl & "].[dev_no]=[" & bgpiptbl & "].[ref] where [" & bgpdevtbl & "].[dev_name] = ? and [" & bgpiptbl & "].[int_name] = ? ", con)
                comm.Parameters.AddWithValue("?", strintname)
                comm.Parameters.AddWithValue("?", strintip)
                reader1 = comm.ExecuteReader
                If reader1.HasRows = True Then
                    reader1.Read()
                    nexthopip = reader1(0)
                    nexthopmask = reader1(1)

                    If nexthopip = "" Then
                        nexthopip = "UA"
                    End If
                    If nexthopmask = "" Then
                        nexthopmask = "UA"
                    End If
                    comm = New OleDbCommand("UPDATE " & bgpiptbl & " SET next_hopip  = ?,next_hopmask  = ? WHERE int_name = ? and ref = " & refno, con)
                    comm.Parameters.AddWithValue("?", nexthopip)
                    comm.Parameters.AddWithValue("?", nexthopmask)
                    comm.Parameters.AddWithValue("?", hname)
                    comm.ExecuteNonQuery()
                End If
                reader1.Close()
            End If
        Loop
        reader.Close()
    End Sub


    Private Sub insertdatato_routervartable()
        Dim configvar As String
        Dim comm As OleDbCommand = New OleDbCommand("CREATE TABLE " & rvblestble & " (Config_Variable TEXT)", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("SELECT Config_Variable FROM config_template  ", con)
        Dim reader As OleDbDataReader = comm.ExecuteReader
        ''The loop will read all the records untill the last record.
        While reader.Read()
            configvar = reader(0)
            comm = New OleDbCommand("INSERT INTO " & rvblestble & " (Config_Variable) VALUES (?)", con)
            comm.Parameters.AddWithValue("?", configvar)
            comm.ExecuteNonQuery()
        End While
        reader.Close()
    End Sub

    Private Sub delete_tableentries()
        Dim comm As OleDbCommand = New OleDbCommand("DELETE * from device", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("DELETE * from vlan_info", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("DELETE * from mac_addr", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("DELETE * from port_security", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("DELETE * from int_device", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("DELETE * from int_det", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("DELETE * from eth_iplist", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("DELETE * from sw_riplist", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("delete * from IPV_Info", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("delete * from dhcp_info_tbl", con)
        comm.ExecuteNonQuery()

        comm = New OleDbCommand("delete * from IPV6_OSPF_Info", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("delete * from IPV6_rip_info", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("delete * from IPV6_riprouter_info", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("delete * from IPV6_eigrp_info", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("DROP TABLE " & rvblestble, con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("delete * from stp_info", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("delete * from stp_portinfo", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("delete * from switch_macaddr", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("delete * from redist_tbl", con)
        comm.ExecuteNonQuery()
        comm = New OleDbCommand("delete * from MPLS_prot_det", con)
        comm.ExecuteNonQuery()

    End Sub


    Private Sub assigndeftableto_variables()
        rvblestble = "routervariables"
        rdevtble = "rout_dev"
        riptbl = "route_ip"

        osdevtble = "ospf_dev"
        osiptbl = "ospf_ip"
        eidevtble = "eigrp_dev"
        eiiptbl = "eigrp_ip"
        tbl_nat_dev = "nat_dev"
        tbl_nat_inout = "nat_inout"

        frdevtble = "frame_device"
        friptble = "frame_ip"
        frmaptble = "frame_map"
        bgpdevtbl = "bgp_dev"
        bgpiptbl = "bgp_ip"

    End Sub

    Private Sub cmdnetwdgm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdnetwdgm.Click
        If blnisfrunning = False And gblnconsole = False Then
            Dim objgmn As frmnetworkdgm = New frmnetworkdgm
            objgmn.ShowDialog()
            If gblnnetdgmclose = False Then
                ''Do nothing
            ElseIf gblnnetdgmclose = True Then
                gblnnetdgmclose = False
            End If
        Else
            MsgBox("Please close the opened form", MsgBoxStyle.OkOnly, "GNC")

        End If
    End Sub

#Region "willbemadetogenericcode"

    ''The device chosen here is the one that the forms opened from the tree configure.
    Private Sub cbocomumember_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbocomumember.SelectedIndexChanged
        device = cbocomumember.SelectedItem
    End Sub

    Private Sub butconfigure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butconfigure.Click
        trdevconf.Enabled = True
    End Sub

    ''Opens the dashboard of the device chosen in "Select Device", over the pane below the toolbar.
    Private Sub buthome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buthome.Click
        fetchhostnameforthe_device()
        fetchdeviceindexfromtable()
        Dim objdash As frmdashboardinfo = New frmdashboardinfo
        objdash.Location = TableLayoutPanel3.PointToScreen(Point.Empty)
        objdash.ShowDialog()
    End Sub

    Private Sub trdevconf_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trdevconf.NodeMouseClick
        Dim strtxt As String
        Dim devtype As String = ""
        ''strtxt is assigned the text of the node which is clicked by the user.Leading and trailing white spaces
        ''are removed from the content of the variable, strtxt.
        strtxt = e.Node.Text
        strtxt = Trim(strtxt)

        ''hostname of the device whose configuration is to be manipulated is stored in the 
        ''variable(deviceused) and its index in the variable(dev_used_ind). These values are needed to configure the device.
        fetchhostnameforthe_device()
        fetchdeviceindexfromtable()

        ''To open the form, frmremotevpnconf, for configuring the address pools.
        If strtxt = "Address Pools" Then
            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False
            Dim objaddpool As frmremotevpnconf = New frmremotevpnconf("ap")
            objaddpool.Show()
            ''To open the form, frmremotevpnconf, for configuring the group policy.
        ElseIf strtxt = "Group Policies" Then

            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False
            Dim objgrppol As frmremotevpnconf = New frmremotevpnconf("gp")
            objgrppol.Show()
            ''To open the form, frmremotevpnconf, for configuring the connection profiles.
        ElseIf strtxt = "Connection Profiles" Then

            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False
            Dim objcp As frmremotevpnconf = New frmremotevpnconf("cp")
            objcp.Show()
        ElseIf strtxt = "AnyConnect Connection Profiles" Then

            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False
            Dim objancp As frmremotevpnconf = New frmremotevpnconf("ancp")
            objancp.Show()

        ElseIf strtxt = "AnyConnect Client Profile" Then

            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False
            Dim objanclpro As frmremotevpnconf = New frmremotevpnconf("anyclprof")
            objanclpro.Show()

        ElseIf strtxt = "AAA Server Groups" Then

            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False
            Dim objaaasg As frmremotevpnconf = New frmremotevpnconf("aaasg")
            objaaasg.Show()

        ElseIf strtxt = "Interfaces" Then

            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False
            Dim objintcon As frminterfaceandconnections = New frminterfaceandconnections
            objintcon.Show()

        ElseIf strtxt = "IPSec Connection Profiles" Then

            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False
            Dim objs2scp As frmsitetisiteconnectionprofile = New frmsitetisiteconnectionprofile
            objs2scp.Show()

        End If
    End Sub
    ''This procedure will read the 'HostName' record from the table, rvblestble. The loop will read the columns of the record
    ''and search for the value of the variable (device). When the value is found, it stores the name of the column in the 
    ''variable (deviceused); for the table, routervariables, it also stores the device in the variable (prevdev) and the 
    ''name of the column in the variable (prevdevused).
    Private Sub fetchhostnameforthe_device()
        Dim comm As OleDbCommand = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'HostName'", con)
        Dim reader As OleDbDataReader = comm.ExecuteReader
        reader.Read()

        Dim r As Integer = reader.FieldCount
        ''The variable c is used here as the pointer to the specific field for manipulating on it
        Dim c As Integer
        If rvblestble = "routervariables" Then
            For c = 1 To (r - 1)

                If reader(c) = device Then
                    deviceused = reader.GetName(c)
                    prevdev = device
                    prevdevused = deviceused
                    Exit For
                End If
            Next
        Else
            For c = 2 To r Step 2
                If reader(c) = device Then
                    deviceused = reader.GetName(c)
                    Exit For
                End If
            Next
        End If

        reader.Close()

    End Sub
    'this procedure will select the value of the record from the table, 'device' on condition it meets the condition that value of the
    'column, 'Device_Name', equals the value in the variable(deviceused). Variable( dev_used_ind) equals and has the type of value of the
    'column, 'Device_Index'. Variable(device_cat) equals to the value of the column, 'Device_Category'.
    Private Sub fetchdeviceindexfromtable()
        Dim comm As New OleDbCommand("select * from device where Device_Name = ?", con)
        comm.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim reader As OleDbDataReader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            dev_used_ind = reader(0)
            device_cat = reader(1)
        End If
        reader.Close()
        If dev_used_ind = 3 Then
            prompt = ":"
            prompt1 = device + ":"
        Else
            prompt = ">"
            prompt1 = device + ">"
        End If
    End Sub

#End Region

#End Region

#End Region

End Class
