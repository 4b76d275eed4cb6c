' Produces the console text shown for commands run on a simulated PC (address release and renew,
' ARP table, active connections) by reading and updating tables over the shared OleDb connection
' `con`, and loads a lab file into that database. Every query is scoped to the module-level
' `deviceused` name. Table names come from module-level variables such as `riptbl`, `rdevtble` and
' `rvblestble`, which `assigndeftableto_variables` sets during `procto_loadlab`. `procto_loadlab`
' therefore has to run before the display functions. Release and renew are linked: release deletes
' the PC's `pcipv4prop` row, so renew finds nothing to show until that row is written again.
Imports System.Data.OleDb
Imports System.IO
Partial Module Modcon

    ''' <summary>
    ''' Calls update_pcipv4table before building the text, so the stored address is cleared even
    ''' though the returned text is fixed. A platform other than "Wireless PC" or "PC" leaves the
    ''' adapter header line empty and changes no table.
    ''' </summary>
    Public Function proctodisp_ipconfigrelease() As String
        Dim strmesg As String
        Dim devpltform As String
        Dim int_type As String
        strmesg = ""
        int_type = ""
        devpltform = fetchdevplatform(deviceused)
        update_pcipv4table()
        If devpltform = "Wireless PC" Then
            int_type = "Wireless adapter Wireless Network Connection:"
        ElseIf devpltform = "PC" Then
            int_type = "Ethernet adapter Local Area Connection:"
        End If
        strmesg = "No operation can be performed on Local Area Connection while it has its media disconnected." & vbNewLine & vbNewLine & int_type & vbNewLine & Space(8) & "Connection-specific DNS Suffix  . :" & vbNewLine & Space(8) & "IP Address. . . . . . . . . . . . : 0.0.0.0" & vbNewLine & Space(8) & "Subnet Mask . . . . . . . . . . . : 0.0.0.0" & vbNewLine & Space(8) & "Default Gateway . . . . . . . . . :"
        Return strmesg
    End Function

    ''' <summary>
    ''' Marks the PC's single interface as unassigned and forgets its IPv4 properties. The interface
    ''' row is chosen by the device number from fetchdeviceid plus a name fixed by platform:
    ''' Wireless0 or Ethernet0. The "UA" marker written here is what proctodisp_pcarpdet tests to
    ''' leave an interface out of its listing.
    ''' </summary>
    Private Sub update_pcipv4table()
        Dim sql_cmd As System.Data.OleDb.OleDbCommand
        Dim dev_pltform As String
        Dim int_name As String
        Dim ind As Integer
        dev_pltform = fetchdevplatform(deviceused)
        ind = fetchdeviceid()
        If dev_pltform = "Wireless PC" Then
            int_name = "Wireless0"
            sql_cmd = New System.Data.OleDb.OleDbCommand("update " & riptbl & " set ip='UA' , mask='UA' where ref=" & ind & " and int_name='" & int_name & "'", con)
            sql_cmd.ExecuteNonQuery()
            ' After this delete, proctodisp_ipconfigrenew finds no row for the host and returns an
            ' empty string.
            sql_cmd = New System.Data.OleDb.OleDbCommand("delete * from pcipv4prop where hostname=? and interfacetype=?", con)
            ' A Nothing device name is sent as an empty string, so the parameter always carries a
            ' value.
            sql_cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            sql_cmd.Parameters.AddWithValue("?", int_name)
            sql_cmd.ExecuteNonQuery()
        ElseIf dev_pltform = "PC" Then
            int_name = "Ethernet0"
            sql_cmd = New System.Data.OleDb.OleDbCommand("update " & riptbl & " set ip='UA' , mask='UA' where ref=" & ind & " and int_name='" & int_name & "'", con)
            sql_cmd.ExecuteNonQuery()
            sql_cmd = New System.Data.OleDb.OleDbCommand("delete * from pcipv4prop where hostname=? and interfacetype=?", con)
            sql_cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            sql_cmd.Parameters.AddWithValue("?", int_name)
            sql_cmd.ExecuteNonQuery()
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string when the host has no pcipv4prop row. Only the first matching row is
    ''' read, whatever its interface type, so a PC with several rows shows just one. The platform
    ''' check only chooses the adapter header line.
    ''' </summary>
    Public Function proctodisp_ipconfigrenew() As String
        Dim strmesg As String
        Dim devpltform As String
        Dim int_type As String
        Dim sql_cmd As System.Data.OleDb.OleDbCommand
        Dim sql_reader As System.Data.OleDb.OleDbDataReader
        Dim ipaddr As String
        Dim dfgw As String
        Dim snetmask As String
        int_type = ""
        strmesg = ""
        devpltform = fetchdevplatform(deviceused)
        If devpltform = "Wireless PC" Then
            int_type = "Wireless adapter Wireless Network Connection:"
        ElseIf devpltform = "PC" Then
            int_type = "Ethernet adapter Local Area Connection:"
        End If
        sql_cmd = New System.Data.OleDb.OleDbCommand("select * from pcipv4prop where hostname=?", con)
        sql_cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        sql_reader = sql_cmd.ExecuteReader()
        If sql_reader.HasRows Then
            sql_reader.Read()
            ' Columns are read by position: 2 is the address, 3 the mask, 4 the gateway.
            ipaddr = sql_reader(2)
            snetmask = sql_reader(3)
            dfgw = sql_reader(4)
            strmesg = "Windows IP Configuration" & vbNewLine & int_type & vbNewLine & Space(8) & "IP Address. . . . . . . . . . . . : " + ipaddr + vbNewLine & Space(8) & "Subnet Mask . . . . . . . . . . . : " + snetmask + vbNewLine & Space(8) & "Default Gateway . . . . . . . . . : " + dfgw
        End If
        sql_reader.Close()
        Return strmesg
    End Function

    ''' <summary>
    ''' Builds the ARP listing in two passes. The first pass writes the header from the current
    ''' device's first interface row, but only when that address is not "UA". The second pass adds
    ''' one line per other device in the `device` table. Entries are still appended when the header
    ''' was skipped.
    ''' </summary>
    Public Function proctodisp_pcarpdet() As String
        Dim sql_cmd As System.Data.OleDb.OleDbCommand
        Dim ipaddr As String
        Dim dev_name As String
        Dim strmesg As String
        Dim int_type As String
        Dim sql_reader1 As System.Data.OleDb.OleDbDataReader
        Dim sql_reader3 As System.Data.OleDb.OleDbDataReader
        Dim vipaddr As String
        Dim vmacaddr As String
        strmesg = ""
        ' The join maps a device name to its interface rows through dev_no = ref; only the first
        ' returned row is used.
        sql_cmd = New System.Data.OleDb.OleDbCommand("SELECT [" & riptbl & "].[ip],[" & riptbl & "].[mask],[" & riptbl & "].[mac_addr] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ?", con)
        sql_cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        sql_reader1 = sql_cmd.ExecuteReader()
        If sql_reader1.HasRows Then
            sql_reader1.Read()
            ipaddr = sql_reader1(0)
            If ipaddr <> "UA" Then
                strmesg = vbNewLine & "Interface: " & ipaddr & " --- 0xb" & vbNewLine & "Internet Address  Physical Address  Type"
            End If
        End If
        sql_reader1.Close()
        ' In the `device` table, column 1 is compared against device types and column 2 against
        ' device names.
        sql_cmd = New System.Data.OleDb.OleDbCommand("select * from device", con)
        sql_reader1 = sql_cmd.ExecuteReader()
        Do While sql_reader1.Read()
            int_type = sql_reader1(1)
            dev_name = sql_reader1(2)
            If dev_name <> deviceused Then
                ' Access points and the two listed switch models are left out, so only other hosts
                ' and routers appear in the table.
                If int_type <> "AccessPoint" And int_type <> "2970G-24T" And int_type <> "2950" Then
                    sql_cmd = New System.Data.OleDb.OleDbCommand("SELECT [" & riptbl & "].[ip],[" & riptbl & "].[mask],[" & riptbl & "].[mac_addr] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
                    sql_cmd.Parameters.AddWithValue("?", dev_name)
                    sql_reader3 = sql_cmd.ExecuteReader()
                    If sql_reader3.HasRows Then
                        sql_reader3.Read()
                        vipaddr = sql_reader3(0)
                        vmacaddr = sql_reader3(2)
                        If vipaddr <> "UA" Then
                            strmesg = strmesg + vbNewLine + vipaddr & Space(18 - Len(vipaddr)) + vmacaddr + Space(4) + "dynamic"
                        End If
                    End If
                    sql_reader3.Close()
                End If
            End If
        Loop
        sql_reader1.Close()
        Return strmesg
    End Function

    ''' <summary>
    ''' Lists at most three TCP connections, one for each of the config variables telneted_host1 to
    ''' telneted_host3. A variable counts only when its value for the current device is neither
    ''' "nill" nor empty. Each row pairs the device's own address and a random port with the remote
    ''' host's address and another random port. Both addresses are padded to 22 characters.
    ''' </summary>
    Public Function proctodisp_netstatdet() As String

        Dim sql_cmd As System.Data.OleDb.OleDbCommand
        Dim ind As Integer
        Dim strmesg As String
        strmesg = ""
        Dim sql_creader As System.Data.OleDb.OleDbDataReader
        Dim locport As Integer
        Dim remport As Integer
        Dim ipaddr As String
        Dim vthost1 As String
        Dim vthost2 As String
        Dim vthost3 As String
        Dim dummyvar1 As String
        dummyvar1 = "telneted_host1"
        vthost1 = telnethostdet(dummyvar1)
        dummyvar1 = "telneted_host2"
        vthost2 = telnethostdet(dummyvar1)

        dummyvar1 = "telneted_host3"
        vthost3 = telnethostdet(dummyvar1)
        ind = fetchdeviceid()
        sql_cmd = New System.Data.OleDb.OleDbCommand("select * from " & riptbl & " where ref=" & ind, con)
        sql_creader = sql_cmd.ExecuteReader()
        If sql_creader.HasRows Then
            sql_creader.Read()
            ' Column 3 of the first interface row is taken as the local address.
            ' retipaddofthedevice reads the same column for remote hosts. With no row, the local
            ' address is just ":" plus the port.
            strmesg = sql_creader(3)
        End If
        sql_creader.Close()
        ' One local port is chosen and reused on every connection row.
        locport = generate_randomnumber()
        strmesg = strmesg & ":" & locport
        Dim sumvar2 As String
        sumvar2 = "Active Connections" & vbNewLine & "Proto  Local Address         Foreign Address       State" & vbNewLine
        If vthost1 <> "nill" And vthost1 <> "" Then
            remport = generate_randomnumber()
            ' The host name must exist in the device table; column 0 of its first row is taken as
            ' the device number.
            sql_cmd = New System.Data.OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            sql_cmd.Parameters.AddWithValue("?", vthost1)
            sql_creader = sql_cmd.ExecuteReader()
            sql_creader.Read()
            ind = CInt(sql_creader(0))
            sql_creader.Close()
            dummyvar1 = retipaddofthedevice(ind)
            dummyvar1 = dummyvar1 & ":" & remport
            sumvar2 = sumvar2 + "TCP    " + strmesg + Space(22 - Len(strmesg)) + dummyvar1 + Space(22 - Len(dummyvar1)) & "Established" & vbNewLine
        End If

        If vthost2 <> "nill" And vthost2 <> "" Then
            remport = generate_randomnumber()
            sql_cmd = New System.Data.OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            sql_cmd.Parameters.AddWithValue("?", vthost2)
            sql_creader = sql_cmd.ExecuteReader()
            sql_creader.Read()
            ind = CInt(sql_creader(0))
            sql_creader.Close()
            dummyvar1 = retipaddofthedevice(ind)
            dummyvar1 = dummyvar1 & ":" & remport
            sumvar2 = sumvar2 + "TCP    " + strmesg + Space(22 - Len(strmesg)) + dummyvar1 + Space(22 - Len(dummyvar1)) & "Established" & vbNewLine
        End If

        If vthost3 <> "nill" And vthost3 <> "" Then
            remport = generate_randomnumber()
            sql_cmd = New System.Data.OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            sql_cmd.Parameters.AddWithValue("?", vthost3)
            sql_creader = sql_cmd.ExecuteReader()
            sql_creader.Read()
            ind = CInt(sql_creader(0))
            sql_creader.Close()
            dummyvar1 = retipaddofthedevice(ind)
            dummyvar1 = dummyvar1 & ":" & remport
            sumvar2 = sumvar2 + "TCP    " + strmesg + Space(22 - Len(strmesg)) + dummyvar1 + Space(22 - Len(dummyvar1)) & "Established" & vbNewLine
        End If
        Return sumvar2
    End Function

    ''' <summary>
    ''' Returns a whole number from 1000 to 5000 inclusive. Rnd gives a value in [0, 1), which is
    ''' multiplied by 4001 and offset by 1000; Int then floors it. For example, Rnd = 0.5 gives
    ''' 3000.5, which floors to 3000. Randomize reseeds from the system timer on every call.
    ''' </summary>
    Private Function generate_randomnumber() As Integer
        Dim lowerbound As Integer
        Dim higherbound As Integer
        Dim randvar As Integer
        Randomize()
        lowerbound = 1000
        higherbound = 5000
        randvar = CInt(Int(((higherbound - lowerbound + 1) * Rnd()) + lowerbound))
        Return randvar
    End Function

    ''' <summary>
    ''' Returns column 3 of the first interface row whose ref equals dev_num, or an empty string
    ''' when the device has no rows.
    ''' </summary>
    Private Function retipaddofthedevice(ByVal dev_num As Integer) As String
        Dim sql_cmd As System.Data.OleDb.OleDbCommand
        Dim sql_creader As System.Data.OleDb.OleDbDataReader
        Dim ipaddr As String
        ipaddr = ""
        sql_cmd = New System.Data.OleDb.OleDbCommand("SELECT * from " & riptbl & " where ref = " & dev_num, con)
        sql_creader = sql_cmd.ExecuteReader()
        If sql_creader.HasRows Then
            sql_creader.Read()
            ipaddr = sql_creader(3)
        End If
        sql_creader.Close()
        Return ipaddr
    End Function

    ''' <summary>
    ''' Looks up the routervariables row whose Config_Variable equals thostname. It returns the
    ''' value in the column whose name matches `deviceused`, ignoring case. The result is an empty
    ''' string when no row or no column matches. With several matching rows, the last one wins,
    ''' because Exit For leaves only the column loop.
    ''' </summary>
    Private Function telnethostdet(ByVal thostname As String) As String
        Dim sql_adpr As OleDbDataAdapter
        Dim sql_ds As New DataTable
        Dim strvar As String
        strvar = ""
        sql_adpr = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ?", con)
        sql_adpr.SelectCommand.Parameters.AddWithValue("?", If(thostname, ""))
        sql_adpr.Fill(sql_ds)
        For Each dr As DataRow In sql_ds.Rows
            For Each dc As DataColumn In sql_ds.Columns
                If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                    strvar = dr(dc).ToString
                    Exit For
                End If
            Next
        Next
        ' The table is local and dropped after return, so clearing it only frees the rows early.
        sql_ds.Rows.Clear()
        Return strvar
    End Function

    ''' <summary>
    ''' Loads a lab while no other form is running. gblnopenexp and expfilepath are set before the
    ''' path is checked, so they change even when the load then fails. On an empty path or a missing
    ''' file, a failure box is shown and nothing else changes. The success box appears only after
    ''' every loading step has returned.
    ''' </summary>
    Public Sub procto_loadlab(ByVal lab_path As String)
        Dim strmesg As String
        If blnisfrunning = False Then
            strmesg = ""
            gblnopenexp = False
            expfilepath = ""
            expfilepath = lab_path
            If lab_path <> "" Then
                strmesg = functoret_labpathext(lab_path)
                ' lab_path is joined to gstrpath by plain concatenation, so any separator must
                ' already be in one of the two parts.
                lab_path = gstrpath & lab_path
                If IO.File.Exists(lab_path) Then
                    current_configfile = lab_path
                    ' Must come first: delete_tableentries drops, and insertdatato_routervartable
                    ' recreates, the table named in rvblestble.
                    assigndeftableto_variables()
                    ' The drop at the end of delete_tableentries has to happen before
                    ' insertdatato_routervartable, because CREATE TABLE fails if the table still
                    ' exists.
                    delete_tableentries()
                    ' Both arrays are reset to a single element, discarding entries from the
                    ' previous lab.
                    ReDim ipaddarr(0)
                    ReDim redist_prot(0)
                    insertdatato_routervartable()
                    delcolumn()
                    openfile(lab_path)
                    fetch_netdesfromfile(lab_path)
                    subint_fromfile(lab_path)
                    spanningtreeswmacaddr_fromfile(lab_path)
                    devcoordinates_fromfile(lab_path)
                    devconntype_fromfile(lab_path)
                    bgptableinfo_fromfile(lab_path)
                    fetch_netdgmpathfromlabpath(lab_path)
                    fetchthedevusedandind()
                    updateintstatefor_pc()
                    populate_arptable()
                    rempcswitchfrom_inttbl()
                    fetchdatafrom_ethiplisttable()
                    add_sw_riplist()
                    ' These four module-level values are reset only on a successful load.
                    outputdisp = False
                    buffer1 = ""
                    response = "nill"
                    moredisp = False
                Else
                    MsgBox("Not able to find the Lab Path", MsgBoxStyle.Critical, "Load Lab Failure")
                    Exit Sub
                End If
            Else
                MsgBox("Not able to find the Lab Path", MsgBoxStyle.Critical, "Load Lab Failure")
                Exit Sub
            End If
            MsgBox("Lab has been Successfully loaded into the Simulator", MsgBoxStyle.OkOnly, "Load Lab Success")
        Else
            MsgBox("Please close the opened form before loading the lab", MsgBoxStyle.OkOnly, "CYDEVEX")
        End If


    End Sub

    ''' <summary>
    ''' Empties each fixed lab table with DELETE, which keeps the table definitions. It then drops
    ''' the routervariables table outright, which expects that table to exist; procto_loadlab
    ''' recreates it right afterwards.
    ''' </summary>
    Private Sub delete_tableentries()
        Dim sql_cmd As System.Data.OleDb.OleDbCommand
        sql_cmd = New System.Data.OleDb.OleDbCommand("DELETE * from device", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("DELETE * from vlan_info", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("DELETE * from mac_addr", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("DELETE * from port_security", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("DELETE * from int_device", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("DELETE * from int_det", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("DELETE * from eth_iplist", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("DELETE * from sw_riplist", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("delete * from IPV_Info", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("delete * from dhcp_info_tbl", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("delete * from IPV6_OSPF_Info", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("delete * from IPV6_rip_info", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("delete * from IPV6_riprouter_info", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("delete * from IPV6_eigrp_info", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("delete * from stp_info", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("delete * from stp_portinfo", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("delete * from switch_macaddr", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("delete * from redist_tbl", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("delete * from MPLS_prot_det", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("DROP TABLE " + rvblestble, con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Returns up to three characters after the last dot anywhere in the path, or an empty string
    ''' when there is none. For example, "lab1.net" gives "net" and "a.xml2" gives "xml". A dot in a
    ''' folder name also counts: "c:\v1.2\lab" gives "2\l".
    ''' </summary>
    Private Function functoret_labpathext(ByVal lbpath As String) As String
        Dim strvar As String
        Dim ext_pos As Integer
        strvar = ""
        ext_pos = InStrRev(lbpath, ".", , vbBinaryCompare)
        If ext_pos > 0 Then
            strvar = Mid(lbpath, ext_pos + 1, 3)
        End If
        Return strvar
    End Function

    ''' <summary>
    ''' Reads load_labs1.txt under gstrpath as trimmed key=value lines, comparing keys and names
    ''' exactly. A labname line equal to lab_name sets the flag, and the next labpath line returns
    ''' its value. The flag is never cleared, so later non-matching labname lines do not stop the
    ''' search. A blank line shows a message and returns "". A missing file or no match also returns
    ''' "".
    ''' </summary>
    Private Function functoret_labpath() As String
        Dim blncheck As Boolean
        Dim inpath As String
        Dim LInEnv As Integer
        Dim strvar As String
        Dim strvararr() As String
        Dim tmpvarstr As String
        Dim filenm As String
        Dim labnm As String
        Dim rstring As String

        rstring = ""
        blncheck = False
        inpath = gstrpath & "\load_labs1.txt"
        LInEnv = 0
        strvar = ""
        tmpvarstr = ""
        labnm = ""

        If (IO.File.Exists(inpath)) Then
            Dim fileReader As System.IO.FileStream
            fileReader = New System.IO.FileStream(inpath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim streamrd As System.IO.StreamReader
            streamrd = New System.IO.StreamReader(fileReader)
            While streamrd.Peek <> -1
                filenm = streamrd.ReadLine()
                filenm = Trim(filenm)
                If filenm = "" Then
                    MsgBox("This version doesn't support this lab", MsgBoxStyle.OkOnly, "CYDEVEX")
                    ' Closing the StreamReader also closes the FileStream it wraps.
                    streamrd.Close()
                    Return filenm
                End If
                strvararr = Split(filenm, "=", , CompareMethod.Binary)
                strvararr(0) = Trim(strvararr(0))
                If strvararr(0) = "labname" Then
                    labnm = Trim(strvararr(1))
                    If labnm = lab_name Then
                        blncheck = True
                    End If
                ElseIf strvararr(0) = "labpath" Then
                    If blncheck = True Then
                        rstring = Trim(strvararr(1))
                        Exit While
                    End If
                End If
            End While
            streamrd.Close()
        End If
        Return rstring
    End Function

    ''' <summary>
    ''' Sets the fixed table names that every query in the module builds its SQL from.
    ''' </summary>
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

    ''' <summary>
    ''' Recreates routervariables with a single text column, Config_Variable. It copies every
    ''' Config_Variable row from config_template into the new table, one parameterised INSERT per
    ''' row, while the reader stays open.
    ''' </summary>
    Private Sub insertdatato_routervartable()
        Dim sql_cmd As System.Data.OleDb.OleDbCommand
        Dim comval As String
        sql_cmd = New System.Data.OleDb.OleDbCommand("CREATE TABLE " + rvblestble + " (Config_Variable TEXT)", con)
        sql_cmd.ExecuteNonQuery()
        sql_cmd = New System.Data.OleDb.OleDbCommand("SELECT Config_Variable FROM config_template  ", con)
        Dim sql_creader As System.Data.OleDb.OleDbDataReader
        sql_creader = sql_cmd.ExecuteReader()
        Do While sql_creader.Read()
            comval = sql_creader(0)
            sql_cmd = New System.Data.OleDb.OleDbCommand("INSERT INTO " + rvblestble + " (Config_Variable) VALUES (?)", con)
            sql_cmd.Parameters.AddWithValue("?", comval)
            sql_cmd.ExecuteNonQuery()
        Loop
        sql_creader.Close()
    End Sub

End Module
