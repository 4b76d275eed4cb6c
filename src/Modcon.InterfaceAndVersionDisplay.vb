' Builds the text for simulated show commands (interface details, banner, command history, flash,
' controller, version) and assembles a running configuration that is saved as the startup-config.
' Data comes through the OleDb connection con, with table names held in riptbl, rdevtble and
' rvblestble and the current device in deviceused. Lookups on rvblestble share one pattern: read
' the row whose Config_Variable matches a key, then take the cell in the column whose name equals
' deviceused, ignoring case, so each device keeps its settings in its own column. The display
' routines put their result in the module-level buffer1, and most replace it;
' proctodisp_historycomand appends to it instead.
Imports System.Data.OleDb

Partial Module Modcon

    ''' <summary>
    ''' Joins the device table to the interface table for deviceused and builds one show-interface
    ''' block per row. Only the name, status, address, mask, bandwidth and keepalive vary; the
    ''' hardware line, MTU and every counter are the same fixed text for every interface type. With
    ''' no rows, buffer1 ends up holding only a line break.
    ''' </summary>
    Private Sub disp_routerintdet()
        Dim cmd As OleDbCommand
        Dim cmd1 As OleDbDataReader
        Dim strtmpintname, strtmpipadd, strtmpsubnmask, strtmpbandw, strtmpkeepalive As String
        Dim blnstatus As Boolean
        Dim strbuf, strintstatus As String
        strbuf = ""
        blnstatus = False
        strintstatus = ""

        cmd = New OleDbCommand("SELECT [" & riptbl & "].[int_name],[" & riptbl & "].[ip],[" & riptbl & "].[mask],[" & riptbl & "].[int_status] from " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ?", con)
        ' If() turns a Nothing device name into an empty string before it is bound to the
        ' parameter.
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))

        cmd1 = cmd.ExecuteReader()
        Do While cmd1.Read
            ' Bandwidth and keepalive come from separate queries on int_device and int_det keyed
            ' by the interface name, not from the riptbl row being read.
            strtmpbandw = fetchbandwidthoftheinterface(cmd1(0))
            strtmpkeepalive = fetch_interfacekeepalivedet(cmd1(0))
            strtmpintname = cmd1(0)
            strtmpipadd = cmd1(1)
            strtmpsubnmask = cmd1(2)
            ' Only interfaces whose name contains ETHERNET, in any case, fall back to the DHCP
            ' lookup when the stored address is the placeholder "UA" or "Not Set". For example,
            ' Ethernet0 stored as "UA" with fnd_dhcp_add also returning "UA" is shown as "Not
            ' Set". Other interfaces show their stored value unchanged, "UA" included.
            If InStr(UCase(strtmpintname), "ETHERNET") > 0 Then
                If strtmpipadd = "UA" Or strtmpipadd = "Not Set" Then
                    strtmpipadd = fnd_dhcp_add(strtmpintname, deviceused)
                    If strtmpipadd = "UA" Then strtmpipadd = "Not Set"
                End If
            End If
            ' The mask follows the same rule as the address, using its own DHCP mask lookup.
            If InStr(UCase(strtmpintname), "ETHERNET") > 0 Then
                If strtmpsubnmask = "UA" Or strtmpsubnmask = "Not Set" Then
                    strtmpsubnmask = fnd_dhcp_maskadd(strtmpintname, deviceused)
                    If strtmpsubnmask = "UA" Then strtmpsubnmask = "Not Set"
                End If
            End If
            ' int_status is read as a Boolean, and the same up or down word is printed for both
            ' the interface and the line protocol.
            blnstatus = cmd1(3)
            If blnstatus = True Then
                strintstatus = "up"
            Else
                strintstatus = "down"
            End If
            ' Each block begins with a line break, so consecutive interfaces are separated and the
            ' whole text starts on a new line.
            strbuf = strbuf & vbCrLf & cmd1(0) & " is " & strintstatus & " , line protocol is " & strintstatus & vbCrLf & " Hardware is MCI Ethernet, address is 0000.0c00.750c (bia 0000.0c00.750c)" & vbCrLf & " Internet address is " & strtmpipadd & ", subnet mask is " & strtmpsubnmask & vbCrLf & " MTU 1500 bytes, BW " & strtmpbandw & " Kbit, DLY 100000 usec, rely 255/255, load 1/255" & vbCrLf & " Encapsulation ARPA, loopback not set, keepalive " & strtmpkeepalive & vbCrLf & " ARP type: ARPA, ARP Timeout 4:00:00" & vbCrLf & " Last input 0:00:00, output 0:00:00, output hang never" & vbCrLf & " Last clearing of show interface counters 0:00:00" & vbCrLf & " Output queue 0/40, 0 drops; input queue 0/75, 0 drops" & vbCrLf & " Five minute input rate 0 bits/sec, 0 packets/sec" & vbCrLf & "Five minute output rate 2000 bits/sec, 4 packets/sec" & vbCrLf & " 1127576 packets input, 447251251 bytes, 0 no buffer" & vbCrLf & "Received 354125 broadcasts, 0 runts, 0 giants, 57186* throttles" & " 0 input errors, 0 CRC, 0 frame, 0 overrun, 0 ignored, 0 abort" & vbCrLf & "5332142 packets output, 496316039 bytes, 0 underruns" & vbCrLf & "0 output errors, 432 collisions, 0 interface resets, 0 restarts"
        Loop
        cmd1.Close()
        buffer1 = strbuf & vbCrLf
    End Sub
    ''' <summary>
    ''' The type is the name minus its last character, so "Serial0" gives "Serial" and "Ethernet1"
    ''' gives "Ethernet". "Serial10" gives "Serial1", which matches no default. An empty name makes
    ''' the length -1, and Left throws an exception for that.
    ''' </summary>
    Private Function fetchbandwidthoftheinterface(strtmpintname As String) As String
        Dim strbandw As String
        Dim cmd1 As OleDbCommand
        Dim cmd2 As OleDbDataReader
        Dim strinttype As String
        strbandw = ""
        strinttype = Left(strtmpintname, (Len(strtmpintname) - 1))

        cmd1 = New OleDbCommand("SELECT int_det.bandwidth FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
        cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd1.Parameters.AddWithValue("@int_name", If(strtmpintname, ""))
        cmd2 = cmd1.ExecuteReader()
        ' Only the first matching row is used. With no row the result stays empty, and no default
        ' is applied.
        If cmd2.HasRows = True Then
            cmd2.Read()
            strbandw = cmd2(0)
        End If
        cmd2.Close()
        ' A default is substituted only for the literal "Not Set": "1544" for serial and "1000"
        ' for Ethernet. Any other type keeps "Not Set".
        If strbandw = "Not Set" Then
            If UCase(strinttype) = "SERIAL" Then
                strbandw = "1544"
            ElseIf UCase(strinttype) = "ETHERNET" Then
                strbandw = "1000"
            End If
        End If
        fetchbandwidthoftheinterface = strbandw
    End Function
    ''' <summary>
    ''' Looks up the key "&lt;name&gt;_line", for example "Serial0_line", and returns the deviceused
    ''' column of the first matching row. It returns an empty string when there is no such row or no
    ''' such column.
    ''' </summary>
    Private Function fetch_interfacelinedet(ByVal strtmpintname As String) As String
        fetch_interfacelinedet = ""
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        dt = New DataTable()
        strtmpintname &= "_line"
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ?", con)
        da.SelectCommand.Parameters.AddWithValue("@Config_Variable", strtmpintname)
        da.Fill(dt)
        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                    fetch_interfacelinedet = dr(dc)
                    ' This Exit For leaves only the column loop; the Exit For after it stops the
                    ' row loop, so at most one row is ever examined.
                    Exit For
                End If
            Next
            Exit For
        Next
    End Function
    ''' <summary>
    ''' The suffix "prot" is added with no underscore, so "Serial0" looks up "Serial0prot".
    ''' Otherwise it works the same as the line lookup.
    ''' </summary>
    Private Function fetch_interfaceprotdet(ByVal strtmpintname As String) As String
        fetch_interfaceprotdet = ""
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        dt = New DataTable()
        strtmpintname &= "prot"
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ?", con)
        da.SelectCommand.Parameters.AddWithValue("@Config_Variable", strtmpintname)
        da.Fill(dt)
        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                    fetch_interfaceprotdet = dr(dc)
                    Exit For
                End If
            Next
            Exit For
        Next
    End Function
    ''' <summary>
    ''' Returns the keepalive value from the first int_det row matching the device and interface
    ''' name, or an empty string if there is none.
    ''' </summary>
    Private Function fetch_interfacekeepalivedet(ByVal strtmpintname As String) As String
        Dim cmd1 As OleDbCommand
        Dim strkeepalive As String
        Dim cmd2 As OleDbDataReader
        strkeepalive = ""
        cmd1 = New OleDbCommand("SELECT int_det.keepalive FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
        cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd1.Parameters.AddWithValue("@int_name", If(strtmpintname, ""))
        cmd2 = cmd1.ExecuteReader()

        If cmd2.HasRows = True Then
            cmd2.Read()
            strkeepalive = cmd2(0)
        End If
        cmd2.Close()
        fetch_interfacekeepalivedet = strkeepalive
    End Function
    ''' <summary>
    ''' Takes no parameter and reads the module-level interface_type, which must be set first.
    ''' fncopy overwrites that variable on every interface it reads, so afterwards it holds the last
    ''' interface processed.
    ''' </summary>
    Private Function fetch_interfacedescription() As String
        fetch_interfacedescription = ""

        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim strint As String
        strint = ""
        dt = New DataTable()
        strint = interface_type & "_description_pretty"
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ?", con)
        da.SelectCommand.Parameters.AddWithValue("@Config_Variable", strint)
        da.Fill(dt)
        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                    fetch_interfacedescription = dr(dc)
                    Exit For
                End If
            Next
            Exit For
        Next
    End Function

    ''' <summary>
    ''' Uses the fixed key 'banner'. If the row or the device column is missing, the output is
    ''' "banner:- " followed by nothing.
    ''' </summary>
    Private Sub disp_routerswitchbanner()
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim buffer As String
        Dim strbannertxt As String
        strbannertxt = ""
        dt = New DataTable()
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'banner' ", con)
        da.Fill(dt)
        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                    strbannertxt = dr(dc)
                    Exit For
                End If
            Next
            Exit For
        Next
        buffer = "banner:- " & strbannertxt
        buffer1 = buffer & vbCrLf
    End Sub
    ''' <summary>
    ''' Starts at index 1, so cmdhis(0) is never shown, and empty entries are skipped. Because it
    ''' appends, anything already in buffer1 stays in front of the history.
    ''' </summary>
    Private Sub proctodisp_historycomand()
        Dim j As Integer
        For j = 1 To UBound(cmdhis, 1)
            If Not cmdhis(j) = "" Then
                buffer1 = buffer1 & cmdhis(j) & vbCrLf
            End If
        Next
    End Sub


    ''' <summary>
    ''' Fixed listing that does not depend on the device or the database.
    ''' </summary>
    Private Sub disp_switchflashdet()
        Dim strbufswflashdet As String
        strbufswflashdet = "Directory of flash:/" & vbCrLf & "1  -rwx     10064696   Mar 11 1993 00:02:59  c2950-certsim_1.bin" & vbCrLf & "2  -rwx         720    Mar 01 1993 00:04:00  cert.dat" & vbCrLf & "26881213 bytes total (16815797 bytes free)"
        buffer1 = strbufswflashdet & vbCrLf
    End Sub
    ''' <summary>
    ''' Fixed router flash listing; buffer1 is replaced, not appended to.
    ''' </summary>
    Private Sub disp_routerflashdet()
        Dim strbufrtrtflashdet As String
        strbufrtrtflashdet = ""
        strbufrtrtflashdet = "System flash directory:" & vbCrLf & "File  Length   Name/status1   3015588  c2500.bin" & vbCrLf & "[3015652 bytes used, 1178652 available, 4194304 total]" & vbCrLf & "4096K bytes of processor board System flash (Read/Write)"
        buffer1 = strbufrtrtflashdet & vbCrLf
    End Sub
    ''' <summary>
    ''' Expects pnum to hold at least two space-separated words; fewer makes strarrint(1) go out of
    ''' range. For example, "serial 0" gives the key "serial0" and the unit "0".
    ''' </summary>
    Private Sub procto_showcontroller(ByVal pnum As String)
        Dim Stints, Stintttype, strtmpbuf As String
        Stints = ""
        strtmpbuf = ""
        Dim cmd1 As OleDbCommand
        Dim rs1 As OleDbDataReader
        Dim strarrint() As String
        strarrint = Split(pnum, " ")
        Stintttype = strarrint(0) & strarrint(1)
        ' The two words are joined without a space, so the int_type stored in dev_conntype must
        ' match that joined form.
        cmd1 = New OleDbCommand("select conn_type from dev_conntype where dev_name=? and int_type=?", con)
        cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd1.Parameters.AddWithValue("@int_type", Stintttype)
        rs1 = cmd1.ExecuteReader()
        If rs1.HasRows = True Then
            rs1.Read()
            Stints = rs1(0)
        End If
        rs1.Close()
        ' A missing conn_type row, or a stored empty value, defaults the cable end to DTE.
        If Stints = "" Then Stints = "DTE"
        ' The unit number from pnum appears in both HD unit lines. The other values are fixed
        ' text.
        strtmpbuf = "HD unit " & strarrint(1) & ", idb = 0x1DBFEC, driver structure at 0x1E35D0" & vbCrLf & "buffer size 1524 HD unit " & strarrint(1) & ", V.35 " & Stints & " cable" & vbCrLf & "<-- output omitted -->"
        buffer1 = strtmpbuf & vbCrLf
    End Sub
    ''' <summary>
    ''' Fixed switch version text, independent of the device and the database.
    ''' </summary>
    Private Sub disp_switch_versdet()
        Dim strbufswversdet As String
        strbufswversdet = "Certsim Operating Simulation Software" & vbCrLf & "Certsim(tm) C2950 Simulator, Version 6.0, RELEASE SOFTWARE" & vbCrLf & "Copyright (c) 2004-2005 by Northwind Simulations Inc." & vbCrLf & "Simulated ROM: Bootstrap program is Certsim boot loader" & vbCrLf & "Simulated Switch uptime is 2 minutes" & vbCrLf & "Simulated System image file is ""flash:c2950.bin""" & vbCrLf & "Certsim WS-C2950-24 (Certsim) Simulator (revision 5.0) with 20815K simulated memory." & vbCrLf & "Last reset from system-reset" & vbCrLf & "12 FastEthernet/IEEE 802.3 interface(s)" & vbCrLf & "32K bytes of simulated non-volatile configuration memory." & vbCrLf & "Simulated Base ethernet MAC Address: 00:0A:42:C1:8A:3D" & vbCrLf & "Simulated Model number: WS-C2950-12" & vbCrLf & "Configuration register is 0xF"

        buffer1 = strbufswversdet & vbCrLf
    End Sub
    ''' <summary>
    ''' Fixed router version text; only the caller's choice between this and the switch routine
    ''' depends on the device.
    ''' </summary>
    Private Sub disp_router_versdet()
        Dim strbufrtversdet As String
        strbufrtversdet = ""
        strbufrtversdet = "Krang Operating System Software" & vbCrLf & "C2500 Software (C2500-NY-M), Version 12.4(5)T1,  RELEASE SOFTWARE (fc1)" & vbCrLf & "Image text-base: 0x80008088, data-base: 0x805BBB68" & vbCrLf & "ROM: System Bootstrap, Version 12.0(3)T, RELEASE SOFTWARE (fc1)" & vbCrLf & "Router uptime is 2 minutes" & vbCrLf & "System returned to ROM by power-on """ & vbCrLf & "System image file is flash:c2500.bin" & vbCrLf & "2500 processor (revision 0x301) with 12288K/4096K bytes of memory" & vbCrLf & "Processor board ID JAD03369779 (3521546043), with hardware revision 0000" & vbCrLf & "M860 processor: part number 0, mask 32" & vbCrLf & "Bridging software." & vbCrLf & "X.25 software, Version 3.0.0." & vbCrLf & "Basic Rate ISDN software, Version 1.1." & vbCrLf & "1 Ethernet/IEEE 802.3 interface(s)" & vbCrLf & "1 Serial(sync/async) network interface(s)" & vbCrLf & "1 ISDN Basic Rate interface(s)" & vbCrLf & "32K bytes of non-volatile configuration memory." & vbCrLf & "4096K bytes of processor board System flash (Read/Write)" & vbCrLf & "Configuration register is 0xF"
        buffer1 = strbufrtversdet & vbCrLf
    End Sub
    ''' <summary>
    ''' Assembles a configuration text for deviceused and writes it into that device's cell of the
    ''' startup-config row in rvblestble. Routers build it here from the interface tables; switches
    ''' take fetch_runningconfdet's text. For any other device_cat, nothing is written.
    ''' </summary>
    Private Sub fncopy()
        Dim cmd As OleDbCommand
        Dim str,strtmpint,strip,strsubs,struser,strloginuser,strpass As String
        Dim strtmpdevicename,strsql1,strbuffer As String
        Dim cmd1, cmd2 As OleDbDataReader
        Dim dc As DataColumn
        Dim dr As DataRow
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim strvtystr As String
        str = ""
        struser = ""
        strloginuser = ""
        strpass = ""
        strvtystr = ""
        strsql1 = ""
        strbuffer = ""
        dt = New DataTable()
        strtmpdevicename = fetchdevplatform(deviceused)
        Dim intrtrnum As Integer
        ' The device number is used below as the ref filter when looking up IPv6 data.
        intrtrnum = functoret_devnumfrom_routdevtable(deviceused)

        Dim strrunconfig As String
        ' Fixed header placed before the interface blocks.
        strrunconfig = "Current Configuration: 500 bytes" & vbCrLf & "version 12.0" & vbCrLf & "service timestamps debug uptime" & vbCrLf & "service timestamps log uptime" & vbCrLf & "no service password-encryption" & vbCrLf & "!"

        If device_cat = "Router" Then
            cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? ", con)
            cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            cmd1 = cmd.ExecuteReader()
            Do While cmd1.Read()
                ' Columns are read by position from the SELECT * join: 3 is the interface name, 4
                ' the IPv4 address, 5 the mask and 9 the description. This depends on the column
                ' order of int_device and int_det.
                interface_type = cmd1(3)
                strip = cmd1(4)
                strsubs = cmd1(5)
                strtmpint = cmd1(9)
                ' Takes the first IPv6 row for this interface and device whose address is not
                ' "UA". If there is none, both the IPv6 address and the mask are written as "Not
                ' Set".
                cmd = New OleDbCommand("select ip_fulladd,subnet_mask from IPV_Info where int_name=? and ref=" & intrtrnum & " and ip_fulladd<>'UA'", con)
                cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
                cmd2 = cmd.ExecuteReader()
                If cmd2.HasRows = True Then
                    cmd2.Read()
                    str = cmd2(0)
                    struser = cmd2(1)
                Else
                    str = "Not Set"
                    struser = "Not Set"
                End If
                cmd2.Close()
                ' The password lookups do not depend on the interface, yet strsql1 is rebuilt on
                ' every pass. Only its final value is appended, once, after the loop. With no
                ' interfaces it stays empty and no line section is written.
                strloginuser = fetchlineconsolpass()
                strpass = fetchauxpass()
                strvtystr = fetchvtypass()
                ' "nill" marks a line with no password, which produces just the line header
                ' without Password and login.
                If Not strloginuser = "nill" Then
                    strsql1 = vbCrLf & "line cons 0" & vbCrLf & "Password " & strloginuser & vbCrLf & "login"
                Else
                    strsql1 = vbCrLf & "line cons 0"
                End If
                If Not strpass = "nill" Then
                    strsql1 = strsql1 & vbCrLf & "line aux 0" & vbCrLf & "Password " & strpass & vbCrLf & "login"
                Else
                    strsql1 = strsql1 & vbCrLf & "line aux 0"
                End If
                If Not strvtystr = "nill" Then
                    strsql1 = strsql1 & vbCrLf & "line vty 0 4 " & vbCrLf & "Password " & strvtystr & vbCrLf & "login"
                Else
                    strsql1 = strsql1 & vbCrLf & "line vty 0 4"
                End If

                ' The hostname line is repeated in every interface block and uses the module
                ' variable device, not deviceused.
                strbuffer = vbCrLf & "hostname " & device & vbCrLf & "interface " & interface_type & vbCrLf & "ip address " & strip & vbCrLf & "mask address " & strsubs & vbCrLf & "ipv6 address " & str & vbCrLf & "ipv6 mask address " & struser & vbCrLf & "description " & strtmpint
                strrunconfig = strrunconfig & vbCrLf & strbuffer
            Loop
            cmd1.Close()
            strrunconfig = strrunconfig & strsql1
            ' The update runs only when a startup-config row exists and rvblestble has a column
            ' named like deviceused. The UPDATE changes every row with that key, once per matching
            ' row found.
            da = New OleDbDataAdapter("SELECT * from " + rvblestble + " where Config_Variable = 'startup-config' ", con)
            da.Fill(dt)
            For Each dr In dt.Rows
                For Each dc In dt.Columns
                    If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                        cmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & deviceused & " = ? where Config_Variable = 'startup-config' ", con)
                        cmd.Parameters.AddWithValue("@config", strrunconfig)
                        cmd.ExecuteNonQuery()
                        Exit For
                    End If
                Next dc
            Next dr
        ElseIf device_cat = "Switch" Then
            ' Switches skip the per-interface assembly and store fetch_runningconfdet's text, with
            ' Nothing stored as an empty string.
            strbuffer = fetch_runningconfdet()
            da = New OleDbDataAdapter("SELECT * from " + rvblestble + " where Config_Variable = 'startup-config' ", con)
            da.Fill(dt)
            For Each dr In dt.Rows
                For Each dc In dt.Columns
                    If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                        cmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & deviceused & " = ? where Config_Variable = 'startup-config' ", con)
                        cmd.Parameters.AddWithValue("@config", If(strbuffer, ""))
                        cmd.ExecuteNonQuery()
                        Exit For
                    End If
                Next dc
            Next dr
        End If
    End Sub
End Module
