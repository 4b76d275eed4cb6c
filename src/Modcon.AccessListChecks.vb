' Reads routing and access-list tables over the module's shared OleDb connection con to find how a
' source interface is routed and whether traffic from the module-level source_ip may pass.
' checkfor_srcprotocol tries the riptbl, OSPF, default-gateway, static-route and EIGRP sources in
' that order and leaves the first protocol found in the shared src_prot and rout_tabl. The bound
' checks read an interface's access-list number from riptbl and walk the standard (1-99), extended
' (100-199) or named list rows. The wildcard helpers compare dotted addresses bit by bit,
' Protocol_match is tested against scmds(0), and the first matching row decides.
' fetch_sourceipaddresses lists the live interface addresses of src_dev that are not yet on the
' path.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Module Modcon
    ''' <summary>
    ''' Fills the module-level src_prot, and rout_tabl for table hits, from the first source that
    ''' yields a protocol. Each later lookup is gated on src_prot still being empty, so a hit stops
    ''' the search. Only the three table lookups use srcint_ip; the default-gateway and static-route
    ''' checks use the module's deviceused.
    ''' </summary>
    Private Sub checkfor_srcprotocol(ByVal srcint_ip As String)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim area_num As Integer
        Dim area_type As String
        Dim backbone_con As Boolean


        ' A missing ip is sent as an empty string so the parameter is never null; with no row,
        ' src_prot stays as it was.
        cmd = New OleDbCommand("SELECT nw_protocol from " & riptbl & " where ip = ?  ", con)
        cmd.Parameters.AddWithValue("@ip", If(srcint_ip, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            dr.Read()
            ' A row whose protocol is "d" counts as no hit, so the search falls through to the
            ' next source.
            If dr(0) <> "d" Then
                src_prot = dr(0)
                rout_tabl = riptbl

            End If
        End If
        dr.Close()

        ' checking in ospf routing table
        If src_prot = "" Then


            ' The OSPF row's area number, area type and backbone flag are read only on a hit, into
            ' locals of this method.
            cmd = New OleDbCommand("SELECT nw_protocol,int_area_num,int_area_type,con_to_backbone from " & osiptbl & " where ip = ?  ", con)
            cmd.Parameters.AddWithValue("@ip", If(srcint_ip, ""))
            dr = cmd.ExecuteReader
            If dr.HasRows = True Then
                dr.Read()
                If dr(0) <> "d" Then
                    src_prot = dr(0)
                    rout_tabl = osiptbl
                    area_num = dr(1)
                    area_type = dr(2)
                    backbone_con = dr(3)
                End If
            End If
            dr.Close()


        End If
        ' checkfor_defroute returns "dr" or "", so an empty result keeps the chain going.
        If src_prot = "" Then
            ' checking in default gateway
            src_prot = checkfor_defroute(deviceused)
        End If
        ' checkfor_staroute returns "sr" if the device has any static route row, otherwise "".
        If src_prot = "" Then
            ' checking in static route table
            src_prot = checkfor_staroute(deviceused)
        End If
        ' Last resort; if this also misses, src_prot keeps its entry value.
        If src_prot = "" Then

            ' checking in eigrp route table
            cmd = New OleDbCommand("SELECT nw_protocol from " & eiiptbl & " where ip = ?  ", con)
            cmd.Parameters.AddWithValue("@ip", If(srcint_ip, ""))
            dr = cmd.ExecuteReader
            If dr.HasRows = True Then
                dr.Read()
                If dr(0) <> "d" Then
                    src_prot = dr(0)
                    rout_tabl = eiiptbl

                End If
            End If
            dr.Close()

        End If
    End Sub
    ''' <summary>
    ''' Returns "dr" when dev_use has a usable default gateway, else "". The variables table keeps
    ''' one column per device, and the cell of the column named dev_use holds that device's gateway.
    ''' </summary>
    Public Function checkfor_defroute(ByVal dev_use As String) As String
        Dim ds As New DataTable
        Dim da As OleDbDataAdapter
        Dim str As String = ""
        Dim dc As DataColumn
        Dim dr As DataRow
        da = New OleDbDataAdapter(" SELECT * from " & rvblestble & " where Config_Variable = 'default_gateway' ", con)
        da.Fill(ds)
        ' Exit For leaves only the column loop, so when several default_gateway rows exist, the
        ' last row's cell wins. If no column is named dev_use, str stays "" and the result is "".
        For Each dr In ds.Rows
            For Each dc In ds.Columns
                If dc.ColumnName = dev_use Then
                    ' A null cell is read as "UA", which the test below rejects.
                    str = IIf(IsDBNull(dr(dc)) = True, "UA", dr(dc))

                    Exit For
                End If
            Next
        Next
        ds.Rows.Clear()
        If str <> "UA" And str <> "NA" And str <> "" And _
            str <> "Unassigned" And str <> "unassigned" Then
            Return "dr"

        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Maps the device name to dev_no, then reports "sr" if staticroutedet has any row referring to
    ''' that number.
    ''' </summary>
    Public Function checkfor_staroute(ByVal dev_use As String) As String
        Dim cmd As OleDbCommand
        Dim dev_no As Integer
        Dim dr As OleDbDataReader

        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(dev_use, ""))
        dr = cmd.ExecuteReader()
        ' An unknown device name leaves dev_no at 0, so the second query looks for refdev = 0.
        If dr.HasRows = True Then
            dr.Read()
            dev_no = dr(0)
        End If
        dr.Close()
        cmd = New OleDbCommand("SELECT * from staticroutedet where refdev =" & dev_no, con)
        dr = cmd.ExecuteReader
        ' checking in static route table
        If dr.HasRows = True Then

            checkfor_staroute = "sr"

        Else

            checkfor_staroute = ""
        End If
        dr.Close()
    End Function
    ''' <summary>
    ''' Evaluates the named access list for source_ip and the destination ipadd1. Returns True when
    ''' the list is not the inbound one, or when the first matching entry permits and its protocol
    ''' matches. Otherwise it returns False, including when no entry matches.
    ''' </summary>
    Private Function inoutboundcheckfornamedaclist(ByVal ipadd As String, ByVal ipadd1 As String, ByVal boundtype As String) As Boolean
        Dim alwd As Boolean
        Dim pma As Boolean
        Dim acl_name As String
        Dim in_acl_name As String
        Dim out_acl_name As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim dr1 As OleDbDataReader
        Dim pro As String
        alwd = True
        cmd = New OleDbCommand("SELECT acl_name,in_acl_name,out_acl_name  FROM Namd_Aclist", con)
        dr = cmd.ExecuteReader
        ' Only the first Namd_Aclist row is read; alwd = False here means "list applies, evaluate
        ' it", not a final deny.
        If dr.HasRows = True Then
            dr.Read()
            acl_name = dr(0)
            in_acl_name = dr(1)
            out_acl_name = dr(2)
            If acl_name = in_acl_name Then
                alwd = False
            End If
        End If
        dr.Close()
        If alwd = False Then
            cmd = New OleDbCommand("SELECT * FROM Namd_Aclist_Det", con)
            dr = cmd.ExecuteReader
            ' An applied list with no entries leaves the result False.
            If dr.HasRows = False Then
                alwd = False
            Else
                While dr.Read
                    ' Columns 3 and 4 give the source wildcard address and mask, and columns 7 and
                    ' 8 the destination pair; both sides must match.
                    If ip_wildmask_check1(source_ip, ipadd1, dr(3), _
                                dr(7), dr(4), dr(8)) = True Then
                        pro = dr(2)
                        cmd = New OleDbCommand("select * from Protocol_match where trans_prot=?", con)
                        cmd.Parameters.AddWithValue("@trans_prot", pro)
                        dr1 = cmd.ExecuteReader
                        ' A protocol of "ip" with no Protocol_match row matches anything.
                        ' Otherwise some Protocol_match row's third column must equal scmds(0).
                        If dr1.HasRows = False And pro = "ip" Then
                            pma = True
                        End If
                        While dr1.Read
                            If scmds(0) = dr1(2) Then
                                pma = True
                                Exit While
                            End If
                        End While
                        dr1.Close()

                        ' A match with column 0 True and a matching protocol allows. Column 1 True
                        ' denies. If neither holds, alwd stays False.
                        If dr(0) = True And pma = True Then
                            alwd = True
                        ElseIf dr(1) = True Then
                            alwd = False
                        End If
                        ' Only the first matching entry is evaluated, so entry order in
                        ' Namd_Aclist_Det decides, and pma is never carried over to a second
                        ' entry.
                        Exit While
                    End If
                End While
            End If
            dr.Close()


        End If
        Return alwd
    End Function
    ''' <summary>
    ''' Standard-list check for the interface ip_add. bound_type picks in_acl_num or out_acl_num. A
    ''' number outside 1-99 leaves the result True, so extended lists pass here and are judged by
    ''' in_out_bound_check1.
    ''' </summary>
    Private Function in_out_bound_check(ByVal ip_add As String, ByVal bound_type As String) As Boolean
        Dim acc_listnum As Integer
        Dim dr As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim querystr As String = ""
        Dim alwd As Boolean
        alwd = True
        If bound_type = "inbound_check" Then
            querystr = "SELECT in_acl_num  FROM " & riptbl & " where [" & riptbl & "].[ip] = ? "
        ElseIf bound_type = "outbound_check" Then
            querystr = "SELECT out_acl_num  FROM " & riptbl & " where [" & riptbl & "].[ip] = ? "

        End If
        cmd = New OleDbCommand(querystr, con)
        cmd.Parameters.AddWithValue("@ip", If(ip_add, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            dr.Read()
            ' The 1-99 range test alone already excludes -1. For example, 10 starts evaluation and
            ' 150 returns True at once.
            If dr(0) <> -1 And (dr(0) >= 1 And dr(0) <= 99) Then
                alwd = False
                acc_listnum = dr(0)
            End If
        End If
        dr.Close()
        If alwd = False And (acc_listnum >= 1 And acc_listnum <= 99) Then
            cmd = New OleDbCommand("SELECT * FROM access_list where accesslist_num = " & acc_listnum & " ", con)
            dr = cmd.ExecuteReader
            ' A list number with no access_list rows allows the traffic.
            If dr.HasRows = False Then
                alwd = True
            Else
                While dr.Read
                    ' Only the source address is tested, against the module's source_ip, not
                    ' ip_add. ip_add only selects the interface row. Column 1 is the wildcard
                    ' address and column 2 the mask.
                    If ip_wildmask_check(source_ip, dr(1), dr(2)) = True Then
                        If dr(3) = False Then
                            alwd = True
                        End If
                        Exit While
                    End If
                End While
            End If
            dr.Close()
        End If
        Return alwd
    End Function
    ''' <summary>
    ''' Extended-list counterpart of in_out_bound_check for numbers 100-199. It matches source_ip
    ''' and the destination ipadd1 and tests the protocol. Numbers outside that range return True.
    ''' </summary>
    Private Function in_out_bound_check1(ByVal ipadd As String, ByVal ipadd1 As String, ByVal boundtype As String) As Boolean
        Dim acc1_listnum As Integer
        Dim dr As OleDbDataReader
        Dim dr1 As OleDbDataReader
        Dim pma As Boolean
        Dim cmd As OleDbCommand
        Dim querystr As String = ""
        Dim alwd As Boolean
        Dim pro As String
        alwd = True
        If boundtype = "inbound_check" Then
            querystr = "SELECT in_acl_num  FROM " & riptbl & " where [" & riptbl & "].[ip] = ? "
        ElseIf boundtype = "outbound_check" Then
            querystr = "SELECT out_acl_num  FROM " & riptbl & " where [" & riptbl & "].[ip] = ? "

        End If
        cmd = New OleDbCommand(querystr, con)
        cmd.Parameters.AddWithValue("@ip", If(ipadd, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            dr.Read()
            If dr(0) <> -1 And (dr(0) >= 100 And dr(0) <= 199) Then
                alwd = False
                acc1_listnum = dr(0)
            End If
        End If
        dr.Close()
        If alwd = False And (acc1_listnum >= 100 And acc1_listnum <= 199) Then
            cmd = New OleDbCommand("SELECT * FROM Ext_Aclist where acl_num = " & acc1_listnum & " ", con)
            dr = cmd.ExecuteReader
            ' No rows for the list number allows; the Read here finds nothing and changes nothing.
            If dr.HasRows = False Then
                dr.Read()
                alwd = True
            Else
                While dr.Read
                    ' Columns 4 and 5 hold the source wildcard address and mask, and columns 8 and
                    ' 9 the destination pair; column 3 is the protocol.
                    If ip_wildmask_check1(source_ip, ipadd1, dr(4), dr(8), _
                                dr(5), dr(9)) = True Then
                        pro = dr(3)
                        cmd = New OleDbCommand("select * from Protocol_match where trans_prot=?", con)
                        cmd.Parameters.AddWithValue("@trans_prot", pro)
                        dr1 = cmd.ExecuteReader
                        If dr1.HasRows = False And pro = "ip" Then
                            pma = True
                        End If
                        While dr1.Read
                            If scmds(0) = dr1(2) Then
                                pma = True
                                Exit While
                            End If
                        End While
                        dr1.Close()
                        ' Same decision as the named list, shifted one column: column 1 with a
                        ' protocol match allows, column 2 denies. Only the first matching entry
                        ' counts.
                        If dr(1) = True And pma = True Then
                            alwd = True
                        ElseIf dr(2) = True Then
                            alwd = False
                        End If
                        Exit While
                    End If
                End While
            End If
            dr.Close()
        End If
        Return alwd
    End Function
    ''' <summary>
    ''' Reports whether src_ip falls inside ip_wild under wild_mask, Cisco-style. Each input must be
    ''' four dot-separated numbers from 0 to 255. Fewer parts fail at the index, and a non-numeric
    ''' part fails on conversion to Integer.
    ''' </summary>
    Private Function ip_wildmask_check(ByVal src_ip As String, ByVal ip_wild As String, ByVal wild_mask As String) As Boolean
        Dim val As Integer
        Dim [rem] As Integer
        Dim sip_bits(31) As Byte
        Dim ipwild_bits(31) As Byte
        Dim wildmask_bits(31) As Byte
        Dim pos As Integer
        Dim sip_part() As String
        Dim ipwild_part() As String
        Dim wildmask_part() As String
        Dim match_bool As Boolean
        sip_part = Split(src_ip, ".")
        ipwild_part = Split(ip_wild, ".")
        wildmask_part = Split(wild_mask, ".")

        ' Octet i fills bits i*8 to i*8+7 with its most significant bit at the lower index. The
        ' bits are written from the right by repeated halving, and the leading zeros come from the
        ' fresh array. For example, 5 writes 1, 0, 1 into bits 31, 30 and 29, and bits 24-28 stay
        ' 0.
        pos = 31
        'Converting Source ip to its respective binary values
        For i As Integer = 3 To 0 Step -1
            val = sip_part(i)
            While (True)
                sip_bits(pos) = val Mod 2
                pos -= 1
                [rem] = val \ 2
                ' When the quotient reaches 0 or 1 it is the octet's top remaining bit; pos then
                ' jumps to the last bit of the next octet to the left.
                If ([rem] = 0 Or [rem] = 1) Then
                    sip_bits(pos) = [rem]
                    pos = (i * 8) - 1
                    Exit While
                End If
                val = [rem]
            End While
        Next
        pos = 31
        'Converting IP wildcard into Binary
        For i As Integer = 3 To 0 Step -1
            val = ipwild_part(i)
            While (True)
                ipwild_bits(pos) = val Mod 2
                pos -= 1
                [rem] = val \ 2
                If ([rem] = 0 Or [rem] = 1) Then
                    ipwild_bits(pos) = [rem]
                    pos = (i * 8) - 1
                    Exit While
                End If
                val = [rem]
            End While
        Next
        pos = 31
        'Converting Wild_mask into Binary Values
        For i As Integer = 3 To 0 Step -1
            val = wildmask_part(i)
            While (True)
                wildmask_bits(pos) = val Mod 2
                pos -= 1
                [rem] = val \ 2
                If ([rem] = 0 Or [rem] = 1) Then
                    wildmask_bits(pos) = [rem]
                    pos = (i * 8) - 1
                    Exit While
                End If
                val = [rem]
            End While
        Next
        match_bool = True
        For j As Integer = 0 To 31
            'Checks the trnsaltion IP wilrd card with source ip
            If (wildmask_bits(j) = 0) Then
                If (sip_bits(j) <> ipwild_bits(j)) Then
                    match_bool = False
                    Exit For
                End If
            End If
        Next
        Return match_bool
    End Function
    ''' <summary>
    ''' Two-address version of ip_wildmask_check: sip must fall inside ip_swild under swildmask, and
    ''' dip inside ip_dwild under dwildmask. All six strings follow the same four-octet rules.
    ''' </summary>
    Private Function ip_wildmask_check1(ByVal sip As String, ByVal dip As String, ByVal ip_swild As String, _
                                        ByVal ip_dwild As String, ByVal swildmask As String, _
                                        ByVal dwildmask As String) As Boolean
        Dim val As Integer
        Dim [rem] As Integer
        Dim sip_bits(31) As Byte
        Dim dip_bits(31) As Byte
        Dim ipswild_bits(31) As Byte
        Dim ipdwild_bits(31) As Byte
        Dim swildmask_bits(31) As Byte
        Dim dwildmask_bits(31) As Byte
        Dim pos As Integer
        Dim sip_part() As String
        Dim dip_part() As String
        Dim ipswild_part() As String
        Dim ipdwild_part() As String
        Dim swildmask_part() As String
        Dim dwildmask_part() As String
        Dim match_bool As Boolean
        sip_part = Split(sip, ".")
        dip_part = Split(dip, ".")
        ipswild_part = Split(ip_swild, ".")
        ipdwild_part = Split(ip_dwild, ".")
        swildmask_part = Split(swildmask, ".")
        dwildmask_part = Split(dwildmask, ".")

        pos = 31
        'Converting Source ip to its respective binary values
        For i As Integer = 3 To 0 Step -1
            val = sip_part(i)
            While (True)
                sip_bits(pos) = val Mod 2
                pos -= 1
                [rem] = val \ 2
                If ([rem] = 0 Or [rem] = 1) Then
                    sip_bits(pos) = [rem]
                    pos = (i * 8) - 1
                    Exit While
                End If
                val = [rem]
            End While
        Next
        pos = 31
        'Converting destination ip to its respective binary values
        For i As Integer = 3 To 0 Step -1
            val = dip_part(i)
            While (True)
                dip_bits(pos) = val Mod 2
                pos -= 1
                [rem] = val \ 2
                If ([rem] = 0 Or [rem] = 1) Then
                    dip_bits(pos) = [rem]
                    pos = (i * 8) - 1
                    Exit While
                End If
                val = [rem]
            End While
        Next
        pos = 31
        'Converting Ip wildcard to its respective binary values
        For i As Integer = 3 To 0 Step -1
            val = ipswild_part(i)
            While (True)
                ipswild_bits(pos) = val Mod 2
                pos -= 1
                [rem] = val \ 2
                If ([rem] = 0 Or [rem] = 1) Then
                    ipswild_bits(pos) = [rem]
                    pos = (i * 8) - 1
                    Exit While
                End If
                val = [rem]
            End While
        Next
        pos = 31
        'Converting Ip wildcard to its respective binary values
        For i As Integer = 3 To 0 Step -1
            val = ipdwild_part(i)
            While (True)
                ipdwild_bits(pos) = val Mod 2
                pos -= 1
                [rem] = val \ 2
                If ([rem] = 0 Or [rem] = 1) Then
                    ipdwild_bits(pos) = [rem]
                    pos = (i * 8) - 1
                    Exit While
                End If
                val = [rem]
            End While
        Next
        pos = 31
        'Converting Wildmask into Binary Values
        For i As Integer = 3 To 0 Step -1
            val = swildmask_part(i)
            While (True)
                swildmask_bits(pos) = val Mod 2
                pos -= 1
                [rem] = val \ 2
                If ([rem] = 0 Or [rem] = 1) Then
                    swildmask_bits(pos) = [rem]
                    pos = (i * 8) - 1
                    Exit While
                End If
                val = [rem]
            End While
        Next
        pos = 31
        'Converting Wildmask into Binary Values
        For i As Integer = 3 To 0 Step -1
            val = dwildmask_part(i)
            While (True)
                dwildmask_bits(pos) = val Mod 2
                pos -= 1
                [rem] = val \ 2
                If ([rem] = 0 Or [rem] = 1) Then
                    dwildmask_bits(pos) = [rem]
                    pos = (i * 8) - 1
                    Exit While
                End If
                val = [rem]
            End While
        Next
        ' The loop stops at the first differing bit on either side, so any source or destination
        ' mismatch returns False.
        match_bool = True
        For j As Integer = 0 To 31
            If (swildmask_bits(j) = 0) Then
                If (sip_bits(j) <> ipswild_bits(j)) Then
                    match_bool = False
                    Exit For
                End If
            End If
            'Checks the destination IP with wildcard.
            If dwildmask_bits(j) = 0 Then

                If (dip_bits(j) <> ipdwild_bits(j)) Then
                    match_bool = False
                    Exit For
                End If
            End If
        Next
        Return match_bool
    End Function
    ''' <summary>
    ''' Returns up to src_interfaces addresses of src_dev's interfaces that could extend the path.
    ''' Unfilled slots stay Nothing. The caller must size src_interfaces to at least the number of
    ''' qualifying rows, or the store fails with an index error.
    ''' </summary>
    Private Function fetch_sourceipaddresses(ByVal src_interfaces As Integer, ByVal protocol As String) As String()
        Dim src_interface_ip(src_interfaces - 1) As String
        Dim out_int As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim boole As Boolean
        Dim j As Integer
        ' Joins each device to its interface rows through dev_no = ref. Column 0 is the device
        ' name, column 1 the interface ip and column 5 the interface status.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" _
                   & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON " _
                    & "[" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            ' Once a previous hop exists, each interface must also pass check_routing. That check
            ' runs only when protocol equals a non-empty src_prot; otherwise boole stays False and
            ' the row is skipped.
            If ip_prev <> "" Then
                boole = False
                out_int = dr(1)
                If protocol = src_prot And src_prot <> "" Then
                    boole = check_routing(protocol, out_int)
                End If
                ' The interface must belong to src_dev, have a real address, not be the current or
                ' previous hop, and be up.
                If dr(0) = src_dev And (dr(1) <> "UA" And dr(1) <> "") And dr(1) <> ip_current And dr(1) <> ip_prev And dr(5) = True And boole = True Then
                    Dim present As Boolean
                    present = False
                    ' Addresses already in all_paths are skipped only while start_dev equals
                    ' src_dev, which keeps a path from looping back through its starting device.
                    For loop_cnt As Integer = 0 To UBound(all_paths)
                        If dr(1) = all_paths(loop_cnt) And start_dev = src_dev Then
                            present = True
                            Exit For
                        End If
                    Next
                    If present = False Then
                        src_interface_ip(j) = dr(1)
                        j += 1
                    End If
                End If
            Else
                ' With no previous hop, the same filters apply without the routing check.
                If dr(0) = src_dev And (dr(1) <> "UA" And dr(1) <> "") And dr(1) <> ip_current And dr(1) <> ip_prev And dr(5) = True Then
                    Dim present As Boolean
                    present = False
                    For loop_cnt As Integer = 0 To UBound(all_paths)
                        If dr(1) = all_paths(loop_cnt) And start_dev = src_dev Then
                            present = True
                            Exit For
                        End If
                    Next
                    If present = False Then
                        src_interface_ip(j) = dr(1)
                        j += 1
                    End If
                End If
            End If
        End While
        dr.Close()
        Return src_interface_ip
    End Function
End Module
