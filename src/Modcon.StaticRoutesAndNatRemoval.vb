' Turns router-style command strings, split on spaces, into OleDb changes to a device's stored
' configuration. The changes cover IPv6 addresses and RIP names, clearing an IPv4 address,
' deleting numbered access lists, adding static routes, and adding or removing NAT pools and
' mappings. Every procedure first resolves a device name (usually the module-level deviceused) to
' the first column of its device-table row. That number is then used as the ref filter for all
' later statements on the shared connection con. Address changes and removals are copied onto the
' interface named in the next-hop columns, so both ends stay consistent. Errors go back only
' through the module-level response string.
Imports System
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Drawing.Printing

Partial Module Modcon
    '' Receiving the variable from Command Form
    '' Sending these to command Form
    Private Sub update_ipv6_ripinfo(ByVal queryrec As String)
        ''PRIVATE SUB IPV6 RIP Update procedure  
        Dim ipcmd As OleDbCommand
        ' Resolves the current device, then branches on the second word of the command. An
        ' interface-level rip command stores the RIP name against interface_type. A router rip
        ' command records a router-level RIP name.
        Dim devref As Integer
        Dim resread As OleDbDataReader
        Dim cmds() As String
        Dim ripname As String
        ''getting dev ref for given device
        ipcmd = New OleDbCommand("SELECT * from " & rdevtble & " where " & "dev_name = ? ", con)
        ipcmd.Parameters.AddWithValue("?", "" & deviceused)
        resread = ipcmd.ExecuteReader
        ' The first column of the matching device row is the reference key for every later query.
        ' If no row matches, devref stays 0 and later statements touch rows with ref 0.
        If resread.HasRows Then
            resread.Read()
            devref = resread.Item(0)
        End If
        resread.Close()
        cmds = Split(queryrec, " ")
        If UBound(cmds) > 0 Then
            ' For a query such as "ipv6 rip RIPNG enable", cmds(1) is "rip" and RIPNG is cmds(2).
            ' The interface is marked 'r' in IPV_info before its name is stored.
            If cmds(1) = "rip" Then
                ''Inserting RIP on this interface for ipv6
                ipcmd = New OleDbCommand("update IPV_info set nw_protocol ='" & "r" & "'" & " where ref=" & devref & " and int_name=?", con)
                ipcmd.Parameters.AddWithValue("?", "" & interface_type)
                ipcmd.ExecuteNonQuery()
                ripname = cmds(2)
                ' Whether a row already exists decides between update and insert, so each
                ' interface keeps one RIP name row and repeating the command replaces the name.
                ipcmd = New OleDbCommand("select rip_name from IPV6_rip_info where ref=" & devref & " and int_name=?", con)
                ipcmd.Parameters.AddWithValue("?", "" & interface_type)
                resread = ipcmd.ExecuteReader
                If resread.HasRows Then
                    ipcmd = New OleDbCommand("update IPV6_rip_info set rip_name=? where int_name=? and ref=" & devref, con)
                    ipcmd.Parameters.AddWithValue("?", "" & ripname)
                    ipcmd.Parameters.AddWithValue("?", "" & interface_type)
                    ipcmd.ExecuteNonQuery()
                Else
                    ipcmd = New OleDbCommand("insert into IPV6_rip_info(int_name,rip_name,ref) values(?,?," & devref & ")", con)
                    ipcmd.Parameters.AddWithValue("?", "" & interface_type)
                    ipcmd.Parameters.AddWithValue("?", "" & ripname)
                    ipcmd.ExecuteNonQuery()
                End If
                resread.Close()
            ElseIf cmds(1) = "router" And cmds(2) = "rip" Then
                ' Reached for "ipv6 router rip RIPNG", where the name is the fourth word. And
                ' evaluates both operands, so when cmds(1) isn't "rip" the command needs at least
                ' three words. Each call inserts a new router row.
                ripname = cmds(3)
                ipcmd = New OleDbCommand("insert into IPV6_riprouter_info(rip_name,ref) values(?," & devref & ")", con)
                ipcmd.Parameters.AddWithValue("?", "" & ripname)
                ipcmd.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Assigns an IPv6 address to interface_type on the current device unless DHCP already gave it
    ''' one. A four-group prefix gets a generated interface id; an eight-group address is stored as
    ''' typed if no row holds it. The link-local step runs last unless the procedure exits early.
    ''' </summary>
    Private Sub ipv6addr_add(ByVal straddr As String)
        '' IPV6 Configuration Procedure to add the address to the device
        Dim ipcmd As OleDbCommand
        Dim cmds() As String
        Dim devref As Integer
        Dim resread As OleDbDataReader
        Dim devid As String = ""
        Dim tempaddr As String = ""
        Dim nexhop_name As String = ""
        Dim nexthop_int As String = ""
        Dim nexthop_add As String = ""
        Dim intindex As Integer = 0
        ''Populating for loopback interface
        If interface_type = "loopback" Then
            ' A bare "loopback" becomes "loopback" plus the module-level number, e.g. 0 gives
            ' loopback0. interface_type is changed in place, so every later query and caller sees
            ' the full name.
            interface_type = "loopback" & loopback_int_num
        End If
        ''Getting the device reference for a given device
        ipcmd = New OleDbCommand("SELECT * from " & rdevtble & " where " & "dev_name = ? ", con)
        ipcmd.Parameters.AddWithValue("?", "" & deviceused)
        resread = ipcmd.ExecuteReader
        If resread.HasRows Then
            resread.Read()
            devref = resread.Item(0)
        End If
        resread.Close()
        ''Checking if ip address is already assigned to the interface through dhcp 
        ipcmd = New OleDbCommand("select ip_add from dhcp_info_tbl where ref=" & devref & " and int_name=? and ip_add<>'UA'", con)
        ' A non-'UA' address on this interface means DHCP assigned it. The procedure then only
        ' sets response and stops, changing no table and skipping the link-local step.
        ipcmd.Parameters.AddWithValue("?", "" & interface_type)
        resread = ipcmd.ExecuteReader
        If resread.HasRows Then
            resread.Read()
            response = "Address is already assigned to this interface through DHCP server,first remove that address using no ip address dhcp command"
            resread.Close()
            Exit Sub
        Else
            resread.Close()
            ' The number of colon-separated groups decides the form. UBound 3 is a prefix and
            ' UBound 7 is a full address. Any other count leaves tempaddr empty, so no IPV_Info
            ' row changes and only the link-local step runs.
            cmds = Split(straddr, ":")
            ''Checking the condition if the string has the address with the full syntax given by the user
            If UBound(cmds) > 0 And UBound(cmds) = 3 Then
                ' With no full address anywhere in IPV_Info the index starts at 1. Otherwise it is
                ' one more than the table-wide maximum, e.g. max 9 gives 10. Neither query filters
                ' by ref, so the index is unique across all devices.
                ipcmd = New OleDbCommand("select count(int_index) from IPV_Info where ip_fulladd<>'UA'", con)
                resread = ipcmd.ExecuteReader
                resread.Read()
                intindex = resread.Item(0)
                If intindex <> 0 Then
                    ipcmd = New OleDbCommand("select max(int_index) from IPV_Info", con)
                    resread.Close()
                    resread = ipcmd.ExecuteReader
                    resread.Read()
                    intindex = resread.Item(0)
                    intindex = intindex + 1
                Else
                    intindex = intindex + 1
                End If
                ''Modifying the address to be stored in the table according to the syntax  
                straddr = straddr + ":0000:FEFF:FE00:" & intindex.ToString("X4")
                ' X4 gives four uppercase hex digits. Index 10 turns prefix 2001:DB8:1:1 into
                ' 2001:DB8:1:1:0000:FEFF:FE00:000A, with interface id 0000:FEFF:FE00:000A.
                tempaddr = "0000:FEFF:FE00:" & intindex.ToString("X4")
                resread.Close()
                ''Checking the syntax if the address is given by the user the same syntax as to be shown by the device
            ElseIf UBound(cmds) > 0 And UBound(cmds) = 7 Then
                ''No interface id is assigned for this address
                tempaddr = "UA"
                ' A full address gets interface id 'UA' and int_index 0. It is refused when any
                ' row, on any device, already holds the same text.
                ipcmd = New OleDbCommand("select ip_fulladd from IPV_Info where ip_fulladd=?", con)
                ipcmd.Parameters.AddWithValue("?", "" & straddr)
                resread = ipcmd.ExecuteReader
                If resread.HasRows Then
                    response = "This address is already assigned.Please choose another address"
                    resread.Close()
                    Exit Sub
                End If
                resread.Close()
            End If
            ''Adding the address to the IPV Table 
            If tempaddr <> "" Then
                ' prflen and strentaddr are module-level values that must be set before this call.
                ' prflen goes to subnet_mask and strentaddr to ip_entadd on the same interface
                ' row.
                ipcmd = New OleDbCommand("update IPV_Info set ip_fulladd=?, subnet_mask=?, interface_id=?, int_index=" & intindex & " where ref= " & devref & " and int_name = ?", con)
                ipcmd.Parameters.AddWithValue("?", "" & straddr)
                ipcmd.Parameters.AddWithValue("?", "" & prflen)
                ipcmd.Parameters.AddWithValue("?", "" & tempaddr)
                ipcmd.Parameters.AddWithValue("?", "" & interface_type)
                ipcmd.ExecuteNonQuery()
                ''Adding the entire address
                ipcmd = New OleDbCommand("update IPV_Info set ip_entadd =? where ref= " & devref & " and int_name = ?", con)
                ipcmd.Parameters.AddWithValue("?", "" & strentaddr)
                ipcmd.Parameters.AddWithValue("?", "" & interface_type)
                ipcmd.ExecuteNonQuery()
                '' Getting the next_hop_dev name 
                ipcmd = New OleDbCommand("SELECT next_hop_dev,next_hop_intname from IPV_Info  where int_name = ? and ref = " & devref & "   ", con)
                ' next_hop_dev and next_hop_intname name the linked device and interface. When
                ' both are set and not 'UA', this address and prflen are copied into that
                ' interface's next_hopip and next_hopmask.
                ipcmd.Parameters.AddWithValue("?", "" & interface_type)
                resread = ipcmd.ExecuteReader
                If resread.HasRows Then
                    resread.Read()
                    nexhop_name = resread.Item(0)
                    nexthop_int = resread.Item(1)
                End If
                resread.Close()
                ''Checking for the interface if it is UA
                If nexhop_name <> "" And nexhop_name <> "UA" Then
                    ipcmd = New OleDbCommand("SELECT * from " & rdevtble & " where " & "dev_name = ? ", con)
                    ipcmd.Parameters.AddWithValue("?", "" & nexhop_name)
                    resread = ipcmd.ExecuteReader
                    resread.Read()
                    ' From here devref holds the linked device's reference, not the current
                    ' device's.
                    devref = resread.Item(0)
                    If nexthop_int <> "" And nexthop_int <> "UA" Then
                        ipcmd = New OleDbCommand("update IPV_Info set next_hopip=?,next_hopmask=? where int_name =? and ref =" & devref, con)
                        ipcmd.Parameters.AddWithValue("?", "" & straddr)
                        ipcmd.Parameters.AddWithValue("?", "" & prflen)
                        ipcmd.Parameters.AddWithValue("?", "" & nexthop_int)
                        ipcmd.ExecuteNonQuery()
                    End If
                End If
                resread.Close()
            End If
            '''' adding to the linklocal address to the table
            updateipv6_linklocaladdr()
        End If
    End Sub
    ''' <summary>
    ''' Clears the address of interface int_type on rout_dev. It frees the address in ipaddarr,
    ''' resets the address and mask to 'UA' in four tables and clears the linked interface's
    ''' next-hop values. It also deletes eth_iplist rows that use the old address.
    ''' </summary>
    Private Sub rout_ipremove(ByVal rout_dev As String, ByVal int_type As String)
        '' Removing the appropriate ip address from the corresponding tables and string array
        Dim ipcommand As OleDbCommand
        Dim refdev As Integer
        Dim intread As OleDbDataReader
        Dim tempipadd As String = ""
        Dim nexthop_name As String = ""
        Dim nexthop_int As String = ""
        Dim i As Integer
        ''Getting the device reference for a given device
        ipcommand = New OleDbCommand("SELECT * from " & rdevtble & " where " & "dev_name = ? ", con)
        ipcommand.Parameters.AddWithValue("?", "" & rout_dev)
        intread = ipcommand.ExecuteReader
        ' rout_dev must name an existing device, because Item is read without checking HasRows.
        intread.Read()
        refdev = intread.Item(0)
        intread.Close()
        ipcommand = New OleDbCommand("SELECT * from " & riptbl & " where " & "int_name = ? and ref = " & refdev & "   ", con)
        ipcommand.Parameters.AddWithValue("?", "" & int_type)
        intread = ipcommand.ExecuteReader
        If intread.HasRows Then
            intread.Read()
            ''Getting the ipaddress to be removed and remove it from the ipaddr array which holds the dhcp pool names used..
            tempipadd = intread.Item(3)
        End If
        intread.Close()
        ' Column 3 of the interface row holds the current address. Only the first array entry
        ' equal to it is blanked, which keeps the array length and the other positions. With no
        ' interface row, tempipadd stays empty, and the scan and the eth_iplist delete match empty
        ' values.
        For i = 0 To UBound(ipaddarr)
            If ipaddarr(i) = tempipadd Then
                ipaddarr(i) = ""
                Exit For
            End If
        Next i
        ' The same interface is set to 'UA' in riptbl, osiptbl, eiiptbl and int_det, so each table
        ' shows it unaddressed.
        ipcommand = New OleDbCommand("UPDATE " & riptbl & " SET " & " ip " & " = '" & "UA" & "' ," & "mask " & " = '" & "UA" & "' where " & "int_name = ? and ref = " & refdev, con)
        ipcommand.Parameters.AddWithValue("?", "" & int_type)
        ipcommand.ExecuteNonQuery()
        ipcommand = New OleDbCommand("UPDATE " & osiptbl & " SET " & " ip " & " = '" & "UA" & "' ," & "mask " & " = '" & "UA" & "' where " & "int_name = ? and ref = " & refdev, con)
        ipcommand.Parameters.AddWithValue("?", "" & int_type)
        ipcommand.ExecuteNonQuery()
        ipcommand = New OleDbCommand("UPDATE " & eiiptbl & " SET " & " ip " & " = '" & "UA" & "' ," & "mask " & " = '" & "UA" & "' where " & "int_name = ? and ref = " & refdev, con)
        ipcommand.Parameters.AddWithValue("?", "" & int_type)
        ipcommand.ExecuteNonQuery()
        ipcommand = New OleDbCommand("UPDATE " & "int_det" & " SET " & " ip_address " & " = '" & "UA" & "' ," & "mask_address " & " = '" & "UA" & "' where " & "int_name = ? and ref = " & refdev, con)
        ipcommand.Parameters.AddWithValue("?", "" & int_type)
        ipcommand.ExecuteNonQuery()
        ' The row is read again for columns 5 and 6, the linked device and interface. If both are
        ' named, that interface's next_hopip and next_hopmask become 'UA' in the three tables, but
        ' not in int_det.
        ipcommand = New OleDbCommand("SELECT * from " & riptbl & " where " & "int_name = ? and ref = " & refdev, con)
        ipcommand.Parameters.AddWithValue("?", "" & int_type)
        intread = ipcommand.ExecuteReader
        If intread.HasRows Then
            intread.Read()
            nexthop_name = intread.Item(5)
            nexthop_int = intread.Item(6)
        End If
        intread.Close()
        If nexthop_name <> "" And nexthop_name <> "UA" Then
            ipcommand = New OleDbCommand("SELECT * from " & rdevtble & " where " & "dev_name = ? ", con)
            ipcommand.Parameters.AddWithValue("?", "" & nexthop_name)
            intread = ipcommand.ExecuteReader
            intread.Read()
            refdev = intread.Item(0)
            If nexthop_int <> "" And nexthop_int <> "UA" Then
                ipcommand = New OleDbCommand("UPDATE " & riptbl & " SET " & " next_hopip " & " = '" & "UA" & "' ," & "next_hopmask " & " = '" & "UA" & "' where " & "int_name = ? and ref = " & refdev, con)
                ipcommand.Parameters.AddWithValue("?", "" & nexthop_int)
                ipcommand.ExecuteNonQuery()
                ipcommand = New OleDbCommand("UPDATE " & osiptbl & " SET " & " next_hopip " & " = '" & "UA" & "' ," & "next_hopmask " & " = '" & "UA" & "' where " & "int_name = ? and ref = " & refdev, con)
                ipcommand.Parameters.AddWithValue("?", "" & nexthop_int)
                ipcommand.ExecuteNonQuery()
                ipcommand = New OleDbCommand("UPDATE " & eiiptbl & " SET " & " next_hopip " & " = '" & "UA" & "' ," & "next_hopmask " & " = '" & "UA" & "' where " & "int_name = ? and ref = " & refdev, con)
                ipcommand.Parameters.AddWithValue("?", "" & nexthop_int)
                ipcommand.ExecuteNonQuery()
            End If
            intread.Close()
        End If
        ''Checking whether dev is used as a master or a subinterface
        If dev_used_ind = 1 Then
            ' A dev_used_ind of 1 deletes rows where the old address is master_ip; any other value
            ' deletes rows where it is sub_ip. Exactly one of the two deletes runs.
            ipcommand = New OleDbCommand("DELETE * from eth_iplist where master_ip = ?", con)
            ipcommand.Parameters.AddWithValue("?", "" & tempipadd)
            ipcommand.ExecuteNonQuery()
        End If
        If dev_used_ind <> 1 Then
            ipcommand = New OleDbCommand("DELETE * from eth_iplist where sub_ip = ?", con)
            ipcommand.Parameters.AddWithValue("?", "" & tempipadd)
            ipcommand.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Deletes every entry of one numbered list for the current device. The third word is the
    ''' number, and CInt throws when it isn't numeric. Numbers 1–99 are removed from access_list and
    ''' 100–199 from Ext_Aclist; any other number changes nothing. For example, "no access-list 101"
    ''' clears Ext_Aclist rows with acl_num 101.
    ''' </summary>
    Private Sub del_acc_list(ByVal query_rec As String)
        Dim ipcommand As OleDbCommand
        Dim refdev As Integer
        Dim accesslist_name As String
        Dim intread As OleDbDataReader
        Dim cmds() As String
        Dim accnum As Integer
        ' Same device lookup as elsewhere, but the dev_no column is selected by name.
        ipcommand = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no] " & " FROM " & rdevtble & " where " & "[" & rdevtble & "].[dev_name] = ? ", con)
        ipcommand.Parameters.AddWithValue("?", "" & deviceused)
        intread = ipcommand.ExecuteReader
        If intread.HasRows Then
            intread.Read()
            refdev = intread.Item(0)
        End If
        intread.Close()

        cmds = Split(query_rec, " ")
        accnum = CInt(cmds(2))
        If 1 <= accnum And accnum <= 99 Then
            ipcommand = New OleDbCommand("DELETE * from access_list where accesslist_num = " & accnum & " and ref_devce = " & refdev, con)
            ipcommand.ExecuteNonQuery()
        ElseIf 100 <= accnum And accnum <= 199 Then
            ipcommand = New OleDbCommand("DELETE * from Ext_Aclist where acl_num = " & accnum & " and ref_device = " & refdev, con)
            ipcommand.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Stores one static route for the current device from the third, fourth and fifth words:
    ''' destination, mask and next hop.
    ''' </summary>
    Private Sub staticrouteinsert(ByVal sta_query As String)
        Dim staroutecommand As OleDbCommand
        Dim refdev As Integer
        Dim staticrouteread As OleDbDataReader
        Dim cmds() As String
        staroutecommand = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no] " & " FROM " & rdevtble & " where " & "[" & rdevtble & "].[dev_name] = ? ", con)
        staroutecommand.Parameters.AddWithValue("?", "" & deviceused)
        staticrouteread = staroutecommand.ExecuteReader
        If staticrouteread.HasRows Then
            staticrouteread.Read()
            refdev = staticrouteread.Item(0)
        End If
        staticrouteread.Close()
        cmds = Split(sta_query, " ")
        If cmds(2) <> "0.0.0.0" And cmds(3) <> "0.0.0.0" Then
            staroutecommand = New OleDbCommand("insert into staticroutedet(dest_ipadd,dest_mask,nexthop_ipadd,refdev) values (?,?,?," & refdev & ")", con)
            staroutecommand.Parameters.AddWithValue("?", "" & cmds(2))
            staroutecommand.Parameters.AddWithValue("?", "" & cmds(3))
            staroutecommand.Parameters.AddWithValue("?", "" & cmds(4))
            staroutecommand.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Chooses pool or mapping handling from the module-level scmds and query_rec. "ip nat pool P
    ''' ..." has pool at index 2, and "ip nat inside source list 1 pool P" has it at index 6.
    ''' Anything else goes to nat_map_insert with the third word and the current interface. Or
    ''' evaluates both sides, so scmds must have an element at index 6.
    ''' </summary>
    Private Sub condfor_ipnatcommand()
        '' Calling the appropriate subs
        If scmds(2) = "pool" Or scmds(6) = "pool" Then
            nat_pool_insert(query_rec, scmds(2), scmds(6))
        Else
            nat_map_insert(query_rec, scmds(2), interface_type)
        End If
    End Sub
    ''' <summary>
    ''' Same choice for the no form, where the leading "no" shifts each word by one, so pool is
    ''' tested at indexes 3 and 7.
    ''' </summary>
    Private Sub condfor_noipnatcommand()
        '' Calling the appropriate subs
        If scmds(3) = "pool" Or scmds(7) = "pool" Then
            nat_pool_remove(query_rec, scmds(3), scmds(7))
        Else
            nat_map_remove(query_rec, scmds(3), interface_type)
        End If
    End Sub
    ''' <summary>
    ''' Deletes a named NAT pool of the current device, taking the name from the position that fits
    ''' the command form. It then resets the device's nat_status.
    ''' </summary>
    Public Sub nat_pool_remove(ByVal nat_query As String, ByVal cmd_2ndlevel As String, ByVal cmd_6thlevel As String)
        Dim natheadcmd As OleDbCommand
        Dim ipcmds() As String
        Dim refdev As Integer
        Dim resread As OleDbDataReader
        Dim natpool As String
        ipcmds = Split(nat_query, " ", ) ''Dividing the strings delimited by "space".
        natheadcmd = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[dev_no] " & " FROM " & tbl_nat_dev & " where " & "[" & tbl_nat_dev & "].[dev_name] = ? ", con)
        natheadcmd.Parameters.AddWithValue("?", "" & deviceused)
        resread = natheadcmd.ExecuteReader ''Getting the devce no to find the appropriate row of the device
        If resread.HasRows Then ''If resread has rows then entering into this program block
            resread.Read()
            refdev = resread.Item(0)
        End If
        resread.Close()

        '' If first command is "no ip nat pool"
        If cmd_6thlevel = "pool" Then ' Since ccna commands have slight differences in nat pool command removal syntax
            ' For "no ip nat inside source list 1 pool P", the name P is index 8. This test runs
            ' first, so it wins when both positions say pool.
            natpool = ipcmds(8)
            natheadcmd = New OleDbCommand("delete * FROM nat_pool where pool_name = ? and dev_ref = " & refdev, con)
            natheadcmd.Parameters.AddWithValue("?", "" & natpool)
            natheadcmd.ExecuteNonQuery()
        ElseIf (cmd_2ndlevel = "pool") Then '' If the 3rd command in command is "pool"
            ' For "no ip nat pool P", the name P is index 4.
            natpool = ipcmds(4)
            natheadcmd = New OleDbCommand("delete * FROM nat_pool where pool_name = ? and dev_ref = " & refdev, con)
            natheadcmd.Parameters.AddWithValue("?", "" & natpool)
            natheadcmd.ExecuteNonQuery()
        End If
        ' nat_status is set to 0 after every call, even when no pool row matched or neither branch
        ' ran.
        natheadcmd = New OleDbCommand("UPDATE " & tbl_nat_dev & " SET " & " nat_status " & " = " & 0 & " where " & "dev_no = " & refdev, con)
        natheadcmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Deletes the NAT mappings whose local address matches the command. The mapping column used
    ''' depends on whether the command is inside or outside. It then resets the device's nat_status.
    ''' </summary>
    Public Sub nat_map_remove(ByVal nat_query As String, ByVal cmd_type As String, ByVal int_type As String)
        Dim natheadcmd As OleDbCommand
        Dim ipcmds() As String
        Dim refdev As Integer
        Dim resread As OleDbDataReader
        Dim int_localip As String
        Dim str_portno As String
        Dim int_portno As String
        Dim int_srcip As String
        Dim int_globalip As String

        ' Deletion only happens at the "(config)#" prompt. At any other prompt nothing is deleted
        ' and refdev stays 0, so the closing update targets dev_no 0.
        If prompt = "(config)#" Then ''Inside the if command will be executed only if prompt is "(config)#"
            ipcmds = Split(nat_query, " ", ) ''Dividing the strings delimited by "space".
            ''tbl_nat_dev is the string const containing the table name.
            int_srcip = ipcmds(6)
            str_portno = ipcmds(7)
            int_portno = CInt(Val(str_portno))
            natheadcmd = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[dev_no] " & " FROM " & tbl_nat_dev & " where " & "[" & tbl_nat_dev & "].[dev_name] = ? ", con)
            natheadcmd.Parameters.AddWithValue("?", "" & deviceused)
            resread = natheadcmd.ExecuteReader ''Getting the devce no to find the appropriate row of the device
            If resread.HasRows Then ''If resread has rows then the program block within the if is executed
                resread.Read()
                refdev = resread.Item(0)
            End If
            resread.Close()

            ' "inside" matches the address against inside_local, and "outside" matches it against
            ' outside_local; any other type deletes nothing. All of this device's rows with that
            ' address are removed.
            If cmd_type = "inside" Then
                '' executing the sql command to delete local address ip and port mappings
                natheadcmd = New OleDbCommand("delete from " & tbl_nat_inout & " where inside_local = ? and ref = " & refdev, con)
                natheadcmd.Parameters.AddWithValue("?", "" & int_srcip)
                natheadcmd.ExecuteNonQuery()
            ElseIf cmd_type = "outside" Then ''else executing for a outside interface
                natheadcmd = New OleDbCommand("delete from " & tbl_nat_inout & " where outside_local =? and ref = " & refdev, con)
                natheadcmd.Parameters.AddWithValue("?", "" & int_srcip)
                natheadcmd.ExecuteNonQuery()
            End If
        End If
        ' Runs whether or not a mapping was deleted.
        natheadcmd = New OleDbCommand("UPDATE " & tbl_nat_dev & " SET " & " nat_status " & " = " & 0 & " where " & "dev_no = " & refdev, con)
        natheadcmd.ExecuteNonQuery()
    End Sub
End Module
