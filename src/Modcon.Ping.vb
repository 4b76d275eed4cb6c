' Simulates router-style command output: it builds a canned running configuration from a
' per-device variables table, resumes a telnet session by finding the typed target in that table,
' and answers ping commands by checking the device and interface tables. Results go back through
' shared module state rather than return values, mainly `response`, `prompt`, `deviceused`,
' `device`, `dev_used_ind` and `ping_success`. For ping, `checkforping` splits `query_rec` and
' picks a branch. Each branch sets `src_dev` and `start_dev`, calls `route_ping` one or more times
' and clears both afterwards. `route_ping` tries a direct interface match first, then a NAT
' inside-global match, and finally a path search.
Imports System.Data.OleDb
Imports System.Data
Imports System.Windows.Forms

Partial Module Modcon

    ''' <summary>
    ''' Each variable is read from the first row returned for its `Config_Variable`, using the
    ''' column whose name equals `deviceused` ignoring case. A variable with no row or no matching
    ''' column stays an empty string in the output.
    ''' </summary>
    Private Function fetch_runningconfdet() As String
        Dim prev_dev As String = ""
        Dim fetch_str As String = ""
        Dim dev, fasteth, fastethmask, fastethstatus As String
        dev = "" : fasteth = "" : fastethmask = "" : fastethstatus = ""

        Dim oledb_dataad As OleDbDataAdapter
        Dim dt As DataTable
        Dim qryresstr1 As String
        Dim intk As Integer
        ' One DataTable is reused for all four queries. `Rows.Clear` keeps the schema loaded by
        ' the first `Fill`, so each later `Fill` only adds that query's rows.
        dt = New DataTable
        oledb_dataad = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        oledb_dataad.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    dev = row(col)
                    Exit For
                End If
            Next
            ' Only the first returned row is inspected, even if the table has several rows for the
            ' same variable.
            Exit For
        Next
        ' Without this clear, the rows from the previous query would still come first and this
        ' loop would read them again.
        dt.Rows.Clear()
        oledb_dataad = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = " & "'FastEthernet1_ip_address' ", con)
        oledb_dataad.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    fasteth = row(col)
                    Exit For
                End If
            Next
            Exit For
        Next
        dt.Rows.Clear()
        oledb_dataad = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = " & "'FastEthernet1_dec_mask' ", con)
        oledb_dataad.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    fastethmask = row(col)
                    Exit For
                End If
            Next
            Exit For
        Next
        dt.Rows.Clear()
        oledb_dataad = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = " & "'FastEthernet1_shutdown' ", con)
        oledb_dataad.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    fastethstatus = row(col)
                    Exit For
                End If
            Next
            Exit For
        Next


        ' The header text is fixed; only the host name comes from the table.
        fetch_str = "Building configuration..." & vbCrLf & "Current configuration:" & vbCrLf & "!" & vbCrLf & "Version 12.1" & vbCrLf & "no service pad" & vbCrLf & "service timestamps debug uptime" & vbCrLf & "service timestamps log uptime" & vbCrLf & "no service password-encryption!" & _
        vbCrLf & "HostName" & vbCrLf & dev & vbCrLf & "!" & vbCrLf & "!" & vbCrLf & "ip subnet - zero" & vbCrLf & "!" & vbCrLf & "spanning-tree extend system-id" & vbCrLf & "!" & vbCrLf & "!" & vbCrLf & "spanning-tree extend system-id" & vbCrLf & "!" & vbCrLf & "!" & vbCrLf
        ' Adds twelve identical unaddressed port blocks. For example, intk = 3 gives "interface
        ' FastEthernet0/3", then "no ip address" and "!".
        For intk = 1 To 12
            qryresstr1 = "interface FastEthernet0/" & intk & vbCrLf & "no ip address" & vbCrLf & "!" & vbCrLf
            prev_dev = prev_dev + qryresstr1
        Next
        ' The Vlan 1 block carries the three looked-up values (address, mask and shutdown state),
        ' each on its own line after its label.
        qryresstr1 = "interface Vlan 1" & vbCrLf & "ip address" & vbCrLf & fasteth & vbCrLf & "mask address" & vbCrLf & fastethmask & vbCrLf & "no ip route-cache" & vbCrLf & fastethstatus & vbCrLf & "!" & vbCrLf & "ip classless" & vbCrLf & "no ip http server" & vbCrLf & "!" & vbCrLf & "!" & vbCrLf & "line con 0" & vbCrLf & "transport input none" & vbCrLf & "line aux 0" & vbCrLf & "line vty 0 15" & vbCrLf & "!" & vbCrLf & "no scheduler allocate" & vbCrLf & "end"
        prev_dev = prev_dev & vbCrLf & qryresstr1
        fetch_str = fetch_str & vbCrLf & prev_dev
        Return fetch_str

    End Function
    ''' <summary>
    ''' Resumes a telnet session by looking for the second word of `query_rec` among the data cells
    ''' of the hostname and telnetsession_id rows. On a match, the matching column's name becomes
    ''' `deviceused` and its first-row value becomes `device`. Then `dev_used_ind` is looked up in
    ''' the device table, and `response` and `prompt` are reset.
    ''' </summary>
    Private Sub Resume_Telnet()
        Dim cmd As New OleDbCommand
        Dim reader_var, select_res As OleDbDataReader
        Dim col_count, ind, indind As Integer
        col_count = 0 : ind = 0
        Dim qurysplit_tocheck As String = ""
        Dim split_query() As String
        split_query = Split(query_rec, " ")
        cmd = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' or Config_Variable = 'hostname' ", con)

        reader_var = cmd.ExecuteReader()
        ' The first row is consumed here, so both While loops below compare only rows after it.
        reader_var.Read()
        col_count = reader_var.FieldCount
        ' Column 0 holds the variable name. In the routervariables layout every later column is a
        ' device, so columns 1 to FieldCount-1 are compared. The other layout is walked in steps
        ' of 2 from column 2.
        If rvblestble = "routervariables" Then
            While reader_var.Read()
                For indind = 1 To col_count - 1
                    If reader_var(indind) = split_query(1) Then
                        cmd = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' or Config_Variable = 'hostname' ", con)
                        select_res = cmd.ExecuteReader()
                        While select_res.Read()
                            If select_res(0) = "hostname" Then
                                select_res.Close()
                                Exit While
                            End If
                        End While
                        select_res.Close()
                        cmd = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' or Config_Variable = 'hostname' ", con)
                        ' The current reader is closed and the query is reopened so that the name
                        ' and value are taken from the first row at the matched column index, not
                        ' from the row that matched.
                        reader_var.Close()
                        reader_var = cmd.ExecuteReader()
                        reader_var.Read()
                        deviceused = reader_var.GetName(indind)
                        device = reader_var(indind)
                        reader_var.Close()
                        cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
                        cmd.Parameters.AddWithValue("@Device_Name", deviceused)
                        reader_var = cmd.ExecuteReader()
                        ' `dev_used_ind` is left unchanged when the device table has no row for
                        ' this name.
                        If reader_var.HasRows = True Then
                            reader_var.Read()
                            dev_used_ind = CInt(reader_var(0))
                        End If
                        reader_var.Close()
                        response = "nill"
                        prompt = ">"
                        ' Leaves the outer row loop after the first match. Later rows and columns
                        ' are not checked.
                        Exit While
                    End If
                Next
            End While
            reader_var.Close()
        Else
            While reader_var.Read()
                For indind = 2 To col_count Step 2
                    If reader_var(indind) = split_query(1) Then
                        cmd = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' or Config_Variable = 'hostname' ", con)
                        select_res = cmd.ExecuteReader()
                        While select_res.Read()
                            If select_res(0) = "hostname" Then
                                select_res.Close()
                                Exit While
                            End If
                        End While
                        select_res.Close()
                        cmd = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' or Config_Variable = 'hostname' ", con)
                        reader_var.Close()
                        reader_var = cmd.ExecuteReader()
                        reader_var.Read()
                        deviceused = reader_var.GetName(indind)
                        device = reader_var(indind)
                        reader_var.Close()
                        cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
                        cmd.Parameters.AddWithValue("@Device_Name", deviceused)
                        reader_var = cmd.ExecuteReader()
                        If reader_var.HasRows = True Then
                            reader_var.Read()
                            dev_used_ind = CInt(reader_var(0))
                        End If
                        reader_var.Close()
                        response = "nill"
                        prompt = ">"
                        Exit While
                    End If
                Next
            End While

            reader_var.Close()
        End If

    End Sub
    ''' <summary>
    ''' Decides how to ping from the second word of `query_rec`. A target without a dot is treated
    ''' as a host name, resolved, and then routed by device id. A target containing a dot goes to
    ''' the typed-address path.
    ''' </summary>
    Private Sub checkforping()
        Dim match_ind As Integer
        Dim strquerysplit() As String
        Dim match_ind_str As String
        Dim ip_address As String
        strquerysplit = Split(query_rec, " ")
        match_ind_str = strquerysplit(1)
        ip_address = strquerysplit(1)
        match_ind = InStr(match_ind_str, ".")
        pvt_net_dev = deviceused
        source_ip = "" : source_ip = ""
        ' A source address is looked up only when the current device index is not 1. Index 1 is
        ' also the case the other branches handle by pinging from `deviceused` directly.
        If dev_used_ind <> 1 Then
            source_ip = get_source_ip()
        End If
        If match_ind = 0 Then

            ip_address = hostname_resolve(ip_address)

            ' Reset here because the host-name branches may finish without calling `route_ping`,
            ' and they still test `ping_success` when they build the reply.
            ping_success = False
            Dim dev_id As Integer = 0
            dev_id = fetch_deviceid(ip_address)
            ' A device id of 2 sends the resolved name through the switch-address branch. Any
            ' other id uses the other host-name branch.
            If dev_id = 2 Then
                condforping_when_devindistwo_fordotfindzero(ip_address, strquerysplit(1))
            Else
                condforping_when_devindisnottwo_fordotfindzero(ip_address, strquerysplit(1))
            End If


        Else
            condforping_when_ipaddresstyped(match_ind_str)
        End If
    End Sub
    ''' <summary>
    ''' When the device index is not 1, every router from `mast_rout_lookup` is tried as the source,
    ''' starting at index 1. For each source, the alternative addresses from `mast_lookup` are tried
    ''' in order, or the typed address alone if there are none. The first success stops both loops.
    ''' </summary>
    Private Sub condforping_when_ipaddresstyped(ByVal ip_add As String)
        Dim rem_str As String = ""
        Dim match_pat(), patternstr() As String
        Dim intctr, intcount, intsscount, inttempl As Integer

        ReDim match_pat(0) : ReDim patternstr(0)
        If dev_used_ind <> 1 Then
            match_pat = mast_rout_lookup()
            ping_success = False
            ' Index 0 of these lookup arrays is never used as a candidate, so an upper bound of 0
            ' means no candidates. In that case `ping_success` stays False and the unreachable
            ' message is produced.
            If UBound(match_pat) > 0 Then
                For intctr = 1 To UBound(match_pat)
                    src_dev = match_pat(intctr)
                    start_dev = match_pat(intctr)
                    ' Each candidate is routed without changing ip_add, which the next router uses
                    ' again.
                    rem_str = ip_add
                    des_ip1 = ip_add
                    patternstr = mast_lookup(ip_add)
                    If UBound(patternstr) > 0 Then
                        For intcount = 1 To UBound(patternstr)
                            ping_success = route_ping(patternstr(intcount))
                            If ping_success = True Then
                                Exit For
                            End If
                        Next
                    Else
                        ping_success = route_ping(ip_add)
                    End If
                    If ping_success = True Then
                        Exit For
                    End If
                Next
            End If
            ' This overwrites any `response` that `route_ping` set. Both messages report the
            ' address as typed, not the alternative that succeeded.
            If ping_success = False Then
                response = "Trying " & ip_add & vbCrLf & "% Destination unreachable; gateway or host down"
            Else
                response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & rem_str & " ," & vbCrLf & _
                "Timeout is 2 seconds:" & vbCrLf & _
                " !!!!! " & vbCrLf & _
                "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
            End If
            ' Cleared so a later `route_ping` or `glob_ip_dest` call does not reuse this ping's
            ' source device.
            src_dev = "" : start_dev = ""

        Else
            condforping_whenipaddresstyped_forrouter(ip_add)
        End If
    End Sub
    ''' <summary>
    ''' Pings from the current device itself, trying each alternative address from `mast_lookup` and
    ''' falling back to the typed address if there are none.
    ''' </summary>
    Private Sub condforping_whenipaddresstyped_forrouter(ByVal ip_add As String)

        Dim strrem As String = ""
        Dim ip_add_patts() As String
        Dim i, j, ip_ln As Integer
        src_dev = deviceused
        start_dev = deviceused

        ReDim ip_add_patts(0)

        src_dev = deviceused
        start_dev = deviceused
        strrem = ip_add
        ip_add_patts = mast_lookup(ip_add)
        If UBound(ip_add_patts) > 0 Then
            For i = 1 To UBound(ip_add_patts)
                ' `ip_add` is overwritten with each alternative. After a full failure, the
                ' unreachable message names the last alternative tried, while a success names the
                ' typed address kept in `strrem`. With alternatives A and B that both fail, the
                ' message says "Trying B".
                ip_add = ip_add_patts(i)
                ping_success = route_ping(ip_add)
                If ping_success = True Then
                    Exit For
                End If
            Next
        Else
            ping_success = route_ping(ip_add)
        End If
        If ping_success = False Then
            response = "Trying " & ip_add & vbCrLf & "% Destination unreachable; gateway or host down"
        Else
            response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & strrem & " ," & vbCrLf & _
            "Timeout is 2 seconds:" & vbCrLf & _
            " !!!!! " & vbCrLf & _
            "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
        End If
        src_dev = "" : start_dev = ""

    End Sub

    ''' <summary>
    ''' Handles a host-name ping when the device id is 2. The name is first mapped to a switch
    ''' address, and that address is routed either from each router candidate or from `deviceused`,
    ''' depending on the device index.
    ''' </summary>
    Private Sub condforping_when_devindistwo_fordotfindzero(ByVal host_name As String, ByVal strquerysplit As String)
        Dim proceed_ping As Boolean
        Dim rem_str, switchip As String
        Dim match_pat(), patternstr() As String
        Dim intctr, intctr1, intcount, intcount1, intsscount, inttempl As Integer
        rem_str = ""
        ReDim match_pat(0) : ReDim patternstr(0)

        switchip = CStr(functo_ret_switchipaddress(host_name))
        ' Pinging is attempted only for a real address: not empty, not "UA", and not "Unassigned"
        ' in any letter case. Otherwise `proceed_ping` keeps its default of False and the reply is
        ' unreachable.
        If switchip <> "" And switchip <> "UA" And StrComp(switchip, "Unassigned", CompareMethod.Text) <> 0 Then
            proceed_ping = True
            If dev_used_ind <> 1 Then
                match_pat = mast_rout_lookup()
                If UBound(match_pat) > 0 Then
                    For intctr = 1 To UBound(match_pat)
                        src_dev = match_pat(intctr)
                        start_dev = match_pat(intctr)
                        rem_str = switchip
                        patternstr = mast_lookup(switchip)
                        If UBound(patternstr) > 0 Then
                            For intcount = 1 To UBound(patternstr)
                                ping_success = route_ping(patternstr(intcount))
                                If ping_success = True Then
                                    Exit For
                                End If
                            Next
                        Else
                            ping_success = route_ping(switchip)
                        End If
                        If ping_success = True Then
                            Exit For
                        End If
                    Next
                End If
            Else
                src_dev = deviceused : start_dev = deviceused
                rem_str = switchip
                patternstr = mast_lookup(switchip)
                If UBound(patternstr) > 0 Then
                    For intcount = 1 To UBound(patternstr)
                        ' As in the router variant, the tried alternative replaces `switchip`.
                        ' `rem_str` keeps the first switch address for the success message.
                        switchip = patternstr(intcount)
                        ping_success = route_ping(switchip)
                        If ping_success = True Then
                            Exit For
                        End If
                    Next
                Else
                    ping_success = route_ping(switchip)
                End If

            End If
        End If
        If proceed_ping = False Or ping_success = False Then
            response = "Trying " & strquerysplit & vbCrLf & "% Destination unreachable; gateway or host down"

        Else
            response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & rem_str & " ," & vbCrLf & _
            "Timeout is 2 seconds:" & vbCrLf & _
            " !!!!! " & vbCrLf & _
            "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
        End If
        src_dev = "" : start_dev = ""

    End Sub

    ''' <summary>
    ''' Decides reachability of `ip_add` in three stages, reading `start_dev` and `src_dev` from the
    ''' caller. The first stage is an active interface on `start_dev` with that address, judged by
    ''' `checkforsubinterface`. The second is a NAT inside-global entry on `src_dev`. The third is a
    ''' path search from `src_dev`'s addressed interfaces. It also writes a success `response`,
    ''' which callers may later overwrite.
    ''' </summary>
    Private Function route_ping(ByVal ip_add As String) As Boolean
        Dim count, count1 As Integer
        Dim ping_cmd As OleDbCommand
        Dim ping_reader As OleDbDataReader
        Dim strded As String
        count = 0 : route_ping = False
        ' `des_ip` and the two indexes are module state read by the helper calls below, so they
        ' are set before any of them run.
        des_ip = ip_add
        currentip_index = 0 : path_intiindex = 0
        ping_cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip],[" + riptbl + "].[int_status] FROM " + rdevtble + _
        " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref]", con)
        ping_reader = ping_cmd.ExecuteReader
        While ping_reader.Read()
            ' The match needs all four conditions: same address, same device, an address other
            ' than "UA", and `int_status` True. The first matching row decides the result without
            ' trying the later stages.
            If ping_reader(1) = des_ip And ping_reader(0) = start_dev And ping_reader(1) <> "UA" And ping_reader(2) = True Then
                route_ping = checkforsubinterface()
                ' The reader is closed before returning on both outcomes.
                ping_reader.Close()
                If route_ping = True Then
                    response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & ip_add & " ," & vbCrLf & _
                    "Timeout is 2 seconds:" & vbCrLf & _
                    " !!!!! " & vbCrLf & _
                    "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
                    Return True
                Else
                    Return False
                End If
            End If
        End While
        ping_reader.Close()
        ' A NAT match counts as reachable even when no interface carries the address.
        If glob_ip_dest() = True Then

            response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & ip_add & " ," & vbCrLf & _
            "Timeout is 2 seconds:" & vbCrLf & _
            " !!!!! " & vbCrLf & _
            "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
            Return True
        End If
        count = 0
        ping_cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip],[" + riptbl + "].[int_status] FROM " + rdevtble + _
        " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref]", con)

        ping_reader = ping_cmd.ExecuteReader
        ' First pass only counts the usable interface addresses of `src_dev` (not "UA" and not
        ' empty), so the array below can be sized exactly. A device with three such interfaces
        ' gets indexes 0 to 2.
        While ping_reader.Read()
            If ping_reader(0) = src_dev And (ping_reader(1) <> "UA" And ping_reader(1) <> "") Then
                count = count + 1
            End If
        End While
        ping_reader.Close()
        ' With a count of 0 the array is not resized.
        If count > 0 Then
            ReDim source_dev_int(count - 1)
        End If
        ping_cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip],[" + riptbl + "].[int_status] FROM " + rdevtble + _
        " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref]", con)
        ping_reader = ping_cmd.ExecuteReader
        count = 0
        ' Second pass over the same join fills the array in row order. It uses the same filter as
        ' the counting pass, so the two counts agree.
        While ping_reader.Read()
            If ping_reader(0) = src_dev And (ping_reader(1) <> "UA" And ping_reader(1) <> "") Then
                source_dev_int(count) = ping_reader(1)
                count = count + 1
            End If
        End While
        ping_reader.Close()
        count1 = 0
        ' The path state is reset to single-element arrays before the search, so results from an
        ' earlier ping cannot leak into this one.
        ReDim all_paths_ind(count1)
        all_paths_ind(count1) = 0
        ReDim all_paths(0)
        find_src_dev_category()
        path_find()
        ' Index 0 of `all_paths` does not count as a path, so reachability needs an upper bound of
        ' at least 1 after `path_find`.
        If UBound(all_paths) <= 0 Then
            route_ping = False
        Else
            route_ping = True
        End If
        ip_next = "" : ip_prev = "" : ip_current = ""


    End Function

    ''' <summary>
    ''' Returns True when `src_dev` has NAT enabled (`nat_status` = 1) and has an inside-global
    ''' address equal to `des_ip`. It reads both values from module state set by `route_ping`.
    ''' </summary>
    Public Function glob_ip_dest() As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader : Dim glob_ip As String


        cmd = New OleDbCommand("SELECT [" + tbl_nat_inout + "].[inside_global] FROM " + tbl_nat_dev + " INNER JOIN " + tbl_nat_inout + _
    " ON [" + tbl_nat_dev + "].[dev_no]=[" + tbl_nat_inout + "].[ref] where [" + tbl_nat_dev + "].[dev_name] = ? and [" + tbl_nat_dev + "].[nat_status] = 1 and [" + tbl_nat_inout + "].[inside_global] = ? ", con)
        ' OleDb binds `?` placeholders by position, so these parameters must be added in the order
        ' the query uses them. Nothing is replaced with an empty string so the command always gets
        ' a value.
        cmd.Parameters.AddWithValue("@dev_name", If(src_dev, ""))
        cmd.Parameters.AddWithValue("@inside_global", If(des_ip, ""))

        reader = cmd.ExecuteReader()
        If reader.HasRows = True Then
            glob_ip_dest = True

        Else
            glob_ip_dest = False
        End If
        reader.Close()

    End Function

    ''' <summary>
    ''' Performs only the first stage of `route_ping`: an active interface on `start_dev` whose
    ''' address equals `des_ip`, confirmed by `checkforsubinterface`. It returns False without
    ''' trying NAT or a path search. The `des_ip` it compares with comes from module state, not from
    ''' `ip_add`, which only appears in the message.
    ''' </summary>
    Private Function pingsame_device(ByVal ip_add As String) As Boolean
        Dim ping_cmd As OleDbCommand
        Dim ping_reader As OleDbDataReader
        Dim in_net As Boolean
        pingsame_device = False
        in_net = False
        ping_cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip],[" + riptbl + "].[int_status] FROM " + rdevtble + _
        " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref]", con)
        ping_reader = ping_cmd.ExecuteReader

        While ping_reader.Read()
            If ping_reader(1) = des_ip And ping_reader(0) = start_dev And ping_reader(1) <> "UA" And ping_reader(2) = True Then
                in_net = checkforsubinterface()
                If in_net Then

                    response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & ip_add & " ," & vbCrLf & _
                    "Timeout is 2 seconds:" & vbCrLf & _
                    " !!!!! " & vbCrLf & _
                    "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
                    pingsame_device = True
                Else
                    pingsame_device = False
                End If
                ' Closed on the match path here, and at the end when no row matched.
                ping_reader.Close()
                Exit Function
            End If
        End While
        ping_reader.Close()

    End Function

End Module
