' Searches a device and interface database for an MPLS-capable path toward des_ip, depth first and
' with backtracking, and records the hops in the module-level path array.
' fetch_nexthopdev_detail_formpls checks the first hop and hands the hop's device to
' condfor_l_formpls. That routine collects the device's other interfaces and tries each of them
' through fetch_therecords_forsrc1_ip_formpls. That function follows the interface's stored next
' hop and passes it to fetch_therecords_for_otherip_formpls, which calls calculatepath when it
' reaches des_ip. Each hop must pass interface-up and MPLS checks, and it must not be ip_current
' or ip_prev. All queries share the module connection con.
Imports System.Data.OleDb

Partial Module Modcon

    ''' <summary>
    ''' Looks up srcint_ip and decides whether it leads to an acceptable hop. If it does, the hop is
    ''' appended to path, and the search either stops at des_ip or goes on from the hop's device. It
    ''' returns True only when the accepted hop is des_ip itself.
    ''' </summary>
    Private Function fetch_nexthopdev_detail_formpls(ByVal srcint_ip As String, ByVal src_ipaddress() As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String) As Boolean
        Dim dev_found_not As Boolean
        Dim nexthop_dev_int As String = ""
        Dim int_stat As String = ""
        nexthop_ip = ""
        ' When dev_used_ind is 1, the stored next hop of srcint_ip is followed. Otherwise
        ' srcint_ip is itself treated as the hop, and its own device and interface name are used.
        If dev_used_ind = 1 Then
            Dim cmd As New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
            cmd.Parameters.AddWithValue("@ip", If(srcint_ip, ""))
            Dim datareader As OleDbDataReader = cmd.ExecuteReader()
            ' Only the first matching row is read. When no row matches, nexthop_ip stays empty and
            ' the module-level nexthop_mask and current_dev keep their values from the previous call.
            If datareader.HasRows = True Then
                datareader.Read()
                ' Column 3 is next_hop_devname and column 4 is next_hop_intname, so int_stat
                ' carries an interface name, which is later passed to checkmplsenabled.
                nexthop_dev_int = datareader(3)
                nexthop_ip = datareader(2)
                nexthop_mask = datareader(6)
                current_dev = datareader(0)
                int_stat = datareader(4)
            End If
            datareader.Close()
        ElseIf dev_used_ind <> 1 Then
            Dim cmd As New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[mask], [" & riptbl & "].[int_name] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
            cmd.Parameters.AddWithValue("@ip", If(srcint_ip, ""))
            Dim datareader As OleDbDataReader = cmd.ExecuteReader()
            If datareader.HasRows = True Then
                datareader.Read()
                nexthop_dev_int = datareader(0)
                nexthop_ip = srcint_ip
                nexthop_mask = datareader(1)
                current_dev = datareader(0)
                int_stat = datareader(2)
            End If
            datareader.Close()
        End If
        Dim dev_num As Integer
        Dim nextipup_check As Boolean = False
        Dim nexthop_intdev As String
        Dim nextdev_mask As Boolean
        Dim mpls_enabled As Boolean
        ' "UA", "" and "NA" mean there is no usable hop. In that case the checks are skipped and
        ' the three flags stay False, so the hop is rejected below.
        If (nexthop_ip <> "UA") And (nexthop_ip <> "") And (nexthop_ip <> "NA") Then
            nexthop_intdev = nexthop_ip
            dev_num = functoret_devnumfrom_routdevtable(nexthop_dev_int)
            mpls_enabled = checkmplsenabled(int_stat, dev_num, nexthop_dev_int)
            nextipup_check = interfaceup_check(nexthop_intdev)
            ' The subnet test applies only when a stored next hop is followed. In the other branch
            ' the mask check counts as passed.
            nextdev_mask = True
            If dev_used_ind = 1 Then
                nextdev_mask = False
                nextdev_mask = route_subnetcal(nexthop_intdev)
            End If
        End If
        Dim nextdevadd As Boolean = True
        ' Besides the three checks, this refuses to step back onto ip_current or ip_prev, which
        ' keeps the walk from bouncing between two addresses.
        If (nexthop_ip <> "UA") And (nexthop_ip <> "") And (nexthop_ip <> "NA") And (nexthop_ip <> ip_current) And (nexthop_ip <> ip_prev) And ((nextdev_mask = True) And (nextipup_check = True) And (mpls_enabled = True)) Then
            ' The counters and used_ip are ByVal parameters, so their growth is seen only in this
            ' call and in the calls made from it. path is module-level, so the appended hop stays
            ' visible afterwards.
            uip_index = uip_index + 1
            uip_index1 = uip_index1 + 1
            uip_index1 = uip_index1
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(uip_index1)
            used_ip(uip_index) = nexthop_ip
            path(uip_index1) = nexthop_ip
            If (nexthop_ip = des_ip) Then
                dev_found_not = True
            Else
                ' If fetch_otheripsformpls reports success, the next area values become the
                ' current ones. Otherwise the search goes deeper from nexthop_dev_int, sized by
                ' the level count the helper returns.
                If fetch_otheripsformpls(nexthop_dev_int) Then
                    int_area_num = nxt_int_area_num
                    int_area_type = nxt_int_area_type
                    con_to_backbone = nxt_con_to_backbone
                Else
                    Dim torlet As Integer
                    torlet = function_toreturn_levels_formpls(nexthop_dev_int)
                    condfor_l_formpls(torlet, nexthop_dev_int, uip_index, uip_index1, used_ip)
                End If
            End If
        End If
        Return dev_found_not
    End Function
    ''' <summary>
    ''' Gathers up to l candidate interfaces of nexthop_dev and tries them from last to first. A
    ''' candidate that is new is appended to used_ip and path and then explored. A candidate already
    ''' seen cuts path back to just before its first occurrence, which is how the search backtracks.
    ''' </summary>
    Private Sub condfor_l_formpls(ByVal l As Integer, ByVal nexthop_dev As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String)
        Dim counter1 As Integer = 0
        Dim dev_found_not As Boolean = False
        Dim nextdev_int As String
        Dim nextdev As String = ""
        Dim non_backbone_router As Boolean = True
        Dim ipaddress(0) As String
        Dim i, jh As Integer
        If l > 0 Then
            Dim cmd30 As OleDbCommand
            Dim datareader As OleDbDataReader
            Dim strquery, strquery1 As String
            strquery1 = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> ? "
            strquery = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name],[" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> ? "
            cmd30 = New OleDbCommand(strquery, con)
            cmd30.Parameters.AddWithValue("@dev", If(nexthop_dev, ""))
            cmd30.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
            ' This first query is opened and closed without reading any rows. Only the second
            ' execution of the same SQL collects candidates.
            datareader = cmd30.ExecuteReader()
            datareader.Close()
            ' ipaddress gets exactly l slots (0 to l-1), so the loop relies on l being at least
            ' the number of interfaces that pass the filter below.
            ReDim Preserve ipaddress(l - 1)
            jh = 0
            cmd30 = New OleDbCommand(strquery1, con)
            cmd30.Parameters.AddWithValue("@dev", If(nexthop_dev, ""))
            cmd30.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
            datareader = cmd30.ExecuteReader()
            While datareader.Read()
                Dim backint_nextipup_check As Boolean = False
                Dim nxt_mpls_enalbled As Boolean
                If (datareader(1) <> "") And (datareader(1) <> "UA") Then
                    nextdev_int = datareader(1)
                    nextdev = datareader(2)
                    Dim devnum As Integer = functoret_devnumfrom_routdevtable(datareader(0))
                    nxt_mpls_enalbled = checkmplsenabled(nextdev, devnum, datareader(0))
                    backint_nextipup_check = interfaceup_check(nextdev_int)
                End If
                ' A row is kept only if its ip is not nexthop_ip, "", "UA", "Unassigned" in any
                ' letter case, ip_current or ip_prev.
                If (datareader(1) <> nexthop_ip) And ((datareader(1) <> "UA") And (datareader(1) <> "")) And _
                 (StrComp(datareader(1), "Unassigned", vbTextCompare) <> 0) And (datareader(1) <> ip_current) _
                 And (datareader(1) <> ip_prev) Then
                    ' nextdev holds the interface name, and UCase makes the loopback test
                    ' case-insensitive. For example, "Loopback0" is skipped.
                    If InStr(UCase(nextdev), "LOOPBACK") = 0 Then
                        ipaddress(jh) = datareader(1)
                        jh = jh + 1
                    End If
                End If
            End While
            ' i points at the last collected candidate, so with three kept rows the candidates are
            ' tried as i = 2, 1, 0.
            i = jh - 1
            datareader.Close()
        Else
            ' With no levels the loop is skipped entirely. path is reset to a single blank slot,
            ' which the append code below then reuses.
            i = -1
            ReDim path(0)
            uip_index1 = 0
        End If
        Dim k As Integer = 0
        Dim counter22 As Integer = 0
        Dim src1_ip As String
        While i >= 0
            src1_ip = ipaddress(i)
            While i >= 0
                src1_ip = ipaddress(i)
                For counter1 = 0 To UBound(used_ip, 1)
                    If src1_ip = used_ip(counter1) Then
                        dev_found_not = True
                        GoTo nextim
                    End If
                Next
nextim:
                ' Trace: path {a,b} and candidate c. The first pass finds c new, appends it to get
                ' {a,b,c} and explores it. If that exploration returns "", i is unchanged, so the
                ' next pass finds c in used_ip, cuts path back to {a,b} and moves on to i-1.
                If dev_found_not = True Then
                    dev_found_not = False
                    '---------------------------deleting the repetation in path----------------------------
                    For k = 0 To UBound(path, 1)
                        If path(k) = src1_ip Then
                            ' Cuts path just before the first occurrence. For example, path
                            ' {a,b,c,d} with src1_ip = c becomes {a,b}. A match at slot 0 leaves
                            ' one blank slot.
                            If k = 0 Then ReDim path(0) Else ReDim Preserve path(k - 1)
                            GoTo ogoto
                        End If
                    Next
ogoto:
                    i = i - 1
                Else
                    uip_index = uip_index + 1
                    ' A blank last slot is reused instead of grown. {""} puts the candidate in
                    ' slot 0, while {a} puts it in slot 1.
                    If path(UBound(path, 1)) <> "" Then
                        counter22 = UBound(path, 1) + 1
                    Else
                        counter22 = UBound(path, 1)
                    End If
                    ReDim Preserve used_ip(uip_index)
                    ReDim Preserve path(counter22)
                    used_ip(uip_index) = src1_ip
                    path(counter22) = src1_ip
                    ' non_backbone_router is never changed from True, so every append jumps
                    ' straight to the exploration step without decrementing i.
                    If non_backbone_router = True Then
                        GoTo sameredo1
                    End If
                End If
            End While
sameredo1:
            If i < 0 Then
                Exit While
            End If
            Dim dev_found As String
            ' A non-empty result has the form "index#ip". For "2#x", i becomes 2 and ipaddress is
            ' resized to three slots with x in the last one, so the walk resumes from that entry.
            dev_found = fetch_therecords_forsrc1_ip_formpls(src1_ip, used_ip, uip_index, i, ipaddress)
            If dev_found <> "" Then
                Dim ssplit As String()
                ssplit = Split(dev_found, "#")
                i = ssplit(0)
                ReDim Preserve ipaddress(i)
                ipaddress(i) = ssplit(1)
            End If
        End While
        If i > 0 Then
            condfor_kgreaterthanzero(ipaddress, i, used_ip, nexthop_dev, uip_index)
        End If
        ReDim ipaddress(0)
        uip_index = uip_index + 1
    End Sub
    ''' <summary>
    ''' Finds the device that owns the entry at k+1, then scans ipaddress from k onward for the
    ''' first entry owned by a different device and keeps that device name in diff_dev. It needs k+1
    ''' to be within the array.
    ''' </summary>
    Private Sub condfor_kgreaterthanzero_formpls(ByVal ipaddress() As String, ByVal k As Integer, ByVal used_ip() As String, ByVal nexthop_dev As String, ByVal uip_index As Integer)
        Dim diff_dev As String
        Dim dev_name_here As String = ""
        Dim cmd1 As OleDbCommand
        Dim datareader2 As OleDbDataReader
        Dim te As Integer
        Dim nexthop_ips As String
        Dim icounter1 As String
        Dim ibino As String
        nexthop_ips = ipaddress(k + 1)
        cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?", con)
        cmd1.Parameters.AddWithValue("@ip", If(nexthop_ips, ""))
        datareader2 = cmd1.ExecuteReader()
        ' If no row is found, dev_name_here stays "", so the first scanned entry that has any
        ' device counts as different.
        If datareader2.HasRows = True Then
            datareader2.Read()
            dev_name_here = datareader2(0)
        End If
        datareader2.Close()
        For te = k To UBound(ipaddress)
            icounter1 = ipaddress(te)
            cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?", con)
            cmd1.Parameters.AddWithValue("@ip", If(icounter1, ""))
            datareader2 = cmd1.ExecuteReader()
            If datareader2.HasRows = True Then
                datareader2.Read()
                If dev_name_here <> datareader2(0) Then
                    diff_dev = datareader2(0)
                    ' The reader is closed here because Exit For would otherwise skip the Close at
                    ' the end of the loop body.
                    datareader2.Close()
                    Exit For
                End If
            End If
            datareader2.Close()
        Next
        ibino = diff_dev
    End Sub
    ''' <summary>
    ''' Follows the stored next hop of src1_ip. An accepted hop is appended to used_ip and path and
    ''' then scanned on its device. A valid but rejected hop removes the last path slot, which holds
    ''' src1_ip as appended by condfor_l_formpls. The function returns "" unless the scan produces a
    ''' result.
    ''' </summary>
    Private Function fetch_therecords_forsrc1_ip_formpls(ByVal src1_ip As String, ByVal used_ip() As String, ByVal uip_index As Integer, ByVal k As Integer, ByRef ipaddress() As String) As String
        Dim given_instr As Integer
        Dim c As Integer
        Dim dev_cctype As String
        Dim str As String = ""
        Dim int1, next_hop_ip, next_hop_mask As String
        Dim cmd1 As OleDbCommand
        Dim datareader2 As OleDbDataReader
        Dim given_instr1 As Integer
        Dim route_check As Boolean
        Dim mpls_enabled As Boolean
        Dim used_int, int_up_chk As Boolean
        Dim rvalue As String = ""
        int1 = ""
        next_hop_ip = ""
        next_hop_mask = ""
        str = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name], [" & riptbl & _
        "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & _
        "].[int_status],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & _
        rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? "
        dev_cctype = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? "
        cmd1 = New OleDbCommand(dev_cctype, con)
        cmd1.Parameters.AddWithValue("@ip", If(src1_ip, ""))
        datareader2 = cmd1.ExecuteReader()
        ' The first query is closed unread. The row that is used comes from the second execution
        ' below.
        datareader2.Close()
        cmd1 = New OleDbCommand(str, con)
        cmd1.Parameters.AddWithValue("@ip", If(src1_ip, ""))
        datareader2 = cmd1.ExecuteReader()
        If datareader2.HasRows = True Then
            datareader2.Read()
            int_up_chk = False
            ' Column 4 is next_hop_devname, column 3 is next_hop_ip and column 5 is
            ' next_hop_intname. The MPLS check below combines the next-hop device number with its
            ' interface name.
            int1 = datareader2(4)
            next_hop_ip = datareader2(3)
            next_hop_mask = datareader2.Item("next_hopmask")
            If (next_hop_ip <> "") And (next_hop_ip <> "UA") Then
                int_up_chk = interfaceup_check(next_hop_ip)
                given_instr = functoret_devnumfrom_routdevtable(int1)
                mpls_enabled = checkmplsenabled(datareader2(5), given_instr, int1)
            End If
        End If
        datareader2.Close()
        used_int = False
        ' A next hop that appears in current_dev_int or source_dev_int is refused, even when every
        ' other test passes.
        For c = 0 To UBound(current_dev_int, 1)
            If next_hop_ip = current_dev_int(c) Then
                used_int = True
                Exit For
            End If
        Next
        Dim used_int1 As Boolean
        used_int1 = False
        For c = 0 To UBound(source_dev_int, 1)
            If next_hop_ip = source_dev_int(c) Then
                used_int1 = True
                Exit For
            End If
        Next
        If (next_hop_ip <> "UA") And (next_hop_ip <> "") And (next_hop_ip <> "NA") Then
            ' The subnet test is made on src1_ip, not on the next hop.
            route_check = route_subnetcal(src1_ip)
        End If
        If (next_hop_ip <> "UA") And (next_hop_ip <> "") And (next_hop_ip <> "NA") And (next_hop_ip <> ip_current) And (next_hop_ip <> ip_prev) And (used_int = False) And (used_int1 = False) And route_check = True And int_up_chk = True And mpls_enabled = True Then
            uip_index = uip_index + 1
            ' The same blank-slot reuse as in condfor_l_formpls applies: a filled last slot grows
            ' path by one.
            If path(UBound(path, 1)) <> "" Then
                given_instr1 = UBound(path, 1) + 1
            Else
                given_instr1 = UBound(path, 1)
            End If
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(given_instr1)
            used_ip(uip_index) = next_hop_ip
            path(given_instr1) = next_hop_ip
            Dim l2_route As Boolean
            ' The layer-2 result and next_hop_mask are passed on to guide the scan of the next
            ' device.
            l2_route = l2_routechecking2(next_hop_ip)
            rvalue = fetch_therecords_for_otherip_formpls(next_hop_ip, int1, l2_route, used_ip, ipaddress, k, next_hop_mask, uip_index)
        ElseIf (next_hop_ip <> "UA") And (next_hop_ip <> "") And (next_hop_ip <> "NA") Then
            k = k - 1
            given_instr1 = UBound(path, 1) - 1
            ReDim Preserve path(given_instr1)
        End If
        Return rvalue
    End Function
    ''' <summary>
    ''' Scans every interface of nexthop_dev1. If one of them is des_ip with MPLS enabled,
    ''' calculatepath is called. Otherwise the two check helpers decide the next step and return the
    ''' result string that condfor_l_formpls splits on "#".
    ''' </summary>
    Private Function fetch_therecords_for_otherip_formpls(ByVal nexthop_ip1 As String, ByVal nexthop_dev1 As String, ByVal l2_route As Boolean, _
    ByVal used_ip() As String, ByRef ipaddress() As String, ByVal k As Integer, ByVal nexthop_mask1 As String, ByVal uip_index As Integer) As String
        Dim mpls_enabled, nextipup_check As Boolean
        Dim cmd As OleDbCommand
        Dim dev_num As Integer
        Dim datareader As OleDbDataReader
        Dim nextdev_int, nextdev_name As String
        Dim strquery, strquery1 As String
        ' strquery embeds the device name as quoted text with single quotes doubled, for the check
        ' helpers. strquery1 uses a parameter for the scan done here.
        strquery = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name],[" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = '" & If(nexthop_dev1, "").Replace("'", "''") & "' "
        strquery1 = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? "
        cmd = New OleDbCommand(strquery1, con)
        cmd.Parameters.AddWithValue("@dev", If(nexthop_dev1, ""))
        datareader = cmd.ExecuteReader()
        While datareader.Read()
            nextipup_check = False
            ' mpls_enabled is not reset per row, so a row whose ip is "" or "UA" keeps the value
            ' from the previous row.
            If (datareader(1) <> "") And (datareader(1) <> "UA") Then
                nextdev_int = datareader(1)
                nextdev_name = datareader(2)
                dev_num = functoret_devnumfrom_routdevtable(datareader(0))
                mpls_enabled = checkmplsenabled(nextdev_name, dev_num, datareader(0))
                nextipup_check = interfaceup_check(nextdev_int)
            End If
            ' The reader is closed before calculatepath because Exit Function would otherwise
            ' leave it open. The function then returns Nothing, which VB's <> treats as equal to
            ' "", so the caller sees no result.
            If (datareader(1) = des_ip) And (mpls_enabled = True) Then
                datareader.Close()
                calculatepath()
                Exit Function
            End If
        End While
        datareader.Close()
        ' The mpls_enabled passed on here is the value left by the last row the loop read.
        Dim intervening_rk As Integer = condfor_l_check1_formpls(strquery, nexthop_ip1, used_ip, mpls_enabled)
        Dim gl As Boolean
        Dim value_returned As String = condfor_l_check2_formpls(intervening_rk, strquery, ipaddress, nexthop_ip1, used_ip, k, nexthop_dev1, nexthop_mask1, gl, uip_index, mpls_enabled)
        Return value_returned
    End Function
End Module
