' Simulates network checks for a command line: VLAN and trunk agreement between devices, ping and
' traceroute. All data comes from OleDb queries over the open connection con, using the device and
' address tables named by rdevtble and riptbl and the config-variable table named by rvblestble.
' That config table holds one row per Config_Variable and one column per device name. The routines
' share module state rather than passing values: deviceused, dev_used_ind, des_ip and des_ip1 are
' inputs; src_dev, start_dev, ping_success, ping_same and response are set as results.
' condforping_when_devindisnottwo_fordotfindzero stores des_ip1, which checkforsamevlan later
' reads.
Imports System.Data.OleDb

Partial Module Modcon




    ''' <summary>
    ''' Returns True when either of two checks passes, choosing the check by data. If any frame_map
    ''' row has dot1q encapsulation, it looks at the next hops of the address in des_ip and accepts
    ''' a "trunk" operating mode on the hop interface. Otherwise it delegates to checkforsamevlan.
    ''' </summary>
    Private Function checkforsubinterface() As Boolean

        Dim sub_int As Boolean
        Dim dev_id As Integer
        Dim same_vlan As Boolean
        Dim result As Boolean
        Dim cmd As OleDbCommand
        Dim dev_no As Integer
        Dim dr, dr1, dr2 As OleDbDataReader
        Dim trunk_var, nxt_dev, nxt_int As String
        ' Starts empty so that, when no row qualifies, the test after the loop sees a non-"trunk"
        ' value and sub_int ends False.
        Dim trunk_mode As String = ""
        result = True
        ' Only whether this join returns any rows matters; its columns are never read.
        cmd = New OleDbCommand("select * from frame_map inner join frame_ip on frame_ip.int_index = frame_map.ref where frame_map.encap_short ='dot1q'", con)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            cmd = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip,dev_no FROM " & rdevtble & " INNER JOIN " _
                  & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? and next_hop_devname <>'UA'", con)
            cmd.Parameters.AddWithValue("?", If(des_ip, ""))
            dr1 = cmd.ExecuteReader
            Do While dr1.Read
                nxt_dev = CStr(dr1(0))
                nxt_int = CStr(dr1(1))
                dev_no = CInt(dr1(3))
                trunk_var = nxt_int & "_trunk_opmode"
                cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
                cmd.Parameters.AddWithValue("?", If(nxt_dev, ""))
                dr2 = cmd.ExecuteReader
                ' When no device row matches, dev_id keeps the value from the previous loop pass,
                ' or 0 on the first pass.
                If dr2.HasRows Then
                    dr2.Read()
                    dev_id = CInt(dr2(0))
                End If
                dr2.Close()
                If dev_id = 2 Then
                    ' Each qualifying row overwrites trunk_mode, so the last row where dev_id is 2
                    ' and dev_no is 1 decides the outcome.
                    If dev_no = 1 Then trunk_mode = functoret_trunkmode_forswitch(trunk_var, nxt_dev)
                End If
            Loop
            dr1.Close()
            If trunk_mode = "trunk" Then
                sub_int = True
            Else
                sub_int = False
            End If
        Else
            ' Runs only when there are no dot1q rows; on the dot1q path same_vlan stays False and
            ' sub_int alone decides the result.
            same_vlan = checkforsamevlan()
        End If
        dr.Close()
        ' For example, dot1q rows with a final mode of "access" give sub_int False and same_vlan
        ' False, so the result is False.
        If sub_int Or same_vlan Then
            result = True
        Else
            result = False
        End If
        Return result

    End Function

    ''' <summary>
    ''' Reads the rows whose Config_Variable equals findtrunk, such as
    ''' "&lt;interface&gt;_trunk_opmode", and returns the cell in the column named like nxtdev_used,
    ''' ignoring case. Exit For leaves only the column loop, so with several rows the last match
    ''' wins. If no row or column matches, the unassigned String is returned as Nothing.
    ''' </summary>
    Private Function functoret_trunkmode_forswitch(ByVal findtrunk As String, ByVal nxtdev_used As String) As String

        Dim trunk_mode As String
        Dim d_a As OleDbDataAdapter
        Dim dt As New DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        d_a = New OleDbDataAdapter(("select * from " & rvblestble & " where Config_Variable = ? "), con)
        d_a.SelectCommand.Parameters.AddWithValue("?", If(findtrunk, ""))
        d_a.Fill(dt)
        If dt.Rows.Count > 0 Then
            For Each dr In dt.Rows
                For Each dc In dt.Columns
                    If StrComp(dc.ColumnName, nxtdev_used, CompareMethod.Text) = 0 Then
                        trunk_mode = CStr(dr(dc))
                        Exit For
                    End If
                Next
            Next
        End If
        dt.Rows.Clear()
        Return trunk_mode

    End Function

    ''' <summary>
    ''' Returns True when the source and destination resolve to the same VLAN number and
    ''' checkfor_trunking_enabled_betswitches also passes. The source is the next hop of deviceused
    ''' and the destination is the next hop of the address in des_ip1. Each VLAN comes from the
    ''' "&lt;interface&gt;_vlan" config variable of a next-hop device whose id is 2.
    ''' </summary>
    Private Function checkforsamevlan() As Boolean

        Dim dest_vlan, src_vlan As Integer
        Dim result As Boolean
        Dim cmd As OleDbCommand
        Dim dev_id, src_devno, dest_devno As Integer
        Dim dr, dr1 As OleDbDataReader
        Dim trunk_var, vlan_var As String
        Dim src_nxtdev As String = ""
        Dim dest_nxtdev As String
        Dim src_int As String = ""
        dest_nxtdev = ""
        ' Stays True when vlan_info is empty, because the comparison is then never made.
        result = True
        Dim dest_int As String
        Dim trunk_enabled As Boolean = True
        cmd = New OleDbCommand("select * from vlan_info", con)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            cmd = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip,dev_no FROM " & rdevtble & " INNER JOIN " _
                  & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and next_hop_devname <>'UA' ", con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            dr1 = cmd.ExecuteReader
            Do While dr1.Read
                src_nxtdev = CStr(dr1(0))
                src_int = CStr(dr1(1))
                src_devno = CInt(dr1(3))
                vlan_var = src_int & "_vlan"
                dev_id = fetch_deviceid(src_nxtdev)
                ' The last row whose next-hop device id is 2 sets src_vlan. If no row qualifies,
                ' src_vlan stays 0.
                If dev_id = 2 Then src_vlan = srcvlan_numfor_switch(vlan_var, src_nxtdev)
            Loop
            dr1.Close()
            cmd = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip,dev_no FROM " & rdevtble & " INNER JOIN " _
                  & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? and next_hop_devname <>'UA'", con)
            ' des_ip1 is the target address stored by the ping routine before this check runs.
            cmd.Parameters.AddWithValue("?", If(des_ip1, ""))
            dr1 = cmd.ExecuteReader
            Do While dr1.Read
                dest_nxtdev = CStr(dr1(0))
                dest_int = CStr(dr1(1))
                dest_devno = CInt(dr1(3))
                vlan_var = dest_int & "_vlan"
                trunk_var = dest_int & "_trunk_opmode"
                dev_id = fetch_deviceid(dest_nxtdev)
                If dev_id = 2 Then dest_vlan = srcvlan_numfor_switch(vlan_var, dest_nxtdev)
            Loop
            dr1.Close()
            ' Passes the next-hop device names from the last row of each loop, whatever their
            ' device id.
            trunk_enabled = checkfor_trunking_enabled_betswitches(src_nxtdev, dest_nxtdev)
            ' For example, src_vlan 10 and dest_vlan 10 with trunking True give True, while 10 and
            ' 20 give False. When neither side has an id-2 next hop, both values stay 0 and
            ' compare equal.
            If src_vlan = dest_vlan And trunk_enabled Then
                result = True
            Else
                result = False
            End If
        End If
        dr.Close()
        Return result

    End Function

    ''' <summary>
    ''' Looks up the neighbours of each named device. For neighbours whose id is 2, it collects the
    ''' trunk mode of the connecting interface, the VTP password and the VTP domain. The last
    ''' qualifying neighbour on each side wins. The two sides must then agree.
    ''' </summary>
    Private Function checkfor_trunking_enabled_betswitches(ByVal nxtdev_used As String, ByVal nxtdev_used1 As String) As Boolean

        Dim result As Boolean
        Dim cmd As OleDbCommand
        Dim dest_domain, dest_pass, dest_trunkmode As String
        Dim dev_id As Integer
        Dim dr As OleDbDataReader
        Dim src_trunkvar, dest_trunkvar As String
        Dim src_nxtdev As String = ""
        Dim dest_nxtdev, src_int, dest_int, src_domain, src_pass As String
        Dim src_trunkmode As String = ""
        src_pass = ""
        src_domain = ""
        dest_nxtdev = ""
        dest_int = ""
        dest_trunkvar = ""
        dest_trunkmode = ""
        dest_domain = ""
        dest_pass = ""
        result = True
        cmd = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip FROM " & rdevtble & " INNER JOIN " _
              & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and next_hop_devname <>'UA'", con)
        cmd.Parameters.AddWithValue("?", If(nxtdev_used, ""))
        dr = cmd.ExecuteReader
        Do While dr.Read
            src_nxtdev = CStr(dr(0))
            src_int = CStr(dr(1))
            dev_id = fetch_deviceid(src_nxtdev)
            If dev_id = 2 Then
                src_trunkvar = src_int & "_trunk_opmode"
                src_trunkmode = functoret_trunkmode_forswitch(src_trunkvar, src_nxtdev)
                src_pass = fetch_vtppass(src_nxtdev)
                src_domain = fetch_vtpdomainname(src_nxtdev)
            End If
        Loop
        dr.Close()
        cmd = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip FROM " & rdevtble & " INNER JOIN " _
              & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and next_hop_devname<> 'UA'", con)
        cmd.Parameters.AddWithValue("?", If(nxtdev_used1, ""))
        dr = cmd.ExecuteReader
        Do While dr.Read
            dest_nxtdev = CStr(dr(0))
            dest_int = CStr(dr(1))
            dev_id = fetch_deviceid(dest_nxtdev)
            If dev_id = 2 Then
                dest_trunkvar = dest_int & "_trunk_opmode"
                dest_trunkmode = functoret_trunkmode_forswitch(dest_trunkvar, dest_nxtdev)
                dest_pass = fetch_vtppass(dest_nxtdev)
                dest_domain = fetch_vtpdomainname(dest_nxtdev)
            End If
        Loop
        dr.Close()
        ' VB string comparison treats Nothing as "", so a missing trunk variable counts as empty.
        ' If either side is empty, the check is skipped and the result stays True.
        If src_trunkmode <> "" And dest_trunkmode <> "" Then
            ' For example, matching passwords and domains with both modes "trunk" give True. A
            ' single side in "access" or "dynamic" mode gives False.
            If src_pass = dest_pass And src_domain = dest_domain And (src_trunkmode = "trunk" And dest_trunkmode = "trunk") Then
                result = True
            Else
                result = False
            End If
        End If
        Return result

    End Function

    ''' <summary>
    ''' Same lookup as functoret_trunkmode_forswitch, but converts the matched cell with CInt.
    ''' Returns 0 when no row or column matches.
    ''' </summary>
    Private Function srcvlan_numfor_switch(ByVal fndvlannum As String, ByVal nxtdev_used As String) As Integer

        Dim vlan_num As Integer
        Dim d_a As OleDbDataAdapter
        Dim dt As New DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        d_a = New OleDbDataAdapter(("select * from " & rvblestble & " where Config_Variable = ? "), con)
        d_a.SelectCommand.Parameters.AddWithValue("?", If(fndvlannum, ""))
        d_a.Fill(dt)
        If dt.Rows.Count > 0 Then
            For Each dr In dt.Rows
                For Each dc In dt.Columns
                    If StrComp(dc.ColumnName, nxtdev_used, CompareMethod.Text) = 0 Then
                        vlan_num = CInt(dr(dc))
                        Exit For
                    End If
                Next
            Next
        End If
        Return vlan_num

    End Function

    ''' <summary>
    ''' Pings a named host by trying each of its usable addresses in turn until one succeeds. If
    ''' dev_used_ind is not 1, each source from mast_rout_lookup is tried; otherwise the source is
    ''' deviceused. The outcome is written to response as Cisco-style text.
    ''' </summary>
    Private Sub condforping_when_devindisnottwo_fordotfindzero(ByVal host_name As String, ByVal strquerysplit As String)

        Dim cmd As OleDbCommand
        Dim ds As OleDbDataReader
        Dim h As String
        Dim des_ip As String = ""
        Dim down As Boolean
        Dim bb(0) As String
        Dim b(0) As String
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " _
             & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(host_name, ""))

        ds = cmd.ExecuteReader
        down = False
        ' Each row is one address of host_name. Empty and "UA" entries are skipped and do not set
        ' down.
        Do Until ds.Read = False

            If ds(1) <> "" And ds(1) <> "UA" Then
                h = ds(1)
                ' Stores the address in the module-level des_ip1 so that checkforsamevlan can
                ' compare VLANs for this target.
                des_ip1 = h

                down = True
                If dev_used_ind <> 1 Then

                    bb = mast_rout_lookup()


                    ' Index 0 of the returned array is never used as a source; candidates start at
                    ' index 1. An array holding only index 0 means no ping is attempted on this
                    ' path.
                    If UBound(bb) > 0 Then

                        For t = 1 To UBound(bb)


                            src_dev = bb(t)
                            start_dev = bb(t)

                            ' Reloads h from the reader because the inner loop overwrote it with
                            ' alternative addresses while trying the previous source.
                            h = ds(1)
                            des_ip = h
                            b = mast_lookup(h)

                            ' Entries from index 1 are alternative addresses to try in order. When
                            ' only index 0 exists, the address itself is pinged.
                            If UBound(b) > 0 Then

                                For u = 1 To UBound(b)

                                    h = b(u)
                                    ping_success = route_ping(h)
                                    If ping_success Then

                                        Exit For
                                    End If
                                Next
                            Else
                                ping_success = route_ping(h)

                            End If
                            If ping_success Then
                                Exit For
                            End If
                        Next
                    End If
                Else

                    ' With dev_used_ind equal to 1, the current device is the only source tried.
                    src_dev = deviceused
                    start_dev = deviceused

                    des_ip = h
                    b = mast_lookup(h)

                    If UBound(b) > 0 Then

                        For u = 1 To UBound(b)

                            h = b(u)
                            ping_success = route_ping(h)
                            If ping_success Then

                                Exit For
                            End If
                        Next

                    Else
                        ping_success = route_ping(h)

                    End If

                End If
            End If
            ' Stops reading further addresses of the host once any attempt succeeds.
            If ping_success Then
                Exit Do
            End If
        Loop
        ds.Close()
        ' The unreachable message appears when no usable address was found or no attempt
        ' succeeded.
        If down = False Or ping_success = False Then
            response = "Trying " & strquerysplit & vbCrLf & "% Destination unreachable; gateway or host down"
        Else
            ' Only des_ip varies. The counts, timings and 100 percent rate are fixed text.
            response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & des_ip & " ," & vbCrLf _
                & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf _
                & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
        End If
        ' src_dev and start_dev are left empty after every call.
        src_dev = ""
        start_dev = ""

    End Sub

    ''' <summary>
    ''' Returns an address for deviceused based on dev_used_ind. For 2, it reads the
    ''' FastEthernet1_ip_address config column named exactly like the device. For 3, it returns the
    ''' first address joined to the device. For any other value, it returns Nothing.
    ''' </summary>
    Public Function get_source_ip() As String

        Dim dr As DataRow
        Dim dc As DataColumn
        Dim sttr As String
        Dim dt As New DataTable
        Dim cmd As OleDbCommand
        Dim d_a As OleDbDataAdapter
        Dim dri As OleDbDataReader
        If dev_used_ind = 2 Then
            d_a = New OleDbDataAdapter(("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' "), con)
            d_a.Fill(dt)
            For Each dr In dt.Rows
                For Each dc In dt.Columns
                    If dc.ColumnName = deviceused Then
                        sttr = CStr(dr(dc))
                        Exit For
                    End If
                Next
            Next
        ElseIf dev_used_ind = 3 Then
            cmd = New OleDbCommand("SELECT [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " _
                  & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            dri = cmd.ExecuteReader
            If dri.HasRows Then
                dri.Read()
                sttr = dri(0)
            End If

            dri.Close()
        End If
        ' sttr stays Nothing when no branch assigns it, including when the column or address row
        ' is absent.
        Return (sttr)

    End Function

    ''' <summary>
    ''' Handles a traceroute command held in query_rec, whose second space-separated word is the
    ''' target. A target containing no "." is treated as a host name, resolved and sent down one of
    ''' two paths by its device id. A dotted target goes to the address-typed handler.
    ''' </summary>
    Private Sub procfortracerout()
        Dim bbb() As String


        ' query_rec needs at least one space; otherwise bbb(1) raises IndexOutOfRangeException.
        bbb = Split(query_rec, " ")

        Dim host_name As String = bbb(1)
        Dim strval As String
        Dim ind As Integer
        strval = bbb(1)
        ind = InStr(strval, ".")
        If ind = 0 Then

            host_name = hostname_resolve(host_name)
            ' Cleared here because the trace routines read ping_success to decide when to stop and
            ' which message to write.
            ping_success = False

            Dim dev_id As Integer = 0

            dev_id = fetch_deviceid(host_name)
            If dev_id = 2 Then

                ' The unresolved word bbb(1) is passed so that the failure message echoes what the
                ' user typed.
                condfor_tracerout_when_devind_istwo(host_name, bbb(1))




            Else

                condfor_tracerout_when_devind_isnot_two(host_name, bbb(1))

            End If
        Else
            procfor_tracerout_whenipaddresstyped(strval)
        End If

    End Sub

    ''' <summary>
    ''' Traceroute to a device whose id is 2, whose single address comes from
    ''' functo_ret_switchipaddress. The source selection and alternative-address loops mirror the
    ''' ping routine, but route_trace is called with both the hop being tried and the original
    ''' target.
    ''' </summary>
    Private Sub condfor_tracerout_when_devind_istwo(ByVal host_name As String, ByVal strquerysplit As String)

        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim des_ip_addr As String
        Dim des_ip As String
        Dim bb(0) As String
        Dim b(0) As String

        Dim down As Boolean = False
        des_ip_addr = functo_ret_switchipaddress(host_name)
        ' "UA" and a case-insensitive "Unassigned" are treated like an empty address, leaving down
        ' False so the unreachable message is written.
        If des_ip_addr <> "" And des_ip_addr <> "UA" And StrComp(des_ip_addr, "Unassigned", CompareMethod.Text) <> 0 Then
            down = True


            If dev_used_ind <> 1 Then
                bb = mast_rout_lookup()


                If UBound(bb) > 0 Then

                    For t = 1 To UBound(bb)


                        src_dev = bb(t)
                        start_dev = bb(t)

                        ' Fetched again on each pass because the inner loop overwrote des_ip_addr
                        ' with alternative addresses for the previous source.
                        des_ip_addr = functo_ret_switchipaddress(host_name)
                        des_ip = des_ip_addr
                        b = mast_lookup(des_ip_addr)

                        If UBound(b) > 0 Then

                            For u = 1 To UBound(b)

                                des_ip_addr = b(u)
                                ping_success = route_trace(des_ip_addr, des_ip)
                                If ping_success Then
                                    Exit For
                                End If
                            Next
                        Else
                            ping_success = route_trace(des_ip_addr, des_ip)

                        End If
                        If ping_success Then



                            ' Applies only when the successful source differs from deviceused and
                            ' ping_same is False; response then gets a trailing line break.
                            ' ping_same is not reset inside this routine.
                            If src_dev <> deviceused And ping_same = False Then
                                cmd = New OleDbCommand(("select mast_ip from sw_riplist where mast_dev = ?"), con)
                                cmd.Parameters.AddWithValue("?", If(src_dev, ""))
                                dr = cmd.ExecuteReader
                                If dr.HasRows Then
                                    dr.Read()
                                    b(UBound(b)) = CStr(dr(0))
                                End If
                                dr.Close()


                                response = response & vbCrLf
                            End If
                            ' Leaves the source loop after the first success.
                            Exit For
                        End If
                    Next

                End If
            Else

                src_dev = deviceused
                start_dev = deviceused

                des_ip = des_ip_addr


                b = mast_lookup(des_ip_addr)


                If UBound(b) > 0 Then

                    For u = 1 To UBound(b)

                        des_ip_addr = b(u)
                        ping_success = route_trace(des_ip_addr, des_ip)
                        If ping_success Then
                            Exit For
                        End If
                    Next

                Else
                    ping_success = route_trace(des_ip_addr, des_ip)

                End If
            End If


        End If

        ' response is assigned here only on failure. On success it keeps its earlier content, plus
        ' any line break appended above.
        If down = False Or ping_success = False Then
            response = vbCrLf & "Trying " & strquerysplit & vbCrLf & "% Destination unreachable; gateway or host down"
        End If
        src_dev = ""
        start_dev = ""


    End Sub

    ''' <summary>
    ''' Traceroute to a named device whose id is not 2, trying each usable address of the host as
    ''' the ping routine does. The routine exits the reader loop on the first successful trace.
    ''' </summary>
    Private Sub condfor_tracerout_when_devind_isnot_two(ByVal host_name As String, ByVal strquerysplit As String)

        Dim cmd As OleDbCommand
        Dim ds As OleDbDataReader
        Dim dr As OleDbDataReader
        Dim h As String
        Dim des_ip As String
        Dim bb(0) As String
        Dim b(0) As String
        Dim down As Boolean = False
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " _
             & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(host_name, ""))

        ds = cmd.ExecuteReader
        down = False
        Do Until ds.Read = False

            If ds(1) <> "" And ds(1) <> "UA" Then
                h = ds(1)

                down = True
                If dev_used_ind <> 1 Then
                    ' Reset before the source loop so the post-success check reads only what this
                    ' run's traces set.
                    ping_same = False

                    bb = mast_rout_lookup()


                    If UBound(bb) > 0 Then

                        For t = 1 To UBound(bb)


                            src_dev = bb(t)
                            start_dev = bb(t)

                            ' Reloads the host address because h was replaced by alternative
                            ' addresses during the previous source's attempts.
                            h = ds(1)
                            des_ip = h
                            b = mast_lookup(h)

                            If UBound(b) > 0 Then

                                For u = 1 To UBound(b)

                                    h = b(u)
                                    ping_success = route_trace(h, des_ip)
                                    If ping_success Then

                                        Exit For
                                    End If
                                Next
                            Else
                                ping_success = route_trace(h, des_ip)

                            End If
                            If ping_success Then


                                If src_dev <> deviceused And ping_same = False Then
                                    cmd = New OleDbCommand(("select mast_ip from sw_riplist where mast_dev = ?"), con)
                                    cmd.Parameters.AddWithValue("?", If(src_dev, ""))
                                    dr = cmd.ExecuteReader
                                    If dr.HasRows Then
                                        dr.Read()
                                        b(UBound(b)) = CStr(dr(0))
                                    End If
                                    dr.Close()


                                    response = response & vbCrLf
                                End If
                                ' Exit Do leaves both the source loop and the address loop at
                                ' once, so the check after the For is not reached.
                                Exit Do
                            End If
                        Next
                    End If
                Else

                    src_dev = deviceused
                    start_dev = deviceused


                    des_ip = h
                    b = mast_lookup(h)

                    If UBound(b) > 0 Then

                        For u = 1 To UBound(b)

                            h = b(u)
                            ping_success = route_trace(h, des_ip)
                            If ping_success Then

                                Exit For
                            End If
                        Next

                    Else
                        ping_success = route_trace(h, des_ip)

                    End If

                End If
            End If
            If ping_success Then
                Exit Do
            End If
        Loop
        ds.Close()
        ' Same failure rule as the ping routine, but the message starts with a line break.
        If down = False Or ping_success = False Then
            response = vbCrLf & "Trying " & strquerysplit & vbCrLf & "% Destination unreachable; gateway or host down"
        End If
        src_dev = ""
        start_dev = ""

    End Sub

End Module
