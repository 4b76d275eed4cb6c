' Walks a simulated packet from device to device through configured interfaces and default
' gateways, looking for the address des_ip. default_gateway1 loops over one device at a time: it
' reads that device's interfaces from the RIP or OSPF table and succeeds if one of them is des_ip.
' Otherwise it appends every qualifying interface address to ipaddress1 and stops, or, if none
' qualify, follows the device's default gateway to the next device and repeats.
' condfor_defgatewayaddress1 decides whether that gateway may be followed and stores the device in
' the shared current_dev. Both rely on the open connection con and on module state such as
' src_prot, ip_current, ip_prev and the OSPF area fields.
Imports System.Data.sqlclient
Imports System.Data.oleDb

Partial Module Modcon

    ''' <summary>
    ''' Results come back through ByRef ipaddress1, path and k and through module state
    ''' (ping_success, calculatepath). ip_add1, def_dev1 and curr_dev are local copies that advance
    ''' one hop per loop pass. Routing checks apply only when src_prot is "r", "o" or "e", and "o"
    ''' adds the OSPF area rules.
    ''' </summary>
    Private Function default_gateway1(ByRef ipaddress1() As String, ByVal current_dev_int1() As String, ByVal ip_add1 As String, ByVal uip_index As Integer, ByVal used_ip() As String, ByRef path() As String, ByVal def_dev1 As String, ByVal current_dev1 As String, ByRef k As Integer)
        Dim def_ip As String = ""
        Dim down_int As String
        Dim intname As String
        Dim con1 As OleDbCommand
        Dim com As String
        Dim com_routing As String
        Dim rdr As OleDbDataReader
        Dim rdr1 As OleDbDataReader
        Dim rdr5 As OleDbDataReader
        Dim intfceup As Boolean
        Dim cond1 As Boolean
        Dim ban_pass_area As Boolean
        Dim curr_dev As String
        ' curr_dev holds the device the walk came from. It is passed to condfor_defgatewayaddress1
        ' so that a gateway leading straight back is refused.
        curr_dev = current_dev1
        Do While True
            ' Reaching the destination address ends the walk successfully before any table is
            ' read.
            If ip_add1 = des_ip Then
                ping_success = True
                calculatepath()
                Exit Do
            End If

            ' For OSPF, the area number, type and backbone flag of the current address fill module
            ' fields used by the area check below. If the address is not found, the previous
            ' values stay.
            If src_prot = "o" Then
                con1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone]" & " FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? ", con)
                con1.Parameters.AddWithValue("?", If(ip_add1, ""))
                rdr5 = con1.ExecuteReader
                If rdr5.HasRows Then
                    rdr5.Read()
                    int_area_num = rdr5(2)
                    int_area_type = rdr5(3)
                    con_to_backbone = rdr5(4)
                End If
                rdr5.Close()
            End If

            'show many cases routing protocol with convergence cases are placed in 1 form as ripther are no variations.
            If Not src_prot = "o" Then
                ' Both queries return the interfaces of def_dev1 with the ip in column 1. The OSPF
                ' form adds the next interface's area fields in columns 6 to 8, which only the "o"
                ' branches read.
                com = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? "
            Else
                com = "SELECT [" & rdevtble & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone]" & " FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? "
            End If
            con1 = New OleDbCommand(com, con)
            con1.Parameters.AddWithValue("?", If(def_dev1, ""))
            rdr1 = con1.ExecuteReader
            intname = ""

            'check for first condition in which routing protocol will be considered
            If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
                ' intname receives the protocol stored for ip_add1. check_routing runs only when
                ' intname equals src_prot, so a mismatched or missing entry leaves cond1 False.
                com_routing = "SELECT nw_protocol from " & rout_tabl & " where ip = ? "
                con1 = New OleDbCommand(com_routing, con)
                con1.Parameters.AddWithValue("?", If(ip_add1, ""))
                rdr = con1.ExecuteReader
                If rdr.HasRows Then
                    rdr.Read()
                    intname = rdr(0)
                End If
                rdr.Close()
            End If

            ' The first pass only looks for an interface that is des_ip itself and passes all
            ' checks. It closes the reader before leaving the loop.
            While rdr1.Read()
                If rdr1(1) <> "" And rdr1(1) <> "UA" Then
                    down_int = rdr1(1)
                    cond1 = False

                    intfceup = interfaceup_check(down_int)
                    If intname = src_prot And src_prot <> "" Then
                        cond1 = check_routing(intname, down_int)
                    End If

                End If

                ' Same area always passes. Different areas pass only when both sides have
                ' con_to_backbone set, the current type is "N" or "S", and the next type is "N",
                ' "S" or "T". Example: current area 1 type "S" and next area 2 type "T", both
                ' flags True, is allowed; with current type "T" it is blocked.
                ban_pass_area = True

                If src_prot = "o" Then
                    nxt_int_area_num = rdr1(6)
                    nxt_int_area_type = rdr1(7)
                    nxt_con_to_backbone = rdr1(8)
                    If Not int_area_num = nxt_int_area_num Then
                        ban_pass_area = False
                        If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True Then
                            ban_pass_area = True
                        ElseIf (int_area_type = "N" Or int_area_type = "S") And (nxt_int_area_type = "T") And nxt_con_to_backbone = True And con_to_backbone = True Then
                            ban_pass_area = True
                        End If
                    End If
                End If

                If rdr1(1) = des_ip And cond1 And intfceup And ban_pass_area Then
                    rdr1.Close()
                    ping_success = True
                    calculatepath()
                    Exit Do
                End If
            End While
            rdr1.Close()
            ' The second pass counts qualifying interfaces so the array can be resized once. The
            ' third pass repeats the same filter, so the count and the filled slots agree.
            Dim cond_ip_calling As Integer = 0

            con1 = New OleDbCommand(com, con)
            con1.Parameters.AddWithValue("?", If(def_dev1, ""))
            rdr1 = con1.ExecuteReader
            Dim ip_calling As Boolean

            While rdr1.Read()
                cond1 = False
                intfceup = False
                If rdr1(1) <> "" And rdr1(1) <> "UA" Then
                    down_int = rdr1(1)
                    If intname = src_prot And src_prot <> "" Then
                        cond1 = check_routing(intname, down_int)
                    End If
                    intfceup = interfaceup_check(down_int)
                End If

                ban_pass_area = True

                If src_prot = "o" Then
                    nxt_int_area_num = rdr1(6)
                    nxt_int_area_type = rdr1(7)
                    nxt_con_to_backbone = rdr1(8)
                    ban_pass_area = True
                    If Not int_area_num = nxt_int_area_num Then
                        ban_pass_area = False
                        If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True Then
                            ban_pass_area = True
                        ElseIf (int_area_type = "N" Or int_area_type = "S") And (nxt_int_area_type = "T") And nxt_con_to_backbone = True And con_to_backbone = True Then
                            ban_pass_area = True
                        End If
                    End If
                End If
                ' Besides the routing, interface and area checks, the values "UA", "Unassigned"
                ' (any case) and empty are skipped. ip_current and ip_prev are also skipped so the
                ' walk does not return to them.
                If rdr1(1) <> "UA" And rdr1(1) <> "" And Not StrComp(rdr1(1), "Unassigned", vbTextCompare) = 0 And rdr1(1) <> ip_current And rdr1(1) <> ip_prev And cond1 = True And intfceup = True And ban_pass_area Then
                    cond_ip_calling = cond_ip_calling + 1
                End If

            End While
            rdr1.Close()
            ' This runs before the branch below even when interfaces qualify, so current_dev is
            ' updated on every pass.
            ip_calling = condfor_defgatewayaddress1(def_dev1, used_ip, current_dev_int1, ip_add1, curr_dev)

            If cond_ip_calling > 0 Then
                Dim totsize As Integer
                Dim j As Integer
                con1 = New OleDbCommand(com, con)
                con1.Parameters.AddWithValue("?", If(def_dev1, ""))
                rdr1 = con1.ExecuteReader
                ' Example: ipaddress1 with UBound 2 and three qualifying interfaces gives totsize
                ' 5. Writing starts at j = 3 and ends at index 5, so k becomes 5, the index of the
                ' last appended address.
                totsize = cond_ip_calling + UBound(ipaddress1)
                j = UBound(ipaddress1) + 1
                ReDim Preserve ipaddress1(totsize)
                While rdr1.Read()
                    cond1 = False
                    intfceup = False
                    If rdr1(1) <> "" And rdr1(1) <> "UA" Then
                        down_int = rdr1(1)
                        If intname = src_prot And src_prot <> "" Then
                            cond1 = check_routing(intname, down_int)
                        End If
                        intfceup = interfaceup_check(down_int)
                    End If

                    ban_pass_area = True

                    If src_prot = "o" Then
                        nxt_int_area_num = rdr1(6)
                        nxt_int_area_type = rdr1(7)
                        nxt_con_to_backbone = rdr1(8)
                        ban_pass_area = True
                        If Not int_area_num = nxt_int_area_num Then
                            ban_pass_area = False
                            If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True Then
                                ban_pass_area = True
                            ElseIf (int_area_type = "N" Or int_area_type = "S") And (nxt_int_area_type = "T") And nxt_con_to_backbone = True And con_to_backbone = True Then
                                ban_pass_area = True
                            End If
                        End If
                    End If
                    If rdr1(1) <> "UA" And rdr1(1) <> "" And Not StrComp(rdr1(1), "Unassigned", vbTextCompare) = 0 And rdr1(1) <> ip_current And rdr1(1) <> ip_prev And cond1 = True And intfceup = True And ban_pass_area Then
                        ipaddress1(j) = rdr1(1)
                        j = j + 1
                    End If

                End While
                k = j - 1
                rdr1.Close()
                Exit Do
            End If

            ' A usable default gateway keeps the loop going from the gateway's address and device;
            ' curr_dev takes the device that condfor_defgatewayaddress1 stored in current_dev.
            If ip_calling = True Then
                curr_dev = current_dev
                Dim gw_table As New DataTable()
                ' Gateways are stored per device as columns, so the column named def_dev1 is read.
                ' With several default_gateway rows, the last one wins.
                Dim gw_adapt As New OleDbDataAdapter(" SELECT * from " & rvblestble & " where Config_Variable = 'default_gateway' ", con)
                gw_adapt.Fill(gw_table)
                For Each gw_row As DataRow In gw_table.Rows
                    def_ip = gw_row(def_dev1)
                Next
                ' The next device comes from the gateway address. The loop then restarts with that
                ' address, which is first compared against des_ip.
                def_dev1 = gateway_owner_dev(def_ip, def_dev1)
                ip_add1 = def_ip
            Else
                ' When the walk came from all_int_down, the last queued address is dropped and
                ' path is cut just before that address. A match at index 0 leaves one blank slot.
                If def_called_from = "all_int_down" Then
                    Dim temp_var As String
                    temp_var = ipaddress1(k)
                    k = k - 1
                    Dim ik As Integer
                    ' If the dropped address is not found in path, path is left unchanged.
                    For ik = 0 To UBound(path)
                        If path(ik) = temp_var Then
                            If ik = 0 Then ReDim path(0) Else ReDim Preserve path(ik - 1)
                            GoTo nextline
                        End If
                    Next
                End If
nextline:
                ' With no usable gateway and nothing queued, the walk stops without adding
                ' addresses.
                Exit Do

            End If

        Loop

    End Function

    ''' <summary>
    ''' Returns True only when the default gateway stored for def_dev1 passes every guard. If no
    ''' column matches def_dev1, the result stays False and current_dev is not touched. def_dev1 is
    ''' ByVal, so reassigning it below affects only this call.
    ''' </summary>
    Private Function condfor_defgatewayaddress1(ByVal def_dev1 As String, ByVal used_ip() As String, ByVal current_dev_int1() As String, ByVal ip_add1 As String, ByVal def_dev_prev As String) As Boolean
        Dim cond1 As Boolean
        Dim table2 As New DataTable()
        Dim dAdapt As OleDbDataAdapter
        Dim strng As String
        Dim intfce As Boolean
        Dim intfce_backup As Boolean
        Dim src_match As Boolean
        Dim intfceup As Boolean
        Dim rdr As OleDbDataReader
        Dim con1 As OleDbCommand

        'take info from MSDB table named rvbles from sim_rvbles
        dAdapt = New OleDbDataAdapter(" SELECT * from " & rvblestble & " where Config_Variable = 'default_gateway' ", con)
        dAdapt.Fill(table2)

        'get the info from above data table and call current device 1

        For Each r1 As DataRow In table2.Rows
            ' Column names are device names, and the column matching def_dev1 is evaluated. Each
            ' further row evaluates it again, so the last row decides the result.
            For Each c1 As DataColumn In table2.Columns
                If c1.ColumnName = def_dev1 Then
                    strng = r1(c1)
                    condfor_defgatewayaddress1 = False
                    intfce = False
                    Dim i1 As Integer
                    ' These three scans reject a gateway already visited (used_ip), one on the
                    ' current device's interfaces (current_dev_int1), or one on the source device
                    ' (source_dev_int).
                    For i1 = 0 To UBound(used_ip)
                        If strng = used_ip(i1) Then
                            intfce = True
                            Exit For
                        End If
                    Next

                    intfce_backup = False
                    Dim i2 As Integer
                    For i2 = 0 To UBound(current_dev_int1)
                        If strng = current_dev_int1(i2) Then
                            intfce_backup = True
                            Exit For
                        End If
                    Next

                    src_match = False
                    Dim i4 As Integer
                    For i4 = 0 To UBound(source_dev_int)
                        If strng = source_dev_int(i4) Then
                            src_match = True
                            Exit For
                        End If
                    Next


                    ' Interface state is checked on ip_add1, the address being walked from, not on
                    ' the gateway. For "Unassigned", intfceup stays False, and the final test
                    ' fails anyway.
                    If StrComp(strng, "Unassigned", vbTextCompare) <> 0 Then
                        intfceup = interfaceup_check(ip_add1)
                    End If

                    ' current_dev is set before def_dev1 is replaced, so the caller receives the
                    ' device whose gateway is being tested.
                    current_dev = def_dev1
                    ' Finds the device owning the gateway address in the RIP table. If none is
                    ' found, def_dev1 keeps its current name for the later comparison.
                    con1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
                    con1.Parameters.AddWithValue("?", If(strng, ""))
                    rdr = con1.ExecuteReader
                    If rdr.HasRows Then
                        rdr.Read()
                        def_dev1 = rdr(0)
                    End If
                    rdr.Close()

                    cond1 = False

                    ' cond1 takes the route_subnetcal result only if that device has an interface
                    ' whose next hop is the gateway. Otherwise it stays False and the gateway is
                    ' refused.
                    con1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[next_hopip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
                    con1.Parameters.AddWithValue("?", If(def_dev1, ""))
                    rdr = con1.ExecuteReader

                    Do While rdr.Read()

                        If rdr(2) = strng And rdr(2) <> "UA" And Not StrComp(strng, "Unassigned", vbTextCompare) = 0 Then
                            cond1 = route_subnetcal(strng)
                            Exit Do
                        End If
                    Loop
                    rdr.Close()

                    ' def_dev1 now names the gateway's owner, so comparing it with def_dev_prev
                    ' rejects a gateway leading back to the previous device. The value "<>" is
                    ' also rejected.
                    If Not StrComp(strng, "Unassigned", vbTextCompare) = 0 And Not strng = "<>" And Not intfce And Not def_dev1 = def_dev_prev And Not intfce_backup And Not src_match And intfceup And Not strng = ip_current And Not strng = ip_prev And cond1 Then
                        condfor_defgatewayaddress1 = True
                    End If

                    ' Exit For leaves only the column loop; the row loop continues.
                    Exit For

                End If

            Next
        Next

    End Function

End Module
