' Builds the text of router show commands for the device named in deviceused and leaves it in
' buffer1, reading OSPF, static, EIGRP and redistribution rows from OleDb tables over the shared
' connection con. disp_routeripospf writes the OSPF process and per-area summary.
' disp_routeriproutedet writes the routing-table legend and the gateway line, then appends the
' RIP, EIGRP and OSPF sections returned by helper functions. findeigrpdet collects connected and
' neighbour-learned EIGRP networks into parallel arrays, passes them to classful formatters and
' then appends external routes from functo_retredistforeigrp. Parameters are bound to positional ?
' placeholders, so the order of the AddWithValue calls, not their names, decides which placeholder
' each value fills.
Imports System.Data.OleDb
Partial Module Modcon

    ''' <summary>
    ''' Writes an OSPF process summary into buffer1, replacing what it held: the router ID, the
    ''' number of areas, and for each area its interface count and type.
    ''' </summary>
    Private Sub disp_routeripospf()
        Dim area_num() As Integer, area_type As String, rtr_id As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim totintinarea As Integer
        Dim strtmpdisp As String
        strtmpdisp = ""
        totintinarea = 0
        area_type = ""
        cmd = New OleDbCommand("SELECT [" & osdevtble & "].[device_id] FROM " & osdevtble & " where [" & osdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = cmd.ExecuteReader
        rtr_id = "0.0.0.0"
        If dr.HasRows = True Then
            dr.Read()
            rtr_id = dr.Item(0)
        End If
        dr.Close()
        If rtr_id = "0.0.0.0" Then
            rtr_id = ""
        End If

        ' Area numbers come from the device's OSPF interface rows. A value of -1 is skipped and
        ' not counted as an area.
        cmd = New OleDbCommand("SELECT DISTINCT [" & osiptbl & "].[int_area_num] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = cmd.ExecuteReader()
        ' The array always keeps one unused slot at the end, so UBound equals the number of areas
        ' stored. For example, areas 0 and 1 give a three-slot array with UBound 2.
        ReDim area_num(0)
        Do While dr.Read()
            If dr.Item(0) <> -1 Then
                area_num(UBound(area_num)) = dr.Item(0)
                ReDim Preserve area_num(UBound(area_num) + 1)
            End If
        Loop
        dr.Close()
        strtmpdisp = "Routing Process " & Chr(34) & "OSPF 1" & Chr(34) & " with ID " & rtr_id
        strtmpdisp = strtmpdisp & vbCrLf & "Supports only single TOS(TOS0) routes "
        strtmpdisp = strtmpdisp & vbCrLf & "...."
        ' Only the area count comes from data. The normal/stub/nssa counts after it are fixed
        ' text.
        strtmpdisp = strtmpdisp & vbCrLf & "Number of areas in this router is " & UBound(area_num) & ".   0 normal 1 stub 0 nssa"
        For i = 0 To UBound(area_num) - 1
            strtmpdisp = strtmpdisp & vbCrLf & "    Area " & area_num(i)

            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & osiptbl & "].[int_area_num] = " & area_num(i) & " ", con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            dr = cmd.ExecuteReader()
            ' area_type is not reset here, so it holds the type from the last row read for this
            ' area. A code other than N, S or T is shown exactly as stored.
            totintinarea = 0
            Do While dr.Read()
                area_type = dr.Item(2)
                totintinarea = totintinarea + 1
            Loop
            dr.Close()
            If area_type = "N" Then
                area_type = "Normal"
            Else
                If area_type = "S" Then
                    area_type = "Stub"
                Else
                    If area_type = "T" Then
                        area_type = "Totally Stub"
                    End If
                End If
            End If
            strtmpdisp = strtmpdisp & vbCrLf & "        Number of interfaces in this area is " & totintinarea
            strtmpdisp = strtmpdisp & vbCrLf & "        It is a " & area_type & " area"
            strtmpdisp = strtmpdisp & vbCrLf & "        Area has no authentication"
            strtmpdisp = strtmpdisp & vbCrLf & "        ......"
        Next i
        ' A leading line break is added only when at least one area was found.
        If UBound(area_num) > 0 Then
            strtmpdisp = vbCrLf & strtmpdisp
        End If
        buffer1 = strtmpdisp & vbCrLf
    End Sub
    ''' <summary>
    ''' Writes the routing-table display into buffer1: the code legend, one gateway-of-last-resort
    ''' line, then any non-empty RIP ("R"), EIGRP ("D") and OSPF ("O") sections, each on its own
    ''' line.
    ''' </summary>
    Private Sub disp_routeriproutedet()
        Dim cmd As OleDbCommand
        Dim refdev As Integer
        Dim dr As OleDbDataReader
        Dim echoeigrp As String, echoospf As String, ipnet As String, nxhopstaticroute As String
        Dim stipaddress As String, stnetmask As String
        Dim addoflastres As String, strowdisp As String, nxrtrnamevlanid As String
        echoeigrp = "" : echoospf = "" : refdev = 0 : stipaddress = "" : ipnet = "" : nxrtrnamevlanid = "" : stnetmask = ""
        ' The default gateway from finddefgateway takes precedence over the static route when both
        ' are set.
        nxhopstaticroute = finddefgateway()
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows = True Then
            dr.Read()
            refdev = dr.Item(0)
        End If
        dr.Close()
        ' refdev stays 0 when the device has no row in rdevtble, and the lookup then uses ref 0.
        cmd = New OleDbCommand("SELECT * from staticroutedet where refdev =" & refdev, con)
        dr = cmd.ExecuteReader()
        ' Only the first static-route row is used. Column 0 holds the destination and column 2
        ' the next-hop address, which is shown as the gateway.
        If dr.HasRows = True Then
            dr.Read()
            stipaddress = dr.Item(0)
            stnetmask = dr.Item(2)
        End If
        dr.Close()
        ' "UA", "NA", an empty string and both spellings of "Unassigned" all count as not set, for
        ' the default gateway and for the static destination alike.
        If nxhopstaticroute <> "UA" And nxhopstaticroute <> "NA" And nxhopstaticroute <> "" And nxhopstaticroute <> "Unassigned" And nxhopstaticroute <> "unassigned" Then
            addoflastres = " Gateway of last resort is " & nxhopstaticroute & " to network 0.0.0.0 "
        Else
            If stipaddress <> "UA" And stipaddress <> "NA" And stipaddress <> "" And stipaddress <> "Unassigned" And stipaddress <> "unassigned" Then
                addoflastres = " Gateway of last resort is " & stnetmask & " to network " & stipaddress
            Else
                addoflastres = " Gateway of last resort is not set"
            End If
        End If
        strowdisp = "Codes: C - connected, S - static, I - IGRP, R - RIP, M - mobile, B - BGP_" & vbCrLf & "D - EIGRP, EX - EIGRP external, O - OSPF, IA - OSPF inter area" & vbCrLf & "N1 - OSPF NSSA external type 1, N2 - OSPF NSSA external type 2" & vbCrLf & "E1 - OSPF external type 1, E2 - OSPF external type 2, E - EGP" & vbCrLf & "i - IS-IS, L1 - IS-IS level-1, L2 - IS-IS level-2, ia - IS-IS inter area" & vbCrLf & "* - candidate default, U - per-user static route, o - ODR" & vbCrLf & "P - periodic downloaded static route" & vbCrLf & addoflastres
        ipnet = findriproute("R")
        If ipnet <> "" Then
            strowdisp = strowdisp & vbCrLf & ipnet
        End If
        echoeigrp = findeigrpdet("D")
        If echoeigrp <> "" Then
            strowdisp = strowdisp & vbCrLf & echoeigrp
        End If
        echoospf = findospfdet("O")
        If echoospf <> "" Then
            strowdisp = strowdisp & vbCrLf & echoospf
        End If

        nxrtrnamevlanid = findbgproute("B")
        buffer1 = strowdisp & vbCrLf
    End Sub
    ''' <summary>
    ''' Returns the EIGRP section of the routing table, or an empty string when no entry produces
    ''' output. Each line starts with a line break. strtmp is the route code passed on to the class
    ''' formatters.
    ''' </summary>
    Private Function findeigrpdet(ByVal strtmp As String) As String
        Dim eigrpipnet() As String
        Dim cmd As OleDbCommand
        Dim dr, dr2 As OleDbDataReader
        Dim checkipclass As String
        Dim intcountval As Integer
        Dim ipaddarr(), netmaskarr(), ipaddresstmp() As String, netmaskss As String
        Dim intname() As String
        Dim nexthop() As String
        Dim nxthopdev, ipaddres, interfacename, nexthopip, ipaddress As String
        Dim intnetmask() As String
        Dim strowdisptmp As String
        ipaddres = ""
        strowdisptmp = ""
        cmd = New OleDbCommand("SELECT [" & eiiptbl & "].[int_name],[" & eiiptbl & "].[ip],[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[nw_protocol] = 'e' and [" & eiiptbl & "].[int_status] = yes", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = cmd.ExecuteReader
        ' Four parallel arrays describe one route per index: network, next hop, interface name and
        ' a flag. Each keeps a spare trailing slot, as in the OSPF area list.
        ReDim Preserve eigrpipnet(0)
        ReDim Preserve nexthop(0)
        ReDim Preserve intname(0)
        ReDim Preserve intnetmask(0)
        Do While dr.Read()
            ipaddarr = Split(dr.Item(1), ".")
            netmaskarr = Split(dr.Item(2), ".")
            ipaddres = ipaddarr(0) And netmaskarr(0)
            For intcountval = 1 To 3
                ipaddres = ipaddres & "." & (ipaddarr(intcountval) And netmaskarr(intcountval))
            Next intcountval
            eigrpipnet(UBound(eigrpipnet)) = ipaddres
            ' "NA" as the next hop marks a network that is directly connected to this device.
            nexthop(UBound(nexthop)) = "NA"
            intname(UBound(intname)) = dr.Item(0)
            intnetmask(UBound(intnetmask)) = "N"
            ReDim Preserve eigrpipnet(UBound(eigrpipnet) + 1)
            ReDim Preserve nexthop(UBound(nexthop) + 1)
            ReDim Preserve intname(UBound(intname) + 1)
            ReDim Preserve intnetmask(UBound(intnetmask) + 1)
        Loop
        dr.Close()
        cmd = New OleDbCommand("SELECT [" & eiiptbl & "].[int_name],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[next_hopip] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[nw_protocol] = 'e' ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        ' dr2 stays open while the nested commands below run on the same connection.
        dr2 = cmd.ExecuteReader
        Do While dr2.Read()
            interfacename = dr2.Item(0)
            nxthopdev = dr2.Item(1)
            nexthopip = dr2.Item(2)
            ipaddress = dr2.Item(3)
            ' Only rows whose next-hop IP passes interfaceup_check add the neighbour's networks.
            If interfaceup_check(ipaddress) = True Then
                ' Placeholders bind in order. The first value, the neighbour name, fills dev_name,
                ' and deviceused fills the next_hop_devname exclusion. The query therefore reads
                ' the neighbour's active EIGRP interfaces, except those that point back to this
                ' device.
                cmd = New OleDbCommand("SELECT [" & eiiptbl & "].[int_name],[" & eiiptbl & "].[ip],[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[nw_protocol] = 'e' and [" & eiiptbl & "].[next_hop_devname] <> ? and [" & eiiptbl & "].[int_status] = yes", con)
                cmd.Parameters.AddWithValue("?", If(nxthopdev, ""))
                cmd.Parameters.AddWithValue("?", If(deviceused, ""))
                dr = cmd.ExecuteReader
                Do While dr.Read()
                    ipaddarr = Split(dr.Item(1), ".")
                    netmaskarr = Split(dr.Item(2), ".")
                    ipaddres = ipaddarr(0) And netmaskarr(0)
                    For intcountval = 1 To 3
                        ipaddres = ipaddres & "." & (ipaddarr(intcountval) And netmaskarr(intcountval))
                    Next intcountval
                    eigrpipnet(UBound(eigrpipnet)) = ipaddres
                    ' Networks learned from a neighbour record that neighbour's next-hop IP as the
                    ' gateway and this device's interface name.
                    nexthop(UBound(nexthop)) = ipaddress
                    intname(UBound(intname)) = interfacename
                    intnetmask(UBound(intnetmask)) = "N"
                    ReDim Preserve eigrpipnet(UBound(eigrpipnet) + 1)
                    ReDim Preserve nexthop(UBound(nexthop) + 1)
                    ReDim Preserve intname(UBound(intname) + 1)
                    ReDim Preserve intnetmask(UBound(intnetmask) + 1)
                Loop
                dr.Close()
            End If
        Loop
        dr2.Close()
        ' The flag is read again on every pass. An entry is formatted only if its flag is still
        ' "N" when the loop reaches it.
        For intcountval = 0 To UBound(eigrpipnet) - 1
            If intnetmask(intcountval) = "N" Then
                netmaskss = eigrpipnet(intcountval)
                ipaddresstmp = Split(eigrpipnet(intcountval), ".")
                checkipclass = ipaddresstmp(0)
                If checkipclass > 0 And checkipclass < 128 Then
                    strowdisptmp = strowdisptmp & vbCrLf & condfor_classAipadd(eigrpipnet, intnetmask, intname, nexthop, checkipclass, strtmp)
                Else
                    If checkipclass > 127 And checkipclass < 192 Then
                        checkipclass = ipaddresstmp(0) & "." & ipaddresstmp(1)
                        strowdisptmp = strowdisptmp & vbCrLf & condfor_classBipadd(eigrpipnet, intnetmask, intname, nexthop, checkipclass, strtmp)
                    Else
                        If checkipclass > 191 And checkipclass < 224 Then
                            checkipclass = ipaddresstmp(0) & "." & ipaddresstmp(1) & "." & ipaddresstmp(2)
                            strowdisptmp = strowdisptmp & vbCrLf & condfor_classCipadd(eigrpipnet, intnetmask, intname, nexthop, checkipclass, strtmp)
                        End If
                    End If
                End If
            End If
        Next intcountval
        ' Redistributed external routes are appended only when at least one EIGRP line was
        ' produced.
        If strowdisptmp <> "" Then
            Dim retdisp As String
            retdisp = functo_retredistforeigrp()
            strowdisptmp = strowdisptmp & vbCrLf & retdisp
        End If
        findeigrpdet = strowdisptmp

    End Function
    ''' <summary>
    ''' Builds the "D EX" lines for routes that other routers' EIGRP redistribution rows import from
    ''' RIP or OSPF, with a "subnetted" header before each.
    ''' </summary>
    Private Function functo_retredistforeigrp() As String
        Dim cmd As OleDbCommand
        Dim dr, dr1, dr2 As OleDbDataReader
        Dim routerref, nextromname As Integer
        Dim redist_from_status, redist_from_pro As Boolean
        Dim nwaddfirstbyte, nwaddsecondbyte, nextroutename, nextrouteip, retstr2, intname As String
        Dim nwaddanding As String
        Dim ipaddarrstr() As String
        retstr2 = ""
        nextroutename = "" : nextrouteip = ""
        ' routerref is column 0 of this device's row. It stays 0 when there is no row.
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            dr.Read()
            routerref = dr.Item(0)
        End If
        dr.Close()
        ' The query reads EIGRP redistribution rows that belong to other routers.
        cmd = New OleDbCommand("select * from redist_tbl where nw_protocol='e' and ref<>" & routerref, con)
        dr = cmd.ExecuteReader
        Do While dr.Read
            ' Column 4 flags redistribution from RIP, column 5 from OSPF, and column 10 is the ref
            ' of the router whose interfaces are read.
            redist_from_status = dr.Item(4)
            redist_from_pro = dr.Item(5)
            nextromname = dr.Item(10)
            ' RIP is checked first. When the RIP flag is set, the OSPF flag of the same row is
            ' ignored.
            If redist_from_status Then
                ' Only the first matching interface is used. It must have an assigned IP and next
                ' hop, and its next hop must not be this device.
                cmd = New OleDbCommand("select int_name,ip,mask,next_hop_devname,next_hop_intname,next_hopip,next_hopmask from " & riptbl & " where nw_protocol='r' and ip<>'UA' and next_hopip<>'UA' and ref=" & nextromname & " and next_hop_devname<>?", con)
                cmd.Parameters.AddWithValue("?", If(deviceused, ""))
                dr1 = cmd.ExecuteReader
                If dr1.HasRows = True Then
                    dr1.Read()
                    ' The route network is the next-hop IP masked with the next-hop mask, using
                    ' subnetanding.
                    nwaddanding = subnetanding(dr1.Item(5), dr1.Item(6))
                    ipaddarrstr = Split(dr1.Item(5), ".")
                    nwaddfirstbyte = ipaddarrstr(0)
                    nwaddsecondbyte = ipaddarrstr(1)
                    intname = dr1.Item(3)
                    ' The "via" address and name come from the first interface on that router with
                    ' an assigned IP whose next_hop_devname differs from the one read above. If
                    ' none is found, the values from the previous row carry over, and they are
                    ' empty on the first row.
                    cmd = New OleDbCommand("select int_name,ip from " & riptbl & " where ref=" & nextromname & " and ip<>'UA' and next_hop_devname<>?", con)
                    cmd.Parameters.AddWithValue("?", If(intname, ""))
                    dr2 = cmd.ExecuteReader
                    If dr2.HasRows = True Then
                        dr2.Read()
                        nextroutename = dr2.Item(0)
                        nextrouteip = dr2.Item(1)
                    End If
                    dr2.Close()
                    If nwaddfirstbyte > 0 And nwaddfirstbyte < 128 Then
                        retstr2 = retstr2 & Space(6) & nwaddfirstbyte & ".0.0.0 is subnetted, 1 subnets " & vbCrLf & "D EX      " & nwaddanding & " [170/284160] via " & nextrouteip & " " & nextroutename
                    Else
                        If nwaddfirstbyte > 127 And nwaddfirstbyte < 192 Then
                            retstr2 = retstr2 & Space(6) & nwaddfirstbyte & "." & nwaddsecondbyte & ".0.0 is subnetted, 1 subnets " & vbCrLf & "D EX      " & nwaddanding & " [170/284160] via " & nextrouteip & " " & nextroutename
                        Else
                            If nwaddfirstbyte > 191 And nwaddfirstbyte < 224 Then
                                retstr2 = retstr2 & Space(6) & nwaddanding & " is subnetted, 1 subnets " & vbCrLf & "D EX      " & nwaddanding & " [170/284160] via " & nextrouteip & " " & nextroutename
                            End If
                        End If
                    End If
                End If
                dr1.Close()
            Else
                If redist_from_pro Then
                    ' This is the same procedure as the RIP branch, but it reads OSPF interfaces
                    ' ('o') from the OSPF IP table.
                    cmd = New OleDbCommand("select int_name,ip,mask,next_hop_devname,next_hop_intname,next_hopip,next_hopmask from " & osiptbl & " where nw_protocol='o' and ip<>'UA' and next_hopip<>'UA' and ref=" & nextromname & " and next_hop_devname<>?", con)
                    cmd.Parameters.AddWithValue("?", If(deviceused, ""))
                    dr1 = cmd.ExecuteReader
                    If dr1.HasRows = True Then
                        dr1.Read()
                        nwaddanding = subnetanding(dr1.Item(5), dr1.Item(6))
                        ipaddarrstr = Split(dr1.Item(5), ".")
                        nwaddfirstbyte = ipaddarrstr(0)
                        nwaddsecondbyte = ipaddarrstr(1)
                        intname = dr1.Item(3)
                        cmd = New OleDbCommand("select int_name,ip from " & osiptbl & " where ref=" & nextromname & " and ip<>'UA' and next_hop_devname<>?", con)
                        cmd.Parameters.AddWithValue("?", If(intname, ""))
                        dr2 = cmd.ExecuteReader
                        If dr2.HasRows = True Then
                            dr2.Read()
                            nextroutename = dr2.Item(0)
                            nextrouteip = dr2.Item(1)
                        End If
                        dr2.Close()
                        If nwaddfirstbyte > 0 And nwaddfirstbyte < 128 Then
                            retstr2 = retstr2 & Space(6) & nwaddfirstbyte & ".0.0.0 is subnetted, 1 subnets " & vbCrLf & "D EX      " & nwaddanding & " [170/284160] via " & nextrouteip & " " & nextroutename
                        Else
                            If nwaddfirstbyte > 127 And nwaddfirstbyte < 192 Then
                                retstr2 = retstr2 & Space(6) & nwaddfirstbyte & "." & nwaddsecondbyte & ".0.0 is subnetted, 1 subnets " & vbCrLf & "D EX      " & nwaddanding & " [170/284160] via " & nextrouteip & " " & nextroutename
                            Else
                                If nwaddfirstbyte > 191 And nwaddfirstbyte < 224 Then
                                    retstr2 = retstr2 & Space(6) & nwaddanding & " is subnetted, 1 subnets " & vbCrLf & "D EX      " & nwaddanding & " [170/284160] via " & nextrouteip & " " & nextroutename
                                End If
                            End If
                        End If
                    End If
                    dr1.Close()
                End If
            End If

        Loop
        dr.Close()
        functo_retredistforeigrp = retstr2
    End Function

End Module
