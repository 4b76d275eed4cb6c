' Handles simulated device configuration commands: router interface addressing, Frame Relay maps,
' port-security and static MAC entries, write commands and OSPF area options. Each routine reads
' shared module state such as con, deviceused, scmds, prompt and the table-name variables, and
' writes the result to an OLE DB database or to response. Command text is split on single spaces
' and read by fixed token position, so a missing token raises an index error. Every command uses
' positional "?" parameters, so values must be added in the same order as the placeholders appear.
Partial Module Modcon


    ''' <summary>
    ''' Adds the next positional parameter, turning Nothing into an empty string. OLE DB matches
    ''' parameters by order, not by name, so callers must add them in SQL placeholder order.
    ''' </summary>
    Private Sub add_text_param(ByVal cmd As OleDb.OleDbCommand, ByVal value As String)
        cmd.Parameters.AddWithValue("?", If(value, ""))
    End Sub

    ''' <summary>
    ''' Assigns an IP and mask to one router interface and copies them into the RIP, OSPF, EIGRP and
    ''' BGP interface tables. It then adds an ARP entry, updates the device's OSPF ID and writes
    ''' this address as the next hop on the linked neighbour interface. Finally it appends the
    ''' address to ipaddarr.
    ''' </summary>
    Public Sub rout_ipadd(ByVal rout_ip As String, ByVal rout_mask As String, ByVal rout_dev As String, ByVal int_type As String)
        Dim nexthopdev As String = ""
        Dim nexthopint As String = ""
        Dim devnum As Integer = functoret_devnumfrom_routdevtable(rout_dev)
        ' Every generated MAC shares this fixed prefix; CreateMacAddr adds four random characters,
        ' giving for example "00A0.c914.a3c7".
        Dim mac_add As String = "00A0.c914."
        mac_add = mac_add & CreateMacAddr()
        Dim cmd As OleDb.OleDbCommand
        ' The same generated MAC goes into both the interface row and the ARP row below, so the
        ' two stay consistent.
        cmd = New OleDb.OleDbCommand("UPDATE " + riptbl + " SET  ip  = ? ,mask  = ?,mac_addr ='" & mac_add & "' where int_name = ? and ref = " & devnum, con)
        add_text_param(cmd, rout_ip)
        add_text_param(cmd, rout_mask)
        add_text_param(cmd, int_type)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ARP(int_name,ip_addr,mac_addr,ref) values(?,?,'" & mac_add & "'," & devnum & ")", con)
        add_text_param(cmd, int_type)
        add_text_param(cmd, rout_ip)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("UPDATE " + osiptbl + " SET  ip  = ? ,mask  = ? where int_name = ? and ref = " & devnum, con)
        add_text_param(cmd, rout_ip)
        add_text_param(cmd, rout_mask)
        add_text_param(cmd, int_type)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("UPDATE " + eiiptbl + " SET  ip  = ? ,mask  = ? where int_name = ? and ref = " & devnum, con)
        add_text_param(cmd, rout_ip)
        add_text_param(cmd, rout_mask)
        add_text_param(cmd, int_type)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("update " & bgpiptbl & " set ip_add=?,mask_add=? where int_name=? and ref=" & devnum, con)
        add_text_param(cmd, rout_ip)
        add_text_param(cmd, rout_mask)
        add_text_param(cmd, int_type)
        cmd.ExecuteNonQuery()

        ' Reads the current OSPF device ID of deviceused so the new address can be compared with
        ' it.
        cmd = New OleDb.OleDbCommand("SELECT [" + osdevtble + "].[device_id] FROM " + osdevtble + " where [" + osdevtble + "].[dev_name] = ? ", con)
        add_text_param(cmd, deviceused)
        Dim rdr As OleDb.OleDbDataReader = cmd.ExecuteReader()
        ' Defaults to the new address, so it is used when no row exists or either value is not
        ' four dotted parts.
        Dim device_id As String = rout_ip
        Dim device_idarr() As String
        Dim ipaddarr2() As String
        Dim num1 As Double, num2 As String
        If rdr.HasRows Then
            rdr.Read()
            'assign first ip address to device ID column of_OSdevicetable
            device_idarr = Split(device_id, ".", , CompareMethod.Binary)
            ipaddarr2 = Split(rdr(0), ".", , CompareMethod.Binary)
            If UBound(device_idarr) = 3 And UBound(ipaddarr2) = 3 Then
                num1 = device_idarr(0)
                num2 = ipaddarr2(0)
                For i = 1 To 3
                    num1 = num1 & device_idarr(i).PadLeft(3, "0"c)
                    num2 = num2 & ipaddarr2(i).PadLeft(3, "0"c)
                Next
                ' num2 is converted to a number for this comparison. The stored ID is kept only
                ' when it is higher, so the device ID ends up as the higher of the two addresses.
                If num1 < num2 Then
                    device_id = rdr(0)
                End If
            End If
        End If

        rdr.Close()
        cmd = New OleDb.OleDbCommand("UPDATE " + osdevtble + " SET  device_id  = ? where dev_no = " & devnum, con)
        add_text_param(cmd, device_id)
        cmd.ExecuteNonQuery()

        'if the updated interface is interacting with BGP autonomos system
        cmd = New OleDb.OleDbCommand("SELECT * from " + riptbl + " where int_name = ? and ref = " & devnum & "   ", con)
        add_text_param(cmd, int_type)
        rdr = cmd.ExecuteReader()
        If rdr.HasRows Then

            'assign ip address to next hop ip address for the OSPF interface that could reach either the BGP internal interface or the BGP external
            'interface directly
            rdr.Read()
            nexthopdev = rdr(5)
            nexthopint = rdr(6)

        End If

        rdr.Close()
        If nexthopdev <> "" And nexthopdev <> "UA" Then

            ' Resolves the linked device name to its dev_no, which becomes the ref key for the
            ' neighbour updates below.
            cmd = New OleDb.OleDbCommand("SELECT * from " + rdevtble + " where dev_name = ? ", con)
            add_text_param(cmd, nexthopdev)
            rdr = cmd.ExecuteReader()

            rdr.Read()
            devnum = rdr(0)
            If nexthopint <> "" And nexthopint <> "UA" Then

                ' The neighbour's next hop is set to this interface's new address and mask in all
                ' four protocol tables.
                cmd = New OleDb.OleDbCommand("UPDATE " + riptbl + " SET  next_hopip  = ? ,next_hopmask  = ? where int_name = ? and ref = " & devnum, con)
                add_text_param(cmd, rout_ip)
                add_text_param(cmd, rout_mask)
                add_text_param(cmd, nexthopint)
                cmd.ExecuteNonQuery()

                cmd = New OleDb.OleDbCommand("UPDATE " + osiptbl + " SET  next_hopip  = ? ,next_hopmask  = ? where int_name = ? and ref = " & devnum, con)
                add_text_param(cmd, rout_ip)
                add_text_param(cmd, rout_mask)
                add_text_param(cmd, nexthopint)
                cmd.ExecuteNonQuery()

                cmd = New OleDb.OleDbCommand("UPDATE " + eiiptbl + " SET  next_hopip  = ? ,next_hopmask  = ? where int_name = ? and ref = " & devnum, con)
                add_text_param(cmd, rout_ip)
                add_text_param(cmd, rout_mask)
                add_text_param(cmd, nexthopint)
                cmd.ExecuteNonQuery()

                cmd = New OleDb.OleDbCommand("UPDATE " + bgpiptbl + " SET  next_hopip  = ? ,next_hopmask  = ? where int_name = ? and ref = " & devnum, con)
                add_text_param(cmd, rout_ip)
                add_text_param(cmd, rout_mask)
                add_text_param(cmd, nexthopint)
                cmd.ExecuteNonQuery()


            End If
            rdr.Close()

        End If


        ' ipaddarr always keeps an empty last slot. The address fills that slot, then the array
        ' grows by one to open the next one.
        Dim ind As Integer = UBound(ipaddarr)
        ipaddarr(ind) = rout_ip
        ReDim Preserve ipaddarr(UBound(ipaddarr) + 1)

    End Sub

    ''' <summary>
    ''' Returns one random lowercase letter from "a" to "f", because character code 97 is "a" and
    ''' Mod 6 gives 0 to 5.
    ''' </summary>
    Function AtoF() As String

        Return Chr(CInt(97 + Int(Rnd() * 862150000 Mod 6)))

    End Function
    ''' <summary>
    ''' Returns one random digit character, because code 48 is "0" and Mod 10 gives 0 to 9.
    ''' </summary>
    Function zerotoNine() As String

        Return Chr(CInt(48 + Int(Rnd() * 862150000 Mod 10)))

    End Function
    ''' <summary>
    ''' Builds four characters that alternate letter and digit, such as "b7e2". Randomize reseeds
    ''' from the system timer on every call.
    ''' </summary>
    Function CreateMacAddr() As String

        Dim Cntr As Integer, Addr As String = ""
        Randomize()
        For Cntr = 0 To 1
            Addr = Addr & AtoF() & zerotoNine()
        Next
        Return Addr

    End Function

    ''' <summary>
    ''' Stores a Frame Relay map for the current interface. At the subinterface prompt it updates
    ''' the existing row for subint_num; at the interface prompt it inserts a new row after checking
    ''' for a duplicate DLCI.
    ''' </summary>
    Private Sub frame_map_insert(ByVal frame_query As String)
        Dim int_index As Integer
        ' Looks up the internal int_index of the current interface. If no row matches, int_index
        ' stays 0.
        Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT " + frdevtble + ".dev_name, " + friptble + ".int_index, " + friptble + ".int_name FROM " + frdevtble + " INNER JOIN " + friptble + " ON " + frdevtble + ".dev_no = " + friptble + ".ref where " + frdevtble + ".dev_name = ? and " + friptble + ".int_name = ? ", con)
        add_text_param(cmd, deviceused)
        add_text_param(cmd, interface_type)
        Dim rdr As OleDb.OleDbDataReader = cmd.ExecuteReader()
        If rdr.HasRows Then
            rdr.Read()
            int_index = rdr(1)
        End If
        rdr.Close()

        ' Token 2 is the protocol, token 3 the destination address and token 4 the DLCI; tokens 5
        ' and 6 are optional keywords.
        Dim frame_arr() As String = Split(frame_query, " ", , CompareMethod.Binary)
        Dim arr_ubound As Integer = UBound(frame_arr)
        ' The DLCI is converted to Integer here, so a non-numeric token throws before any database
        ' change.
        Dim dlci As Integer = frame_arr(4)

        If prompt = "(config-subif)#" Then
            If subint_num = "" Then
                response = "Please create the suninterface fiirst"
                Exit Sub
            End If
            ' Five tokens means no options, so broadcast is 0 and frame_type is "NA". Six tokens
            ' means either "broadcast" or a frame type. Seven tokens means broadcast plus the
            ' frame type from token 6.
            If arr_ubound = 4 Then
                cmd = New OleDb.OleDbCommand("UPDATE " + frmaptble + " SET protocol_name = ?, dest_ipadd = ?,dlci_num = '" & dlci & "',broadcast = 0 ,frame_type = 'NA' where ref = " & int_index & " and subint_num = ?", con)
                add_text_param(cmd, frame_arr(2))
                add_text_param(cmd, frame_arr(3))
                add_text_param(cmd, subint_num)
                cmd.ExecuteNonQuery()
            ElseIf arr_ubound = 5 Then
                ' The optional keywords are read from scmds at the same positions as in frame_arr.
                If scmds(5) = "broadcast" Then
                    cmd = New OleDb.OleDbCommand("UPDATE " + frmaptble + " SET protocol_name = ?, dest_ipadd = ?,dlci_num = '" & dlci & "',broadcast = 1 ,frame_type = 'NA' where ref = " & int_index & " and subint_num = ?", con)
                    add_text_param(cmd, frame_arr(2))
                    add_text_param(cmd, frame_arr(3))
                    add_text_param(cmd, subint_num)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDb.OleDbCommand("UPDATE " + frmaptble + " SET protocol_name = ?, dest_ipadd = ?,dlci_num = '" & dlci & "',broadcast = 0 ,frame_type = ? where ref = " & int_index & " and subint_num = ?", con)
                    add_text_param(cmd, frame_arr(2))
                    add_text_param(cmd, frame_arr(3))
                    add_text_param(cmd, scmds(5))
                    add_text_param(cmd, subint_num)
                    cmd.ExecuteNonQuery()
                End If
            ElseIf arr_ubound = 6 Then
                cmd = New OleDb.OleDbCommand("UPDATE " + frmaptble + " SET protocol_name = ?, dest_ipadd = ?,dlci_num = '" & dlci & "',broadcast = 1 ,frame_type = ? where ref = " & int_index & " and subint_num = ? ", con)
                add_text_param(cmd, frame_arr(2))
                add_text_param(cmd, frame_arr(3))
                add_text_param(cmd, scmds(6))
                add_text_param(cmd, subint_num)
                cmd.ExecuteNonQuery()
            End If
        ElseIf prompt = "(config-if)#" Then
            ' Collects every DLCI already mapped on this interface so that a repeated number is
            ' rejected before insertion.
            cmd = New OleDb.OleDbCommand("SELECT " + frmaptble + ".dlci_num FROM (" + frdevtble + " INNER JOIN " + friptble + " ON " + frdevtble + ".dev_no = " + friptble + ".ref) INNER JOIN " + frmaptble + " ON " + friptble + ".int_index = " + frmaptble + ".ref where " + frdevtble + ".dev_name = ? and " + friptble + ".int_name = ? ", con)
            add_text_param(cmd, deviceused)
            add_text_param(cmd, ifacetype)
            rdr = cmd.ExecuteReader()
            While rdr.Read()
                ' dlci_num is stored as text, and the comparison converts it against the Integer
                ' DLCI.
                If rdr(0) = dlci Then
                    response = "This DLCI number has been assigned,Please choose another DLCI number"
                    rdr.Close()
                    Exit Sub
                End If
            End While
            rdr.Close()

            If arr_ubound = 4 Then
                ' Rows created at the interface prompt use -1 and "NA" for the subinterface
                ' fields, which marks them as not belonging to a subinterface.
                cmd = New OleDb.OleDbCommand("INSERT INTO " + frmaptble + " (subint_num,subint_ip,subint_mask,protocol_name,dest_ipadd,dlci_num,broadcast,frame_type,ref) VALUES (-1,'NA','NA', ?, ?,'" & dlci & "',0,'NA','" & int_index & "')", con)
                add_text_param(cmd, frame_arr(2))
                add_text_param(cmd, frame_arr(3))
                cmd.ExecuteNonQuery()
            ElseIf arr_ubound = 5 Then
                If scmds(5) = "broadcast" Then
                    cmd = New OleDb.OleDbCommand("INSERT INTO " + frmaptble + " (subint_num,subint_ip,subint_mask,protocol_name,dest_ipadd,dlci_num,broadcast,frame_type,ref) VALUES (-1,'NA','NA', ?, ?,'" & dlci & "',1,'NA','" & int_index & "')", con)
                    add_text_param(cmd, frame_arr(2))
                    add_text_param(cmd, frame_arr(3))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDb.OleDbCommand("INSERT INTO " + frmaptble + " (subint_num,subint_ip,subint_mask,protocol_name,dest_ipadd,dlci_num,broadcast,frame_type,ref) VALUES (-1,'NA','NA', ?, ?,'" & dlci & "',0,?,'" & int_index & "')", con)
                    add_text_param(cmd, frame_arr(2))
                    add_text_param(cmd, frame_arr(3))
                    add_text_param(cmd, scmds(5))
                    cmd.ExecuteNonQuery()
                End If
            ElseIf arr_ubound = 6 Then
                cmd = New OleDb.OleDbCommand("INSERT INTO " + frmaptble + " (subint_num,subint_ip,subint_mask,protocol_name,dest_ipadd,dlci_num,broadcast,frame_type,ref) VALUES ('NA','NA','NA', ?, ?,'" & dlci & "',1,?,'" & int_index & "')", con)
                add_text_param(cmd, frame_arr(2))
                add_text_param(cmd, frame_arr(3))
                add_text_param(cmd, scmds(6))
                cmd.ExecuteNonQuery()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a port-security MAC for the port held in int_port, taking the MAC from the fifth
    ''' space-separated token.
    ''' </summary>
    Public Sub portsec_mac_add(ByVal maccmd As String)
        Dim cmd As OleDb.OleDbCommand
        Dim mac As String
        Dim arr1() As String = Split(maccmd, " ", , CompareMethod.Binary)
        mac = arr1(4)
        Dim port As String = int_port
        cmd = New OleDb.OleDbCommand("INSERT INTO port_security (port,mac_addr) VALUES (?,?)", con)
        add_text_param(cmd, port)
        add_text_param(cmd, mac)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Adds a static MAC table entry, reading the MAC from token 2, the VLAN from token 4 and the
    ''' ports from token 7. A non-numeric VLAN token throws on conversion.
    ''' </summary>
    Private Sub mac_add(ByVal maccmd As String)
        Dim cmd As OleDb.OleDbCommand
        Dim mac As String
        Dim arr1() As String = Split(maccmd, " ", , CompareMethod.Binary)
        mac = arr1(2)
        Dim ports As String
        Dim vlan_num As Integer = arr1(4)
        ports = arr1(7)
        cmd = New OleDb.OleDbCommand("INSERT INTO mac_addr (vla_num,mac_addr,type,ports) VALUES (" & vlan_num & ", ?,'static',?)", con)
        add_text_param(cmd, mac)
        add_text_param(cmd, ports)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Dispatches on the second command word. Erase clears the startup configuration; memory sets
    ''' device_cat from dev_used_ind (1 Router, 2 Switch, otherwise left as is) before copying;
    ''' terminal shows the display. Any other word does nothing.
    ''' </summary>
    Private Sub condfor_writecommand()
        If scmds(1) = "erase" Then
            Dim config_type As String = "startup-config"
            fnerase(config_type)
        ElseIf scmds(1) = "memory" Then
            If dev_used_ind = 1 Then
                device_cat = "Router"
            ElseIf dev_used_ind = 2 Then
                device_cat = "Switch"
            End If
            fncopy()
        ElseIf scmds(1) = "terminal" Then
            Dim direct As String = scmds(0) + " " + scmds(1)
            showcmddisplay(direct)
        End If

    End Sub
    ''' <summary>
    ''' Handles area subcommands from query_rec. Token 1 is the area ID and is stored in the shared
    ''' area_id, and scmds(2) chooses virtual-link or stub handling.
    ''' </summary>
    Private Sub condfor_areacommand()

        Dim arr1() As String = Split(query_rec, " ", , CompareMethod.Binary)
        area_id = arr1(1)

        If scmds(2) = "virtual-link" Then
            ' The router ID is a dotted address and stays a String.
            Dim router_id As String = arr1(3)
            response = virtual_link_check(area_id, router_id)

        ElseIf scmds(2) = "stub" Then

            ' A three-token command such as "area 1 stub" gives type "S", while a "no-summary"
            ' suffix gives type "T". Any other fourth token leaves response unchanged.
            If UBound(arr1) = 2 Then
                response = stub_area_enable(area_id, "S")

            ElseIf scmds(3) = "no-summary" Then
                response = stub_area_enable(area_id, "T")


            End If
        End If

    End Sub
    ''' <summary>
    ''' Sets the stub type for one area in the OSPF interface table, both on this device's
    ''' interfaces and on neighbour rows whose next hop is this device. On success msg is never
    ''' assigned, so it returns Nothing.
    ''' </summary>
    Private Function stub_area_enable(ByVal area_id As Integer, ByVal area_type As String) As String
        Dim msg As String
        ' Area 0 is the backbone and is rejected before any database change.
        If area_id = 0 Then
            msg = "Backbone area(Area 0) cannot be set as stub type"
        Else

            Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT [" + rdevtble + "].[dev_no] FROM " + rdevtble + " where [" + rdevtble + "].[dev_name] = ? ", con)
            add_text_param(cmd, deviceused)
            Dim rdr As OleDb.OleDbDataReader = cmd.ExecuteReader()
            Dim dev_id As Integer
            If rdr.HasRows Then
                rdr.Read()
                ' dev_id stays 0 when deviceused is not found, so the first update then matches no
                ' device.
                dev_id = rdr(0)
            End If

            rdr.Close()

            ' update int area type in the ospf interface table

            cmd = New OleDb.OleDbCommand("UPDATE " + osiptbl + " SET  int_area_type  = '" + area_type + "' where int_area_num = " & area_id & " and ref = " & dev_id, con)
            cmd.ExecuteNonQuery()

            ' Neighbour rows are matched by device name instead of ref, so they keep their view of
            ' this device's area type in step.
            cmd = New OleDb.OleDbCommand("UPDATE " + osiptbl + " SET  nxt_int_area_type  = '" + area_type + "' where nxt_int_area_num = " & area_id & " and next_hop_devname = ?", con)
            add_text_param(cmd, deviceused)
            cmd.ExecuteNonQuery()


        End If

        Return msg

    End Function
End Module
