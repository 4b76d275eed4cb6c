' Works out, from the device, interface, routing, NAT and access-list tables reached through the
' shared OleDb connection con, which interfaces a path search may continue through.
' fetch_srcinterfacesdet counts the usable interfaces of the current source device and calls
' check_routing when a protocol filter applies. get_natmapped_ip collects outside interfaces of a
' NAT device for the device in deviceused. It first tries static mappings through
' fetch_interface_iponnatdev. Only if none are found does it use the dynamic pool path:
' mv_nxt_cnd, then in_local_check, then a walk over an address range. Every function reads module
' state (con, the table-name variables, deviceused, src_dev, ip_prev and others), so con must be
' open and that state set before any call.
Imports System.Data.OleDb
Partial Module Modcon

    ''' <summary>
    ''' Counts the interfaces of src_dev that are still open for the next hop. The result starts at
    ''' zero and each qualifying row adds one, so a device with no qualifying rows yields 0.
    ''' </summary>
    Private Function fetch_srcinterfacesdet(ByVal protocol As String) As Integer
        Dim open_prot_ip As Boolean
        Dim selct_rprot As String
        ' Every interface of every device is read, and all filtering happens in the loop. Column 0
        ' is the device name, 1 the interface IP and 5 the interface status.
        selct_rprot = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]"
        Dim cmd As New OleDbCommand(selct_rprot, con)
        Dim reader_sel As OleDbDataReader
        reader_sel = cmd.ExecuteReader()
        Dim dev_intfce As String
        Dim is_protovariable As Boolean
        Dim jio As Integer
        While reader_sel.Read()
            ' An empty ip_prev means no hop has been taken yet, so the protocol filter in the
            ' first branch is skipped.
            If ip_prev <> "" Then
                is_protovariable = False
                dev_intfce = reader_sel.Item(1)
                ' is_protovariable stays False unless protocol equals a non-empty src_prot and the
                ' routing table lists that protocol for the IP. When ip_prev is set and the
                ' protocols differ, no row is counted.
                If protocol = src_prot And src_prot <> "" Then
                    is_protovariable = check_routing(protocol, dev_intfce)
                End If
                ' A row qualifies only if it belongs to src_dev, has a real address (not "UA" or
                ' empty), is neither the current nor the previous IP, and is up. For example, with
                ' interfaces "UA", ip_current and one active unused address, only the last is
                ' counted.
                If reader_sel.Item(0) = src_dev And (reader_sel.Item(1) <> "UA" And reader_sel.Item(1) <> "") And reader_sel.Item(1) <> ip_current And reader_sel.Item(1) <> ip_prev And reader_sel.Item(5) = True And is_protovariable = True Then
                    open_prot_ip = False
                    ' Addresses already in all_paths are excluded, but only while the search is
                    ' still on its starting device (start_dev = src_dev).
                    For jio = 0 To UBound(all_paths)
                        If reader_sel.Item(1) = all_paths(jio) And start_dev = src_dev Then
                            open_prot_ip = True
                            Exit For
                        End If

                    Next jio
                    If open_prot_ip = False Then
                        fetch_srcinterfacesdet = fetch_srcinterfacesdet + 1
                    End If
                End If
            Else
                ' This is the same test as above without the protocol condition, used when no
                ' previous IP exists.
                If reader_sel.Item(0) = src_dev And (reader_sel.Item(1) <> "UA" And reader_sel.Item(1) <> "") And reader_sel.Item(1) <> ip_current And reader_sel.Item(1) <> ip_prev And reader_sel.Item(5) = True Then
                    open_prot_ip = False
                    For jio = 0 To UBound(all_paths)
                        If reader_sel.Item(1) = all_paths(jio) And start_dev = src_dev Then
                            open_prot_ip = True
                            Exit For
                        End If

                    Next jio
                    If open_prot_ip = False Then
                        fetch_srcinterfacesdet = fetch_srcinterfacesdet + 1
                    End If
                End If
            End If
        End While
        reader_sel.Close()
    End Function
    ''' <summary>
    ''' Returns True only when the first rout_tabl row for ipadd has nw_protocol equal to prot, and
    ''' False otherwise, including when ipadd has no row.
    ''' </summary>
    Public Function check_routing(ByVal prot As String, ByVal ipadd As String) As Boolean
        Dim selsql As String
        selsql = "SELECT nw_protocol from " & rout_tabl & " where ip = ? "
        Dim selcmd As OleDbCommand
        selcmd = New OleDbCommand(selsql, con)
        selcmd.Parameters.AddWithValue("?", ipadd)
        Dim selreader As OleDbDataReader
        selreader = selcmd.ExecuteReader()
        ' AndAlso keeps Item(0) from being read when no row exists. Only the first matching row is
        ' consulted, and leaving the result unassigned returns False.
        If selreader.Read() AndAlso selreader.Item(0) = prot Then
            check_routing = True
        End If
        selreader.Close()

    End Function

    ''' <summary>
    ''' Returns the interfaces of nat_device that the device in deviceused can leave through. Found
    ''' IPs fill the array from index 0, and after each one a new empty last slot is added. UBound
    ''' therefore equals the number of entries added here.
    ''' </summary>
    Private Function get_natmapped_ip(ByVal nat_device As String) As String()
        Dim direct_flag As Boolean
        direct_flag = False
        Dim tempdev As String
        ' The array starts with one slot. If it still has exactly one slot after the static
        ' lookup, the dynamic pool search below runs.
        Dim have_device(0) As String
        have_device = fetch_interface_iponnatdev(nat_device, have_device)
        If UBound(have_device) = 0 Then
            Dim start_ip As String
            Dim dest_end_ip As String
            Dim devip2 As String
            Dim rec_ip As String
            Dim dev_traversed As Boolean
            Dim iprev2 As String
            Dim selreader As OleDbDataReader
            Dim selreader2 As OleDbDataReader
            Dim contact_mip As String
            Dim cmd As OleDbCommand

            Dim device_intf_declared As String()
            Dim compme As String()
            Dim ifdeclared_or_not As String
            Dim devices_intf As String()
            Dim recd_ip_4part() As String
            Dim add1() As String
            Dim add1_mip() As String
            Dim natip_part() As String
            Dim j, k, m, n, p As Integer
            Dim start_mp, startip_bw_mp, recd_ip_4, natip_bw_mp As String
            Dim dev_natip As String
            Dim routerdevid As Integer
            ' This is the dev_no of nat_device, or 0 if the name is not in the device table;
            ' in_local_check uses it to select pool and access-list rows.
            routerdevid = functoret_devidfrom_routerdevtable(nat_device)
            cmd = New OleDbCommand("SELECT [" & riptbl & "].[ip]  FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> 'UA' ", con)
            cmd.Parameters.AddWithValue("?", deviceused)
            selreader = cmd.ExecuteReader()
            While selreader.Read()
                tempdev = selreader.Item(0)
                ' An interface is considered only if it connects, through eth_iplist, to an
                ' interface of nat_device marked as NAT inside.
                If mv_nxt_cnd(tempdev, nat_device) = True Then
                    ifdeclared_or_not = in_local_check(routerdevid, tempdev)

                    ' The fields come back in the order produced by in_local_check: pool start
                    ' address, range end address, protocol text, match flag and pool mask. The
                    ' flag was written as "True" or "False", which CBool reads back.
                    devices_intf = Split(ifdeclared_or_not, "#")
                    start_ip = devices_intf(0)
                    contact_mip = devices_intf(1)
                    dest_end_ip = devices_intf(2)
                    direct_flag = CBool(devices_intf(3))
                    dev_natip = devices_intf(4)


                    If direct_flag = True Then
                        ' These are the NAT outside interfaces of nat_device with their mask and
                        ' routing protocol. Each one is tested against the pool range.
                        cmd = New OleDbCommand("SELECT [" & riptbl & "].[ip],[" & riptbl & "].[mask],[" & riptbl & "].[nw_protocol] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> 'UA' and [" & riptbl & "].[nat_outside_int] = yes", con)
                        cmd.Parameters.AddWithValue("?", nat_device)
                        selreader2 = cmd.ExecuteReader()
                        While selreader2.Read
                            devip2 = selreader2.Item(0)
                            iprev2 = selreader2.Item(1)
                            device_intf_declared = Split(devip2, ".")
                            recd_ip_4part = Split(iprev2, ".")
                            startip_bw_mp = CStr(device_intf_declared(0) And recd_ip_4part(0))
                            For j = 1 To 3
                                startip_bw_mp = startip_bw_mp & "." & (device_intf_declared(j) And recd_ip_4part(j))
                            Next j
                            start_mp = start_ip
                            add1 = Split(contact_mip, ".")
                            recd_ip_4 = add1(0).PadLeft(3, "0"c)
                            For k = 1 To 3
                                recd_ip_4 = recd_ip_4 & add1(k).PadLeft(3, "0"c)
                            Next k

                            ' Starting with True makes the first pass test start_ip itself before
                            ' any increment.
                            dev_traversed = True

                            Do
                                If dev_traversed = False Then
                                    add1_mip = Split(start_mp, ".")
                                    If CDbl(add1_mip(3)) + 1 > 255 Then
                                        add1_mip(3) = "0"
                                        If CDbl(add1_mip(2)) + 1 > 255 Then
                                            add1_mip(2) = "0"
                                            If CDbl(add1_mip(1)) + 1 > 255 Then
                                                add1_mip(1) = "0"
                                                add1_mip(0) = CDbl(add1_mip(0)) + 1
                                            Else
                                                add1_mip(1) = CDbl(add1_mip(1)) + 1
                                            End If
                                        Else
                                            add1_mip(2) = CDbl(add1_mip(2)) + 1
                                        End If
                                    Else
                                        add1_mip(3) = CDbl(add1_mip(3)) + 1
                                    End If
                                    rec_ip = add1_mip(0).PadLeft(3, "0"c)
                                    For m = 1 To 3
                                        rec_ip = rec_ip & add1_mip(m).PadLeft(3, "0"c)
                                    Next m
                                    ' The walk stops once the candidate passes the end address, so
                                    ' both ends of the range are tested.
                                    If rec_ip > recd_ip_4 Then
                                        Exit Do
                                    Else
                                        start_mp = add1_mip(0)
                                        For n = 1 To 3
                                            start_mp = start_mp & "." & add1_mip(n)
                                        Next n

                                    End If
                                End If
                                dev_traversed = False
                                compme = Split(start_mp, ".")
                                natip_part = Split(dev_natip, ".")

                                ' The candidate pool address is masked with the pool mask, octet
                                ' by octet, in the same way as the interface address above.
                                natip_bw_mp = compme(0) And natip_part(0)
                                For p = 1 To 3

                                    natip_bw_mp = natip_bw_mp & "." & (compme(p) And natip_part(p))
                                Next
                                ' A match means the pool address lies in the outside interface's
                                ' network. The interface is recorded and the walk for this
                                ' interface ends.
                                If StrComp(startip_bw_mp, natip_bw_mp, CompareMethod.Text) = 0 Then
                                    ' Writing to the last slot and then growing the array keeps an
                                    ' empty slot at the end for the next entry.
                                    have_device(UBound(have_device)) = devip2

                                    ReDim Preserve have_device(UBound(have_device) + 1)
                                    Exit Do
                                Else
                                    ' This branch records the interface once and leaves the
                                    ' loop, since its condition does not depend on the address.
                                    If selreader2(2) = dest_end_ip And dest_end_ip <> "d" Then
                                        have_device(UBound(have_device)) = devip2
                                        ReDim Preserve have_device(UBound(have_device) + 1)
                                        Exit Do
                                    End If
                                End If


                            Loop
                        End While
                        selreader2.Close()
                    End If

                End If

            End While
            selreader.Close()
            ' Both branches return the same array. The static results are kept unchanged when the
            ' dynamic search is skipped.
            Return have_device
        Else
            Return have_device
        End If

    End Function
    ''' <summary>
    ''' Looks through the NAT pools of device dev_id for a permit access-list entry that matches
    ''' inside_local. It returns the pool fields joined by "#" with a match flag.
    ''' </summary>
    Private Function in_local_check(ByVal dev_id As Integer, ByVal inside_local As String) As String
        ' If starting intfc has entry in natpool table then only it can flow out
        ' otherwise packet will drop.
        Dim firstoct, secoct, thirdoct, fourthoct As Boolean
        Dim tabl_acc_det As String()
        Dim tabl_ip As String
        Dim tabl_wilcrd_mksk As String
        Dim str_nat_acc_no As Integer
        Dim selcmd, selcmd1 As OleDbCommand
        Dim selrd1, selrd2 As OleDbDataReader
        Dim direct_flag As Boolean
        Dim loc_check As Boolean
        ' With no pool rows, the defaults are returned: "'" for the start address, empty strings
        ' for the other fields and False.
        Dim global_start As String = "'"
        Dim mask_insloc As String
        Dim rproto_beg_inglob As String
        mask_insloc = ""
        rproto_beg_inglob = ""
        Dim rdev_incgt As String = ""
        direct_flag = False
        Dim ipdetss() As String
        ipdetss = Split(inside_local, ".")
        Dim k As Integer
        selcmd = New OleDbCommand("SELECT * FROM nat_pool where dev_ref = " & dev_id & " and beg_in_global <> 'UA' ", con)
        selrd1 = selcmd.ExecuteReader
        While selrd1.Read
            ' These are the pool columns by position: 4 is the access-list number, 1 the start
            ' address, 2 the value returned as the second field, 5 the value returned as the third
            ' and 3 the pool mask.
            str_nat_acc_no = selrd1.Item(4)
            global_start = selrd1.Item(1)
            mask_insloc = selrd1.Item(5)
            rproto_beg_inglob = selrd1.Item(2)
            rdev_incgt = selrd1.Item(3)
            ' Only permit entries (deny = 0) of this pool's access list whose address equals
            ' inside_local are read.
            selcmd1 = New OleDbCommand("SELECT ip,wildcard_mask FROM access_list where ref_devce = " & dev_id & " and deny = 0 and accesslist_num = " & str_nat_acc_no & " and ip = ? ", con)
            selcmd1.Parameters.AddWithValue("?", inside_local)
            selrd2 = selcmd1.ExecuteReader
            While selrd2.Read
                tabl_ip = selrd2.Item(0)
                tabl_wilcrd_mksk = selrd2.Item(1)
                tabl_acc_det = Split(tabl_ip, ".")
                Dim incomg_pk_det() As String
                incomg_pk_det = Split(tabl_wilcrd_mksk, ".")
                If CDbl(incomg_pk_det(0)) = 0 Then
                    firstoct = True
                End If
                If CDbl(incomg_pk_det(1)) = 0 Then
                    secoct = True
                End If
                If CDbl(incomg_pk_det(2)) = 0 Then
                    thirdoct = True
                End If
                If CDbl(incomg_pk_det(3)) = 0 Then
                    fourthoct = True
                End If
                loc_check = True

                For k = 0 To 3

                    If firstoct = True Then
                        If ipdetss(0) <> tabl_acc_det(0) Then
                            loc_check = False
                        End If
                    End If
                    If secoct = True Then
                        If ipdetss(1) <> tabl_acc_det(1) Then
                            loc_check = False
                        End If
                    End If
                    If thirdoct = True Then
                        If ipdetss(2) <> tabl_acc_det(2) Then
                            loc_check = False
                        End If
                    End If
                    If fourthoct = True Then
                        If ipdetss(3) <> tabl_acc_det(3) Then
                            loc_check = False
                        End If
                    End If
                Next k
                ' The first match ends both loops, so the returned pool fields belong to the
                ' matching pool. Without a match, they come from the last pool row read.
                If loc_check = True Then
                    direct_flag = True
                    Exit While
                End If


            End While
            selrd2.Close()
            If direct_flag = True Then
                Exit While
            End If
        End While
        selrd1.Close()
        ' Concatenating direct_flag writes it as "True" or "False". The caller splits on "#", so
        ' field values must not contain "#".
        Return (global_start & "#" & rproto_beg_inglob & "#" & mask_insloc & "#" & direct_flag & "#" & rdev_incgt)
    End Function
    ''' <summary>
    ''' Returns True as soon as one eth_iplist row for inside_local names an address that is a
    ''' NAT-inside interface of nat_device. With no such row, it returns False.
    ''' </summary>
    Private Function mv_nxt_cnd(ByVal inside_local As String, ByVal nat_device As String) As Boolean
        Dim selcmd As OleDbCommand
        Dim selreader, selreader2 As OleDbDataReader
        Dim reader2devip As String
        Dim mvnxt_cnd_satsfy As Boolean
        mvnxt_cnd_satsfy = False
        selcmd = New OleDbCommand("SELECT * FROM eth_iplist where eth_iplist.sub_ip = ? ", con)
        selcmd.Parameters.AddWithValue("?", inside_local)
        selreader = selcmd.ExecuteReader()
        mvnxt_cnd_satsfy = False
        While selreader.Read
            ' Column 0 of the eth_iplist row is used as the interface IP to look up on nat_device.
            reader2devip = selreader.Item(0)
            selcmd = New OleDbCommand("SELECT [" & riptbl & "].[ip]  FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] = ? and [" & riptbl & "].[nat_inside_int] =yes ", con)
            selcmd.Parameters.AddWithValue("?", nat_device)
            selcmd.Parameters.AddWithValue("?", reader2devip)
            selreader2 = selcmd.ExecuteReader()
            If selreader2.HasRows = True Then
                selreader2.Read()
                mvnxt_cnd_satsfy = True
                selreader2.Close()
                Exit While
            End If
            selreader2.Close()
        End While
        selreader.Close()
        Return mvnxt_cnd_satsfy
    End Function
    ''' <summary>
    ''' Returns the dev_no of the first device row with this name. If there is no row, the
    ''' function's default result of 0 is returned.
    ''' </summary>
    Private Function functoret_devidfrom_routerdevtable(ByVal nat_device As String) As Integer
        Dim devno_cmd As OleDbCommand
        Dim devno_reader As OleDbDataReader
        devno_cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        devno_cmd.Parameters.AddWithValue("?", nat_device)
        devno_reader = devno_cmd.ExecuteReader()
        If devno_reader.HasRows = True Then
            devno_reader.Read()
            functoret_devidfrom_routerdevtable = devno_reader.Item(0)
        End If
        devno_reader.Close()
    End Function
    ''' <summary>
    ''' Static NAT lookup. For each interface IP of deviceused that has an inside-local entry on
    ''' nat_device, the entry's inside global address and protocol are passed on with the result
    ''' array. The array is replaced by whatever master_ipcheckfor_natdevice returns.
    ''' </summary>
    Private Function fetch_interface_iponnatdev(ByVal nat_device As String, ByVal source_dev_int1 As String()) As String()
        Dim selcmd2, selcmd3, selcmd4 As OleDbCommand
        Dim selreader3, selreader4, selreader5 As OleDbDataReader
        Dim in_gl_rprot_trvrse, inside_global_nat_trvrse As String
        Dim desdevip As String
        ' Unlike the dynamic path, this query does not exclude "UA" addresses.
        selcmd2 = New OleDbCommand("SELECT [" & riptbl & "].[ip]  FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
        selcmd2.Parameters.AddWithValue("?", deviceused)
        selreader3 = selcmd2.ExecuteReader()
        While selreader3.Read()
            Dim source_dev_ip As String
            source_dev_ip = selreader3.Item(0)
            selcmd3 = New OleDbCommand("SELECT [" & tbl_nat_inout & "].[inside_global],[" & tbl_nat_inout & "].[in_gl_rprot] FROM " & tbl_nat_dev & " INNER JOIN " & tbl_nat_inout & " ON [" & tbl_nat_dev & "].[dev_no]=[" & tbl_nat_inout & "].[ref] where [" & tbl_nat_dev & "].[dev_name] = ? and [" & tbl_nat_inout & "].[inside_local] = ?  ", con)
            selcmd3.Parameters.AddWithValue("?", nat_device)
            selcmd3.Parameters.AddWithValue("?", source_dev_ip)
            selreader4 = selcmd3.ExecuteReader()
            ' Only the first mapping row for the address is used.
            If selreader4.HasRows = True Then
                selreader4.Read()
                inside_global_nat_trvrse = selreader4.Item(0)
                in_gl_rprot_trvrse = selreader4.Item(1)
                selcmd4 = New OleDbCommand("SELECT * FROM eth_iplist where eth_iplist.sub_ip = ? ", con)
                selcmd4.Parameters.AddWithValue("?", source_dev_ip)
                selreader5 = selcmd4.ExecuteReader()
                While selreader5.Read()
                    desdevip = selreader5.Item(0)
                    ' Only the first eth_iplist row for the address is passed on. Exit While skips
                    ' any others.
                    source_dev_int1 = master_ipcheckfor_natdevice(desdevip, nat_device, inside_global_nat_trvrse, in_gl_rprot_trvrse, source_dev_int1)
                    Exit While
                End While
                selreader5.Close()
            End If
            selreader4.Close()
        End While
        selreader3.Close()
        Return source_dev_int1
    End Function
End Module
