' Builds the text of router "show" command output for the device named in deviceused. It queries
' the OleDb connection con and writes the finished text into buffer1, replacing what was there.
' The interface display stores each row's interface name in the shared interface_type before
' calling the two access-list helpers, because they use it as their interface filter. The IPv6
' route, OSPF and RIP displays each first look up the device's routing id in rdevtble and use it
' as the ref key into the IPv6 tables.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Partial Module Modcon
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths






    ''' <summary>
    ''' Produces one block of IPv6-style interface details per interface row of the current device,
    ''' using fixed text for most lines.
    ''' </summary>
    Private Sub disp_routeripinterfacedet()
        Dim cmd As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim int_mtu As String
        Dim int_ip_fulladd As String
        Dim int_mask As String
        Dim interface_id As Integer = 0
        Dim outputstr As String = ""
        Dim outgoing, incoming As Integer
        outgoing = 0
        ' Columns are read by position from this join: 3 is the interface name, 4 the address, 5
        ' the mask, 6 and 7 the two status words, and 11 the MTU. A change to either table's
        ' column order shifts these.
        cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dtrd = cmd.ExecuteReader()
        Do While dtrd.Read
            ' This goes into the shared interface_type, not a local, because fetchin_acclistnum
            ' and fetchout_acclistnum read it as their int_name parameter. It must therefore be
            ' set before the calls on the next lines.
            interface_type = dtrd(3)
            int_ip_fulladd = dtrd(4)
            int_mask = dtrd(5)
            int_mtu = dtrd(11)
            incoming = fetchin_acclistnum()
            outgoing = fetchout_acclistnum()
            ' Only Ethernet interfaces with no stored address ("UA" or "Not Set") fall back to a
            ' DHCP lookup. A "UA" result from that lookup is shown as "Not Set". Other interface
            ' types keep whatever value is stored, including "UA".
            If InStr(UCase(interface_type), "ETHERNET") > 0 Then
                If int_ip_fulladd = "UA" Or int_ip_fulladd = "Not Set" Then
                    int_ip_fulladd = fnd_dhcp_add(interface_type, deviceused)
                    If int_ip_fulladd = "UA" Then
                        int_ip_fulladd = "Not Set"
                    End If
                End If
            End If
            ' The mask follows the same fallback as the address, using the DHCP mask lookup.
            If InStr(UCase(interface_type), "ETHERNET") > 0 Then
                If int_mask = "UA" Or int_mask = "Not Set" Then
                    int_mask = fnd_dhcp_maskadd(interface_type, deviceused)
                    If int_mask = "UA" Then
                        int_mask = "Not Set"
                    End If
                End If
            End If
            ' Each row adds a block that starts with a line break. The name, the two status words,
            ' the address, the mask and the two access-list numbers are the only parts that vary.
            outputstr = outputstr & vbCrLf & interface_type & " is " & dtrd(6) & " , line protocol is " & dtrd(7) & vbCrLf & "Internet address is " & int_ip_fulladd & " , mask address is " & int_mask & vbCrLf & "Broadcast address is 255.255.255.255" & vbCrLf & "Address determined by setup command " & vbCrLf & "MTU is 1500 bytes" & vbCrLf & "Helper address is not set " & vbCrLf & "Directed broadcast forwarding is enabled " & vbCrLf & "Multicast groups joined: 224.0.0.1 224.0.0.2" & vbCrLf & "Outgoing access list is " & outgoing & vbCrLf & "Inbound access list is " & incoming & vbCrLf & "Proxy(ARP Is enabled)" & vbCrLf & "Security level is default" & vbCrLf & "Split(horizon Is enabled)" & vbCrLf & "ICMP redirects are always sent " & "ICMP unreachables are always sent " & vbCrLf & "ICMP mask replies are never sent " & vbCrLf & "IP fast switching is enabled " & vbCrLf & "IP fast switching on the same interface is disabled " & vbCrLf & "IP SSE switching is disabled " & vbCrLf & "Router(Discovery Is disabled)" & vbCrLf & "IP(accounting Is disabled)" & vbCrLf & "TCP/IP header compression is disabled " & vbCrLf & "Probe proxy name replies are disabled" & vbCrLf & "Gateway(Discovery Is disabled)"

        Loop
        dtrd.Close()
        ' buffer1 is overwritten, so an earlier display's text is not kept. If the device has no
        ' interfaces, it holds only a line break.
        buffer1 = outputstr & vbCrLf

    End Sub

    ''' <summary>
    ''' Returns column 29 of the first row that matches deviceused and interface_type in the joined
    ''' device and interface tables, or 0 when nothing matches. Because of SELECT *, the position
    ''' counts across both tables' columns.
    ''' </summary>
    Private Function fetchin_acclistnum() As Integer
        Dim cmd As OleDbCommand
        Dim dtrd As OleDbDataReader

        Dim outgoing As Integer = 0
        cmd = New OleDbCommand("SELECT * FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[int_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        dtrd = cmd.ExecuteReader()
        If dtrd.HasRows Then
            dtrd.Read()
            outgoing = dtrd(29)
        End If
        dtrd.Close()
        Return outgoing
    End Function
    ''' <summary>
    ''' Runs the same query as fetchin_acclistnum but returns column 30, the neighbouring column of
    ''' the same matching row. It also returns 0 when nothing matches.
    ''' </summary>
    Private Function fetchout_acclistnum() As Integer
        Dim cmd As OleDbCommand
        Dim dtrd As OleDbDataReader

        Dim outgoing As Integer = 0
        cmd = New OleDbCommand("SELECT * FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[int_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        dtrd = cmd.ExecuteReader()
        If dtrd.HasRows Then
            dtrd.Read()
            outgoing = dtrd(30)
        End If
        dtrd.Close()
        Return outgoing
    End Function
    ''' <summary>
    ''' Builds an IPv6 routing-table listing. It has connected (C) and local (L) entries for each
    ''' addressed interface, followed by fixed multicast and link-local entries.
    ''' </summary>
    Private Function disp_ipv6route_info()
        Dim cmd As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim routing_id As Integer
        Dim int_ripmode As String
        Dim int_ripport As Integer
        Dim int_name, int_fulladd As String
        Dim int_entadd As String
        Dim int_masklen As String
        Dim delimit() As String
        Dim int_interfaceid As String
        Dim output As String
        Dim count As Integer
        Dim stropt As String
        Dim tetrad, i As Integer

        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dtrd = cmd.ExecuteReader

        ' If the device is not found, routing_id stays 0, and the interface query then matches ref
        ' 0.
        If dtrd.HasRows Then
            dtrd.Read()
            routing_id = dtrd(0)
        End If
        dtrd.Close()
        int_ripmode = fndipv6routingmode(deviceused)
        output = "Codes: C - Connected, L - Local, S - Static, R - RIP, B - BGP" & vbCrLf & Space(7) & "U - Per-user Static route" & vbCrLf & Space(7) & "I1 - ISIS L1, I2 - ISIS L2, IA - ISIS interarea" & vbCrLf & Space(7) & "O - OSPF intra, OI - OSPF inter, OE1 - OSPF ext 1, OE2 - OSPF ext 2"
        output = vbCrLf

        ' Interface routes appear only when unicast routing is "enable" for this device. Otherwise
        ' the output holds only the fixed entries added after this block.
        If int_ripmode = "enable" Then
            cmd = New OleDbCommand("select int_name,ip_fulladd,ip_entadd,subnet_mask,interface_id from IPV_Info where ref=" & routing_id & " and  ip_fulladd<>'UA'", con)
            dtrd = cmd.ExecuteReader()

            Do While dtrd.Read()

                int_name = dtrd(0)
                int_fulladd = dtrd(1)
                int_entadd = dtrd(2)
                int_masklen = dtrd(3)
                int_interfaceid = dtrd(4)
                ' When an interface id is stored, the saved ip_entadd is used directly as the
                ' prefix. Otherwise the prefix is derived from the full address below.
                If int_interfaceid <> "UA" Then
                    output = output & vbCrLf & "C    " & int_entadd & "::/" & int_masklen & " [0/0]" & vbCrLf & Space(6) & "via ::, " & int_name & vbCrLf & "L    " & int_fulladd & "/128 [0/0]" & vbCrLf & Space(6) & "via ::, " & int_name

                Else


                    stropt = ""
                    ' int_masklen is text, so the division is done in Double and then rounded to
                    ' Integer with banker's rounding. For example, /64 gives 4, /48 gives 3, /56
                    ' gives 4 (3.5 rounds to even) and /40 gives 2.
                    tetrad = int_masklen / 16
                    delimit = Split(int_fulladd, ":")
                    ' Keeps the first tetrad colon groups. For 2001:DB8::1 with /64, Split gives
                    ' "2001","DB8","","1". The loop stops at the empty group, so stropt is
                    ' "2001:DB8:" and the route shows as 2001:DB8::/64.
                    For index As Integer = 0 To tetrad - 1
                        ' A compressed address ends its prefix at the "::".
                        If delimit(index) = "" Then Exit For
                        stropt = stropt & delimit(index) & ":"
                    Next
                    ' This drops the trailing colon. For 2001:DB8:ACAD:1::1 with /64, stropt
                    ' becomes "2001:DB8:ACAD:1". If tetrad is 0 or the address starts with "::",
                    ' stropt is empty and Left receives -1, which throws.
                    stropt = Left(stropt, Len(stropt) - 1)

                    ' The L line is always the full address as a /128 host route, whichever way
                    ' the C prefix was found.
                    output = output & vbCrLf & "C    " & stropt & "::/" & int_masklen & " [0/0]" & vbCrLf & Space(6) & "via ::, " & int_name & vbCrLf & "L    " & int_fulladd & "/128 [0/0]" & vbCrLf & Space(6) & "via ::, " & int_name

                End If
            Loop
            dtrd.Close()
        End If


        ' These two entries are added for every device, whether or not unicast routing is enabled.
        output = output & vbCrLf & "L    FE80::/10 [0/0]" & vbCrLf & "      via ::, NULL0" & vbCrLf & "L    FF00::/8 [0/0]" & vbCrLf & "      via ::, NULL0" & vbCrLf

        buffer1 = output


    End Function
    ''' <summary>
    ''' Reads the rows of the variables table whose Config_Variable is 'unicast_routing', where each
    ''' device has its own column. From the first row only, it returns the value in the column whose
    ''' name equals deviceused, ignoring case. It returns an empty string when there is no row or no
    ''' such column.
    ''' </summary>
    Private Function fndipv6routingmode(ByVal dev_name As String) As String
        Dim tbconfig As New DataTable
        Dim adp As OleDbDataAdapter
        Dim rtr_mode As String = ""
        adp = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'unicast_routing' ", con)
        adp.Fill(tbconfig)
        For Each tbrow As DataRow In tbconfig.Rows
            For Each tbcol As DataColumn In tbconfig.Columns
                If StrComp(tbcol.ColumnName, deviceused, vbTextCompare) = 0 Then
                    rtr_mode = tbrow(tbcol)
                    Exit For
                End If
            Next
            ' This exit leaves the outer loop after the first row, so any further rows are never
            ' checked.
            Exit For
        Next
        Return rtr_mode
    End Function

    ''' <summary>
    ''' Builds OSPFv3 process text from IPV6_OSPF_Info for the device's routing id, with a per-area
    ''' line for each stored area.
    ''' </summary>
    Private Sub disp_ipv6ospfinfo(ByVal sh_qu As String)
        Dim cmd As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim ospf_intarea As Integer
        Dim int_area_num As Integer
        Dim ref As Integer
        Dim output As String = ""
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dtrd = cmd.ExecuteReader
        If dtrd.HasRows Then
            dtrd.Read()
            ref = dtrd(0)
        End If
        dtrd.Close()
        cmd = New OleDbCommand("select proc_id,router_id from IPV6_OSPF_Info where ref=" & ref, con)
        dtrd = cmd.ExecuteReader()
        ' Each row replaces output, so only the last row's process id and router id are shown.
        Do While dtrd.Read()
            output = "Routing Process " & Chr(34) & "ospfv3 " & dtrd(0) & Chr(34) & " with ID " & dtrd(1) & vbCrLf & " It is an autonomous system boundary router" & vbCrLf & "   -- output omitted for brevity --"
        Loop
        dtrd.Close()
        ' COUNT on the column skips null int_area_num values. Rows without an area therefore do
        ' not count toward the area total.
        cmd = New OleDbCommand("select count(int_area_num) from IPV6_OSPF_Info where ref=" & ref, con)
        dtrd = cmd.ExecuteReader()
        dtrd.Read()
        ospf_intarea = dtrd(0)
        dtrd.Close()
        If ospf_intarea <> 0 Then
            ' Only the area count varies here. The "1 normal 0 stub 0 nssa" wording is fixed.
            output = output & vbCrLf & "Number of areas in this router is " & ospf_intarea & ". 1 normal 0 stub 0 nssa"
            cmd = New OleDbCommand("select int_area_num from IPV6_OSPF_Info where ref=" & ref, con)
            dtrd = cmd.ExecuteReader()
            ' One "Area is" line is added per row of this query, so a null area would still be
            ' read here even though the count above skipped it.
            Do While dtrd.Read()
                int_area_num = dtrd(0)
                output = output & vbCrLf & "   " & "Area is " & int_area_num & vbCrLf
            Loop
            output = output & vbCrLf & " -- output omitted for brevity --" & vbCrLf
            dtrd.Close()
        End If
        buffer1 = output
    End Sub

    ''' <summary>
    ''' Builds the RIP or protocol summary for the device, chosen by an exact match on the command
    ''' text in sh_qu.
    ''' </summary>
    Public Sub disp_ripinfo(ByVal sh_qu As String)
        Dim cmd As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim routing_id As Integer
        Dim retstr As String = ""
        Dim protocolstr As String
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dtrd = cmd.ExecuteReader
        If dtrd.HasRows Then
            dtrd.Read()
            routing_id = dtrd(0)
        End If
        dtrd.Close()
        If sh_qu = "show Router ipv6 rip" Then
            ' Router-level RIP settings take priority. The first row's columns are read as process
            ' name (5), maximum paths (0), update interval (1), expiry (2), holddown (3) and
            ' garbage-collect time (4).
            cmd = New OleDbCommand("select * from IPV6_riprouter_info where ref=" & routing_id, con)
            dtrd = cmd.ExecuteReader()
            If dtrd.HasRows Then
                dtrd.Read()
                retstr = "RIP process " & dtrd(5) & ", port 521, multicast-group FF02::9, pid 62" & vbCrLf & "    Administrative distance is 120. Maximum paths is " & dtrd(0) & vbCrLf & "    Updates every " & dtrd(1) & " seconds, expire after " & dtrd(2) & vbCrLf & "    Holddown lasts " & dtrd(3) & " seconds, garbage collect after " & dtrd(4) & vbCrLf & "    Split horizon is on; poison reverse is off" & vbCrLf & "    Default routes are generated" & vbCrLf & "    Periodic updates 223, trigger updates 1" & vbCrLf & "   Interfaces:"
                dtrd.Close()
            Else
                ' Without router settings, the text comes from per-interface RIP rows, and the
                ' timers are shown as UA. Each row replaces retstr, so only the last row's process
                ' name (column 1) and interface (column 0) remain.
                cmd = New OleDbCommand("select * from IPV6_rip_info where ref=" & routing_id, con)
                dtrd = cmd.ExecuteReader()
                Do While dtrd.Read()
                    retstr = "RIP process " & dtrd(1) & ", port 521, multicast-group FF02::9, pid 62" & vbCrLf & "    Administrative distance is 120. Maximum paths is UA" & vbCrLf & "    Updates every UA" & ", expire after UA" & vbCrLf & "    Holddown lasts  UA, garbage collect after UA" & vbCrLf & "    Split horizon is on; poison reverse is off" & vbCrLf & "    Default routes are generated" & vbCrLf & "    Periodic updates 223, trigger updates 1" & vbCrLf & "   Interfaces:" & vbCrLf & Space(5) & dtrd(0)
                Loop
                dtrd.Close()
            End If
        ElseIf sh_qu = "show Router ipv6 protocols" Then
            ' The first row whose nw_protocol is "r", "e" or "o" decides whether RIP, EIGRP or
            ' OSPF is named. Rows with "d" or any other code are skipped, and retstr stays empty
            ' if no such row exists.
            cmd = New OleDbCommand("select nw_protocol from IPV_Info where ref = " & routing_id, con)
            dtrd = cmd.ExecuteReader
            Do While dtrd.Read
                protocolstr = dtrd(0)
                If protocolstr <> "d" Then
                    If protocolstr = "r" Then
                        retstr = "IPv6 Routing Protocol is " & Chr(34) & "connected" & Chr(34) & vbCrLf & "IPv6 Routing Protocol is " & Chr(34) & "static" & Chr(34) & vbCrLf & "IPv6 Routing Protocol is " & Chr(34) & "RIP" & Chr(34)
                        retstr = retstr & vbCrLf & "  Interfaces:"
                        Exit Do
                    ElseIf protocolstr = "e" Then
                        retstr = "IPv6 Routing Protocol is " & Chr(34) & "connected" & Chr(34) & vbCrLf & "IPv6 Routing Protocol is " & Chr(34) & "static" & Chr(34) & vbCrLf & "IPv6 Routing Protocol is " & Chr(34) & "EIGRP" & Chr(34)
                        retstr = retstr & vbCrLf & "  Interfaces:"
                        Exit Do
                    ElseIf protocolstr = "o" Then
                        retstr = "IPv6 Routing Protocol is " & Chr(34) & "connected" & Chr(34) & vbCrLf & "IPv6 Routing Protocol is " & Chr(34) & "static" & Chr(34) & vbCrLf & "IPv6 Routing Protocol is " & Chr(34) & "OSPF" & Chr(34)
                        retstr = retstr & vbCrLf & "  Interfaces:"
                        Exit Do
                    End If
                End If
            Loop
            dtrd.Close()
            ' Every interface whose protocol code is not "d" is listed, even when no protocol
            ' header was written above.
            cmd = New OleDbCommand("select int_name,nw_protocol from IPV_Info where ref=" & routing_id, con)
            dtrd = cmd.ExecuteReader

            Do While dtrd.Read
                If dtrd(1) <> "d" Then
                    retstr = retstr & vbCrLf & Space(5) & dtrd(0)
                End If
            Loop
            dtrd.Close()
            ' The trailing note is added only when some text was produced.
            If retstr <> "" Then
                retstr = retstr & vbCrLf & "-- output omitted for brevity --"
            End If
        End If

        ' Any other sh_qu value leaves buffer1 holding only a line break.
        buffer1 = retstr & vbCrLf
    End Sub


End Module
