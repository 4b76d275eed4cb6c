' Decides, hop by hop, which next-hop addresses a path search may move to, using the OleDb
' connection con and module-level state shared across the Modcon partial module. condfor_l_check1
' counts the acceptable next hops a query returns, and condfor_l_check2 applies the same
' acceptance test to append them to the ipaddress queue. When that count is zero, condfor_l_check2
' instead tests whether the destination is reached and calls calculatepath; when it is negative,
' it backtracks through the default-gateway logic. procto_elsecheckfor_l and
' condtocheck_defaultgateway1 handle backtracking when the device changes, and l2_routechecking2
' repeats the frame-relay and ISDN layer-2 test on its own. Candidate filtering reads module
' fields such as src_prot, the area fields, ip_current, ip_prev and the in_check flags, so these
' must be set before the calls.
Imports System.Data
Imports System.Data.OleDb
Imports System.IO

Partial Module Modcon

    'This segment checks for the condition under l and does the neccessary processing
    Private Function condfor_l_check2(ByVal l As Integer, ByVal strsql As String, ByRef ipaddress() As String, ByVal nexthop_ip1 As String, ByVal used_ip() As String, ByVal k As Integer, ByVal nexthop_dev1 As String, ByVal nexthop_mask1 As String, ByVal def_gate As Boolean, ByVal uip_index As Integer, ByVal protocol As String) As String

        ' The value of l selects one of three cases: positive means l new candidates are expected
        ' from strsql, zero means no hop is left, and negative leads to backtracking.
        If (l > 0) Then
            Dim cmd As OleDbCommand
            Dim rea As OleDbDataReader
            cmd = New OleDbCommand(strsql, con)
            rea = cmd.ExecuteReader
            Dim flag As Boolean
            Dim x As Integer
            Dim mn As Integer
            ' The array grows by l slots, and writing starts at the first new slot. Example: three
            ' queued addresses (UBound 2) and l = 2 give x = 4 and mn = 3, so accepted hops land
            ' at indexes 3 and 4.
            x = l + UBound(ipaddress)
            mn = UBound(ipaddress) + 1
            ReDim Preserve ipaddress(x)

            While (rea.Read)

                Dim intf_up_or_not As Boolean
                Dim route_check As Boolean
                intf_up_or_not = False
                route_check = False

                ' Column 1 of each row is the candidate next-hop address. Routing is checked only
                ' when protocol equals a non-empty src_prot; otherwise route_check stays False and
                ' the row is rejected below.
                If (rea(1) <> "" And rea(1) <> "UA") Then
                    Dim nxt_ip As String
                    nxt_ip = rea(1)
                    If (protocol = src_prot And src_prot <> "") Then
                        route_check = check_routing(protocol, nxt_ip)
                    End If

                    intf_up_or_not = interfaceup_check(nxt_ip)


                End If
                Dim area_check As Boolean
                Dim ntable As Boolean

                ' The next interface's area number, area type, backbone flag and column 10 are
                ' read only when src_prot is "o". For other protocols the module area fields keep
                ' their earlier values and ntable is not set from the row.
                If (src_prot = "o") Then

                    nxt_int_area_num = rea(6)
                    nxt_int_area_type = rea(7)
                    nxt_con_to_backbone = rea(8)

                    ntable = rea(10)


                End If


                area_check = True

                ' When the areas differ, the hop passes only in three cases: both ends are type N
                ' or S and both connect to the backbone; this end is N or S, the next is T and
                ' both connect to the backbone; or either end lacks a backbone link and ntable is
                ' True.
                If (int_area_num <> nxt_int_area_num) Then

                    area_check = False

                    If ((nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True) Then
                        area_check = True
                    Else
                        If ((int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True) Then
                            area_check = True
                        Else
                            If ((nxt_con_to_backbone = False Or con_to_backbone = False) And ntable = True) Then
                                area_check = True
                            End If
                        End If

                    End If
                End If

                ' A candidate is kept only if it differs from nexthop_ip1, ip_current and ip_prev,
                ' and is not empty, UA or Unassigned (in any letter case). Every check and the
                ' module flags in_check, in_check1 and incheckforname must also be True.
                ' condfor_l_check1 counts rows with this same test.
                If (rea(1) <> nexthop_ip1 And (rea(1) <> "UA" And rea(1) <> "") And (Not (StrComp(rea(1), "Unassigned", CompareMethod.Text) = 0)) And rea(1) <> ip_current And rea(1) <> ip_prev And route_check = True And intf_up_or_not = True And area_check = True And in_check = True And in_check1 = True And incheckforname = True) Then

                    flag = False
                    Dim intm As Integer
                    ' Rejects addresses already listed in used_ip. Addresses appended earlier in
                    ' this same loop are not compared.
                    For intm = 0 To UBound(used_ip)


                        If (rea(1) = used_ip(intm)) Then
                            flag = True
                            Exit For
                        End If


                    Next

                    If (flag = False) Then
                        ipaddress(mn) = rea(1)
                        mn = mn + 1
                    End If


                End If

            End While
            rea.Close()
            ' k becomes the index of the last slot written. If nothing was accepted, it is the
            ' last pre-existing index; if fewer than l rows passed, the slots after it stay
            ' Nothing.
            k = mn - 1
        Else
            If (l = 0) Then
                ' No further hop is left, so this only tests whether nexthop_ip1 completes the
                ' path.
                condfor_l_check_forliszero(nexthop_ip1, nexthop_mask1, nexthop_dev1)

            Else
                If (def_gate = True) Then

                    ' ping_success is cleared before the call, so only default_gateway1 can set
                    ' it. On success the function exits and returns Nothing.
                    ping_success = False
                    def_called_from = "all_int_down"
                    default_gateway1(ipaddress, current_dev_int, defgateip_add, uip_index, used_ip, path, def_dev, nexthop_dev1, k)
                    If (ping_success = True) Then
                        Exit Function
                    End If

                Else
                    Dim ip As String
                    ip = ipaddress(k)
                    ' Without a default gateway, backtracking passes to procto_elsecheckfor_l with
                    ' the current index k.
                    procto_elsecheckfor_l(ipaddress, k, used_ip, nexthop_dev1, uip_index)


                End If

            End If

        End If


        ' k is -1 when default_gateway1 dropped the only queued address. The result then stays
        ' empty, so the caller's next pass steps past that address.
        If k >= 0 Then condfor_l_check2 = CStr(k) & "#" & CStr(ipaddress(k))

    End Function


    'This segment shows the condition when the destination device changes from one device to another device while excuting condition of if nexthop_ip check
    Private Sub procto_elsecheckfor_l(ByVal ipaddress() As String, ByVal k As Integer, ByVal used_ip() As String, ByVal nexthop_dev1 As String, ByVal uip_index As Integer)

        Dim cmd As OleDb.OleDbCommand
        Dim rea As OleDbDataReader
        Dim flag1 As Boolean
        Dim next_dev As String
        next_dev = ""
        Dim present_dev As String
        present_dev = ""
        Dim afdev As String = ""
        Dim l As Integer
        Dim j As Integer
        Dim next_desip As String
        Dim d As String

        ' d holds the address at ipaddress(k).
        d = ipaddress(k)

        ' present_dev is the device owning d. It stays empty if no interface row has that address.
        cmd = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = '" & CStr(d) & "'", con)
        rea = cmd.ExecuteReader

        If rea.HasRows Then
            rea.Read()

            present_dev = rea(0)


        End If
        rea.Close()


        ' Scans forward from k for the first queued address on a different device, which becomes
        ' next_dev. next_dev stays empty if every remaining address is on present_dev or unknown.
        For l = k To UBound(ipaddress)
            next_desip = ipaddress(l)


            cmd = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = '" & next_desip & "'", con)
            rea = cmd.ExecuteReader
            If rea.HasRows Then
                rea.Read()

                If (present_dev <> rea(0)) Then

                    next_dev = rea(0)
                    rea.Close()
                    Exit For

                End If

            End If

            rea.Close()

        Next

        ' k steps back one, changing only the local copy because k is passed ByVal. At k = 0 it
        ' becomes -1, which the lookup below handles by reusing d.
        k = k - 1
        ' The module array path is cut to the entries before the first occurrence of d. When d is
        ' path(0), ReDim to -1 leaves an empty array; when d is absent, path is unchanged.
        For j = 0 To UBound(path)

            If (path(j) = d) Then

                ReDim Preserve path(j - 1)

                Exit For

            End If
        Next

        ' afdev is the device of the candidate now at k, or present_dev again when none is left.
        cmd = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = '" & CStr(If(k >= 0, ipaddress(k), d)) & "'", con)
        rea = cmd.ExecuteReader

        If rea.HasRows Then
            rea.Read()

            afdev = rea(0)


        End If
        rea.Close()


        ' The default gateway of present_dev is considered only when the previous queued address
        ' lies on another device. If k fell below zero, afdev equals present_dev and nothing
        ' happens.
        If (Not StrComp(present_dev, afdev) = 0) Then
            flag1 = condtocheck_defaultgateway1(used_ip, present_dev, afdev, next_dev, nexthop_dev1)

            If (flag1 = True) Then
                flag1 = True
                ' As in condfor_l_check2, ping_success is cleared so that it reflects only this
                ' default_gateway1 call.
                ping_success = False
                def_called_from = "device_changed"

                default_gateway1(ipaddress, current_dev_int, defgateip_add, uip_index, used_ip, path, def_dev, nexthop_dev1, k)
                If (ping_success = True) Then
                    Exit Sub
                End If
            End If
        End If


    End Sub

    'This segment checks for the condition for default gateway and processing the same
    Private Function condtocheck_defaultgateway1(ByVal used_ip() As String, ByVal present_dev As String, ByVal previous_dev As String, ByVal next_dev As String, ByVal nexthop_dev As String) As Boolean


        Dim dt1 As New Data.DataTable
        ' Loads the default_gateway rows. The code treats a column named after present_dev as
        ' holding that device's gateway address.
        Dim da4 As New OleDb.OleDbDataAdapter(" SELECT * from " & rvblestble & " where Config_Variable = 'default_gateway' ", con)
        da4.Fill(dt1)
        Dim dr1 As DataRow
        Dim dc1 As DataColumn

        Dim m As Integer
        Dim k As Integer


        ' Only the first row is examined, because the outer loop always exits after one pass. With
        ' no rows, or no column named present_dev, the result stays False.
        For Each dr1 In dt1.Rows

            For Each dc1 In dt1.Columns

                If (dc1.ColumnName = present_dev) Then


                    ' defgateip_add and def_dev are module fields, so the chosen gateway and its
                    ' device stay set for the callers, which pass them to default_gateway1.
                    defgateip_add = dr1.Item(dc1)
                    Dim defgate_rchble As Boolean
                    Dim defgate_inprv_nextdev As Boolean
                    Dim defgate_insrc_dev As Boolean
                    Dim defgate_upint_or_not As Boolean
                    Dim defgateip_nxthop As Integer
                    condtocheck_defaultgateway1 = False
                    defgate_inprv_nextdev = False
                    ' These three scans flag the gateway if it is already used, belongs to the
                    ' current device (current_dev_int) or belongs to the source device
                    ' (source_dev_int). Any one flag rejects it.
                    For defgateip_nxthop = 0 To UBound(used_ip)
                        If (defgateip_add = used_ip(defgateip_nxthop)) Then
                            defgate_inprv_nextdev = True

                            Exit For
                        End If
                    Next

                    defgate_rchble = False
                    For k = 0 To UBound(current_dev_int)

                        If (defgateip_add = current_dev_int(k)) Then
                            defgate_rchble = True
                            Exit For


                        End If

                    Next

                    defgate_insrc_dev = False

                    For m = 0 To UBound(source_dev_int)
                        If (defgateip_add = source_dev_int(m)) Then
                            defgate_insrc_dev = True
                            Exit For
                        End If
                    Next


                    'check here next hop interface is up or not

                    If (Not (StrComp(defgateip_add, "Unassigned", CompareMethod.Text) = 0)) Then

                        defgate_upint_or_not = interfaceup_check(defgateip_add)


                    End If

                    Dim rea As OleDbDataReader
                    Dim cmd As OleDb.OleDbCommand
                    ' def_dev keeps its previous value when no interface owns the gateway address.
                    cmd = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
                    cmd.Parameters.AddWithValue("?", If(defgateip_add, ""))
                    rea = cmd.ExecuteReader


                    If rea.HasRows Then


                        rea.Read()

                        def_dev = rea(0)


                    End If
                    rea.Close()


                    'here the previous device should not the one came from

                    Dim r_sub As Boolean
                    r_sub = False
                    ' r_sub is True only if some interface of nexthop_dev lists the gateway as its
                    ' next_hopip and route_subnetcal accepts it. The first matching row decides.
                    cmd = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[next_hopip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
                    cmd.Parameters.AddWithValue("?", If(nexthop_dev, ""))
                    rea = cmd.ExecuteReader
                    While (rea.Read)
                        If (rea(2) = defgateip_add And rea(2) <> "UA" And (Not (StrComp(defgateip_add, "Unassigned", CompareMethod.Text) = 0))) Then
                            r_sub = route_subnetcal(defgateip_add)


                            Exit While
                        End If
                    End While
                    rea.Close()

                    ' Example: a gateway of Unassigned fails at once. An assigned, unused gateway
                    ' whose device equals previous_dev also fails, even if every other check
                    ' passes.
                    If ((Not (StrComp(defgateip_add, "Unassigned", CompareMethod.Text) = 0)) And defgate_inprv_nextdev = False And Not (def_dev = previous_dev) And Not (def_dev = next_dev) And defgate_rchble = False And defgate_insrc_dev = False And defgate_upint_or_not = True And r_sub = True) Then

                        condtocheck_defaultgateway1 = True

                    End If
                    ' Only the first column named present_dev is used.
                    Exit For
                End If

            Next

            Exit For
        Next

    End Function


    'This segment checks the connection when no further hop is left and calculates the path if the destination is reached
    Private Sub condfor_l_check_forliszero(ByVal nexthop_ip1 As String, ByVal nexthop_mask1 As String, ByVal nexthop_dev1 As String)
        Dim cmd As OleDb.OleDbCommand
        Dim nxt_dev As String
        Dim rea As OleDbDataReader
        Dim nxt_int As String = ""
        nxt_dev = ""
        Dim l2_route As Boolean
        Dim nat_check As Boolean
        Dim nxt_ip As String
        Dim intf_up_or_not As Boolean = False
        Dim l2_isdn As Object = Nothing
        Dim l2_frame As Object = Nothing
        nxt_ip = nexthop_ip1

        ' interfaceup_check runs only for a real address. An empty or UA next hop leaves
        ' intf_up_or_not False, so calculatepath is not reached.
        If (nxt_ip <> "" And nxt_ip <> "UA") Then
            intf_up_or_not = interfaceup_check(nxt_ip)
        End If

        l2_route = True

        ' Reads the device, interface name and the l2_isdn and l2_frame flags for the next-hop
        ' address. With no match, nxt_int stays empty and neither layer-2 branch applies.
        cmd = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name],[" & riptbl & "].[l2_isdn],[" & riptbl & "].[l2_frame] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(nexthop_ip1, ""))
        rea = cmd.ExecuteReader

        If rea.HasRows Then
            rea.Read()

            nxt_int = rea(1)
            nxt_dev = rea(0)
            l2_isdn = rea(2)
            l2_frame = rea(3)

        End If
        rea.Close()

        ' A Serial interface with framerelay encapsulation passes only if its l2_frame flag is
        ' True, and an IsdnBri interface only if its l2_isdn flag is True. Any other interface
        ' keeps l2_route True.
        If (InStr(nxt_int, "Serial") <> 0) Then

            cmd = New OleDb.OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
            cmd.Parameters.AddWithValue("?", If(nxt_dev, ""))
            cmd.Parameters.AddWithValue("?", If(nxt_int, ""))
            rea = cmd.ExecuteReader

            If rea.HasRows Then
                rea.Read()
                If (rea(0) = "framerelay") Then
                    l2_route = False

                    If (l2_frame = True) Then
                        l2_route = True
                    End If

                End If

            End If
            rea.Close()

        Else

            If (InStr(nxt_int, "IsdnBri") <> 0) Then

                l2_route = False

                If (l2_isdn = True) Then
                    l2_route = True
                End If

            End If

        End If

        nat_check = True

        ' When check_dest_nat reports NAT for nexthop_dev1, the hop is accepted only if
        ' same_subnet_check places it in the destination's subnet. An empty or UA next hop fails.
        If (check_dest_nat(nexthop_dev1) = True) Then
            nat_check = False

            If (nexthop_ip1 <> "UA" And nexthop_ip1 <> "") Then
                nat_check = same_subnet_check(nexthop_ip1, nexthop_mask1, des_ip, nexthop_dev1)
            End If

        End If

        ' The destination counts as reached when the hop equals des_ip with no NAT in use, when
        ' destination NAT is on and the subnet test passed, or when the hop equals des_ip and
        ' out_glob_des is set. In every case the interface must be up and layer 2 must pass.
        If (((nexthop_ip1 = des_ip And dest_nat = False And src_nat = False) Or (dest_nat = True And nat_check = True) Or (nexthop_ip1 = des_ip And out_glob_des = True)) And intf_up_or_not = True And l2_route = True) Then
            calculatepath()
        End If

    End Sub


    'This segment checks for the condition of devices connection established for l>0
    Private Function condfor_l_check1(ByVal strsql As String, ByVal nexthop_ip1 As String, ByVal used_ip() As String, ByVal protocol As String) As Integer
        ' Returns how many rows of strsql pass the same acceptance test that condfor_l_check2 uses
        ' to fill its queue.
        Dim flag As Boolean
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand(strsql, con)
        Dim rea As OleDbDataReader
        rea = cmd.ExecuteReader

        Dim i As Integer

        While (rea.Read)

            Dim intf_up_or_not As Boolean
            Dim route_check As Boolean
            intf_up_or_not = False
            route_check = False


            If (rea(1) <> "" And rea(1) <> "UA") Then
                Dim nxt_ip As String
                nxt_ip = rea(1)
                If (protocol = src_prot And src_prot <> "") Then
                    route_check = check_routing(protocol, nxt_ip)
                End If

                intf_up_or_not = interfaceup_check(nxt_ip)


            End If

            Dim area_check As Boolean
            Dim ntable As Boolean


            ' This is the same area-field loading as in condfor_l_check2, writing the same module
            ' fields.
            If (src_prot = "o") Then

                nxt_int_area_num = rea(6)
                nxt_int_area_type = rea(7)
                nxt_con_to_backbone = rea(8)

                ntable = rea(10)
            End If

            area_check = True
            If (int_area_num <> nxt_int_area_num) Then

                area_check = False

                If ((nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True) Then
                    area_check = True
                Else

                    If ((int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True) Then
                        area_check = True
                    Else
                        If ((nxt_con_to_backbone = False Or con_to_backbone = False) And ntable = True) Then
                            area_check = True
                        End If
                    End If


                End If

            End If

            If (rea(1) <> nexthop_ip1 And (rea(1) <> "UA" And rea(1) <> "") And (Not (StrComp(rea(1), "Unassigned", CompareMethod.Text) = 0)) And rea(1) <> ip_current And rea(1) <> ip_prev And route_check = True And intf_up_or_not = True And area_check = True And in_check = True And in_check1 = True And incheckforname = True) Then

                flag = False
                Dim intm As Integer
                ' Addresses already in used_ip are not counted.
                For intm = 0 To UBound(used_ip)


                    If (rea(1) = used_ip(intm)) Then
                        flag = True
                        Exit For
                    End If


                Next
                If (flag = False) Then
                    i = i + 1
                End If


            End If

        End While
        rea.Close()
        ' i starts at 0, so a query with no passing rows returns 0, the value that
        ' condfor_l_check2 handles as the no-hop case.
        condfor_l_check1 = i
    End Function

    ''''''''''''This fuction checks whether the next next hop is for a serial connections is over framerelay connection, if it is a frame relay connectionn and the serial connection that is being deciding now has no l2 configuration, in such case path will be taken to be present'''''''
    Private Function l2_routechecking2(ByVal nexthop_ip1 As String) As Boolean
        Dim rea As OleDbDataReader
        Dim cmd As OleDb.OleDbCommand
        Dim nxt_int As String
        nxt_int = ""
        Dim nxt_dev As String
        nxt_dev = ""
        Dim l2_ip_associated_with_isdnroframe As Boolean
        l2_ip_associated_with_isdnroframe = False
        Dim l2_frameoisdnconfig As Boolean
        l2_frameoisdnconfig = False
        ' The result defaults to True, so an address with no interface row, or an interface that
        ' is neither Serial nor IsdnBri, passes.
        l2_routechecking2 = True

        cmd = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name],[" & riptbl & "].[l2_isdn],[" & riptbl & "].[l2_frame] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(nexthop_ip1, ""))
        rea = cmd.ExecuteReader

        If rea.HasRows Then


            rea.Read()

            nxt_int = rea(1)
            nxt_dev = rea(0)


            l2_ip_associated_with_isdnroframe = rea(2)
            l2_frameoisdnconfig = rea(3)


        End If
        rea.Close()


        ' The rule matches condfor_l_check_forliszero. Example: Serial0 with framerelay
        ' encapsulation and l2_frame False returns False, while IsdnBri0 with l2_isdn True returns
        ' True.
        If (InStr(nxt_int, "Serial") <> 0) Then

            cmd = New OleDb.OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
            cmd.Parameters.AddWithValue("?", If(nxt_dev, ""))
            cmd.Parameters.AddWithValue("?", If(nxt_int, ""))
            rea = cmd.ExecuteReader
            If rea.HasRows Then
                rea.Read()
                If (rea(0) = "framerelay") Then
                    l2_routechecking2 = False
                    If (l2_frameoisdnconfig = True) Then
                        l2_routechecking2 = True
                    End If


                End If

            End If
            rea.Close()

        Else

            If (InStr(nxt_int, "IsdnBri") <> 0) Then

                l2_routechecking2 = False

                If (l2_ip_associated_with_isdnroframe = True) Then

                    l2_routechecking2 = True

                End If


            End If

        End If

    End Function


End Module
