' condfor_l gathers candidate next-hop addresses from the next device's interface rows and then
' walks them to extend the shared path. It reads the RIP, EIGRP or OSPF tables according to
' src_prot. Each row must pass routing, interface, OSPF area, inbound filter and AS checks. When
' there is no row count it tries default_gateway instead. The walk goes from the highest candidate
' index down, recording new addresses in used_ip and path and trimming path when an address
' repeats. condfor_kgreaterthanzero matches addresses to device names to choose the next device
' before trying default_gateway1.
Imports System.Data.OleDb

Partial Module Modcon


    'for ospf
    'end


    'for default gateway
    'end


    Private Sub condfor_l(ByVal l As Integer, ByVal protocol As String, ByVal nxtdevasnum As String, ByVal def_gate As Boolean, _
                          ByVal strout_def As Boolean, ByVal nexthop_dev As String, ByVal uip_index As Integer, _
                          ByVal uip_index1 As Integer, ByVal used_ip() As String)

        Dim s As Integer
        Dim command6 As OleDbCommand
        Dim reader6 As OleDbDataReader
        Dim m As Integer = 0
        Dim available_inused_ipadd As Boolean = False
        Dim ipaddress(0) As String
        Dim k As Integer
        Dim writevalue1 As String
        Dim vali As Boolean
        Dim i As Integer
        Dim i1 As Integer
        Dim query As String

        Dim s4_k As Integer

        'for ospf
        Dim nxtdevarea_crossing As Boolean
        Dim nxtdev_virtuallink As Boolean
        'end
        If l > 0 Then
            ' The first query per protocol also fixes the text kept in query for the second pass.
            ' Only the EIGRP branch reads a row here, taking the AS number from the device name
            ' through fetchasnum. In the other branches s4_k keeps its default of 0 for the AS
            ' comparison below.
            If src_prot = "r" Then
                query = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> ? "
                command6 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> ? ", con)
                command6.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
                command6.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
                reader6 = command6.ExecuteReader
            ElseIf src_prot = "e" Then
                query = "SELECT [" & eidevtble & "].[dev_name], [" & eiiptbl & "].[ip], [" & eiiptbl & "].[next_hopip],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[int_status],[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[ip] <> ? "
                command6 = New OleDbCommand("SELECT [" & eidevtble & "].[dev_name], [" & eiiptbl & "].[ip], [" & eiiptbl & "].[next_hopip],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[int_status],[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[ip] <> ? ", con)
                command6.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
                command6.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
                reader6 = command6.ExecuteReader
                If reader6.HasRows Then
                    reader6.Read()
                    s4_k = fetchasnum(reader6(0))
                End If
                reader6.Close()
            Else
                'for ospf
                query = "SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[mask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[ip] <> ? "
                command6 = New OleDbCommand("SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[mask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[ip] <> ? ", con)
                command6.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
                command6.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
                reader6 = command6.ExecuteReader
                'end
            End If
            reader6.Close()
            ' Holds up to l accepted addresses, and k counts them as they are accepted.
            ReDim Preserve ipaddress(l - 1)
            k = 0

            command6 = New OleDbCommand(query, con)
            command6.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
            command6.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
            reader6 = command6.ExecuteReader
            Dim connected_by_protocol2 As Boolean
            Dim virtuallink_ornot As Boolean
            While reader6.Read
                connected_by_protocol2 = False
                virtuallink_ornot = False
                If reader6(1) <> "" And reader6(1) <> "UA" Then
                    writevalue1 = reader6(1)
                    ' A row is only treated as routed when the caller's protocol matches a
                    ' non-empty src_prot and check_routing agrees for that interface address.
                    ' Placeholder addresses skip both checks and stay False.
                    If protocol = src_prot And src_prot <> "" Then
                        connected_by_protocol2 = check_routing(protocol, writevalue1)
                    End If
                    virtuallink_ornot = interfaceup_check(writevalue1)
                End If

                'for ospf
                If src_prot = "o" Then
                    nxt_int_area_num = reader6(6)
                    nxt_int_area_type = reader6(7)
                    nxt_con_to_backbone = reader6(8)
                    nxtdev_virtuallink = reader6(10)
                End If
                ' Same area always passes. Different areas pass when both sides are N or S and
                ' both reach the backbone, or when the local side is N or S and the next is T with
                ' both reaching the backbone. They also pass when either side lacks the backbone
                ' but the next device has a virtual link. Example: local area 1 type N and next
                ' area 2 type S, both backbone True, gives True.
                nxtdevarea_crossing = True
                If int_area_num <> nxt_int_area_num Then
                    nxtdevarea_crossing = False

                    If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True Then
                        nxtdevarea_crossing = True
                    ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True Then
                        nxtdevarea_crossing = True
                    ElseIf (con_to_backbone = False Or nxt_con_to_backbone = False) And nxtdev_virtuallink Then
                        nxtdevarea_crossing = True
                    End If
                End If
                'end
                If reader6(1) <> nexthop_ip And (reader6(1) <> "UA" And reader6(1) <> "") And Not (StrComp(reader6(1), "Unassigned", CompareMethod.Text) = 0) And reader6(1) <> ip_current And reader6(1) <> ip_prev And connected_by_protocol2 = True And virtuallink_ornot = True And nxtdevarea_crossing = True And in_check = True And in_check1 = True And incheckforname = True And s4_k = nxtdevasnum Then
                    ipaddress(k) = reader6(1)
                    k = k + 1
                End If
            End While
            ' s is the index of the last accepted address, so zero accepted gives -1 and the walk
            ' below is skipped.
            s = k - 1

            reader6.Close()
        ElseIf def_gate = True Then
            ' A successful default-gateway probe is reported through ping_success and ends the sub
            ' at once.
            ping_success = False
            default_gateway(ipaddress, current_dev_int, _
            defgateip_add, uip_index, uip_index1, used_ip, path, def_dev, nexthop_dev, s)

            If ping_success = True Then
                Exit Sub
            End If
        ElseIf strout_def = True Then
            ping_success = False
            default_gateway(ipaddress, current_dev_int, _
            stnxthopip, uip_index, uip_index1, used_ip, path, sta_dev, nexthop_dev, s)
            If ping_success = True Then
                Exit Sub
            End If
        Else
            ' No candidates and no gateway: the walk is skipped and path is reset to one blank
            ' slot.
            s = -1
            ReDim path(0)
            uip_index1 = 0
        End If

        Do While s >= 0
            Dim nxt_ip_add As String = ipaddress(s)

            out_check = False
            out_check1 = False
            outcheckforname = False

            ' Outbound filter flags and vali are computed for the address at s when each outer
            ' pass begins.
            out_check = in_out_bound_check(nxt_ip_add, "outbound_check")
            out_check1 = in_out_bound_check1(nxt_ip_add, des_ip, "outbound_check")
            outcheckforname = inoutboundcheckfornamedaclist(nxt_ip_add, des_ip, "outbound_check")

            vali = l2_routechecking1(nxt_ip_add)
            Do While s >= 0
                nxt_ip_add = ipaddress(s)
                ' Linear search of every address already visited.
                For i = 0 To UBound(used_ip, 1)
                    If nxt_ip_add = used_ip(i) Then
                        available_inused_ipadd = True
                        Exit For
                    End If
                Next
                ' A repeat is removed from path together with everything after it, and the walk
                ' moves to the next lower candidate.
                If available_inused_ipadd = True Then
                    available_inused_ipadd = False
                    For i1 = 0 To UBound(path, 1)
                        If path(i1) = nxt_ip_add Then
                            ' Drops the repeated address and everything after it, so path ends
                            ' just before the loop. A match at slot 0 leaves one blank slot.
                            If i1 = 0 Then ReDim path(0) Else ReDim Preserve path(i1 - 1)
                            Exit For
                        End If
                    Next
                    s = s - 1
                Else
                    ' A new address goes into both arrays. A blank last slot of path is
                    ' overwritten instead of grown, for example {""} gives m = 0 and one filled
                    ' slot gives m = 1.
                    uip_index = uip_index + 1
                    If path(UBound(path, 1)) <> "" Then
                        m = UBound(path, 1) + 1
                    Else : m = UBound(path, 1)
                    End If
                    ReDim Preserve used_ip(uip_index)
                    ReDim Preserve path(m)
                    used_ip(uip_index) = nxt_ip_add
                    path(m) = nxt_ip_add
                    ' When vali is False the same s is read again. It is now found in used_ip, so
                    ' it is trimmed from path and s drops by one.
                    If vali = True Then
                        Exit Do
                    End If
                End If
            Loop
            ' Every candidate has been consumed, so the walk ends.
            If s < 0 Then Exit Do
            ' check for rip database
            Dim returnedvalue As String
            Dim fourtrecvaluessplit() As String
            ' A non-empty result has the form index#address. For example 2#x resizes ipaddress to
            ' three slots and puts x in slot 2, and the walk resumes there.
            returnedvalue = fetch_therecords_forsrc1_ip(nxt_ip_add, s4_k, used_ip, uip_index, s, ipaddress)
            If returnedvalue <> "" Then
                fourtrecvaluessplit = Split(returnedvalue, "#")
                s = CInt(fourtrecvaluessplit(0))
                ReDim Preserve ipaddress(s)
                ipaddress(s) = fourtrecvaluessplit(1)
            End If

        Loop
        If s > 0 Then
            condfor_kgreaterthanzero(ipaddress, s, used_ip, nexthop_dev, uip_index)
        End If

        ReDim ipaddress(0)
        uip_index = uip_index + 1
    End Sub

    ''' <summary>
    ''' Takes the device owning ipaddress(k + 1) as prev_dev and scans from k upward for the first
    ''' address on a different device. It passes both names to condtocheck_defaultgateway1, and a
    ''' True result leads to a default_gateway1 attempt.
    ''' </summary>
    Private Sub condfor_kgreaterthanzero(ByVal ipaddress() As String, ByVal k As Integer, _
                                        ByVal used_ip() As String, ByVal nexthop_dev As String, _
                                        ByVal uip_index As Integer)

        Dim command8 As OleDbCommand
        Dim check2 As Boolean
        Dim reader8 As OleDbDataReader
        Dim next_dev As String 'contain the value of next hop device name () of lowest length calculated for duplicate routes with same route and destination
        Dim prev_dev As String = ""
        next_dev = ""

        'for nexthop_ip
        Dim nextipaddress As String = ipaddress(k + 1)
        'end
        Dim k2 As Integer
        ' The device lookups here always use the RIP tables, whatever src_prot holds.
        command8 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?", con)
        command8.Parameters.AddWithValue("@ip", If(nextipaddress, ""))
        reader8 = command8.ExecuteReader
        If reader8.HasRows Then
            reader8.Read()
            prev_dev = reader8(0)
        End If
        reader8.Close()
        ' If every address from k up belongs to prev_dev or has no row, next_dev stays empty.
        For k2 = k To UBound(ipaddress, 1)
            Dim prev_nxt_ip As String = ipaddress(k2)
            command8 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?", con)
            command8.Parameters.AddWithValue("@ip", If(prev_nxt_ip, ""))
            reader8 = command8.ExecuteReader
            If reader8.HasRows Then
                reader8.Read()
                If prev_dev <> reader8(0) Then
                    next_dev = reader8(0)
                    reader8.Close()
                    Exit For

                End If
            End If
            reader8.Close()
        Next
        ' next_ip receives the device name, so both arguments below carry the same value.
        Dim next_ip As String = next_dev
        check2 = condtocheck_defaultgateway1(used_ip, prev_dev, next_ip, next_dev, nexthop_dev)
        If check2 = True Then
            ping_success = False
            ' Marks the caller for default_gateway1 and code that reads def_called_from.
            def_called_from = "nextto_src_change"

            default_gateway1(ipaddress, current_dev_int, _
               defgateip_add, uip_index, used_ip, path, def_dev, nexthop_dev, k)
            If ping_success = True Then
                Exit Sub
            End If
        End If
    End Sub
End Module
