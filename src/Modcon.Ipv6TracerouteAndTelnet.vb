' Implements two simulated console commands, traceroute for IPv6 and telnet, against device,
' address and configuration tables read through the shared OleDb connection `con`. Traceroute
' normalises the destination with formatipv6add, answers directly for an address on the current
' device or for loopback, and otherwise builds hop lists in `all_paths`, whose segment boundaries
' live in `all_paths_ind`. Telnet turns a hostname or typed address into candidate addresses and
' candidate source devices, then calls route_telnet on each until one succeeds. These routines
' communicate through module-level state (`query_rec`, `des_ip`, `src_dev`, `start_dev`,
' `ping_success`, `response`, `prompt`), so `src_dev` must be set before mast_lookup runs, and
' `src_dev` and `start_dev` are cleared once a telnet attempt ends.
Imports System.Data.OleDb
Partial Module Modcon

    ''' <summary>
    ''' Expands IPv6 text to eight four-digit groups, but only when a "/prefix" is present; the
    ''' prefix itself is dropped from the result. For example, "2001:db8:0:1:1:1:1:1/64" becomes
    ''' "2001:0db8:0000:0001:0001:0001:0001:0001".
    ''' </summary>
    Private Function formatipv6add(ByVal ip_add As String) As String
        Dim add_array() As String
        Dim sep_add_array() As String
        Dim sep_add_array1() As String
        Dim full_des_add As String = ""
        Dim loca_des_add As String
        Dim loca_des_add1 As String
        Dim loca_des_add2, loca_des_add4 As String
        Dim loca_des_add3 As String = ""
        Dim extra_loca_add As String = ""
        Dim iploc As Integer
        sep_add_array = Split(ip_add, "/")
        ' An upper bound above zero means the text contained "/", so an expansion is attempted.
        If UBound(sep_add_array) > 0 Then
            iploc = InStr(sep_add_array(0), "::")
            If iploc = 0 Then
                ' With no "::" present, each colon-separated group is left-padded to four digits,
                ' and every group is followed by a colon.
                add_array = Split(sep_add_array(0), ":")
                If UBound(add_array) > 0 Then
                    For s = 0 To UBound(add_array)
                        If Len(add_array(s)) = 1 Then
                            add_array(s) = "000" & add_array(s)
                        ElseIf Len(add_array(s)) = 2 Then
                            add_array(s) = "00" & add_array(s)
                        ElseIf Len(add_array(s)) = 3 Then
                            add_array(s) = "0" & add_array(s)
                        End If
                        full_des_add = full_des_add + add_array(s) & ":"
                    Next s

                End If
                If (Len(full_des_add) > 0) And (Len(full_des_add) = 4) Then
                    full_des_add = full_des_add + ":0000:0000:0000"
                ElseIf (Len(full_des_add) > 0) And (Len(full_des_add) = 9) Then
                    full_des_add = full_des_add + ":0000:0000"
                ElseIf (Len(full_des_add) > 0) And (Len(full_des_add) = 14) Then
                    full_des_add = full_des_add + ":0000"

                End If

                ' Removes the trailing colon that the loop adds after the last group.
                full_des_add = Left(full_des_add, Len(full_des_add) - 1)
            ElseIf iploc > 0 Then
                ' Splits around "::" into the groups before it and the groups after it; the right
                ' side is empty when the address ends in "::".
                sep_add_array1 = Split(sep_add_array(0), "::")
                loca_des_add1 = sep_add_array1(0) & ":" & sep_add_array1(1)
                loca_des_add2 = insertzeros(sep_add_array1(0))

                If Not sep_add_array1(1) = "" Then
                    loca_des_add3 = insertzeros(sep_add_array1(1))
                End If
                If Not loca_des_add3 = "" Then

                    loca_des_add = loca_des_add2 & ":" & loca_des_add3
                Else
                    loca_des_add = loca_des_add2
                End If
                ' Each four-digit group plus its separator adds five characters, so a length of 4,
                ' 9, 14 and so on means one, two, three or more groups are present, and the zero
                ' groups chosen here bring the total to eight. For example, with length 9 (two
                ' groups) six zero groups are inserted.
                If Len(loca_des_add) = 4 Then
                    extra_loca_add = ":0000:0000:0000:0000:0000:0000:0000:"
                ElseIf Len(loca_des_add) = 9 Then
                    extra_loca_add = ":0000:0000:0000:0000:0000:0000:"
                ElseIf Len(loca_des_add) = 14 Then
                    extra_loca_add = ":0000:0000:0000:0000:0000:"
                ElseIf Len(loca_des_add) = 19 Then
                    extra_loca_add = ":0000:0000:0000:0000:"
                ElseIf Len(loca_des_add) = 24 Then
                    extra_loca_add = ":0000:0000:0000:"
                ElseIf Len(loca_des_add) = 34 Then
                    extra_loca_add = ":0000:"
                ElseIf Len(loca_des_add) = 29 Then
                    extra_loca_add = ":0000:0000:"
                End If
                ' The zero run begins and ends with a colon so it can sit between the two halves.
                ' With no right half, the final colon is trimmed instead, so a 4-character "2001"
                ' becomes 2001 followed by seven ":0000" groups.
                If Not loca_des_add3 = "" Then
                    loca_des_add4 = loca_des_add2 & extra_loca_add & loca_des_add3
                    full_des_add = loca_des_add4
                Else
                    loca_des_add4 = loca_des_add2 & extra_loca_add
                    loca_des_add4 = Left(loca_des_add4, Len(loca_des_add4) - 1)
                    full_des_add = loca_des_add4
                End If
            End If

        ElseIf UBound(sep_add_array) = 0 Then
            ' Text without "/" is returned unchanged, so "::1" stays in compressed form for the
            ' loopback test in routetrace_foripv6.
            full_des_add = ip_add
        End If
        formatipv6add = full_des_add
    End Function

    ''' <summary>
    ''' Returns True and fills `response` when a route can be reported. The destination is the third
    ''' space-separated word of `query_rec`, and the current device `deviceused` is the start of the
    ''' route.
    ''' </summary>
    Private Function routetrace_foripv6() As Boolean
        Dim des_add_array() As String
        Dim des_query_rec As String
        Dim response2 As String
        Dim response3 As String
        Dim i As Integer

        Dim entry As Boolean
        des_add_array = Split(query_rec, " ")
        des_query_rec = des_add_array(2)
        des_ip = formatipv6add(des_query_rec)
        start_dev = deviceused
        src_dev = deviceused
        entry = False

        Dim cmd As OleDbCommand
        Dim dreader As OleDbDataReader

        Dim selnodeby_ipadd_sql2 As String
        Dim dev_used_ind1 As String
        dev_used_ind1 = fndipv6routingmode(deviceused)

        ' Lists every device name together with its IPv6 full addresses, so the loop below can
        ' check whether the destination belongs to the current device.
        selnodeby_ipadd_sql2 = "select [" & rdevtble & "].[dev_name],IPV_Info.ip_fulladd from " & rdevtble & " inner join IPV_Info on [" & rdevtble & "].[dev_no]=IPV_Info.ref"

        cmd = New OleDbCommand(selnodeby_ipadd_sql2, con)
        dreader = cmd.ExecuteReader
        While (dreader.Read())
            ' Reports a direct trace only when the row's address is the destination, the row
            ' belongs to the current device, and fndipv6routingmode returned "enable" for it.
            If dreader(1) = des_ip And dreader(0) = start_dev And dreader(1) <> "UA" And dev_used_ind1 = "enable" Then
                response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to  " & des_ip & " 1000 msec 8 msec 4 msec"
                entry = True
                dreader.Close()
                Return entry
            ElseIf des_ip = "::1" Or des_ip = "0000:0000:0000:0000:0000:0000:0000:0001" Or des_ip = "0:0:0:0:0:0:0:1" Then
                response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to  " & des_ip & " 1000 msec 8 msec 4 msec"
                entry = True
                dreader.Close()
                Return entry
            End If
        End While
        dreader.Close()
        ' Resets the path arrays to a single zero boundary before pathfind_foripv6 builds hop
        ' lists from that starting state.
        ReDim all_paths_ind(0)
        all_paths_ind(0) = 0
        ReDim all_paths(0)
        pathfind_foripv6()

        ' The returned first boundary becomes the first hop index, and leaset_path_end is updated
        ' as a side effect, so this call must come before the loop below.
        response3 = alternate_pathexist_fortraceroot()
        If leaset_path_end > 0 Then
            If UBound(all_paths) > 0 Then
                ' Hops are numbered from i + 1, so a path stored from index 0 prints as hop 1, 2
                ' and so on.
                For i = response3 To leaset_path_end


                    response = response + vbCrLf + CStr(i + 1) + " " + all_paths(i) + " ,1000 msec 8 msec 4 msec"
                    entry = True
                Next

            End If
            ' The header is prepended only after hop lines were added. If no hop line was
            ' produced, `entry` stays False and `response` receives no header.
            If entry = True Then
                response2 = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to " & des_ip & ", 1000 msec 8 msec 4 msec "
                response = response2 + response
            End If
        Else
            entry = False
        End If

        routetrace_foripv6 = entry


    End Function
    ''' <summary>
    ''' Identical to alternate_pathexist_fortraceroot except that each hop is handed to
    ''' pathfind_foripv4mpls instead of pathfind_foripv6.
    ''' </summary>
    Private Function alternate_pathexist_fortraceroot1() As String
        Dim path_final As Integer
        Dim i, j, k As Integer
        Dim hold_value1 As String
        i = 1
        While i <= UBound(all_paths_ind)
            path_final = all_paths_ind(i) - 2
            k = all_paths_ind(i - 1)

            For j = path_final To k Step -2
                ip_prev = ""
                path_intiindex = all_paths_ind(i - 1)
                If all_paths(j) <> des_ip Then

                    ip_current = all_paths(j)
                    currentip_index = j
                    ip_next = all_paths(j + 1)

                    If j > all_paths_ind(i - 1) And j > 0 Then
                        If all_paths(j - 1) <> des_ip Then ip_prev = all_paths(j - 1)
                    End If
                    pathfind_foripv4mpls()

                End If

            Next

            i = i + 1
        End While
        ip_next = ""
        ip_prev = ""
        ip_current = ""
        hold_value1 = all_paths_ind(0)
        If UBound(all_paths_ind) > 0 Then
            leaset_path_end = all_paths_ind(1) - 1
        End If
        alternate_pathexist_fortraceroot1 = hold_value1
    End Function

    ''' <summary>
    ''' Walks every stored path and asks pathfind_foripv6 for alternatives from each of its hops. It
    ''' returns `all_paths_ind(0)` as text and sets leaset_path_end to the last index of the first
    ''' path.
    ''' </summary>
    Private Function alternate_pathexist_fortraceroot() As String
        Dim path_final As Integer
        Dim i, j, k As Integer
        Dim hold_value1 As String
        i = 1
        ' The While condition is evaluated again on each pass, so boundaries added to
        ' `all_paths_ind` by pathfind_foripv6 during this loop are also walked.
        While i <= UBound(all_paths_ind)
            path_final = all_paths_ind(i) - 2
            k = all_paths_ind(i - 1)

            ' Path i occupies `all_paths(k)` up to `all_paths_ind(i) - 1`, and the walk starts two
            ' before that end in steps of -2. For example, boundaries 0 and 6 visit j = 4, 2, 0.
            For j = path_final To k Step -2
                ip_prev = ""
                path_intiindex = all_paths_ind(i - 1)
                If all_paths(j) <> des_ip Then

                    ip_current = all_paths(j)
                    currentip_index = j
                    ' The neighbours at j + 1 and j - 1 are published through module fields
                    ' together with `currentip_index` and `path_intiindex`, which is how the hop
                    ' is passed to pathfind_foripv6.
                    ip_next = all_paths(j + 1)

                    ' A previous hop is only taken when j is past the start of its own path, so
                    ' entries from the preceding path are never used. The destination itself is
                    ' also never used as a previous hop.
                    If j > all_paths_ind(i - 1) And j > 0 Then
                        If all_paths(j - 1) <> des_ip Then ip_prev = all_paths(j - 1)
                    End If
                    pathfind_foripv6()

                End If

            Next

            i = i + 1
        End While
        ' Clears the hop fields so a later search does not start from stale neighbours.
        ip_next = ""
        ip_prev = ""
        ip_current = ""
        hold_value1 = all_paths_ind(0)
        If UBound(all_paths_ind) > 0 Then
            leaset_path_end = all_paths_ind(1) - 1
        End If
        alternate_pathexist_fortraceroot = hold_value1
    End Function

    ''' <summary>
    ''' Dispatches telnet on the second word of `query_rec`. Text containing a dot is treated as an
    ''' address; anything else, including colon-only IPv6 text, is resolved as a hostname first.
    ''' </summary>
    Private Sub procfor_telnet()
        Dim pos As Integer
        Dim des_add_array() As String
        Dim des_ip, des_ip1 As String
        des_add_array = Split(query_rec, " ")
        des_ip = des_add_array(1)
        des_ip1 = des_add_array(1)
        pos = InStr(des_ip, ".")
        If pos = 0 Then
            des_ip1 = hostname_resolve(des_ip1)
            ping_success = False
            ' This local variable only chooses the branch below. The helpers it calls read the
            ' module-level `dev_used_ind`, not this one.
            Dim dev_used_ind As Integer = 0
            dev_used_ind = fetch_deviceid(des_ip1)
            ' A device id of 2 takes its address from the FastEthernet1 configuration; every other
            ' id uses the addresses recorded in the interface table.
            If dev_used_ind = 2 Then
                condfor_telnetwhen_devind_istwo(des_ip1)
            Else

                condfor_telnetwhen_devind_isnot_two(des_ip1)

            End If
        Else
            procfor_telnet_whenipaddresstyped(des_ip)
        End If
    End Sub


    ''' <summary>
    ''' Tries to reach any assigned interface address of the named device. An unassigned address is
    ''' stored as blank or "UA" and is skipped.
    ''' </summary>
    Private Sub condfor_telnetwhen_devind_isnot_two(ByVal host_name As String)
        Dim cmd As OleDbCommand
        Dim dreader As OleDbDataReader
        Dim des_ip As String
        Dim cur_ip As String
        Dim en_route As Boolean
        Dim deviceslist(0) As String
        Dim allipaddslist(0) As String
        Dim j, k, c As Integer

        Dim getips_for_router As String = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? "

        cmd = New OleDbCommand(getips_for_router, con)
        cmd.Parameters.AddWithValue("@dev_name", If(host_name, ""))
        dreader = cmd.ExecuteReader()
        en_route = False
        While dreader.Read()
            If dreader(1) <> "" And dreader(1) <> "UA" Then
                cur_ip = dreader(1)
                en_route = True
                ' When `dev_used_ind` is 1 the current device is the only source. `src_dev` is set
                ' before mast_lookup, because mast_lookup keeps NAT-enabled devices only when they
                ' match `src_dev`.
                If dev_used_ind = 1 Then

                    src_dev = deviceused
                    start_dev = deviceused
                    des_ip = cur_ip
                    ' A result with upper bound 0 means no alternate addresses, so the interface
                    ' address itself is tried directly.
                    allipaddslist = mast_lookup(cur_ip)
                    If UBound(allipaddslist) > 0 Then
                        For k = 1 To UBound(allipaddslist)

                            cur_ip = allipaddslist(k)
                            ping_success = route_telnet(cur_ip)
                            If ping_success = True Then Exit For


                        Next

                    Else
                        ping_success = route_telnet(cur_ip)


                    End If
                Else
                    ' Otherwise each device listed for `deviceused` in sw_riplist is tried in turn
                    ' as the source, and the first successful route ends every enclosing loop.
                    deviceslist = mast_rout_lookup()
                    If UBound(deviceslist) > 0 Then
                        For j = 1 To UBound(deviceslist)


                            src_dev = deviceslist(j)
                            start_dev = deviceslist(j)
                            des_ip = cur_ip
                            allipaddslist = mast_lookup(cur_ip)
                            If UBound(allipaddslist) > 0 Then
                                For c = 1 To UBound(allipaddslist)

                                    ping_success = route_telnet(allipaddslist(c))
                                    If ping_success = True Then Exit For

                                Next
                                If ping_success = True Then Exit For
                            Else
                                ping_success = route_telnet(cur_ip)
                                If ping_success = True Then Exit For
                            End If
                        Next
                    End If
                    If ping_success = True Then Exit While
                End If

            End If
            If ping_success = True Then Exit While


        End While
        dreader.Close()
        ' Failure is reported both when no usable address was found and when no route succeeded.
        ' The prompt is reset only for `dev_used_ind` values 1 and 3.
        If en_route = False Or ping_success = False Then
            response = "% Unrecognized host or address, or protocol not running."

            If dev_used_ind = 1 Then
                prompt = "#"

            ElseIf dev_used_ind = 3 Then
                prompt = ":"


            End If


        End If
        src_dev = ""
        start_dev = ""


    End Sub

    ''' <summary>
    ''' Looks up the FastEthernet1 address stored in the column named after the host, using the
    ''' first row only. If no column matches, the result is Nothing, which compares equal to "" in
    ''' the caller's check.
    ''' </summary>
    Private Function functo_ret_switchipaddress(ByVal host_name As String)


        Dim dTable As New DataTable
        Dim dAdapter = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)

        dAdapter.Fill(dTable)
        Dim retstr As String
        Dim datarow1 As DataRow
        Dim datacol As DataColumn
        For Each datarow1 In dTable.Rows
            For Each datacol In dTable.Columns
                If datacol.ColumnName = host_name Then
                    retstr = datarow1(datacol)
                    Exit For
                End If
            Next
            Exit For

        Next
        functo_ret_switchipaddress = retstr


    End Function
    ''' <summary>
    ''' Same search as condfor_telnetwhen_devind_isnot_two, but with one address taken from
    ''' configuration. Besides blank and "UA", any case variant of "Unassigned" is also skipped.
    ''' </summary>
    Private Sub condfor_telnetwhen_devind_istwo(ByVal host_name As String)

        Dim des_ip As String
        Dim acti_ip As String
        Dim en_route As Boolean
        Dim deviceslist(0) As String
        Dim allipaddslist(0) As String
        Dim j, k, c As Integer
        acti_ip = functo_ret_switchipaddress(host_name)

        If Not acti_ip = "" And Not acti_ip = "UA" And StrComp(acti_ip, "Unassigned", vbTextCompare) <> 0 Then
            en_route = True

            If dev_used_ind = 1 Then

                src_dev = deviceused
                start_dev = deviceused
                des_ip = acti_ip
                allipaddslist = mast_lookup(acti_ip)
                If UBound(allipaddslist) > 0 Then
                    For k = 1 To UBound(allipaddslist)
                        acti_ip = allipaddslist(k)
                        ping_success = route_telnet(acti_ip)
                        If ping_success = True Then Exit For
                    Next

                Else
                    ping_success = route_telnet(acti_ip)

                End If
            Else
                deviceslist = mast_rout_lookup()
                If UBound(deviceslist) > 0 Then
                    For j = 1 To UBound(deviceslist)
                        src_dev = deviceslist(j)
                        start_dev = deviceslist(j)
                        des_ip = acti_ip
                        allipaddslist = mast_lookup(acti_ip)
                        If UBound(allipaddslist) > 0 Then
                            For c = 1 To UBound(allipaddslist)
                                ping_success = route_telnet(allipaddslist(c))
                                If ping_success = True Then Exit For

                            Next
                        Else
                            ping_success = route_telnet(acti_ip)
                        End If
                        If ping_success = True Then Exit For
                    Next
                End If
            End If

        End If

        If en_route = False Or ping_success = False Then
            response = "% Unrecognized host or address, or protocol not running."
            If dev_used_ind = 1 Then
                prompt = "#"

            ElseIf dev_used_ind = 3 Then
                prompt = ":"
            End If
        End If
        src_dev = ""
        start_dev = ""

    End Sub

    ''' <summary>
    ''' Returns addresses from eth_iplist whose sub_ip equals the argument, in a 1-based array with
    ''' an empty slot 0, so an upper bound of 0 means none were found.
    ''' </summary>
    Private Function mast_lookup(ByVal ip_add As String) As String()
        Dim cmd As OleDbCommand
        Dim dreader, dreader1 As OleDbDataReader
        Dim j As Integer
        Dim currentdev As String

        Dim devip_add As String
        Dim dev_addip As Boolean

        Dim iplist(0) As String
        iplist(0) = ""
        cmd = New OleDbCommand("SELECT * from eth_iplist where sub_ip = ? ", con)
        cmd.Parameters.AddWithValue("@sub_ip", If(ip_add, ""))
        dreader = cmd.ExecuteReader()
        j = 1
        While dreader.Read()
            ' Column 0 holds the listed address. Its owning device is found next so its NAT status
            ' can be checked.
            devip_add = dreader.Item(0)

            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?  ", con)
            cmd.Parameters.AddWithValue("@ip", If(devip_add, ""))

            dreader1 = cmd.ExecuteReader()
            currentdev = ""
            If dreader1.HasRows Then
                dreader1.Read()
                currentdev = dreader1.Item(0)
            End If
            dreader1.Close()
            cmd = New OleDbCommand("SELECT nat_status FROM " & tbl_nat_dev & " where dev_name = ?  ", con)
            cmd.Parameters.AddWithValue("@dev_name", If(currentdev, ""))
            dreader1 = cmd.ExecuteReader()


            dev_addip = False
            ' A device with no nat row counts as NAT disabled and is included.
            If dreader1.HasRows Then
                dreader1.Read()
                dev_addip = dreader1.Item(0)
            End If
            dreader1.Close()

            ' NAT-enabled devices are dropped unless they are the current source. For example, if
            ' two rows match and one belongs to another device with NAT on, the result holds one
            ' address at index 1.
            If dev_addip = False Or currentdev = src_dev Then
                ReDim Preserve iplist(j)
                iplist(j) = dreader.Item(0)
                j = j + 1
            End If

        End While
        dreader.Close()
        mast_lookup = iplist
    End Function

    ''' <summary>
    ''' Returns the values in column index 3 of every sw_riplist row whose sub_dev is `deviceused`,
    ''' 1-based with an empty slot 0 so that callers loop from 1.
    ''' </summary>
    Private Function mast_rout_lookup() As String()
        Dim cmd As OleDbCommand
        Dim dreader As OleDbDataReader
        Dim j As Integer


        Dim deviceslist(0) As String
        deviceslist(0) = ""
        cmd = New OleDbCommand("SELECT * from sw_riplist where sub_dev = ? ", con)
        cmd.Parameters.AddWithValue("@sub_dev", If(deviceused, ""))
        dreader = cmd.ExecuteReader()
        j = 1
        While dreader.Read()
            ReDim Preserve deviceslist(j)
            deviceslist(j) = dreader.Item(3)

            j = j + 1
        End While
        dreader.Close()
        mast_rout_lookup = deviceslist
    End Function

    ''' <summary>
    ''' Finds the column whose value in the hostname configuration row equals the name, and returns
    ''' that column's name; if none matches, it returns Nothing.
    ''' </summary>
    Private Function hostname_resolve(ByVal host_name1 As String) As String
        Dim cmd As OleDbCommand
        Dim dreader As OleDbDataReader
        Dim des_ip As String
        Dim j, k, b As Integer

        cmd = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'hostname'  ", con)
        dreader = cmd.ExecuteReader()
        dreader.Read()
        j = dreader.FieldCount
        ' In routervariables every column after the first is scanned; in any other table only
        ' even-numbered columns from 2 are scanned.
        If rvblestble = "routervariables" Then
            For k = 1 To j - 1
                If dreader(k) = host_name1 Then
                    des_ip = dreader.GetName(k)
                    Exit For
                End If
            Next

        Else
            For b = 2 To j Step 2
                If dreader(b) = host_name1 Then
                    des_ip = dreader.GetName(b)
                    Exit For
                End If
            Next
        End If

        dreader.Close()
        hostname_resolve = des_ip
    End Function


    ''' <summary>
    ''' Handles a typed address: devices other than `dev_used_ind` 1 try every source device from
    ''' mast_rout_lookup, and a router is handed to the router-only routine.
    ''' </summary>
    Private Sub procfor_telnet_whenipaddresstyped(ByVal ip_add As String)
        Dim j, m As Integer
        Dim ip_addip As String
        Dim deviceslist(0) As String
        Dim allipaddslist(0) As String
        If dev_used_ind <> 1 Then
            ping_success = False
            deviceslist = mast_rout_lookup()
            If UBound(deviceslist) > 0 Then
                For j = 1 To UBound(deviceslist)
                    src_dev = deviceslist(j)
                    start_dev = deviceslist(j)
                    ip_addip = ip_add
                    allipaddslist = mast_lookup(ip_add)
                    If UBound(allipaddslist) > 0 Then
                        For m = 1 To UBound(allipaddslist)
                            ping_success = route_telnet(allipaddslist(m))
                            If ping_success = True Then Exit For

                        Next
                    Else
                        ping_success = route_telnet(ip_add)
                    End If
                    If ping_success = True Then Exit For
                Next

            End If
            ' On this path only `dev_used_ind` 3 changes the prompt, because value 1 never reaches
            ' this branch.
            If ping_success = False Then
                response = "% Unrecognized host or address, or protocol not running."
                If dev_used_ind = 3 Then
                    prompt = ":"
                End If
            End If


        Else

            procfor_telnet_whenipaddresstyped_forrouter(ip_add)

        End If
    End Sub

    ''' <summary>
    ''' Uses the current device as the only source. The parameter is passed by value, so replacing
    ''' it with each alternate address does not change the caller's copy.
    ''' </summary>
    Private Sub procfor_telnet_whenipaddresstyped_forrouter(ByVal ip_add As String)
        Dim j As Integer
        Dim ip_addip As String
        Dim allipaddslist(0) As String
        src_dev = deviceused
        start_dev = deviceused
        ip_addip = ip_add
        allipaddslist = mast_lookup(ip_add)
        If UBound(allipaddslist) > 0 Then
            For j = 1 To UBound(allipaddslist)
                ip_add = allipaddslist(j)
                ping_success = route_telnet(ip_add)
                If ping_success = True Then Exit For

            Next
        Else
            ping_success = route_telnet(ip_add)
        End If

        If ping_success = False Then
            response = "% Unrecognized host or address, or protocol not running."

            If dev_used_ind = 1 Then
                prompt = "#"

            ElseIf dev_used_ind = 3 Then
                prompt = ":"
            End If
        End If
        ' Clears the source fields so the next command starts without a leftover source device.
        src_dev = ""
        start_dev = ""

    End Sub
End Module
