' Builds simulated traceroute and IPv6 ping replies by walking device and interface tables over
' the shared OleDb connection and writing the reply text into the module-level response. The
' traceroute entry picks source devices and candidate addresses, then calls route_trace on each
' pair until one succeeds. route_trace either finds the destination on the starting device or
' collects candidate paths in all_paths through path_find and lets find_shortpath choose the
' cheapest. The IPv6 ping grows the module-level path hop by hop through fetch_nexthopdev_detail.
' These routines communicate only through module state, so src_dev, start_dev and des_ip must be
' set before the search routines run.
Imports System.Data.OleDb
Partial Module Modcon

    ''' <summary>
    ''' When dev_used_ind is not 1, each device from mast_rout_lookup becomes both source and start
    ''' device in turn. Index 0 of these lookup arrays is skipped; real entries start at 1. For each
    ''' device, the candidates from mast_lookup are traced until one succeeds, and the typed address
    ''' itself is traced when there are none. Otherwise the router variant traces from the current
    ''' device.
    ''' </summary>
    Private Sub procfor_tracerout_whenipaddresstyped(ByVal ip_add As String)
        Dim masterdev_cmd As OleDbCommand
        Dim masterdev_rdr As OleDbDataReader
        Dim addedip_addr As String
        Dim ip_loopbk(0) As String
        Dim mastrip_lkup(0) As String
        Dim mastip_ind As Integer
        Dim dev_cnt As Integer
        If dev_used_ind <> 1 Then


            ip_loopbk = mast_rout_lookup()
            addedip_addr = ip_add
            ' A result holding only the index-0 slot runs no trace and leaves response as it was.
            If UBound(ip_loopbk) > 0 Then
                For dev_cnt = 1 To UBound(ip_loopbk)
                    src_dev = ip_loopbk(dev_cnt)
                    start_dev = ip_loopbk(dev_cnt)
                    ' ip_add is overwritten by each candidate below, so the typed address is kept
                    ' in addedip_addr for the reply text and restored here for each device.
                    ip_add = addedip_addr
                    mastrip_lkup = mast_lookup(ip_add)
                    If UBound(mastrip_lkup) > 0 Then
                        For mastip_ind = 1 To UBound(mastrip_lkup)
                            ip_add = mastrip_lkup(mastip_ind)

                            ' The typed address goes along as the second argument, so the reply
                            ' can name it when it differs from the candidate. The first success
                            ' ends the search for this device.
                            ping_success = route_trace(ip_add, addedip_addr)
                            If ping_success = True Then

                                Exit For
                            End If
                        Next
                    Else
                        ping_success = route_trace(ip_add, addedip_addr)
                    End If

                    If ping_success = True Then
                        ' Only a successful trace from a device other than deviceused gets here,
                        ' and only when the destination was not already a live interface on the
                        ' start device. ping_same is set by function_for_pingsame_device and is
                        ' not cleared in this routine.
                        If Not src_dev = deviceused And ping_same = False Then
                            masterdev_cmd = New OleDbCommand("select mast_ip from sw_riplist where mast_dev = ?", con)
                            masterdev_cmd.Parameters.AddWithValue("@mast_dev", If(src_dev, ""))
                            masterdev_rdr = masterdev_cmd.ExecuteReader
                            If masterdev_rdr.HasRows Then
                                masterdev_rdr.Read()
                                mastrip_lkup(UBound(mastrip_lkup)) = masterdev_rdr.Item(0)
                            End If
                            masterdev_rdr.Close()
                            response = response & vbNewLine
                        End If

                    End If
                Next
            End If
        Else
            procfor_traceroute_whenipaddresstyped_forrouter(ip_add)
        End If
    End Sub

    ''' <summary>
    ''' Traces from deviceused itself, trying the mast_lookup candidates in order and falling back
    ''' to the typed address. If every attempt fails, the reply becomes the destination-unreachable
    ''' text. src_dev and start_dev are cleared afterwards so later commands do not reuse them.
    ''' </summary>
    Private Sub procfor_traceroute_whenipaddresstyped_forrouter(ByVal ip_add As String)

        src_dev = deviceused
        start_dev = deviceused
        Dim addedip_addr As String
        Dim ip_loopbk(0) As String

        src_dev = deviceused
        start_dev = deviceused
        addedip_addr = ip_add
        ip_loopbk = mast_lookup(ip_add)

        If UBound(ip_loopbk) > 0 Then
            For ipcount = 1 To UBound(ip_loopbk)
                ip_add = ip_loopbk(ipcount)

                ping_success = route_trace(ip_add, addedip_addr)
                If ping_success = True Then
                    Exit For
                End If
            Next
        Else
            ping_success = route_trace(ip_add, addedip_addr)

        End If
        If ping_success = False Then
            response = vbNewLine & "Trying " & addedip_addr & vbNewLine & "% Destination unreachable; gateway or host down"
        End If
        src_dev = ""
        start_dev = ""
    End Sub
    ''' <summary>
    ''' Returns True when a route from src_dev to ip_add is found and leaves the trace text in
    ''' response. ip_add1 is the typed address and is added as a final line when it differs. des_ip
    ''' is set first because the helpers compare against it rather than against the parameters.
    ''' </summary>
    Private Function route_trace(ByVal ip_add As String, ByVal ip_add1 As String) As Boolean
        Dim old_res As String = ""
        Dim i As Integer
        currentip_index = 0
        path_intiindex = 0

        des_ip = ip_add
        ' The destination is a live interface on start_dev, so the helper has already written a
        ' one-line reply and no path search runs.
        If function_for_pingsame_device(ip_add, ip_add1) = True Then
            route_trace = True

        Else

            Dim routdbcmd As OleDbCommand
            Dim routdbrdr As OleDbDataReader
            ' The same join is read twice: once to count src_dev's addressed interfaces (not UA,
            ' not empty) and size source_dev_int, then again to fill it. With a count of 0 the
            ' array is not resized and keeps its earlier contents.
            routdbcmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
            routdbrdr = routdbcmd.ExecuteReader
            Dim count As Integer = 0
            While routdbrdr.Read
                If routdbrdr.Item(0) = src_dev And (routdbrdr.Item(1) <> "UA" And routdbrdr.Item(1) <> "") Then
                    count = count + 1
                End If
            End While
            routdbrdr.Close()
            If count > 0 Then
                ReDim source_dev_int(count - 1)
            End If
            count = 0
            routdbcmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
            routdbrdr = routdbcmd.ExecuteReader
            While routdbrdr.Read
                If routdbrdr.Item(0) = src_dev And (routdbrdr.Item(1) <> "UA" And routdbrdr.Item(1) <> "") Then
                    source_dev_int(count) = routdbrdr.Item(1)
                    count = count + 1
                End If
            End While
            routdbrdr.Close()
            Dim j As Integer
            j = 0
            ' all_paths_ind holds the segment start offsets into all_paths. Starting both as
            ' single-element arrays gives path_find an empty list to append the first paths to.
            ReDim all_paths_ind(j)
            all_paths_ind(j) = 0
            ReDim all_paths(0)
            find_src_dev_category()
            path_find()

            Dim k As Integer
            k = 1
            ' UBound(all_paths_ind) is re-read on every pass, so segments that path_find appends
            ' during this loop are walked too. Segment k runs from all_paths_ind(k-1) to
            ' all_paths_ind(k)-1 and is read in pairs, walked backwards. For example,
            ' all_paths_ind = {0, 6} with k = 1 visits i = 4, 2, 0.
            While k <= UBound(all_paths_ind)
                Dim checki As Integer
                checki = all_paths_ind(k) - 2
                j = all_paths_ind(k - 1)
                For i = checki To j Step -2

                    ip_prev = ""
                    path_intiindex = all_paths_ind(k - 1)
                    ' For each hop that is not the destination, ip_prev is set only when an
                    ' earlier element of the same segment exists and is not des_ip. src_dev then
                    ' becomes the next_hop_devname recorded for ip_next, or keeps its value if no
                    ' row matches. path_find then extends the search from there.
                    If Not all_paths(i) = des_ip Then
                        ip_current = all_paths(i)
                        currentip_index = i
                        ip_next = all_paths(i + 1)
                        If i > all_paths_ind(k - 1) And i > 0 Then
                            If Not all_paths(i - 1) = des_ip Then
                                ip_prev = all_paths(i - 1)
                            End If
                        End If

                        Dim next_hop_devcmd As OleDbCommand
                        Dim next_hop_devrdr As OleDbDataReader
                        next_hop_devcmd = New OleDbCommand("SELECT next_hop_devname from " & riptbl & " where ip = ? ", con)
                        next_hop_devcmd.Parameters.AddWithValue("@ip", If(ip_next, ""))
                        next_hop_devrdr = next_hop_devcmd.ExecuteReader()
                        If next_hop_devrdr.HasRows Then
                            next_hop_devrdr.Read()
                            src_dev = next_hop_devrdr.Item(0)
                        End If
                        next_hop_devrdr.Close()
                        path_find()
                    End If
                Next

                k = k + 1
            End While

            ip_next = ""
            ip_prev = ""
            ip_current = ""
            response = ""

            Dim ind As Integer
            ' find_shortpath sets leaset_path_end to the last index of the chosen path. It stays 0
            ' when no path was recorded, and then the trace fails.
            ind = find_shortpath()
            If leaset_path_end > 0 Then

                For i = ind To leaset_path_end

                    ' Consecutive duplicates are skipped, so pairs (a,b),(b,c) print a, b and c
                    ' once each.
                    If all_paths(i) <> old_res Then
                        response = response & vbNewLine & "Type escape sequence to abort." & vbNewLine & "Tracing route to  " & all_paths(i) & " 1000 msec 8 msec 4 msec "
                        old_res = all_paths(i)
                    End If
                    route_trace = True
                Next

                If route_trace = True Then
                    ' After the loop, i is leaset_path_end + 1, so all_paths(i - 1) is the last
                    ' address printed. The destination gets its own line only if it was not that
                    ' address.
                    If Not all_paths(i - 1) = ip_add Then

                        response = response & vbNewLine & "Type escape sequence to abort." & vbNewLine & "Tracing route to  " & ip_add & " 1000 msec 8 msec 4 msec"
                    End If
                End If

                If Not ip_add = ip_add1 Then
                    response = response & vbNewLine & "Type escape sequence to abort." & vbNewLine & "Tracing route to  " & ip_add1 & " 1000 msec 8 msec 4 msec"
                End If
            Else
                route_trace = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Scores each segment of all_paths by summing the metric of every second address and returns
    ''' the start offset of the lowest total. It also sets leaset_path_end to that segment's last
    ''' index, and a tie keeps the earlier segment. The first segment's metrics come from route_ip,
    ''' the others from the table named by rout_tabl. Example: all_paths_ind = {0, 4, 10}, with
    ''' metrics 2+3 at hops 0 and 2, and 1+1+1 at hops 4, 6 and 8; the total of 3 beats 5, so 4 is
    ''' returned and the end index is 9.
    ''' </summary>
    Private Function find_shortpath() As Integer
        leaset_path_end = 0
        If Not UBound(all_paths) <= 0 Then
            Dim start_end_ind As Integer
            Dim ip_addres As String
            Dim dbcmd_forip1 As OleDbCommand
            Dim dbrdr_forip1 As OleDbDataReader
            ' Read's result is not checked, so every scored address must have a metric row.
            For i As Integer = all_paths_ind(0) To all_paths_ind(1) - 1 Step 2
                ip_addres = all_paths(i)
                dbcmd_forip1 = New OleDbCommand("SELECT metric from route_ip where ip = ? ", con)
                dbcmd_forip1.Parameters.AddWithValue("@ip", If(ip_addres, ""))
                dbrdr_forip1 = dbcmd_forip1.ExecuteReader()
                dbrdr_forip1.Read()
                ' The return value serves as the running total for the first segment and is
                ' mirrored into start_end_ind as the best score. It is replaced by start_ind at
                ' the end.
                find_shortpath += dbrdr_forip1.Item(0)
                start_end_ind = find_shortpath
                dbrdr_forip1.Close()

            Next
            Dim start_ind As Integer
            start_ind = all_paths_ind(0)
            leaset_path_end = all_paths_ind(1) - 1
            ' The last entry of all_paths_ind marks the end of the final segment, so m stops one
            ' short of it.
            For m = 1 To UBound(all_paths_ind) - 1

                Dim initialind As Integer
                Dim leastpath As Integer
                initialind = all_paths_ind(m)
                leastpath = all_paths_ind(m + 1) - 1
                Dim dist As Integer
                dist = 0
                For l = initialind To leastpath Step 2
                    ip_addres = all_paths(l)

                    Dim dbcmd_forip2 As OleDbCommand
                    Dim dbrdr_forip2 As OleDbDataReader
                    dbcmd_forip2 = New OleDbCommand("SELECT metric from " & rout_tabl & " where ip = ? ", con)
                    dbcmd_forip2.Parameters.AddWithValue("@ip", If(ip_addres, ""))
                    dbrdr_forip2 = dbcmd_forip2.ExecuteReader()
                    dbrdr_forip2.Read()
                    dist += dbrdr_forip2.Item(0)
                    dbrdr_forip2.Close()
                Next
                If dist < start_end_ind Then
                    start_end_ind = dist
                    start_ind = initialind
                    leaset_path_end = leastpath
                End If


            Next
            find_shortpath = start_ind
        End If
    End Function
    ''' <summary>
    ''' Returns True when des_ip is an addressed interface of start_dev whose int_status is True. In
    ''' that case it sets ping_same and writes a one-line reply naming ip_add1 if it differs from
    ''' ip_add, otherwise ip_add. Callers must set des_ip before calling.
    ''' </summary>
    Private Function function_for_pingsame_device(ByVal ip_add As String, ByVal ip_add1 As String) As Boolean
        function_for_pingsame_device = False
        Dim dbcmd_forip1 As OleDbCommand
        Dim dbrdr_forip1 As OleDbDataReader
        dbcmd_forip1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        dbrdr_forip1 = dbcmd_forip1.ExecuteReader()
        While dbrdr_forip1.Read()
            If dbrdr_forip1.Item(1) = des_ip And dbrdr_forip1.Item(0) = start_dev And dbrdr_forip1.Item(1) <> "UA" And dbrdr_forip1.Item(2) = True Then

                ping_same = True
                function_for_pingsame_device = True
                If Not ip_add = ip_add1 Then
                    response = vbNewLine & "Type escape sequence to abort." & vbNewLine & "Tracing route to  " & ip_add1 & " 1000 msec 8 msec 4 msec"

                Else

                    response = vbNewLine & "Type escape sequence to abort." & vbNewLine & "Tracing route to  " & ip_add & " 1000 msec 8 msec 4 msec"
                End If
                Exit While
            End If
        End While
        dbrdr_forip1.Close()

    End Function

    ''' <summary>
    ''' Handles an IPv6 ping whose target is the third space-separated word of query_rec, normalised
    ''' by formatipv6add into des_ip. An address of deviceused succeeds when its IPv6 routing mode
    ''' is "enable", and the three loopback spellings get a loopback reply. Otherwise
    ''' pathfind_foripv6 searches outward, and success means all_paths grew past its starting
    ''' element.
    ''' </summary>
    Private Function checkforipv6_ping() As Boolean
        Dim str_detail() As String
        Dim dv_nm As OleDbCommand
        Dim dv_rdr As OleDbDataReader
        Dim typed_ip As String
        Dim routing As String
        checkforipv6_ping = False
        str_detail = Split(query_rec, " ")
        ' query_rec needs at least three space-separated words, or this index is out of range.
        typed_ip = str_detail(2)
        des_ip = formatipv6add(typed_ip)
        start_dev = deviceused
        src_dev = deviceused
        routing = fndipv6routingmode(deviceused)
        dv_nm = New OleDbCommand("select [" & rdevtble & "].[dev_name],IPV_Info.ip_fulladd from " & rdevtble & " inner join IPV_Info on [" & rdevtble & "].[dev_no]=IPV_Info.ref", con)
        dv_rdr = dv_nm.ExecuteReader
        While dv_rdr.Read

            If dv_rdr.Item(1) = des_ip And dv_rdr.Item(0) = start_dev And dv_rdr.Item(1) <> "UA" And routing = "enable" Then

                response = vbNewLine & "Type escape sequence to abort." & vbNewLine & "Sending 5,100-byte ICMP Echos to  " & des_ip & " ," & vbNewLine & "Timeout is 2 seconds:" & vbNewLine & " !!!!! " & vbNewLine & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
                checkforipv6_ping = True
                dv_rdr.Close()
                ' This loopback test sits inside the loop, so it is reached only when the join
                ' returns at least one row. Both early exits close the reader themselves because
                ' the Close after the loop is skipped.
                Exit Function
            ElseIf des_ip = "::1" Or des_ip = "0000:0000:0000:0000:0000:0000:0000:0001" Or des_ip = "0:0:0:0:0:0:0:1" Then

                response = vbNewLine & "64 bytes from ::1 icmp_seq=1 tt1=64 time=0.026 ms"
                checkforipv6_ping = True
                dv_rdr.Close()
                Exit Function
            End If
        End While
        dv_rdr.Close()
        ' all_paths is reset so the UBound test below reflects only this search.
        ReDim all_paths_ind(0)
        all_paths_ind(0) = 0
        ReDim all_paths(0)
        pathfind_foripv6()
        If UBound(all_paths) <= 0 Then

            checkforipv6_ping = False
        Else
            checkforipv6_ping = True
        End If
        ip_next = ""
        ip_prev = ""
        ip_current = ""


    End Function
    ''' <summary>
    ''' Collects src_dev's IPv6 addresses (not empty, not UA) in two passes, sizing src_ipadd from
    ''' the first count. It then starts a hop-by-hop search from each address and stops at the first
    ''' search that reaches des_ip. With no addresses, no search runs.
    ''' </summary>
    Private Sub pathfind_foripv6()
        Dim src_int As Integer
        src_int = 0
        Dim dv_nm As OleDbCommand
        Dim dv_rdr As OleDbDataReader
        Dim src As Integer
        Dim src_ipadd(0) As String
        Dim nexthop As String
        dv_nm = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.next_hopip,IPV_Info.next_hop_dev,IPV_Info.next_hop_intname FROM " & rdevtble & " INNER JOIN IPV_Info ON [" & rdevtble & "].[dev_no]=IPV_Info.ref", con)
        dv_rdr = dv_nm.ExecuteReader
        src_int = 0
        While dv_rdr.Read

            If dv_rdr.Item(0) = src_dev And (dv_rdr.Item(1) <> "" And dv_rdr.Item(1) <> "UA") Then
                src_int += 1
            End If

        End While
        dv_rdr.Close()
        If src_int > 0 Then
            ReDim src_ipadd(src_int - 1)
        End If
        dv_nm = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.next_hopip,IPV_Info.next_hop_dev,IPV_Info.next_hop_intname FROM " & rdevtble & " INNER JOIN IPV_Info ON [" & rdevtble & "].[dev_no]=IPV_Info.ref", con)
        dv_rdr = dv_nm.ExecuteReader
        src_int = 0
        While dv_rdr.Read()
            If dv_rdr.Item(0) = src_dev And (dv_rdr.Item(1) <> "" And dv_rdr.Item(1) <> "UA") Then
                src_ipadd(src_int) = dv_rdr.Item(1)
                src_int = src_int + 1

            End If
        End While
        dv_rdr.Close()
        If src_int > 0 Then
            For src = 0 To UBound(src_ipadd, 1)
                Dim p As Integer
                Dim used_ip() As String
                nexthop = src_ipadd(src)
                Dim check As Boolean
                Dim used_ip1 As Integer
                ReDim Preserve used_ip(p)
                ' path is module-level and cut back to one slot for each source address, so each
                ' attempt starts a fresh hop list.
                ReDim path(used_ip1)
                For i = 0 To UBound(used_ip)
                    If nexthop = used_ip(i) Then
                        check = True
                        Exit For
                    End If
                Next
                If Not check Then
                    used_ip(p) = nexthop
                    path(used_ip1) = nexthop
                    ' p, used_ip1 and the used_ip reference are passed by value, so index
                    ' increments and the ReDim of used_ip inside the callee stay there. Only
                    ' additions to the module-level path remain visible afterwards.
                    If fetch_nexthopdev_detail(nexthop, src_ipadd, p, used_ip1, used_ip) = True Then
                        Exit Sub
                    End If
                End If
            Next

        End If

    End Sub


    ''' <summary>
    ''' Tries to extend path by one hop from srcint_ip and continues through find_otherips. The hop
    ''' is taken only when several conditions hold: the next hop is set (not UA, NA or empty) and is
    ''' not in src_ipaddress, it passes route_subnetcalforipv6, the next-hop device has routing
    ''' "enable", and the check for the interface's nw_protocol passes. Reaching des_ip runs
    ''' calculatepath and returns True; otherwise the Boolean default False is returned.
    ''' </summary>
    Private Function fetch_nexthopdev_detail(ByVal srcint_ip As String, ByVal src_ipaddress() As String, uip_index As Integer, uip_index1 As Integer, used_ip() As String) As Boolean
        Dim next_hop_dev_nm As String = ""
        Dim next_hop_dev As String = ""
        Dim route_prot As String
        Dim dbcmd As OleDbCommand
        Dim dbrdr As OleDbDataReader
        Dim src_dev_name As String
        Dim src_intname As String = ""
        Dim routing As String = ""
        Dim check As Boolean
        dbcmd = New OleDbCommand("SELECT nw_protocol from IPV_Info where ip_fulladd = ?  ", con)
        dbcmd.Parameters.AddWithValue("@ip_fulladd", If(srcint_ip, ""))
        dbrdr = dbcmd.ExecuteReader()
        ' Read is unchecked, so srcint_ip must exist in IPV_Info.
        dbrdr.Read()
        route_prot = dbrdr.Item(0)
        dbrdr.Close()
        dbcmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.next_hopip,IPV_Info.next_hop_dev,IPV_Info.next_hop_intname,IPV_Info.next_hopmask,IPV_Info.int_name FROM " & rdevtble & " INNER JOIN IPV_Info ON [" & rdevtble & "].[dev_no]=IPV_Info.ref where IPV_Info.ip_fulladd = ? ", con)
        dbcmd.Parameters.AddWithValue("@ip_fulladd", If(srcint_ip, ""))
        dbrdr = dbcmd.ExecuteReader()
        If dbrdr.HasRows Then
            dbrdr.Read()
            ' nexthop_ip and nexthop_mask are module-level and keep earlier values when no row
            ' matches. next_hop_dev_nm takes the next_hop_dev column, and next_hop_dev takes
            ' next_hop_intname.
            nexthop_ip = dbrdr.Item(2)

            next_hop_dev_nm = dbrdr.Item(3)
            nexthop_mask = dbrdr.Item(5)
            next_hop_dev = dbrdr.Item(4)
            src_dev_name = dbrdr.Item(0)
            src_intname = dbrdr.Item(6)

        End If
        dbrdr.Close()
        If Not nexthop_ip = "UA" And Not nexthop_ip = "" And Not nexthop_ip = "NA" Then
            routing = fndipv6routingmode(next_hop_dev_nm)
            check = route_subnetcalforipv6(nexthop_ip)

        End If
        Dim loop1 As Boolean = False
        Dim loop2 As Boolean = False
        For p = 0 To UBound(src_ipaddress)
            If nexthop_ip = src_ipaddress(p) Then
                loop2 = True
                Exit For
            End If
        Next
        ' All three flags start True, so protocols other than r, e and o add no check, and only
        ' the interface's own protocol is tested.
        Dim rp_cond As Boolean = True
        Dim eg_cond As Boolean = True
        Dim od_cond As Boolean = True
        If route_prot = "r" Then
            rp_cond = rip_cond_check(srcint_ip, nexthop_ip, src_intname, next_hop_dev)
        ElseIf route_prot = "e" Then
            eg_cond = eigrp_cond_check(srcint_ip, nexthop_ip, src_intname, next_hop_dev)
        ElseIf route_prot = "o" Then
            od_cond = ospf_cond_check(srcint_ip, nexthop_ip, src_intname, next_hop_dev)
        End If
        If Not nexthop_ip = "UA" And Not nexthop_ip = "" And Not nexthop_ip = "NA" And Not loop1 And Not loop2 And check = True And routing = "enable" And eg_cond = True And od_cond = True And rp_cond = True Then
            ' Both indexes advance together, so from 0 the next hop lands at index 1 of used_ip
            ' and path, just after the source address.
            uip_index1 = uip_index1 + 1
            uip_index = uip_index + 1
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(uip_index1)
            used_ip(uip_index) = nexthop_ip
            path(uip_index1) = nexthop_ip
            If nexthop_ip = des_ip Then
                calculatepath()
                Return True

            Else
                Dim resp As Boolean

                resp = find_otherips(next_hop_dev_nm, routing, uip_index, uip_index1, used_ip, src_ipaddress, route_prot)

                If resp = True Then
                    Return True

                Else

                End If
            End If

        Else

        End If
    End Function

End Module
