' Walks a simulated route hop by hop through device and interface tables read over the OLE DB
' connection con, searching for the address des_ip. Each round, default_gateway reads the
' interfaces of the current device and does one of three things: it reaches des_ip and calls
' calculatepath, it collects the qualifying interface addresses into ipaddress1, or, when none
' qualify, it moves to the device's configured default gateway and tries again.
' condfor_defgatewayaddress reads that gateway, leaves it in the shared field defgateip_add and
' decides whether it may be followed. gateway_owner_dev then names the device that owns the
' gateway. Table names, src_prot, ip_current, ip_prev and the area fields are module state shared
' with the rest of Modcon.
Imports System.Data
Imports System.Data.OleDb

Partial Module Modcon


    'Added some public variables for the simulation code---

    Private Function default_gateway(ByRef ipaddress1() As String, ByVal current_dev_int1() As String, ByVal ip_add1 As String, ByVal uip_index As Integer, ByRef uip_index1 As Integer, ByVal used_ip() As String, ByRef path() As String, ByVal def_dev1 As String, ByVal current_dev As String, ByRef k As Integer)

        Dim ip As String = ""
        Dim interface_rout As Boolean
        Dim def_dev As String
        def_dev = current_dev
        ' Each round treats ip_add1 as the address reached and def_dev1 as the device whose
        ' interfaces are examined. The loop ends only through an Exit Do: destination reached,
        ' addresses collected, or no usable gateway.
        Do

            ' Reaching the destination ends the search at once, before any query runs.
            If ip_add1 = des_ip Then
                ping_success = True
                calculatepath()
                Exit Do

            End If

            Dim cmd As OleDbCommand

            ' When src_prot is "o", the area number, area type and backbone flag of the interface
            ' holding ip_add1 are stored in module fields, and the area checks below compare every
            ' candidate against them. If no row matches, the values from an earlier round or call
            ' remain.
            If src_prot = "o" Then
                cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? ", con)
                cmd.Parameters.AddWithValue("?", If(ip_add1, ""))

                Dim reader1 As OleDbDataReader
                reader1 = cmd.ExecuteReader()
                If reader1.HasRows = True Then
                    reader1.Read()
                    int_area_num = CInt(reader1.Item(2))
                    int_area_type = CStr(reader1.Item(3))
                    con_to_backbone = CBool(reader1.Item(4))
                End If
                reader1.Close()
            End If

            Dim reader As OleDbDataReader
            ' def_query keeps the same text as the command, so the interface list of def_dev1 can
            ' be read again in the counting and filling passes. The "o" form adds the
            ' neighbour-area columns 6 to 8 used by the area checks.
            Dim def_query As String

            If src_prot <> "o" Then
                def_query = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? "
                cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
                cmd.Parameters.AddWithValue("?", If(def_dev1, ""))
                reader = cmd.ExecuteReader()

            Else
                def_query = "SELECT [" & rdevtble & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? "
                cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
                cmd.Parameters.AddWithValue("?", If(def_dev1, ""))
                reader = cmd.ExecuteReader()
            End If
            Dim nextop_ips As String
            Dim nxt_ip_stat As Boolean
            Dim rou_pro As String = ""
            ' rou_pro is the protocol recorded for ip_add1 in rout_tabl. It stays empty when
            ' src_prot is another value or no row exists, and then check_routing is never called,
            ' so nxt_ip_stat stays False for every row.
            If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
                Dim reader_rd As OleDbDataReader

                cmd = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", con)
                cmd.Parameters.AddWithValue("?", If(ip_add1, ""))
                reader_rd = cmd.ExecuteReader()
                If reader_rd.HasRows = True Then
                    reader_rd.Read()
                    rou_pro = CStr(reader_rd.Item(0))
                End If
                reader_rd.Close()
            End If
            ' First pass looks for an interface of def_dev1 whose own address (column 1, not
            ' next_hopip) equals des_ip, is up, and passes the area check.
            While reader.Read()

                If reader.Item(1) <> "" And reader.Item(1) <> "UA" Then
                    nextop_ips = CStr(reader.Item(1))
                    nxt_ip_stat = False
                    interface_rout = interfaceup_check(nextop_ips)
                    If rou_pro = src_prot And src_prot <> "" Then
                        nxt_ip_stat = check_routing(rou_pro, nextop_ips)
                    End If

                End If
                Dim found As Boolean = True
                ' Area check: a candidate in the same area number always passes. In a different
                ' area it passes only if both backbone flags are True, the local type is N or S,
                ' and the neighbour type is N, S or T. Example: local area 1 type N, neighbour
                ' area 2 type T, both flags True gives found = True; with the neighbour flag False
                ' it gives False.
                If src_prot = "o" Then
                    nxt_int_area_num = CInt(reader.Item(6))
                    nxt_int_area_type = CStr(reader.Item(7))
                    nxt_con_to_backbone = CBool(reader.Item(8))
                    If int_area_num <> nxt_int_area_num Then
                        found = False

                        If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True Then
                            found = True
                        Else
                            If (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True Then
                                found = True
                            End If
                        End If

                    End If
                End If
                ' The reader is closed here because Exit Do skips the Close after the While.
                If reader.Item(1) = des_ip And interface_rout And found = True Then
                    reader.Close()
                    ping_success = True
                    calculatepath()
                    Exit Do
                End If

            End While
            reader.Close()
            ' Second pass only counts qualifying interfaces, so ipaddress1 can be sized exactly. A
            ' row qualifies if its address is set, is neither UA nor Unassigned (in any case),
            ' differs from ip_current and ip_prev, and passes check_routing, interfaceup_check and
            ' the area check.
            cmd = New OleDbCommand(def_query, con)
            cmd.Parameters.AddWithValue("?", If(def_dev1, ""))
            reader = cmd.ExecuteReader()
            Dim cou As Integer = 0
            Do While reader.Read
                ' Flags are reset for each row, so an empty or UA row, which skips both checks,
                ' counts as failing.
                nxt_ip_stat = False
                interface_rout = False
                If reader.Item(1) <> "" And reader.Item(1) <> "UA" Then
                    nextop_ips = CStr(reader.Item(1))
                    If rou_pro = src_prot And src_prot <> "" Then
                        nxt_ip_stat = check_routing(rou_pro, nextop_ips)
                    End If
                    interface_rout = interfaceup_check(nextop_ips)
                End If

                Dim found As Boolean = True
                If src_prot = "o" Then
                    nxt_int_area_num = CInt(reader.Item(6))
                    nxt_int_area_type = CStr(reader.Item(7))
                    nxt_con_to_backbone = CBool(reader.Item(8))
                    If int_area_num <> nxt_int_area_num Then
                        found = False

                        If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True Then
                            found = True
                        Else
                            If (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True Then
                                found = True
                            End If
                        End If
                    End If
                End If
                If reader.Item(1) <> "UA" And reader.Item(1) <> "" And StrComp(CStr(reader.Item(1)), "Unassigned", CompareMethod.Text) <> 0 And reader.Item(1) <> ip_current _
                    And reader.Item(1) <> ip_prev And nxt_ip_stat = True And interface_rout = True And found = True Then
                    cou = cou + 1
                End If
            Loop
            reader.Close()
            Dim def_stat As Boolean
            ' Called before the branch on every round because it stores the gateway address in
            ' defgateip_add, which the gateway jump below reads.
            def_stat = condfor_defgatewayaddress(def_dev1, used_ip, current_dev_int1, current_dev, def_dev)
            If cou > 0 Then

                ' Sized to the count from the second pass. The fill pass applies the same
                ' conditions, so each counted row lands at the next index t.
                ReDim Preserve ipaddress1(0 To cou - 1)
                Dim t As Integer
                t = 0
                Dim cmd1 As OleDbCommand

                cmd1 = New OleDbCommand(def_query, con)
                cmd1.Parameters.AddWithValue("?", If(def_dev1, ""))

                Dim rea1 As OleDbDataReader

                rea1 = cmd1.ExecuteReader
                ' Fill pass: the same tests as the count, writing each qualifying address at index
                ' t.
                Do While rea1.Read()
                    nxt_ip_stat = False
                    interface_rout = False
                    If rea1.Item(1) <> "" And rea1.Item(1) <> "UA" Then
                        nextop_ips = CStr(rea1.Item(1))
                        If rou_pro = src_prot And src_prot <> "" Then
                            nxt_ip_stat = check_routing(rou_pro, nextop_ips)
                        End If
                        interface_rout = interfaceup_check(nextop_ips)
                    End If

                    Dim found As Boolean = True
                    If src_prot = "o" Then
                        nxt_int_area_num = CInt(rea1.Item(6))
                        nxt_int_area_type = CStr(rea1.Item(7))
                        nxt_con_to_backbone = CBool(rea1.Item(8))
                        found = True
                        If int_area_num <> nxt_int_area_num Then
                            found = False

                            If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True Then
                                found = True
                            Else
                                If (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True Then
                                    found = True
                                End If
                            End If
                        End If
                    End If
                    If rea1.Item(1) <> "UA" And rea1.Item(1) <> "" And StrComp(CStr(rea1.Item(1)), "Unassigned", CompareMethod.Text) <> 0 And rea1.Item(1) <> ip_current _
                        And rea1.Item(1) <> ip_prev And nxt_ip_stat = True And interface_rout = True And found = True Then

                        ipaddress1(t) = CStr(rea1.Item(1))
                        t = t + 1
                    End If
                Loop
                rea1.Close()

                ' k is the index of the last filled entry: for three qualifying rows, t ends at 3
                ' and k is 2.
                k = t - 1

                Exit Do
            Else
                ' No direct next hop, but the gateway is usable: the loop runs again from the
                ' gateway address and its device, with def_dev set to the device just left.
                If def_stat = True Then
                    ' def_dev remembers the device being left, and is passed to
                    ' condfor_defgatewayaddress on the next round as def_dev_prev. A gateway owned
                    ' by that device is then rejected, so the walk does not go straight back.
                    def_dev = def_dev1
                    ip_add1 = defgateip_add
                    ' If no device owns the gateway address, def_dev1 keeps the same device name.
                    def_dev1 = gateway_owner_dev(defgateip_add, def_dev1)
                Else

                    ' Dead end: no qualifying interface and no usable gateway, so k = -1 marks an
                    ' empty result and path is cut to a single slot.
                    k = -1
                    ReDim path(0)
                    uip_index1 = 0
                    Exit Do

                End If
            End If

        Loop

    End Function

    ''' <summary>
    ''' Looks up the default gateway configured for device def_dev1 and returns True only when it
    ''' may be followed. The gateway is taken from the first row of rows whose Config_Variable is
    ''' default_gateway, in the column named after the device, and is left in defgateip_add for the
    ''' caller. With no rows, or no column named def_dev1, the result is False and defgateip_add
    ''' keeps its earlier value.
    ''' </summary>
    Private Function condfor_defgatewayaddress(ByVal def_dev1 As String, ByVal used_ip() As String, ByVal current_dev_int1() As String, ByVal current_dev As String, ByVal def_dev_prev As String) As Boolean
        'Request the results in the form of a datatable to the  Dataadapter
        Dim cmd As OleDbCommand
        Dim cmd3 As OleDbDataAdapter
        Dim dd As New DataTable()
        Dim interface_conbool As Boolean
        cmd3 = New OleDbDataAdapter(" SELECT * from " & rvblestble & " where Config_Variable = 'default_gateway' ", con)
        cmd3.Fill(dd)

        For Each dr As DataRow In dd.Rows
            For Each dc As DataColumn In dd.Columns
                If dc.ColumnName = def_dev1 Then

                    defgateip_add = CStr(dr(dc))


                    condfor_defgatewayaddress = False
                    Dim in_end_box As Boolean = False
                    ' The gateway is rejected if it is already in used_ip, is one of the current
                    ' device's interfaces, or is one of the addresses in the module array
                    ' source_dev_int.
                    For p As Integer = 0 To UBound(used_ip)
                        If defgateip_add = used_ip(p) Then
                            in_end_box = True
                            Exit For
                        End If
                    Next
                    Dim current_dev_int_boo As Boolean = False
                    For p As Integer = 0 To UBound(current_dev_int1)
                        If defgateip_add = current_dev_int1(p) Then
                            current_dev_int_boo = True
                            Exit For
                        End If
                    Next
                    Dim source_dev_intboo As Boolean = False
                    For p As Integer = 0 To UBound(source_dev_int)
                        If defgateip_add = source_dev_int(p) Then
                            source_dev_intboo = True
                            Exit For
                        End If
                    Next

                    ' interface_conbool is tested only for a real address. For Unassigned it stays
                    ' False, which alone makes the result False.
                    If StrComp(defgateip_add, "Unassigned", CompareMethod.Text) <> 0 Then
                        interface_conbool = interfaceup_check(defgateip_add)
                    End If

                    Dim dev_used_boo As Boolean
                    ' ByVal parameters are reused as locals, so the caller's variables are
                    ' unaffected. current_dev becomes the device whose gateway is checked.
                    ' def_dev1 becomes the device owning the gateway address, or stays unchanged
                    ' if no interface has that address.
                    current_dev = def_dev1
                    Dim reader As OleDbDataReader
                    cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
                    cmd.Parameters.AddWithValue("?", If(defgateip_add, ""))
                    reader = cmd.ExecuteReader()
                    If reader.HasRows Then
                        reader.Read()
                        def_dev1 = CStr(reader.Item(0))
                    End If
                    reader.Close()
                    dev_used_boo = False

                    ' Scans current_dev's interfaces for one whose next_hopip is the gateway. Only
                    ' then does route_subnetcal set dev_used_boo, so a gateway that no interface
                    ' points at is rejected.
                    cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[next_hopip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
                    cmd.Parameters.AddWithValue("?", If(current_dev, ""))
                    reader = cmd.ExecuteReader()
                    Do While reader.Read()
                        If reader.Item(2) = defgateip_add And reader.Item(2) <> "UA" And StrComp(defgateip_add, "Unassigned", CompareMethod.Text) <> 0 Then
                            dev_used_boo = route_subnetcal(defgateip_add)
                            Exit Do
                        End If
                    Loop

                    reader.Close()

                    ' Every condition must hold. def_dev1 <> def_dev_prev rejects a gateway on the
                    ' device the walk just came from, and ip_current and ip_prev are excluded the
                    ' same way.
                    If StrComp(defgateip_add, "Unassigned", CompareMethod.Text) <> 0 And defgateip_add <> "<>" And in_end_box = False And def_dev1 <> def_dev_prev _
                        And current_dev_int_boo = False And source_dev_intboo = False And interface_conbool = True And defgateip_add <> ip_current _
                        And defgateip_add <> ip_prev And dev_used_boo = True Then
                        condfor_defgatewayaddress = True
                    End If

                    ' Stops after the matching column; the outer Exit For below means only the
                    ' first row is ever examined.
                    Exit For
                End If

            Next
            Exit For
        Next

    End Function

    ''' <summary>
    ''' Returns the device that owns gate_ip, or dev_name when no device owns it.
    ''' </summary>
    Private Function gateway_owner_dev(ByVal gate_ip As String, ByVal dev_name As String) As String
        ' Uses the same join as the owner lookup in condfor_defgatewayaddress, so the device
        ' chosen for the next round matches the one already compared there against def_dev_prev.
        Dim cmd As New OleDbCommand("SELECT [" & rdevtble & "].[dev_name] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(gate_ip, ""))
        Dim reader As OleDbDataReader = cmd.ExecuteReader()
        gateway_owner_dev = dev_name
        If reader.Read() Then gateway_owner_dev = CStr(reader.Item(0))
        reader.Close()
    End Function
End Module
