' These functions decide whether a hop can be used while a path is checked, reading device,
' interface and routing tables through the shared OleDb connection con. l2_routechecking1 tests
' the interface behind an address. A frame-relay Serial interface passes only when its l2_frame
' flag is set, and an IsdnBri interface only when its l2_isdn flag is set.
' condtocheck_staticrouting and condtocheck_defaultgateway each pick a next-hop address for a
' device and put it through the same set of tests, while same_subnet_check1 compares two masked
' dotted addresses. The functions read des_ip, src_prot and source_dev_int from module state, need
' con open, and leave results in module-level fields such as stnxthopip, sta_dev, defgateip_add
' and def_dev.
Imports System.Data.OleDb
Partial Module Modcon

    ''' <summary>
    ''' Returns True unless the address sits on a Serial interface with framerelay encapsulation and
    ''' no l2_frame flag, or on an IsdnBri interface with no l2_isdn flag. An address with no
    ''' matching row leaves ints empty and returns True. src_prot picks the tables: "r", "e", or any
    ''' other value for the OSPF tables.
    ''' </summary>
    Private Function l2_routechecking1(ByVal src1_ip As String) As Boolean
        Dim cmd As OleDbCommand
        Dim ints, devs, sqlds As String
        Dim isdn, frame As Boolean
        Dim rd1 As OleDbDataReader
        ints = "" 'interface name
        devs = "" 'device name
        isdn = False
        frame = False 'for determine can route though interface is serial
        ' Default result; only the Serial and IsdnBri branches below can turn it False.
        l2_routechecking1 = True
        If src_prot = "r" Then
            sqlds = "SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name],[" & riptbl & "].[l2_isdn],[" _
             & riptbl & "].[l2_frame] FROM " & rdevtble _
             & " INNER JOIN " & riptbl _
             & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? "
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name],[" & riptbl & "].[l2_isdn],[" _
                 & riptbl & "].[l2_frame] FROM " & rdevtble _
                 & " INNER JOIN " & riptbl _
                 & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
            ' If() turns a Nothing address into an empty string, so the parameter never carries a
            ' null.
            cmd.Parameters.AddWithValue("@ip", If(src1_ip, ""))
            rd1 = cmd.ExecuteReader
        ElseIf src_prot = "e" Then
            sqlds = "SELECT [" & eidevtble & "].[dev_name],[" & eiiptbl & "].[int_name],[" & eiiptbl & "].[l2_isdn],[" _
             & eiiptbl & "].[l2_frame] FROM " & eidevtble _
             & " INNER JOIN " & eiiptbl _
             & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eiiptbl & "].[ip] = ? "
            cmd = New OleDbCommand("SELECT [" & eidevtble & "].[dev_name],[" & eiiptbl & "].[int_name],[" & eiiptbl & "].[l2_isdn],[" _
                 & eiiptbl & "].[l2_frame] FROM " & eidevtble _
                 & " INNER JOIN " & eiiptbl _
                 & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eiiptbl & "].[ip] = ? ", con)
            cmd.Parameters.AddWithValue("@ip", If(src1_ip, ""))
            rd1 = cmd.ExecuteReader
        Else 'osp command 
            ' The OSPF query adds area, backbone and virtual_link columns at indexes 4 to 10,
            ' which the block below reads by position, so the column order here must stay in step
            ' with those indexes.
            sqlds = "SELECT [" & osdevtble & "].[dev_name],[" & osiptbl & "].[int_name],[" & osiptbl & "].[l2_isdn],[" _
             & osiptbl & "].[l2_frame],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl _
             & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl _
             & "].[nxt_con_to_backbone],[" & osdevtble & "].[virtual_link] FROM " & osdevtble _
             & " INNER JOIN " & osiptbl _
             & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? "
            cmd = New OleDbCommand("SELECT [" & osdevtble & "].[dev_name],[" & osiptbl & "].[int_name],[" & osiptbl & "].[l2_isdn],[" _
                 & osiptbl & "].[l2_frame],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl _
             & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl _
             & "].[nxt_con_to_backbone],[" & osdevtble & "].[virtual_link] FROM " & osdevtble _
                 & " INNER JOIN " & osiptbl _
                 & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? ", con)
            cmd.Parameters.AddWithValue("@ip", If(src1_ip, ""))
            Dim virlink As Boolean
            rd1 = cmd.ExecuteReader
            If rd1.HasRows Then
                rd1.Read()
                ' Only the first matching row is read, and these module-level area fields keep
                ' their earlier values when the address has no row.
                int_area_num = rd1(4)
                int_area_type = rd1(5)
                con_to_backbone = CBool(rd1(6))
                virlink = CBool(rd1(10))
                nxt_int_area_num = rd1(7)
                nxt_int_area_type = rd1(8)
                nxt_con_to_backbone = rd1(9)

            End If
        End If

        rd1.Close()

        ' sqlds holds the same text as the chosen branch's command, so this reader gets the first
        ' four columns (dev_name, int_name, l2_isdn, l2_frame) for whichever protocol was
        ' selected.
        cmd = New OleDbCommand(sqlds, con)
        cmd.Parameters.AddWithValue("@ip", If(src1_ip, ""))
        Dim rd As OleDbDataReader = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            ints = CStr(rd(1))
            devs = CStr(rd(0)) 'store device name
            frame = rd(3) 'l2_frame
            isdn = CBool(rd(2)) 'l2_isdn
        End If
        rd.Close()
        ' InStr returns the match position, so any nonzero position counts as True. Serial is
        ' tested before IsdnBri, so a name such as Serial0/0 goes to the encapsulation lookup.
        If InStr(ints, "Serial") Then
            ' Encapsulation comes from the separate int_device and int_det tables, keyed by device
            ' and interface name, not from the protocol tables above.
            cmd = New OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
            cmd.Parameters.AddWithValue("@dev_name", devs)
            cmd.Parameters.AddWithValue("@int_name", ints)
            Dim rd2 As OleDbDataReader = cmd.ExecuteReader
            If rd2.HasRows Then
                rd2.Read()
                ' Any other encapsulation, or no row at all, leaves the result True.
                If rd2(0) = "framerelay" Then 'True = pointtopoint, False = framerelay
                    l2_routechecking1 = False
                    If frame = True Then
                        l2_routechecking1 = True
                    End If
                End If
            End If
            rd2.Close()
        ElseIf InStr(ints, "IsdnBri") Then
            l2_routechecking1 = False
            If isdn = True Then
                l2_routechecking1 = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns True only when the static route picked for nexthop_dev covers des_ip and its next
    ''' hop meets every test below. The next hop must be assigned and not yet used, must belong to
    ''' another device, and must pass interfaceup_check. nexthop_dev must also have an interface row
    ''' whose next_hopip matches it and passes route_subnetcal. The function also sets the
    ''' module-level stnxthopip and sta_dev.
    ''' </summary>
    Private Function condtocheck_staticrouting(ByVal nexthop_dev As String, ByVal current_dev_int() As String, ByVal current_dev As String, ByVal used_ip() As String) As Boolean

        Dim nexthop_devno As Integer
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
        Dim rd1 As OleDbDataReader = cmd.ExecuteReader
        If rd1.HasRows Then
            rd1.Read()

            ' If nexthop_dev has no row, nexthop_devno stays 0, and the static route query below
            ' runs with refdev = 0.
            nexthop_devno = rd1(0)

        End If
        rd1.Close()
        Dim staticdev, staticdetip, match_usedip, match_cdevint, match_sdevint As Boolean
        Dim staticdest, staticmask As String
        condtocheck_staticrouting = False
        match_usedip = False

        cmd = New OleDbCommand("select * from staticroutedet where refdev = " & nexthop_devno, con)
        rd1 = cmd.ExecuteReader
        If rd1.HasRows Then
            ' The first static route row whose network holds des_ip is used, else the last one.
            ' Columns 0 to 2 are taken as destination, mask and next hop.
            Do While rd1.Read()
                staticdest = rd1(0)
                staticmask = rd1(1)
                stnxthopip = rd1(2)
                If same_subnet_check1(des_ip, staticdest, staticmask) Then Exit Do
            Loop
            rd1.Close()
            ' These three scans reject a next hop already used on the path, or one found on the
            ' current or the source device's interfaces. UBound throws if any of these arrays is
            ' Nothing.
            For i = 0 To UBound(used_ip)
                If stnxthopip = used_ip(i) Then
                    match_usedip = True
                    Exit For
                End If
            Next
            match_cdevint = False
            For i = 0 To UBound(current_dev_int)
                If stnxthopip = current_dev_int(i) Then
                    match_cdevint = True
                    Exit For
                End If
            Next
            match_sdevint = False
            For i = 0 To UBound(source_dev_int)
                If stnxthopip = source_dev_int(i) Then
                    match_sdevint = True
                    Exit For
                End If
            Next
            ' for case nexthop ip = unassign
            If StrComp(stnxthopip, "UA", CompareMethod.Text) <> 0 Then
                staticdetip = interfaceup_check(stnxthopip)
            End If
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble _
                & " INNER JOIN " & riptbl _
                & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
            cmd.Parameters.AddWithValue("@ip", stnxthopip)
            rd1 = cmd.ExecuteReader
            If rd1.HasRows Then
                rd1.Read()

                ' When no interface owns the next hop, sta_dev keeps whatever value it held before
                ' this call.
                sta_dev = rd1(0)

            End If
            rd1.Close()
            staticdev = False
            staticdev = same_subnet_check1(des_ip, staticdest, staticmask)
            'now we need to check same subnet of nexthop IP & default gateway IP that devices need to transmit trough
            Dim devsub As Boolean = False
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[next_hopip] FROM " & rdevtble _
                & " INNER JOIN " & riptbl _
                & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
            cmd.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
            rd1 = cmd.ExecuteReader
            While rd1.Read()
                ' The first interface of nexthop_dev whose next_hopip equals the static next hop
                ' decides devsub; with no such row devsub stays False.
                If rd1(2) = stnxthopip And rd1(2) <> "UA" And StrComp(stnxthopip, "UA", CompareMethod.Text) <> 0 Then
                    devsub = route_subnetcal(stnxthopip)


                    Exit While
                End If
            End While
            rd1.Close()
            ' sta_dev is the device that owns the static next hop address, read above.
            If StrComp(stnxthopip, "UA", CompareMethod.Text) <> 0 And match_usedip = False And sta_dev <> current_dev And _
            match_cdevint = False And match_sdevint = False And staticdetip = True _
            And devsub = True Then

                If staticdev = True Then
                    condtocheck_staticrouting = True
                End If

            End If
        End If
        ' With no static routes for the device, this is the only Close, and the result stays
        ' False.
        rd1.Close()
    End Function
    Function same_subnet_check1(ByVal dip As String, ByVal stdip As String, ByVal stdmask As String) As Boolean
        Dim destip(), staticdestip(), staticdestmask(), staticdest, dest As String
        Dim c As Boolean = False
        ' stdip and dip also need four dotted parts, or the index in the loops throws.
        staticdestip = Split(stdip, ".")
        staticdestmask = Split(stdmask, ".")
        staticdest = staticdestip(0) And staticdestmask(0)
        For i = 1 To 3
            staticdest = staticdest & "." & (staticdestip(i) And staticdestmask(i))
        Next 'get staticdest
        destip = Split(dip, ".")
        ' The destination is masked with stdmask as well. The mask needs four dotted parts or
        ' the index throws.
        staticdestmask = Split(stdmask, ".")

        dest = destip(0) And staticdestmask(0)
        For i = 1 To 3
            dest = dest & "." & (destip(i) And staticdestmask(i))
        Next 'get des
        If StrComp(staticdest, dest, CompareMethod.Text) = 0 Then
            c = True
        End If
        same_subnet_check1 = c
    End Function
    ''' <summary>
    ''' Reads nexthop_dev's default gateway from the variables table, where each device is a column
    ''' of the default_gateway row, and stores it in defgateip_add and its owner in def_dev. Returns
    ''' True when the gateway passes the same used, same-device, interface-up and subnet tests as
    ''' the static route check. With no column named nexthop_dev, the function returns the Boolean
    ''' default, False.
    ''' </summary>
    Private Function condtocheck_defaultgateway(ByVal used_ip() As String, ByVal nexthop_dev As String, ByVal current_dev1 As String) As Boolean
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim datatbl As DataTable = New DataTable
        Dim da2 As New OleDbDataAdapter(" SELECT * from " & rvblestble & " where Config_Variable = 'default_gateway' ", con)
        da2.Fill(datatbl)
        'get default gateway ip address from relevent dev
        For Each row As DataRow In datatbl.Rows
            For Each column As DataColumn In datatbl.Columns
                If column.ColumnName = nexthop_dev Then
                    defgateip_add = row(column)
                    condtocheck_defaultgateway = False

                    'check default gateway ip address is crossover with which device has before? so no needed to check duplicate again
                    Dim match_usedip As Boolean = False
                    For i = 0 To UBound(used_ip)
                        If defgateip_add = used_ip(i) Then
                            match_usedip = True
                            Exit For
                        End If
                    Next
                    'check whether nexthop ip crossover with int as both no need to check duplicate again
                    Dim match_cdevint As Boolean = False
                    ' current_dev_int here is the module-level array, since this function takes no
                    ' such parameter. current_dev1 only serves the owning-device test below.
                    For i = 0 To UBound(current_dev_int)
                        If defgateip_add = current_dev_int(i) Then
                            match_cdevint = True
                            Exit For
                        End If
                    Next

                    'check whether the ip address is exist or not
                    Dim match_sdevint As Boolean = False
                    For i = 0 To UBound(source_dev_int)
                        If defgateip_add = source_dev_int(i) Then
                            match_sdevint = True
                            Exit For
                        End If
                    Next
                    Dim defgateipup As Boolean
                    ' Unassigned is this table's marker for no gateway, unlike UA in the static
                    ' route check. When it appears, defgateipup stays False and the final test
                    ' fails.
                    If StrComp(defgateip_add, "Unassigned", CompareMethod.Text) <> 0 Then
                        defgateipup = interfaceup_check(defgateip_add)
                    End If

                    cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble _
                                    & " INNER JOIN " & riptbl _
                                    & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
                    cmd.Parameters.AddWithValue("@ip", defgateip_add)
                    rd = cmd.ExecuteReader
                    If rd.HasRows Then
                        rd.Read()

                        ' def_dev keeps its earlier value when no interface owns the gateway
                        ' address.
                        def_dev = rd(0)

                    End If
                    rd.Close()

                    Dim devsub As Boolean = False
                    cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[next_hopip] FROM " & rdevtble _
                        & " INNER JOIN " & riptbl _
                        & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
                    cmd.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
                    rd = cmd.ExecuteReader
                    While rd.Read()
                        ' Rows whose next_hopip is "UA" never match. Only the first matching row
                        ' sets devsub; with none, devsub stays False and so does the result.
                        If rd(2) = defgateip_add And rd(2) <> "UA" And StrComp(defgateip_add, "Unassigned", CompareMethod.Text) <> 0 Then
                            devsub = route_subnetcal(defgateip_add)

                            Exit While
                        End If
                    End While
                    rd.Close()
                    If StrComp(defgateip_add, "Unassigned", CompareMethod.Text) <> 0 And match_usedip = False And def_dev <> current_dev1 And _
         match_cdevint = False And match_sdevint = False And defgateipup = True And devsub = True Then

                        ' Exit For leaves the column loop as soon as a passing gateway is found.
                        condtocheck_defaultgateway = True
                        Exit For
                    End If
                End If
            Next
        Next
    End Function
End Module
