Imports System.Windows.Forms


Partial Module Modcon

    ''' <summary>
    ''' Looks up the row for src1_ip in the tables chosen by src_prot ("r", "e", or otherwise the
    ''' area-based tables). If the row's next hop passes every check, the next hop is appended to
    ''' used_ip and path and handed to fetch_therecords_for_otherip, and that call's string is
    ''' returned. In every other case the result is an empty string. ipaddress is passed ByRef down
    ''' the chain, so candidates added further down reach the caller.
    ''' </summary>
    Private Function fetch_therecords_forsrc1_ip(ByVal src1_ip As String, ByVal eiasnum As Integer, ByVal used_ip() As String, ByVal uip_index As Integer, ByVal k As Integer, ByRef ipaddress() As String) As String
        Dim cmd As OleDb.OleDbCommand
        Dim ipsrc As Boolean
        Dim rdr As OleDb.OleDbDataReader
        Dim route_subnetcal1 As Boolean
        Dim l2_route1 As Boolean
        Dim nexthop_ip1, nexthop_dev1, nexthop_mask1, int_status1, sql, record_protocol As String
        sql = ""
        nexthop_dev1 = ""
        nexthop_mask1 = ""
        nexthop_ip1 = ""
        record_protocol = ""
        Dim loop_record2 As String = ""
        Dim interfaceupcheck As Boolean
        Dim s, m As Integer
        Dim asnum As Integer
        Dim p As Integer
        Dim src_nexthopd_exit As Boolean
        If src_prot = "r" Then
            sql = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" + rdevtble + "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = '" & src1_ip & "' "
            cmd = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" + rdevtble + "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = '" & src1_ip & "' ", con)
            rdr = cmd.ExecuteReader
        ElseIf src_prot = "e" Then
            sql = "SELECT [" & eidevtble & "].[dev_name], [" & eiiptbl & "].[ip], [" & eiiptbl & "].[next_hopip],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[int_status],[" & eiiptbl & "].[next_hopmask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" + eidevtble + "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eiiptbl & "].[ip] = '" & src1_ip & "' "
            cmd = New OleDb.OleDbCommand("SELECT [" & eidevtble & "].[dev_name], [" & eiiptbl & "].[ip], [" & eiiptbl & "].[next_hopip],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[int_status],[" & eiiptbl & "].[next_hopmask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" + eidevtble + "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eiiptbl & "].[ip] = '" & src1_ip & "' ", con)
            rdr = cmd.ExecuteReader
            If rdr.HasRows = True Then
                rdr.Read()
                asnum = fetchasnum(rdr(3))
            End If
        Else
            sql = "SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osiptbl & "].[next_hopmask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" + osdevtble + "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = '" & src1_ip & "' "
            cmd = New OleDb.OleDbCommand("SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osiptbl & "].[next_hopmask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" + osdevtble + "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = '" & src1_ip & "' ", con)
            rdr = cmd.ExecuteReader
            If rdr.HasRows = True Then
                rdr.Read()
                ' These area fields are not locals. They are shared state, and
                ' fetch_therecords_for_otherip copies the nxt_ values over the current ones when
                ' it starts.
                int_area_num = rdr(6)
                int_area_type = rdr(7)
                con_to_backbone = rdr(8)
                src_nexthopd_exit = rdr(13)
                nxt_int_area_num = rdr(9)
                nxt_int_area_type = rdr(10)
                nxt_con_to_backbone = rdr(11)
            End If
        End If
        ' Each reader is closed before the next command runs on the same connection.
        rdr.Close()
        cmd = New OleDb.OleDbCommand(sql, con)
        rdr = cmd.ExecuteReader
        If rdr.HasRows = True Then
            rdr.Read()
            interfaceupcheck = False
            nexthop_dev1 = rdr(3)
            nexthop_ip1 = rdr(2)
            ' The mask is read by column name because its position differs between the queries: 6
            ' for "r" and "e", 12 for the third.
            nexthop_mask1 = rdr("next_hopmask")
            If nexthop_ip1 <> "" And nexthop_ip1 <> "UA" Then
                int_status1 = nexthop_ip1
                interfaceupcheck = interfaceup_check(int_status1)
            End If
        End If
        rdr.Close()
        If nexthop_ip1 <> "UA" And nexthop_ip1 <> "" And nexthop_ip1 <> "NA" Then
            record_protocol = ""
            ' For any other src_prot value, record_protocol stays empty even though the area-based
            ' tables were queried above.
            If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
                cmd = New OleDb.OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = '" & (nexthop_ip1) & "' ", con)
                rdr = cmd.ExecuteReader
                If rdr.HasRows = True Then
                    rdr.Read()
                    ' This is the protocol stored for the next hop in rout_tabl. The callee
                    ' compares it with src_prot before it runs check_routing.
                    record_protocol = rdr(0)
                End If
                rdr.Close()

            End If
        End If
        ' ipsrc marks a next hop on the current device, and src_nexthopd_exit marks one on the
        ' source device. Either flag blocks the extension, so the walk cannot step back onto those
        ' devices.
        ipsrc = False
        For s = 0 To UBound(current_dev_int)
            If nexthop_ip1 = current_dev_int(s) Then
                ipsrc = True
                Exit For
            End If
        Next
        src_nexthopd_exit = False
        For m = 0 To UBound(source_dev_int)
            If nexthop_ip1 = source_dev_int(m) Then
                src_nexthopd_exit = True
                Exit For
            End If
        Next
        If nexthop_ip1 <> "UA" And nexthop_ip1 <> "" And nexthop_ip1 <> "NA" Then
            route_subnetcal1 = route_subnetcal(src1_ip)
        End If
        ' ip_current, ip_prev, out_check, out_check1, outcheckforname and the area fields are
        ' shared state set outside this function. For "r" and "e", the area fields are not read
        ' here, so the area comparison uses whatever values they already hold.
        If nexthop_ip1 <> "UA" And nexthop_ip1 <> "" And nexthop_ip1 <> "NA" And nexthop_ip1 <> ip_current And nexthop_ip1 <> ip_prev And ipsrc = False And src_nexthopd_exit = False And route_subnetcal1 = True And interfaceupcheck = True And int_area_num = nxt_int_area_num And out_check = True And out_check1 = True And outcheckforname = True And eiasnum = asnum Then
            uip_index = uip_index + 1
            ' A blank last slot means path was reset to one blank entry, so that slot is reused.
            ' For example, {""} gives p = 0 and {a, b} gives p = 2.
            If path(UBound(path)) <> "" Then
                p = UBound(path) + 1
            Else
                p = UBound(path)
            End If
            ' ReDim on the ByVal used_ip binds a new array to the local parameter, and that longer
            ' array is what is passed on below. path is module-level, so its growth is shared by
            ' every call.
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(p)
            used_ip(uip_index) = nexthop_ip1
            path(p) = nexthop_ip1
            l2_route1 = l2_routechecking2(nexthop_ip1)
            loop_record2 = fetch_therecords_for_otherip(nexthop_ip1, nexthop_dev1, l2_route1, used_ip, ipaddress, k, nexthop_mask1, uip_index, record_protocol)
        ElseIf nexthop_ip1 <> "UA" And nexthop_ip1 <> "" And nexthop_ip1 <> "NA" Then
            ' A real next hop that fails any check drops the last hop from path. For example, {a,
            ' b, c} becomes {a, b}. A one-slot path becomes an empty array.
            k = k - 1
            p = UBound(path) - 1
            ReDim Preserve path(p)
        End If
        fetch_therecords_forsrc1_ip = loop_record2
    End Function

    ''' <summary>
    ''' Runs the inbound checks for the next hop, then scans every interface of the next-hop device
    ''' for one that reaches des_ip under the routing, interface, area, NAT, filter and AS rules. On
    ''' a match it calls calculatepath and returns without setting a result. Otherwise it returns
    ''' the string from condfor_l_check2.
    ''' </summary>
    Private Function fetch_therecords_for_otherip(ByVal nexthop_ip1 As String, ByVal nexthop_dev1 As String, ByVal l2_route As Boolean, ByVal used_ip() As String, ByRef ipaddress() As String, ByVal k As Integer, ByVal nexthop_mask1 As String, ByVal uip_index As Integer, ByVal protocol As String) As String
        Dim sql As String
        Dim l As Boolean
        ' The next hop's area becomes the reference area for area_check. For "o", each row below
        ' then overwrites the nxt_ fields with that row's own values.
        int_area_num = nxt_int_area_num
        int_area_type = nxt_int_area_type
        con_to_backbone = nxt_con_to_backbone
        Dim cmd As OleDb.OleDbCommand
        Dim col_asnum, ip_asnum As Integer
        Dim rdr As OleDb.OleDbDataReader
        Dim interfaceupcheck, ospfpath As Boolean
        Dim area_check, nat_check As Boolean
        Dim nexthop_int As String
        Dim record As Integer
        Dim routing_protocol_check As Boolean
        Dim loop_record As String
        ' in_check, in_check1 and incheckforname are shared flags. For a blank or UA next hop they
        ' keep their earlier values.
        If nexthop_ip1 <> "UA" And nexthop_ip1 <> "" Then
            in_check = False
            in_check1 = False
            incheckforname = False
            in_check = in_out_bound_check(nexthop_ip1, "inbound_check")
            in_check1 = in_out_bound_check1(nexthop_ip1, des_ip, "inbound_check")
            incheckforname = inoutboundcheckfornamedaclist(nexthop_ip1, des_ip, "inbound_check")
        End If
        If src_prot = "r" Then
            sql = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" + rdevtble + "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = '" & nexthop_dev1 & "' "
            cmd = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" + rdevtble + "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = '" & nexthop_dev1 & "' ", con)
            rdr = cmd.ExecuteReader
        ElseIf src_prot = "e" Then
            sql = "SELECT [" & eidevtble & "].[dev_name], [" & eiiptbl & "].[ip], [" & eiiptbl & "].[next_hopip],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[int_status],[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" + eidevtble + "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = '" & nexthop_dev1 & "' "
            cmd = New OleDb.OleDbCommand("SELECT [" & eidevtble & "].[dev_name], [" & eiiptbl & "].[ip], [" & eiiptbl & "].[next_hopip],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[int_status],[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" + eidevtble + "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = '" & nexthop_dev1 & "' ", con)
            rdr = cmd.ExecuteReader
            ip_asnum = fetchasnum(nexthop_dev1)
            If rdr.Read() Then
                col_asnum = fetchasnum(rdr(0))
            End If

        Else
            sql = "SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[mask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" + osdevtble + "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = '" & nexthop_dev1 & "'  "
            cmd = New OleDb.OleDbCommand("SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[mask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" + osdevtble + "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = '" & nexthop_dev1 & "'  ", con)
            rdr = cmd.ExecuteReader
        End If
        ' The first reader may already have consumed a row (the "e" branch reads one), so the
        ' query is run again to scan from the first row.
        rdr.Close()
        cmd = New OleDb.OleDbCommand(sql, con)
        rdr = cmd.ExecuteReader
        While rdr.Read = True
            routing_protocol_check = False
            interfaceupcheck = False
            If rdr(1) <> "" And rdr(1) <> "UA" Then
                nexthop_int = rdr(1)
                If protocol = src_prot And src_prot <> "" Then
                    routing_protocol_check = check_routing(protocol, nexthop_int)
                End If
                interfaceupcheck = interfaceup_check(nexthop_int)
            End If
            If src_prot = "o" Then
                nxt_int_area_num = rdr(6)
                nxt_int_area_type = rdr(7)
                nxt_con_to_backbone = rdr(8)
                ' ospfpath is set only for "o". Otherwise it stays False, so the third area rule
                ' below cannot apply.
                ospfpath = rdr(10)
            End If

            area_check = True
            ' Different areas still pass in three cases. The first is when both types are N or S
            ' and both sides connect to the backbone. The second is when the current type is N or
            ' S, the next is T, and both sides connect. The third is when either side lacks the
            ' backbone link and ospfpath is True. For example, areas 0 and 1 with types N and S,
            ' both connected, give True.
            If int_area_num <> nxt_int_area_num Then
                area_check = False
                If (((nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S")) And nxt_con_to_backbone = True And con_to_backbone = True) Then
                    area_check = True
                ElseIf ((int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T") And nxt_con_to_backbone = True And con_to_backbone = True Then
                    area_check = True
                ElseIf (con_to_backbone = False Or nxt_con_to_backbone = False) And ospfpath = True Then
                    area_check = True
                End If
            End If
            ' On a device where check_dest_nat is True, nat_check holds only when this interface
            ' shares a subnet with des_ip under the row's mask. A blank or UA interface leaves it
            ' False.
            nat_check = True
            If check_dest_nat(rdr("dev_name")) = True Then
                nat_check = False
                If rdr("ip") <> "UA" And rdr("ip") <> "" Then
                    nat_check = same_subnet_check(rdr("ip"), rdr("Mask"), des_ip, rdr("dev_name"))

                End If
            End If

            If rdr(1) = des_ip Then
                nexthop_int = functoret_destipintname(des_ip)
                If InStr(UCase(nexthop_int), "LOOPBACK") > 0 Then
                    rdr.Close()
                    calculatepath()
                    Exit Function
                End If
            End If


            ' A row matches when it is des_ip with no NAT in effect, or when destination NAT is on
            ' and nat_check holds, or when it is des_ip and out_glob_des is set. The routing,
            ' interface-up, layer-2 and AS checks must also pass. When the row is the interface
            ' the walk arrived by, the areas must be equal. The inbound checks are waived when the
            ' next hop is itself the destination.
            If (((rdr(1) = des_ip And dest_nat = False And src_nat = False) Or (dest_nat = True And nat_check = True)) Or (rdr(1) = des_ip And out_glob_des = True)) And routing_protocol_check = True And interfaceupcheck = True And l2_route = True And ((nexthop_ip1 <> rdr(1) And area_check = True) Or (nexthop_ip1 = rdr(1) And nxt_int_area_num = int_area_num)) And (in_check = True Or nexthop_ip1 = des_ip) And (in_check1 = True Or nexthop_ip1 = des_ip) And (incheckforname = True Or nexthop_ip1 = des_ip) And (ip_asnum = col_asnum) Then
                rdr.Close()
                calculatepath()
                Exit Function
            End If
        End While
        rdr.Close()
        ' With no match, the count from condfor_l_check1 and the default-gateway result from
        ' condtocheck_defaultgateway are both passed to condfor_l_check2, whose string becomes the
        ' result.
        record = condfor_l_check1(sql, nexthop_ip1, used_ip, protocol)
        l = condtocheck_defaultgateway(used_ip, nexthop_dev1, current_dev)
        loop_record = condfor_l_check2(record, sql, ipaddress, nexthop_ip1, used_ip, k, nexthop_dev1, nexthop_mask1, l, uip_index, protocol)
        fetch_therecords_for_otherip = loop_record
    End Function

End Module
