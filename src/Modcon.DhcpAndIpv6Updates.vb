' Applies DHCP-assigned addresses and configuration command lines to the OleDb database of the
' simulated devices, through the shared connection con. Each handler first resolves the current
' device name deviceused to its number in rdevtble. It then splits the command text on spaces and
' matches the leading words to choose which table and columns to update. updateroutetable_fordhcp
' writes a client address into the interface tables and pushes it as next hop onto the
' neighbouring interface; update_dhcp_tbl and the IPv6 handlers each store the settings from one
' command line. The module-level array ipaddarr records addresses already handed out: both
' updateroutetable_fordhcp and update_dhcp_tbl append to it, and the repeat checks search it, so
' an address can only be refused after an earlier call has added it.
Imports System.Data.OleDb
Imports System.IO.Stream
Imports System.Windows.Forms.Application
Imports System

Imports System.Drawing
Partial Module Modcon
#Region "dhcp"


    ''' <summary>
    ''' Copies a DHCP-assigned address and mask onto interface int_type of device dev_num in each
    ''' per-protocol interface table, logs the address in ARP and may replace the device's
    ''' device_id. It then sets the same address as next hop on the linked interface of the
    ''' neighbouring device. dev_num is a ref value and is reassigned part-way through to the
    ''' neighbour's number.
    ''' </summary>
    Private Sub updateroutetable_fordhcp(ByVal dev_num As Integer, ByVal strmacaddr As String, ByVal clientipadd As String, ByVal strmask As String, ByVal int_type As String)
        Dim com As OleDbCommand
        Dim tbrdev, tbgiface As String
        tbrdev = "" : tbgiface = ""

        ' Only riptbl stores the MAC; the other interface tables get address and mask only. Null
        ' arguments are coalesced to empty strings so no parameter carries Nothing.
        com = New OleDbCommand("UPDATE " & riptbl & " SET  ip  = ? ,mask  = ?,mac_addr =? where int_name = ? and ref = " & dev_num, con)
        com.Parameters.AddWithValue("?", If(clientipadd, ""))
        com.Parameters.AddWithValue("?", If(strmask, ""))
        com.Parameters.AddWithValue("?", If(strmacaddr, ""))
        com.Parameters.AddWithValue("?", If(int_type, ""))
        com.ExecuteNonQuery()

        ' A new ARP row is inserted on every call, with no check for an existing entry for the
        ' same interface.
        com = New OleDbCommand("insert into ARP(int_name,ip_addr,mac_addr,ref) values(?,?,?," & dev_num & ")", con)
        com.Parameters.AddWithValue("?", If(int_type, ""))
        com.Parameters.AddWithValue("?", If(clientipadd, ""))
        com.Parameters.AddWithValue("?", If(strmacaddr, ""))
        com.ExecuteNonQuery()

        com = New OleDbCommand("UPDATE " & osiptbl & " SET  ip  = ? ,mask  = ? where int_name = ? and ref = " & dev_num, con)
        com.Parameters.AddWithValue("?", If(clientipadd, ""))
        com.Parameters.AddWithValue("?", If(strmask, ""))
        com.Parameters.AddWithValue("?", If(int_type, ""))
        com.ExecuteNonQuery()

        com = New OleDbCommand("UPDATE " & eiiptbl & " SET  ip  = ? ,mask  = ? where int_name = ? and ref = " & dev_num, con)
        com.Parameters.AddWithValue("?", If(clientipadd, ""))
        com.Parameters.AddWithValue("?", If(strmask, ""))
        com.Parameters.AddWithValue("?", If(int_type, ""))
        com.ExecuteNonQuery()

        'for bgp table
        com = New OleDbCommand("update " & bgpiptbl & " set ip_add=?,mask_add=? where int_name=? and ref=" & dev_num, con)
        com.Parameters.AddWithValue("?", If(clientipadd, ""))
        com.Parameters.AddWithValue("?", If(strmask, ""))
        com.Parameters.AddWithValue("?", If(int_type, ""))
        com.ExecuteNonQuery()

        ' device_id is looked up by the name deviceused, not by dev_num.
        com = New OleDbCommand("SELECT [" & osdevtble & "].[device_id] FROM " & osdevtble & " where [" & osdevtble & "].[dev_name] = ? ", con)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim i As Integer
        Dim rdr As OleDbDataReader
        Dim ipaddres As String
        rdr = com.ExecuteReader
        ipaddres = clientipadd
        If rdr.HasRows Then
            rdr.Read()
            Dim clientipaddarr, existeddevid As String()

            ' Both values are treated as dotted quads and folded into one number, each earlier
            ' octet multiplied by 256 per step, so they compare as unsigned 32-bit addresses.
            clientipaddarr = Split(ipaddres, ".")
            existeddevid = Split(rdr(0), ".")
            ' If either string does not split into exactly four parts, no comparison is made and
            ' the client address is kept.
            If UBound(clientipaddarr) = 3 And UBound(existeddevid) = 3 Then

                Dim asciival As Double

                Dim asciival1 As String


                asciival = CDbl(clientipaddarr(0))
                asciival1 = existeddevid(0)
                For i = 1 To 3
                    asciival = asciival * 256 + CDbl(clientipaddarr(i))
                    asciival1 = CStr(CDbl(asciival1) * 256 + CDbl(existeddevid(i)))
                Next
                If asciival < CDbl(asciival1) Then
                    ipaddres = rdr(0)
                End If
            End If
        End If
        rdr.Close()

        ' The row updated is keyed by dev_no = dev_num, while the lookup above used the device
        ' name.
        com = New OleDbCommand("UPDATE " & osdevtble & " SET  device_id  = ? where dev_no = " & dev_num, con)
        com.Parameters.AddWithValue("?", If(ipaddres, ""))
        com.ExecuteNonQuery()


        ' Column 5 of the interface's riptbl row is used as a device name in rdevtble and column 6
        ' as that device's interface name; with no row both stay empty and the neighbour update is
        ' skipped.
        com = New OleDbCommand("SELECT * from " & riptbl & " where int_name = ? and ref = " & dev_num & "   ", con)
        com.Parameters.AddWithValue("?", If(int_type, ""))
        rdr = com.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            tbrdev = rdr(5)
            tbgiface = rdr(6)
        End If
        rdr.Close()
        '' ------------------------------------------------------------------------------------------------------------------------------
        '' For finding the other devices  interfaces and updating their Respective Tables.
        '' for Finding the Device Number.
        ''-------------------------------------------------------------------------------------------------------------------------------
        ' Other device's router table updation 


        ' Next-Hop Device Updation


        If tbrdev <> "" And tbrdev <> "UA" Then

            com = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            com.Parameters.AddWithValue("?", If(tbrdev, ""))
            Dim rdr1 As OleDbDataReader
            rdr1 = com.ExecuteReader
            rdr1.Read()
            ' dev_num is overwritten with the neighbour's number from column 0, so every update
            ' below targets the neighbour, not the original device.
            dev_num = rdr1(0)

            ' Next-Hop IFace Update

            If tbgiface <> "" And tbgiface <> "UA" Then
                ' The neighbour interface gets the client address and mask as next hop in the same
                ' four tables updated above.
                com = New OleDbCommand("UPDATE " & riptbl & " SET  next_hopip  = ? ,next_hopmask  = ? where int_name = ? and ref = " & dev_num, con)
                com.Parameters.AddWithValue("?", If(clientipadd, ""))
                com.Parameters.AddWithValue("?", If(strmask, ""))
                com.Parameters.AddWithValue("?", If(tbgiface, ""))
                com.ExecuteNonQuery()

                com = New OleDbCommand("UPDATE " & osiptbl & " SET  next_hopip  = ? ,next_hopmask  = ? where int_name = ? and ref = " & dev_num, con)
                com.Parameters.AddWithValue("?", If(clientipadd, ""))
                com.Parameters.AddWithValue("?", If(strmask, ""))
                com.Parameters.AddWithValue("?", If(tbgiface, ""))
                com.ExecuteNonQuery()

                com = New OleDbCommand("UPDATE " & eiiptbl & " SET  next_hopip  = ? ,next_hopmask  = ? where int_name = ? and ref = " & dev_num, con)
                com.Parameters.AddWithValue("?", If(clientipadd, ""))
                com.Parameters.AddWithValue("?", If(strmask, ""))
                com.Parameters.AddWithValue("?", If(tbgiface, ""))
                com.ExecuteNonQuery()

                com = New OleDbCommand("UPDATE " & bgpiptbl & " SET  next_hopip  = ? ,next_hopmask  = ? where int_name = ? and ref = " & dev_num, con)
                com.Parameters.AddWithValue("?", If(clientipadd, ""))
                com.Parameters.AddWithValue("?", If(strmask, ""))
                com.Parameters.AddWithValue("?", If(tbgiface, ""))
                com.ExecuteNonQuery()

            End If
            rdr1.Close()

        End If


        ' ipaddarr keeps one spare empty slot at its end: the address fills that slot and the
        ' array grows by one, so {"a", Nothing} becomes {"a", "b", Nothing}.
        ipaddarr(UBound(ipaddarr)) = clientipadd
        ReDim Preserve ipaddarr(UBound(ipaddarr) + 1)
    End Sub

    Private Sub update_dhcp_tbl(ByVal queryrec As String)
        Dim com As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim dev_num As Integer
        Dim recarr() As String
        Dim ipaddval As String

        com = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        rdr = com.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            dev_num = rdr(0)
        End If
        rdr.Close()

        ' Dispatch is by token count and leading words. One-token lines are ignored, and "service
        ' dhcp" and "lease" apply at any length. "ip dhcp pool" needs at least four tokens and
        ' "network" at least three. domain-name, dns-server and default-router apply only when the
        ' line has exactly two tokens.
        recarr = Split(queryrec, " ")
        If UBound(recarr) > 0 Then
            '' For configuring DHCP server
            If recarr(0) = "service" And recarr(1) = "dhcp" Then


                ' Only the type flag changes; no value from the line is used.
                com = New OleDbCommand("update dhcp_info_tbl set dhcp_type= 'server' where ref=" & dev_num & " and next_hop_dev<>'UA'", con)
                com.ExecuteNonQuery()

            Else
                '' For giving lease time
                If recarr(0) = "lease" Then
                    com = New OleDbCommand("update dhcp_info_tbl set lease=? where ref=" & dev_num & " and next_hop_dev<>'UA'", con)
                    ' The lease is stored as the text token, with no numeric conversion.
                    com.Parameters.AddWithValue("?", recarr(1))
                    com.ExecuteNonQuery()

                Else
                    If UBound(recarr) > 1 Then
                        'command for entering the pool 

                        If UBound(recarr) > 2 AndAlso recarr(0) = "ip" And recarr(1) = "dhcp" And recarr(2) = "pool" Then
                            com = New OleDbCommand("update dhcp_info_tbl set pool_name=? where ref=" & dev_num & " and next_hop_dev<>'UA'", con)
                            com.Parameters.AddWithValue("?", recarr(3))
                            com.ExecuteNonQuery()


                        Else
                            'command for able to entering the IP address range.

                            If recarr(0) = "network" Then
                                com = New OleDbCommand("update dhcp_info_tbl set ip_add_range=?, mask_add=? where ref=" & dev_num & " and next_hop_dev<>'UA'", con)
                                com.Parameters.AddWithValue("?", recarr(1))
                                com.Parameters.AddWithValue("?", recarr(2))
                                com.ExecuteNonQuery()

                            End If
                        End If
                    Else
                        'to enter the domain name

                        If recarr(0) = "domain-name" Then
                            com = New OleDbCommand("update dhcp_info_tbl set domain_name=? where ref=" & dev_num & " and next_hop_dev<>'UA'", con)
                            com.Parameters.AddWithValue("?", recarr(1))
                            com.ExecuteNonQuery()

                        Else
                            'to enter the Dns Server address

                            If recarr(0) = "dns-server" Then
                                ipaddval = recarr(1)
                                ' A repeated address aborts the command: response carries the
                                ' message, the table is left unchanged and nothing is added to
                                ' ipaddarr.
                                If checkiprepeatfun_fordhcp(ipaddval) = True Then
                                    response = "DNS-Server address is already assigned to some other device or interface,choose another address"
                                    Exit Sub
                                End If
                                com = New OleDbCommand("update dhcp_info_tbl set dns_serv_addr=? where ref=" & dev_num & " and next_hop_dev<>'UA'", con)
                                com.Parameters.AddWithValue("?", recarr(1))
                                com.ExecuteNonQuery()

                                ' Recorded in ipaddarr so later repeat checks see it, keeping the
                                ' spare last slot.
                                ipaddarr(UBound(ipaddarr)) = recarr(1)
                                ReDim Preserve ipaddarr(UBound(ipaddarr) + 1)


                            Else
                                'command for entering the Default Gateway address
                                If recarr(0) = "default-router" Then
                                    ' Same check, update and record sequence as for dns-server,
                                    ' applied to default_gate_addr.
                                    ipaddval = recarr(1)
                                    If checkiprepeatfun_fordhcp(ipaddval) = True Then
                                        response = "Default-router address is already assigned to some other device or interface,choose another address"
                                        Exit Sub
                                    End If
                                    com = New OleDbCommand("update dhcp_info_tbl set default_gate_addr=? where ref=" & dev_num & " and next_hop_dev<>'UA'", con)
                                    com.Parameters.AddWithValue("?", recarr(1))
                                    com.ExecuteNonQuery()

                                    ipaddarr(UBound(ipaddarr)) = recarr(1)
                                    ReDim Preserve ipaddarr(UBound(ipaddarr) + 1)


                                End If

                            End If

                        End If
                    End If

                End If
            End If

        End If

    End Sub


    ''' <summary>
    ''' Returns True only when ipadd is already in ipaddarr and check_iprepeat, called with the
    ''' current device and interface, also returns True for it. Every other path returns False.
    ''' </summary>
    Private Function checkiprepeatfun_fordhcp(ByVal ipadd As String) As Boolean
        Dim ipexfl As Boolean
        Dim repeatipaddress As String
        Dim com As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim devno As Integer
        Dim devname As String
        ipexfl = False
        repeatipaddress = ""
        For devno = 0 To UBound(ipaddarr)
            If ipadd = ipaddarr(devno) Then
                repeatipaddress = ipaddarr(devno)
                ipexfl = True
                Exit For
            End If
        Next
        If ipexfl = True Then
            ' When check_iprepeat returns False, the scan below compares columns 3 and 4 of each
            ' dhcp_info_tbl row with the address and resolves column 12 to a device name. The flag
            ' is cleared to False after the scan in either case, so only check_iprepeat decides
            ' the result.
            If check_iprepeat(repeatipaddress, deviceused, interface_type) = False Then
                com = New OleDbCommand("select * from dhcp_info_tbl ", con)
                rdr = com.ExecuteReader
                While rdr.Read
                    devname = fetchdevnamefor_devid(rdr(12)) ' 12 for ref in dhcp_info_tbl 
                    If rdr(3) = repeatipaddress Or rdr(4) = repeatipaddress Then ' 3 for  ip_add_range and 4 for dns_serv_addr
                        If devname <> deviceused Then
                            ipexfl = False
                            Exit While
                        End If
                    End If
                End While
                rdr.Close()
                ipexfl = False
            Else
                ipexfl = True
            End If

        End If
        Return ipexfl

    End Function

    ''' <summary>
    ''' Plain membership test: True if ipadd equals any element of ipaddarr, including the spare
    ''' last slot, without consulting the database.
    ''' </summary>
    Private Function checkiprepeatfun_fordhcp1(ByVal ipadd As String) As Boolean
        Dim ipexfl As Boolean
        Dim devno As Integer
        ipexfl = False
        For devno = 0 To UBound(ipaddarr)
            If ipadd = ipaddarr(devno) Then
                ipexfl = True
                Exit For
            End If
        Next

        Return ipexfl

    End Function
#End Region
#Region "ipv6"
    ''' <summary>
    ''' Handles one IPv6 EIGRP line for the current device. "&lt;x&gt; eigrp N" registers
    ''' interface_type under process N and marks its protocol 'e' in IPV_info. "router-id R" sets
    ''' the router id, "no shutdown" sets shut_down to 1, and "&lt;x&gt; router eigrp N" renumbers
    ''' the process.
    ''' </summary>
    Private Sub update_ipv6_eigrpinfo(ByVal queryrec As String)
        Dim com As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim dev_num, eigrp_no As Integer
        Dim recarr() As String
        com = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        rdr = com.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            dev_num = rdr(0)
        End If
        rdr.Close()

        recarr = Split(queryrec, " ")
        If UBound(recarr) > 0 Then

            If recarr(1) = "eigrp" AndAlso UBound(recarr) > 1 Then
                ' The token is implicitly converted to Integer, so a non-numeric process number
                ' raises a conversion error before any update; the number is then concatenated
                ' into the SQL text.
                eigrp_no = recarr(2)
                com = New OleDbCommand("update IPV_info set nw_protocol ='e' where ref=" & dev_num & " and int_name=?", con)
                com.Parameters.AddWithValue("?", If(interface_type, ""))
                com.ExecuteNonQuery()
                ' The result of this existence check decides between updating the interface's row
                ' and inserting one, so this path never adds a second row for the same interface.
                com = New OleDbCommand("select eigrp_num from IPV6_eigrp_info where int_name=? and ref=" & dev_num, con)
                com.Parameters.AddWithValue("?", If(interface_type, ""))
                rdr = com.ExecuteReader
                If rdr.HasRows Then

                    com = New OleDbCommand("update IPV6_eigrp_info set eigrp_num=" & eigrp_no & " where int_name=? and ref=" & dev_num, con)
                    com.Parameters.AddWithValue("?", If(interface_type, ""))
                    com.ExecuteNonQuery()
                Else
                    com = New OleDbCommand("insert into IPV6_eigrp_info(int_name,eigrp_num,ref) values(?," & eigrp_no & "," & dev_num & ")", con)
                    com.Parameters.AddWithValue("?", If(interface_type, ""))
                    com.ExecuteNonQuery()

                End If
                rdr.Close()
            Else
                'if entering router id

                If recarr(0) = "router-id" Then
                    ' Applies to every EIGRP row of the device, not just the current interface.
                    com = New OleDbCommand("update IPV6_eigrp_info set router_id =? where ref=" & dev_num, con)
                    com.Parameters.AddWithValue("?", recarr(1))
                    com.ExecuteNonQuery()
                    ' The router id is also copied into the first IPV6_OSPF_Info row whose
                    ' int_name is not "UA", found without filtering by device. The reader is
                    ' closed before that update runs on the same connection.
                    com = New OleDbCommand("select int_name,ref from IPV6_OSPF_Info where int_name<>'UA'", con)
                    rdr = com.ExecuteReader
                    If rdr.HasRows Then
                        rdr.Read()
                        Dim ospfint As Object = rdr(0)
                        Dim ospfref As Object = rdr(1)
                        rdr.Close()
                        com = New OleDbCommand("update IPV6_OSPF_Info set router_id=? where int_name=? and ref=?", con)
                        com.Parameters.AddWithValue("?", recarr(1))
                        com.Parameters.AddWithValue("?", ospfint)
                        com.Parameters.AddWithValue("?", ospfref)
                        com.ExecuteNonQuery()

                    End If
                    rdr.Close()

                Else
                    If recarr(0) = "no" And recarr(1) = "shutdown" Then
                        ' The flag is set on all EIGRP rows of the device.
                        com = New OleDbCommand("update IPV6_eigrp_info set shut_down =1 where ref=" & dev_num, con)
                        com.ExecuteNonQuery()
                    Else
                        If UBound(recarr) > 2 Then
                            ' For example, "ipv6 router eigrp 10" sets eigrp_num to 10 on all
                            ' EIGRP rows of the device.
                            If recarr(1) = "router" And recarr(2) = "eigrp" Then
                                eigrp_no = recarr(3)
                                com = New OleDbCommand("update IPV6_eigrp_info set eigrp_num=" & eigrp_no & " where ref=" & dev_num, con)
                                com.ExecuteNonQuery()
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles IPv6 RIP router lines for the current device, "maximum-paths N" or "timers U T H G".
    ''' Updates are limited to rows carrying the rip_name read first.
    ''' </summary>
    Private Sub update_ipv6_riprouterinfo(ByVal queryrec As String)
        Dim com As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim dev_num, maxpath, updatetimer, timeouts, holddown, garbagec As Integer
        Dim recarr() As String
        Dim rip_name As String = ""
        com = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        rdr = com.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            dev_num = rdr(0)
        End If
        rdr.Close()
        ' for selecting the rip protocol area 
        com = New OleDbCommand("select rip_name from IPV6_riprouter_info where ref=" & dev_num, con)
        rdr = com.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            rip_name = rdr(0)
        End If
        rdr.Close()
        recarr = Split(queryrec, " ")
        If UBound(recarr) > 0 Then
            If recarr(0) = "maximum-paths" Then
                ' Converted to Integer before being concatenated into the SQL text.
                maxpath = recarr(1)
                com = New OleDbCommand("update IPV6_riprouter_info set maximum_path=" & maxpath & " where ref=" & dev_num & " and rip_name=?", con)
                com.Parameters.AddWithValue("?", If(rip_name, ""))
                com.ExecuteNonQuery()
            Else
                'if entering the timers
                If recarr(0) = "timers" Then
                    ' Four values in fixed order: update, timeout, hold-down and garbage
                    ' collection. For example, "timers 30 180 180 240" stores 30, 180, 180 and
                    ' 240, each converted to Integer first.
                    updatetimer = recarr(1)
                    timeouts = recarr(2)
                    holddown = recarr(3)
                    garbagec = recarr(4)
                    com = New OleDbCommand("update IPV6_riprouter_info set update_timer=" & updatetimer & ", time_outs=" & timeouts & ",hold_down=" & holddown & ",garbage_collection=" & garbagec & " where ref=" & dev_num & " and rip_name=?", con)
                    com.Parameters.AddWithValue("?", If(rip_name, ""))
                    com.ExecuteNonQuery()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles IPv6 OSPF lines for the current device. "&lt;x&gt; ospf P area A" attaches
    ''' interface_type to process P and area A, and "&lt;x&gt; router ospf P" renumbers the process.
    ''' </summary>
    Private Sub update_ipv6_ospfinfo(ByVal queryrec As String)
        Dim com As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim dev_num, pro_id, area_id As Integer
        Dim recarr() As String

        com = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        rdr = com.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            dev_num = rdr(0)
        End If
        rdr.Close()

        recarr = Split(queryrec, " ")
        If UBound(recarr) > 0 Then
            '' For selecting area number
            If recarr(1) = "ospf" AndAlso UBound(recarr) > 3 Then
                pro_id = recarr(2)
                area_id = recarr(4)
                com = New OleDbCommand("update IPV_info set nw_protocol ='o' where ref=" & dev_num & " and int_name=?", con)
                com.Parameters.AddWithValue("?", If(interface_type, ""))
                com.ExecuteNonQuery()
                ' Each matching line inserts a new row, with no check for an existing row for the
                ' interface.
                com = New OleDbCommand("insert into IPV6_OSPF_Info(int_name,int_area_num,proc_id,ref) values(?," & area_id & "," & pro_id & "," & dev_num & ")", con)
                com.Parameters.AddWithValue("?", If(interface_type, ""))
                com.ExecuteNonQuery()
            Else

                'if entering the process id
                If recarr(1) = "router" AndAlso recarr(2) = "ospf" Then

                    pro_id = recarr(3)
                    ' The process id is replaced on every OSPF row of the device.
                    com = New OleDbCommand("update IPV6_OSPF_Info set proc_id=" & pro_id & " where ref=" & dev_num, con)
                    com.ExecuteNonQuery()
                End If
            End If
        End If
    End Sub
#End Region

End Module
