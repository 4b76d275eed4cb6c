' Builds the text for simulated router and switch show commands by reading per-device settings
' from an OleDb database over the shared connection con, and leaves the result in buffer1. The
' settings tables hold one row per Config_Variable and one column per device, so a value is read
' from the column whose name matches deviceused. Interface details come from joins between a
' device table and an IP table, filtered by device name and interface_type. The running-config
' builder combines fixed text with helpers for passwords, RIP, EIGRP, OSPF and AAA, and each
' section is appended in a set order.
Imports System.Data.OleDb
Partial Module Modcon
    ''' <summary>
    ''' Returns True when the device's cdp_enabled value is "enable" and False when it is "disable".
    ''' Any other value, including no matching row or column, reaches End Function and yields the
    ''' Boolean default, False.
    ''' </summary>
    Private Function check_cdpenabled() As Boolean
        Dim dt As New DataTable
        Dim retval As String = ""
        Dim adapter As New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'cdp_enabled' ", con)
        adapter.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                ' StrComp with CompareMethod.Text ignores case, so a column named "R1" matches
                ' deviceused "r1". Exit For leaves only the column loop, so if several rows come
                ' back, the last one's value is kept.
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    retval = row(col)
                    Exit For
                End If
            Next
        Next
        dt.Rows.Clear()
        If retval = "enable" Then
            Return True
        ElseIf retval = "disable" Then
            Return False
        End If
    End Function
    Private Sub disp_routerhostdet()
        Dim dt As New DataTable
        Dim host_name As String = ""
        Dim str As String
        Dim hostipadd, hostname As String
        hostipadd = ""
        hostname = ""
        dt = New DataTable
        str = ""
        Dim adapter As New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'host_name' ", con)
        adapter.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    hostname = row(col)
                    Exit For
                End If
            Next
        Next
        ' The rows are cleared so that the host_ip Fill into the same table does not sit beside
        ' the host_name rows and get read again. The column schema stays, which is valid because
        ' both queries read the same table.
        dt.Rows.Clear()
        adapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'host_ip' ", con)
        adapter.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    hostipadd = row(col)
                    Exit For
                End If
            Next
        Next
        host_name = "Host Name: " & hostname & vbCrLf & _
                    "Host Address : " & hostipadd
        buffer1 = host_name & vbCrLf
    End Sub
    ''' <summary>
    ''' The output is fixed text and does not depend on the device or the database.
    ''' </summary>
    Private Sub disp_routercompressdet()
        Dim retstring As String = ""
        retstring = "serial0" & vbCrLf & _
                    "Software compression enabled" & vbCrLf & _
                    "Uncompressed bytes xmt/rcv 14181/20567" & vbCrLf & _
                    "1 min avg ratio xmt/rcv 2.675/3.157" & vbCrLf & _
                    "5 min avg ratio xmt/rcv 2.125/2.671" & vbCrLf & _
                    "10 min avg ratio xmt/rcv 2.212/2.915"
        buffer1 = retstring & vbCrLf
    End Sub
    ''' <summary>
    ''' Reads the device's stored startup-config text. If no row or column matches, buffer1 holds
    ''' only a line break.
    ''' </summary>
    Private Sub disp_switch_startupconfig()
        Dim dt As DataTable
        Dim retval As String = ""
        dt = New DataTable
        Dim adapter As New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'startup-config' ", con)
        adapter.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    retval = row(col)
                    Exit For
                End If
            Next
        Next
        buffer1 = retval & vbCrLf
    End Sub
    ''' <summary>
    ''' Uses the same query and column lookup as the switch version, so routers and switches share
    ''' one startup-config row.
    ''' </summary>
    Private Sub disp_router_startupconfig()
        Dim dt As DataTable
        Dim retval As String = ""
        dt = New DataTable
        Dim adapter As New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'startup-config' ", con)
        adapter.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    retval = row(col)
                    Exit For
                End If
            Next
        Next
        buffer1 = retval & vbCrLf
    End Sub
    ''' <summary>
    ''' Builds show-interface output for interface_type on deviceused. If the join finds no row,
    ''' showstr stays empty and buffer1 is only a line break.
    ''' </summary>
    Private Sub disp_routerintdet1()
        Dim showstr As String = ""
        Dim eth_adminstatus As Boolean = False
        Dim i As Integer
        Dim devid As String = ""
        Dim ipadd, maskadd As String
        Dim bandwidth As String
        Dim currcommand As OleDbCommand
        Dim inters As OleDbDataReader
        Dim iname, ipdescription, eth_adminstatus_str, keepalive As String
        Dim sstring() As String = New String() {}
        Dim serialint_name As String = ""
        currcommand = New OleDbCommand("SELECT [" + riptbl + "].[ip],[" + riptbl + "].[mask],[" + riptbl + "].[int_status] from " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? and [" + riptbl + "].[int_name]=?", con)
        ' OleDb binds ? placeholders by position, not by name, so these parameters must be added
        ' in the same order as the placeholders. If() replaces a Nothing device or interface name
        ' with an empty string.
        currcommand.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        currcommand.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        inters = currcommand.ExecuteReader
        If inters.HasRows Then
            inters.Read()
            bandwidth = fetchbandwidthoftheinterface(interface_type)
            ipdescription = fetch_interfacedescription()
            ' "nill" is the stored marker for no description, and it is shown as "Not Set".
            If ipdescription = "nill" Then
                ipdescription = "Not Set"
            End If
            keepalive = fetch_interfacekeepalivedet(interface_type)
            ipadd = inters(0)
            maskadd = inters(1)
            ' For Ethernet interfaces, a stored address of "UA" or "Not Set" is replaced by the
            ' DHCP-assigned address. If DHCP also returns "UA", the address is shown as "Not Set".
            ' Serial interfaces keep whatever address is stored.
            If InStr(UCase(interface_type), "ETHERNET") > 0 Then
                If ipadd = "UA" Or ipadd = "Not Set" Then
                    ipadd = fnd_dhcp_add(interface_type, deviceused)
                    If ipadd = "UA" Then
                        ipadd = "Not Set"
                    End If
                End If
            End If
            If InStr(UCase(interface_type), "ETHERNET") > 0 Then
                If maskadd = "UA" Or maskadd = "Not Set" Then
                    maskadd = fnd_dhcp_maskadd(interface_type, deviceused)
                    If maskadd = "UA" Then
                        maskadd = "Not Set"
                    End If
                End If
            End If
            ' The int_status column is read as a Boolean, and this one flag drives both the
            ' interface status and the line protocol status.
            eth_adminstatus = inters(2)
            serialint_name = fetchencapfor_interface()
            If eth_adminstatus Then
                eth_adminstatus_str = "up"
            Else
                eth_adminstatus_str = "down"
            End If
            ' Only the status, description, address, mask, bandwidth, encapsulation and keepalive
            ' vary. The hardware, MTU, counters and signal lines are fixed text.
            showstr = showstr + vbCrLf + interface_type + " is " + eth_adminstatus_str + vbCrLf + "line protocol is " + eth_adminstatus_str + vbCrLf + "Hardware is PowerQUICC Serial" + vbCrLf + "Description " + ipdescription + vbCrLf + "Internet address is " + ipadd + ", subnet mask is " + maskadd + vbCrLf + "MTU 1500 bytes, BW " + bandwidth + " Kbit, DLY 20001 usec,rely 255/255," + vbCrLf + "txload 1/255, rxload 1/255" + vbCrLf + "Encapsulation " + serialint_name + " , loopback not set" + vbCrLf + "Keepalive " + keepalive + vbCrLf + "Last input never, output never, output hang never" + vbCrLf + "Last clearing of show interface counters 00:16:26" + vbCrLf + "Queueing(strategy) : fifo()" + vbCrLf + "Output queue 0/40, 0 drops; input queue 0/75, 0 drops" + vbCrLf + "5 minute input rate 0 bits/sec, 0 packets/sec" + vbCrLf + "5 minute output rate 0 bits/sec, 0 packets/sec" + vbCrLf + "0 packets input, 0 bytes, 0 no buffer" + vbCrLf + "Received 0 broadcasts, 0 runts, 0 giants, 0 throttles" + vbCrLf + "0 input errors, 0 CRC, 0 frame, 0 overrun, 0 ignored, 0 abort" + vbCrLf + "0 packets output, 0 bytes, 0 underruns" + vbCrLf + "0 output errors, 0 collisions, 13 interface resets" + vbCrLf + "0 output buffer failures, 0 output buffers swapped out" + vbCrLf + "0 carrier(transitions)" + vbCrLf + "DCD=up  DSR=up  DTR=down  RTS=down  CTS=up"
            inters.Close()
        End If
        buffer1 = showstr + vbCrLf
    End Sub
    
    ''' <summary>
    ''' Returns the value at ordinal 11 of the first int_device and int_det row for the current
    ''' device and interface, or "" when no row exists. Because the query uses SELECT *, ordinal 11
    ''' depends on the combined column order of both tables.
    ''' </summary>
    Private Function fetchencapfor_interface() As String
        Dim showstr As String
        Dim currcommand As OleDbCommand
        Dim inters As OleDbDataReader
        Dim sstring() As String = New String() {}
        Dim encapstring As String = ""
        currcommand = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name=?", con)
        currcommand.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        currcommand.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        inters = currcommand.ExecuteReader
        If inters.HasRows Then
            inters.Read()
            encapstring = inters(11)
        End If
        inters.Close()
        Return encapstring
    End Function
    ''' <summary>
    ''' Returns the fourth word of query_rec only when showquery splits on single spaces into
    ''' exactly four words, the third is "interfaces" and the fourth is "serial" or "ethernet". For
    ''' example, showquery "show run interfaces serial" with query_rec "show run interfaces 0/1"
    ''' returns "0/1"; any other case returns "". query_rec must then have at least four words.
    ''' </summary>
    Private Function functo_retportnum(ByVal showquery As String) As String
        Dim products() As String
        Dim portnumstr As String
        Dim showqarr() As String
        portnumstr = ""
        showqarr = Split(showquery, " ")
        If UBound(showqarr) = 3 Then
            If showqarr(2) = "interfaces" And (showqarr(3) = "serial" Or showqarr(3) = "ethernet") Then
                products = Split(query_rec, " ")
                portnumstr = products(3)
            End If
        End If
        Return portnumstr
    End Function
    ''' <summary>
    ''' Assembles show running-config. The sections appear in this order: a fixed header, the
    ''' interface text from functoret_ipintdet, fixed global lines, the console, aux and vty lines,
    ''' then the RIP, EIGRP, OSPF and AAA sections.
    ''' </summary>
    Private Sub disp_routerrunningconfigdet()
        Dim ipadsef As String = ""
        Dim printstr As String = ""
        Dim console_pass, aux_pass, vty_pass As String
        ipadsef = functoret_ipintdet()
        'to be used in show run printing
        printstr = "Building configuration..." & vbCrLf & "Current configuration:" & vbCrLf & "!" & vbCrLf & " Version 12.0" & vbCrLf & "service timestamps debug uptime" & vbCrLf & "service timestamps log uptime" + vbCrLf + "no service password-encryption" & vbCrLf & "!" & vbCrLf & "hostname " & device & "!" & vbCrLf & "ip subnet - zero" & vbCrLf & "!" & vbCrLf & "!" & vbCrLf + ipadsef
        printstr = printstr & vbCrLf & "no ip directed-broadcast" & vbCrLf & "no fair - queue" & vbCrLf & "!" & vbCrLf & "!"
        printstr = printstr & vbCrLf & "ip classless" & vbCrLf & "no ip http server" & vbCrLf & "no scheduler allocate" & vbCrLf & "End"
        console_pass = fetchlineconsolpass()
        aux_pass = fetchauxpass()
        vty_pass = fetchvtypass()
        ' "nill" means no password is stored, so the line is printed without the Password and
        ' login lines.
        If Not console_pass = "nill" Then

            printstr = printstr & vbCrLf & "line cons 0" & vbCrLf & "Password " + console_pass + vbCrLf & "login"
        Else
            printstr = printstr & vbCrLf & "line cons 0"
        End If
        If Not aux_pass = "nill" Then
            printstr = printstr & vbCrLf & "line aux 0" & vbCrLf & "Password " + aux_pass + vbCrLf & "login"
        Else
            printstr = printstr & vbCrLf & "line aux 0"
        End If
        If Not vty_pass = "nill" Then
            printstr = printstr & vbCrLf & "line vty 0 4 " & vbCrLf & "Password " + vty_pass + vbCrLf & "login"
        Else
            printstr = printstr & vbCrLf & "line vty 0 4"
        End If
        ' Each protocol helper returns "" when the protocol is not configured, which leaves only
        ' an empty line for that section.
        printstr = printstr + vbCrLf + functoret_ripprotdet()
        printstr = printstr + vbCrLf + functoret_eigrpprotdet()
        printstr = printstr + vbCrLf + functoret_ospfprotdet()
        printstr = printstr + vbCrLf + functoret_AAAdet()
        buffer1 = printstr + vbCrLf
    End Sub
    ''' <summary>
    ''' Emits AAA commands from the aaaservtbl row for the device number looked up by name. Output
    ''' is produced only when the row exists and column 1, the committed flag, is true; otherwise
    ''' the result is "".
    ''' </summary>
    Private Function functoret_AAAdet() As String
        Dim retstring As String = ""
        Dim rsaaaserv As OleDbCommand
        Dim rsaddservreader As OleDbDataReader
        Dim committed As Boolean
        Dim scpcmdvar, aaalist, aaaauthlist, tacplus, logstr, logpass As String
        Dim permlev As Integer
        Dim routdevid As Integer
        'fetchthe routerdevid from router_dev table
        routdevid = functoret_devnumfrom_routdevtable(deviceused)
        rsaaaserv = New OleDbCommand("select * from aaaservtbl where dev_no=" & routdevid, con)
        rsaddservreader = rsaaaserv.ExecuteReader
        If rsaddservreader.HasRows Then
            rsaddservreader.Read()
            committed = rsaddservreader(1)
            ' DBNull text fields become "" and a DBNull privilege becomes 0, so each optional
            ' command below is skipped when its field is empty.
            aaalist = IIf(IsDBNull(rsaddservreader(2)), "", rsaddservreader(2))
            aaaauthlist = IIf(IsDBNull(rsaddservreader(3)), "", rsaddservreader(3))
            tacplus = IIf(IsDBNull(rsaddservreader(4)), "", rsaddservreader(4))
            scpcmdvar = IIf(IsDBNull(rsaddservreader(5)), "", rsaddservreader(5))
            logstr = IIf(IsDBNull(rsaddservreader(6)), "", rsaddservreader(6))
            logpass = IIf(IsDBNull(rsaddservreader(7)), "", rsaddservreader(7))
            permlev = IIf(IsDBNull(rsaddservreader(8)), 0, rsaddservreader(8))
            If committed Then
                'print aaa new-model
                retstring = "aaa new-model"
                If aaalist <> "" Then
                    retstring = retstring + vbCrLf + "aaa authentication login " + aaalist
                End If
                If aaaauthlist <> "" Then
                    retstring = retstring + vbCrLf + "authorization exec " + aaaauthlist
                End If
                If tacplus <> "" Then
                    retstring = retstring + vbCrLf + "tacacs server " + tacplus + " primary"
                End If
                If logstr <> "" Then
                    ' For example, logstr "admin", permlev 15 and logpass "pw" give "username
                    ' admin privilege 15 password pw".
                    retstring = retstring + vbCrLf + "username " + logstr + " privilege " & permlev & " password " + logpass
                End If
            End If
        Else
            retstring = ""
        End If
        rsaddservreader.Close()
        Return retstring
    End Function
    ''' <summary>
    ''' Emits a "router rip" block followed by one network line for each interface of the device
    ''' whose nw_protocol is 'r'. Returns "" when no such interface exists.
    ''' </summary>
    Private Function functoret_ripprotdet() As String
        Dim ripstr As String = ""
        Dim rip_ipadd As String
        Dim rip_maskadd As String
        Dim rsipaddpresent As OleDbCommand
        Dim rsipaddress As OleDbDataReader
        Dim networkstr As String
        Dim oct() As String
        Dim moct() As String
        Dim networkstrarr(3), netwaddwork As String
        Dim i As Integer
        'check whether rip is enabled in the device
        rsipaddpresent = New OleDbCommand("select nw_protocol from " + riptbl + " inner join " + rdevtble + " ON [" + rdevtble + "].[dev_no]= [" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name]= ? and [" + riptbl + "].[nw_protocol]='r'", con)
        rsipaddpresent.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rsipaddress = rsipaddpresent.ExecuteReader
        'rip is enabled
        If rsipaddress.HasRows Then
            rsipaddress.Read()
            ripstr = "router rip" + vbCrLf
            'fetch the rip enabled ip address from the int_det table
            rsipaddpresent = New OleDbCommand("SELECT [" + riptbl + "].[ip],[" + riptbl + "].[mask] from " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? and [" + riptbl + "].[nw_protocol] = 'r' ", con)
            rsipaddpresent.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            rsipaddress = rsipaddpresent.ExecuteReader
            Do While rsipaddress.Read
                rip_ipadd = rsipaddress(0)
                rip_maskadd = rsipaddress(1)
                'to convert the ip address field to a byte array
                oct = Split(rip_ipadd, ".")
                moct = Split(rip_maskadd, ".")
                ' Only values that split into exactly four dotted parts, for both the address and
                ' the mask, produce a network line; any other value is skipped.
                If UBound(oct) = 3 And UBound(moct) = 3 Then
                    For i = 0 To UBound(oct)
                        networkstrarr(i) = oct(i) And moct(i)
                    Next
                    netwaddwork = networkstrarr(0) + "." + networkstrarr(1) + "." + networkstrarr(2) + "." + networkstrarr(3)
                    ' Every qualifying interface adds its own line, so two interfaces on the same
                    ' subnet produce the same network line twice.
                    ripstr = ripstr + "network " + netwaddwork + vbCrLf
                End If
            Loop
            rsipaddress.Close()
        End If
        Return ripstr
    End Function
    ''' <summary>
    ''' Emits a "router eigrp &lt;AS&gt;" block with one network line for each EIGRP interface ('e')
    ''' of the device, using the same octet masking as the RIP section. Returns "" when none exist.
    ''' </summary>
    Private Function functoret_eigrpprotdet() As String
        Dim rsipaddress As OleDbDataReader
        Dim rsipaddpresent, rssequery As OleDbCommand
        Dim routdevid As Integer
        Dim asnumint As Integer
        Dim eigrp_ipadd As String
        Dim eigrp_maskadd As String
        Dim networkstr As String
        Dim ripstr As String = ""
        Dim oct() As String
        Dim moct() As String
        Dim networkstrarr(3), netwaddwork As String
        Dim i As Integer
        'fetch the device id from the router_dev table
        rssequery = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        rssequery.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rsipaddress = rssequery.ExecuteReader
        If rsipaddress.HasRows Then
            rsipaddress.Read()
            routdevid = rsipaddress(0)
        End If
        rsipaddress.Close()
        rsipaddpresent = New OleDbCommand("select nw_protocol from " & eiiptbl & " inner join " & eidevtble & " ON [" & eidevtble & "].[dev_no]= [" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name]= ? and [" & eiiptbl & "].[nw_protocol]='e'", con)
        rsipaddpresent.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rsipaddress = rsipaddpresent.ExecuteReader
        'eigrp is enabled
        If rsipaddress.HasRows Then
            rsipaddress.Read()
            'fetch the assystem number
            asnumint = functoret_eiasnum(routdevid)
            ' With an AS number of 100 the block starts with "router eigrp 100".
            ripstr = "router eigrp " & asnumint & vbCrLf
            'fetch the eigrp enabled ip addresses
            rsipaddpresent = New OleDbCommand("SELECT [" + eiiptbl + "].[ip],[" + eiiptbl + "].[mask] from " + eidevtble + " INNER JOIN " + eiiptbl + " ON [" + eidevtble + "].[dev_no]=[" + eiiptbl + "].[ref] where [" + eidevtble + "].[dev_name] = ? and [" + eiiptbl + "].[nw_protocol] = 'e' ", con)
            rsipaddpresent.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            rsipaddress = rsipaddpresent.ExecuteReader
            Do While rsipaddress.Read
                eigrp_ipadd = rsipaddress(0)
                eigrp_maskadd = rsipaddress(1)
                'to convert the ip address field to a byte array
                oct = Split(eigrp_ipadd, ".")
                moct = Split(eigrp_maskadd, ".")
                If UBound(oct) = 3 And UBound(moct) = 3 Then
                    For i = 0 To UBound(oct)
                        networkstrarr(i) = oct(i) And moct(i)
                    Next
                    netwaddwork = networkstrarr(0) + "." + networkstrarr(1) + "." + networkstrarr(2) + "." + networkstrarr(3)
                    ripstr = ripstr + "network " + netwaddwork + vbCrLf
                End If
            Loop
            rsipaddress.Close()
        End If
        Return ripstr
    End Function
    ''' <summary>
    ''' Returns column 1 of the eigrp_asnum row for the given device number, or the Integer default
    ''' 0 when there is no row.
    ''' </summary>
    Private Function functoret_eiasnum(ByVal rsdevid As Integer) As Integer
        Dim rsalgoraccess As OleDbCommand
        rsalgoraccess = New OleDbCommand("select * from eigrp_asnum where dev_no=" & rsdevid, con)
        Dim rsalgoreader As OleDbDataReader
        rsalgoreader = rsalgoraccess.ExecuteReader
        Dim outputrecord As Integer
        If rsalgoreader.HasRows Then
            rsalgoreader.Read()
            outputrecord = rsalgoreader(1)
        End If
        rsalgoreader.Close()
        Return outputrecord
    End Function
End Module
