' Handles switch and router configuration commands by reading and writing an OLE DB database
' through the shared connection con. Results go back through shared module variables such as
' response, prompt and cmdfnd. vlan_add creates or removes per-device VLAN rows, and on removal it
' moves ports FastEthernet0/1–0/12 from that VLAN back to VLAN 1. update_stptbl maps spanning-tree
' command words to updates of stp_info and stp_portinfo, and protocol_disable marks a routing
' protocol and its NAT fields as disabled. Device rows are found by matching deviceused, either as
' a device name or as a column name in the rvblestble variables table.
Imports System.Data.OleDb
Partial Module Modcon

    'VLAN ADD EXTENSION
    Public Sub vlan_add(ByVal vlancmd As String, ByVal vlancmd1 As String, ByVal vlancmd2 As String)
        ' vlancmd is the whole command split into words, while vlancmd1 and vlancmd2 are its first
        ' two words. "vlan ..." adds a VLAN and "no vlan ..." removes one; any other pair of words
        ' does nothing.
        Dim str As String = ""
        Dim str1 As String = ""
        Dim devid, vlan_num, k As Integer
        Dim fnd As Boolean
        Dim s() As String
        devid = 0
        ' devid scopes every vlan_info lookup, insert and delete to the current device through
        ' column index 2 (ref_dev).
        devid = functoret_finddeviceid()
        s = Split(vlancmd, " ")
        k = 0

        If vlancmd1 = "vlan" Then
            ' Two words ("vlan N") get a generated name. Four words take the fourth word as the
            ' name. Any other word count leaves str empty and vlan_num at 0.
            If UBound(s) = 1 Then
                ' The word is converted to Integer implicitly, so a non-numeric VLAN number raises
                ' a conversion error here.
                vlan_num = s(1)
                str = CStr(vlan_num)
                k = Len(str)
                ' For a k-digit number the loop runs 4−k times, or not at all when k is 4 or more.
                ' For "vlan 20", k is 2, so two zeros are added, giving "0020" and then
                ' "VLAN0020".
                For i As Integer = k To 3
                    str = "0" & str
                Next
                str = "VLAN" & str
            ElseIf UBound(s) = 3 Then
                vlan_num = s(1)
                str = s(3)
            End If
            Dim cmd As OleDb.OleDbCommand
            cmd = New OleDb.OleDbCommand("SELECT * from vlan_info", con)
            Dim datareader As OleDb.OleDbDataReader
            datareader = cmd.ExecuteReader
            fnd = False
            ' Every row is scanned, matching the VLAN number in column 0 and the device in column
            ' 2. A duplicate is therefore only detected on the same device; another device may use
            ' the same number.
            While datareader.Read()
                If (vlan_num = datareader(0)) And (devid = datareader(2)) Then
                    fnd = True
                    Exit While
                End If
            End While
            datareader.Close()

            ' VLAN 1 is never inserted, because it is the default that ports fall back to when a
            ' VLAN is removed.
            If fnd = False And vlan_num <> 1 Then
                ' Only the name goes in as a parameter; the number and device id are integers
                ' joined into the SQL text.
                cmd = New OleDb.OleDbCommand("INSERT INTO vlan_info (vlan_num,vlan_name,ref_dev) VALUES ( " & vlan_num & ",?," & devid & ")", con)
                cmd.Parameters.AddWithValue("?", str)
                cmd.ExecuteNonQuery()
                response = "VLAN  " & vlan_num & "  added" & vbCrLf & "    Name: " & str
            ElseIf fnd = False And vlan_num = 1 Then
                ' The message is returned without any database change.
                response = "VLAN " & vlan_num & "is the default vlan give a different number"
                Exit Sub
            ElseIf fnd = True Then
                response = "This Vlan number already exists,give a different number"
            Else

            End If
        ElseIf (vlancmd1 = "no" And vlancmd2 = "vlan") Then
            ' For "no vlan N" the number is the third word, index 2.
            vlan_num = s(2)
            Dim cmd As OleDb.OleDbCommand
            cmd = New OleDb.OleDbCommand("SELECT * from vlan_info  ", con)
            Dim datareader As OleDb.OleDbDataReader
            datareader = cmd.ExecuteReader
            fnd = False
            While datareader.Read()
                If (vlan_num = datareader(0)) And (devid = datareader(2)) Then
                    fnd = True
                    Exit While
                End If
            End While
            datareader.Close()

            ' The delete runs only when the row exists, but the port reassignment below runs
            ' either way.
            If fnd = True Then
                cmd = New OleDb.OleDbCommand("DELETE * from vlan_info where vlan_num = " & vlan_num & " and ref_dev = " & devid, con)
                cmd.ExecuteNonQuery()
            End If

            'assigning interface to particular vlan
            Dim dt As New DataTable
            Dim da As OleDbDataAdapter
            Dim r As DataRow
            Dim c As DataColumn
            Dim st As String
            Dim vlanid As Integer

            ' Each port FastEthernet0/1 to 0/12 has a row in rvblestble keyed by "<port>_vlan",
            ' with one column per device holding that device's VLAN for the port.
            For i As Integer = 1 To 12

                int_port = "FastEthernet0/" & i & "_vlan"
                da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & int_port & "' ", con)
                da.Fill(dt)
                For Each r In dt.Rows
                    For Each c In dt.Columns
                        ' Only the column whose name equals deviceused, compared
                        ' case-insensitively, is read, and the column loop stops after it. A port
                        ' on the removed VLAN is set to 1, so removing VLAN 20 sends every port on
                        ' VLAN 20 back to VLAN 1.
                        If StrComp(c.ColumnName, deviceused, vbTextCompare) = 0 Then
                            st = c.ColumnName
                            vlanid = r(c)
                            If vlanid = vlan_num Then
                                cmd = New OleDb.OleDbCommand("UPDATE " & rvblestble & " SET " & st & " = 1 where Config_Variable = '" & int_port & "' ", con)
                                cmd.ExecuteNonQuery()
                            End If
                            Exit For
                        End If
                    Next
                Next
                ' The same DataTable is filled once per port, so its rows are cleared to stop
                ' earlier ports' rows from being processed again.
                dt.Rows.Clear()
            Next

        End If
    End Sub
    ''' <summary>
    ''' Returns False when this device's vtp_mode value is "client", compared case-insensitively,
    ''' and True for any other value. If no column matches deviceused, the function is never
    ''' assigned and returns False.
    ''' </summary>
    Private Function vtpmode_check() As Boolean
        Dim dt As New DataTable
        Dim da As OleDbDataAdapter
        da = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'vtp_mode' ", con)
        da.Fill(dt)
        Dim VLANID As String
        For Each r As DataRow In dt.Rows
            For Each c As DataColumn In dt.Columns
                VLANID = c.ColumnName

                If StrComp(VLANID, deviceused, vbTextCompare) = 0 Then
                    If StrComp(r(c), "client", vbTextCompare) = 0 Then
                        vtpmode_check = False
                    Else
                        vtpmode_check = True
                    End If
                    Exit For
                End If
            Next
        Next
    End Function
    Private Sub condfor_nonetworkcommand()
        Dim cmdtypedsplit() As String
        ' Words are split on single spaces, so doubled spaces produce empty words and shift the
        ' indexes used below.
        cmdtypedsplit = Split(query_rec, " ")

        ' network_num always comes from word index 1, before the word-count checks.
        network_num = cmdtypedsplit(1)

        ' RIP, EIGRP and BGP accept at most three words, and a longer command sets cmdfnd to
        ' False. If prot_used is none of the four letters, nothing runs and cmdfnd is left
        ' unchanged.
        If (prot_used = "r") Or (prot_used = "e") Or (prot_used = "b") Then
            If UBound(cmdtypedsplit) > 2 Then
                cmdfnd = False
                Exit Sub
            Else
                protocol_disable()
            End If
        ElseIf prot_used = "o" Then
            ' OSPF needs the wildcard mask and area, so fewer than six words are rejected.
            If UBound(cmdtypedsplit) < 5 Then
                cmdfnd = False
                Exit Sub
            Else
                ' wild_mask comes from word index 3 and area_id from index 5; the word at index 4
                ' is not checked.
                wild_mask = cmdtypedsplit(3)
                area_id = cmdtypedsplit(5)

                protocol_disable()

            End If
        End If

    End Sub
    'condition for routing protocol
    Private Sub condfor_routingprotocol()
        Dim routing_protocol As String
        ' The third word of scmds picks the protocol letter. An unrecognised protocol leaves
        ' prot_used unchanged, and protocol_disable still runs with that earlier value.
        routing_protocol = scmds(2)
        Select Case routing_protocol
            Case "rip"
                prot_used = "r"

            Case "ospf"
                prot_used = "o"

            Case "eigrp"
                prot_used = "e"

            Case "bgp"
                prot_used = "b"

        End Select
        protocol_disable()
    End Sub
    Private Sub protocol_disable()
        Dim com As OleDbCommand
        Dim dev_ref As Integer = 0
        Dim datereader As OleDbDataReader
        ' The device's ref is found by joining rdevtble to riptbl on dev_no = ref and filtering on
        ' the device name. That same ref is then used against each protocol table and the NAT
        ' tables.
        com = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[ref] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        datereader = com.ExecuteReader
        datereader.Read()
        ' Index 1 is riptbl.ref from the first matching row.
        dev_ref = datereader(1)
        datereader.Close()

        ' Disabling means setting nw_protocol to 'd' in the table for prot_used. EIGRP also has
        ' this device's eigrp_asnum rows deleted.
        If prot_used = "r" Then
            com = New OleDbCommand("UPDATE " & riptbl & " SET " & " nw_protocol " & " = 'd' where ref = " & dev_ref, con)
            com.ExecuteNonQuery()
        ElseIf prot_used = "o" Then
            com = New OleDbCommand("UPDATE " & osiptbl & " SET " & " nw_protocol " & " = 'd' where ref = " & dev_ref, con)
            com.ExecuteNonQuery()
        ElseIf prot_used = "e" Then
            com = New OleDbCommand("UPDATE " & eiiptbl & " SET " & " nw_protocol " & " = 'd' where ref = " & dev_ref, con)
            com.ExecuteNonQuery()
            com = New OleDbCommand("delete * from eigrp_asnum where dev_no = " & dev_ref, con)
            com.ExecuteNonQuery()
        ElseIf prot_used = "b" Then
            com = New OleDbCommand("UPDATE " & bgpiptbl & " SET " & " nw_protocol " & " = 'd' where ref = " & dev_ref, con)
            com.ExecuteNonQuery()
        End If
        ' disable nat dynamic
        com = New OleDbCommand("UPDATE " & tbl_nat_inout & " SET " & " in_gl_rprot " & " = 'd'," & "out_gl_rprot " & " = 'd' where ref = " & dev_ref, con)
        com.ExecuteNonQuery()
        com = New OleDbCommand("UPDATE " & "nat_pool" & " SET " & " glob_port " & " = 'd' where dev_ref = " & dev_ref, con)
        com.ExecuteNonQuery()
    End Sub
    'intrerface range genetarion
    Public Sub interface_range_gen()
        ' Parses an interface range from query_rec. Word index 3 holds the start as "slot/port",
        ' and its part after "/" becomes ts2. Word index 5 holds the end port, ts3.
        Dim cmdline As String
        Dim cmdsplit() As String
        Dim cmdtypedsplit() As String
        cmdline = query_rec

        cmdsplit = Split(cmdline, " ")

        cmdline = cmdsplit(3)
        cmdtypedsplit = Split(cmdline, "/")
        ts2 = cmdtypedsplit(1)
        ts3 = cmdsplit(5)

        ' For a start of "0/1" and an end of "4", ts1 runs from 1 to 4, so int_prot_range(1..4)
        ' becomes "0/1".."0/4". ifacetype_range gets the same values prefixed with scmds(2). Both
        ' arrays are indexed by port number, so an end port above their upper bound raises an
        ' index error.
        For ts1 As Integer = ts2 To ts3
            ifacetype_range(ts1) = scmds(2) & "0/" & ts1
            int_prot_range(ts1) = "0/" & ts1
        Next
    End Sub
    Private Sub update_stptbl(ByVal stpquery As String)
        Dim com As OleDbCommand
        Dim dev_ref As Integer = 0
        Dim datereader As OleDbDataReader
        ' The device number is looked up by name in rdevtble first. If no row is found, the first
        ' column of the device table matched on Device_Name is used instead, and if neither
        ' matches, dev_ref stays 0.
        com = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        datereader = com.ExecuteReader
        If datereader.HasRows Then
            datereader.Read()
            dev_ref = datereader(0)
        Else
            datereader.Close()
            com = New OleDbCommand("select * from device where Device_Name = ?", con)
            com.Parameters.AddWithValue("?", If(deviceused, ""))
            datereader = com.ExecuteReader
            If datereader.HasRows Then
                datereader.Read()
                dev_ref = datereader(0)
            End If
        End If
        datereader.Close()
        Dim stpcmdsplit() As String
        stpcmdsplit = Split(stpquery, " ")
        ' The branch is chosen by UBound, the word count minus one. Three words give cost and
        ' priority settings, four give enable, disable and root, five give per-VLAN timers, and
        ' seven give the root diameter.
        If UBound(stpcmdsplit) > 0 Then
            If UBound(stpcmdsplit) = 2 Then
                Dim vlanid As Integer
                If stpcmdsplit(0) = "spanning-tree" And stpcmdsplit(1) = "vlan" Then
                    ' CInt raises an error for a non-numeric VLAN word. Each "vlan" form accepts
                    ' only VLAN 1, because the update writes the device's stp_info row with no
                    ' VLAN column; any other number only sets response.
                    vlanid = CInt(stpcmdsplit(2))
                    If vlanid = 1 Then
                        com = New OleDbCommand("update stp_info set sp_endis=true where devnum=" & dev_ref, con)
                        com.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If
                ElseIf stpcmdsplit(0) = "spanning-tree" And stpcmdsplit(1) = "cost" Then
                    ' Port cost and port priority are matched on ports = interface_type, so they
                    ' apply to the interface most recently selected. The value is passed as the
                    ' typed text.
                    com = New OleDbCommand("update stp_portinfo set port_cost=? where devnum=" & dev_ref & " and ports=?", con)
                    com.Parameters.AddWithValue("?", stpcmdsplit(2))
                    com.Parameters.AddWithValue("?", If(interface_type, ""))
                    com.ExecuteNonQuery()
                ElseIf stpcmdsplit(0) = "spanning-tree" And stpcmdsplit(1) = "port-priority" Then
                    com = New OleDbCommand("update stp_portinfo set port_priority=? where devnum=" & dev_ref & " and ports=?", con)
                    com.Parameters.AddWithValue("?", stpcmdsplit(2))
                    com.Parameters.AddWithValue("?", If(interface_type, ""))
                    com.ExecuteNonQuery()
                ElseIf stpcmdsplit(0) = "spanning-tree" And stpcmdsplit(1) = "priority" Then
                    ' This three-word form and the five-word "spanning-tree vlan 1 priority V"
                    ' both write switch_priority.
                    com = New OleDbCommand("update stp_info set switch_priority=? where devnum=" & dev_ref, con)
                    com.Parameters.AddWithValue("?", stpcmdsplit(2))
                    com.ExecuteNonQuery()

                End If
            ElseIf UBound(stpcmdsplit) = 3 Then
                Dim vlanid As Integer
                ' "no spanning-tree vlan 1" clears sp_endis, reversing the three-word form that
                ' sets it.
                If stpcmdsplit(0) = "no" And stpcmdsplit(1) = "spanning-tree" And stpcmdsplit(2) = "vlan" Then
                    vlanid = CInt(stpcmdsplit(3))
                    If vlanid = 1 Then
                        com = New OleDbCommand("update stp_info set sp_endis=false where devnum=" & dev_ref, con)
                        com.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If

                ElseIf stpcmdsplit(0) = "spanning-tree" And stpcmdsplit(1) = "vlan" And stpcmdsplit(3) = "root" Then
                    vlanid = CInt(stpcmdsplit(2))
                    If vlanid = 1 Then
                        ' "spanning-tree vlan 1 root" sets root_switch for the device.
                        com = New OleDbCommand("update stp_info set root_switch =true where devnum=" & dev_ref, con)
                        com.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If

                Else

                End If
            ElseIf UBound(stpcmdsplit) = 4 Then
                Dim vlanid As Integer


                ' Each five-word form "spanning-tree vlan 1 <setting> V" writes V, the word at
                ' index 4, to one stp_info column chosen by the word at index 3.
                If stpcmdsplit(0) = "spanning-tree" And stpcmdsplit(1) = "vlan" And stpcmdsplit(3) = "port-priority" Then
                    vlanid = CInt(stpcmdsplit(2))
                    If vlanid = 1 Then
                        com = New OleDbCommand("update stp_info set vlan_portpriority=? where devnum =" & dev_ref, con)
                        com.Parameters.AddWithValue("?", stpcmdsplit(4))
                        com.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If
                ElseIf stpcmdsplit(0) = "spanning-tree" And stpcmdsplit(1) = "vlan" And stpcmdsplit(3) = "hello-time" Then
                    vlanid = CInt(stpcmdsplit(2))
                    If vlanid = 1 Then
                        com = New OleDbCommand("update stp_info set hello_time=? where devnum=" & dev_ref, con)
                        com.Parameters.AddWithValue("?", stpcmdsplit(4))
                        com.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If
                ElseIf stpcmdsplit(0) = "spanning-tree" And stpcmdsplit(1) = "vlan" And stpcmdsplit(3) = "forward-time" Then
                    vlanid = CInt(stpcmdsplit(2))
                    If vlanid = 1 Then
                        com = New OleDbCommand("update stp_info set forward_time=? where devnum=" & dev_ref, con)
                        com.Parameters.AddWithValue("?", stpcmdsplit(4))
                        com.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If
                ElseIf stpcmdsplit(0) = "spanning-tree" And stpcmdsplit(1) = "vlan" And stpcmdsplit(3) = "max-age" Then
                    vlanid = CInt(stpcmdsplit(2))
                    If vlanid = 1 Then
                        com = New OleDbCommand("update stp_info set max_age=? where devnum=" & dev_ref, con)
                        com.Parameters.AddWithValue("?", stpcmdsplit(4))
                        com.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If
                ElseIf stpcmdsplit(0) = "spanning-tree" And stpcmdsplit(1) = "vlan" And stpcmdsplit(3) = "cost" Then
                    vlanid = CInt(stpcmdsplit(2))
                    If vlanid = 1 Then
                        com = New OleDbCommand("update stp_info set vlan_cost=? where devnum=" & dev_ref, con)
                        com.Parameters.AddWithValue("?", stpcmdsplit(4))
                        com.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If
                ElseIf stpcmdsplit(0) = "spanning-tree" And stpcmdsplit(1) = "vlan" And stpcmdsplit(3) = "priority" Then
                    vlanid = CInt(stpcmdsplit(2))
                    If vlanid = 1 Then
                        com = New OleDbCommand("update stp_info set switch_priority=? where devnum=" & dev_ref, con)
                        com.Parameters.AddWithValue("?", stpcmdsplit(4))
                        com.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If
                Else

                End If
            ElseIf UBound(stpcmdsplit) = 6 Then
                Dim vlanid As Integer

                ' Only "spanning-tree vlan 1 root primary diameter D" is recognised at this
                ' length, and D is stored in diameter.
                If stpcmdsplit(0) = "spanning-tree" And stpcmdsplit(1) = "vlan" And stpcmdsplit(3) = "root" And stpcmdsplit(4) = "primary" And stpcmdsplit(5) = "diameter" Then
                    vlanid = CInt(stpcmdsplit(2))
                    If vlanid = 1 Then
                        com = New OleDbCommand("update stp_info set diameter=? where devnum=" & dev_ref, con)
                        com.Parameters.AddWithValue("?", stpcmdsplit(6))
                        com.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If
                Else

                End If

            End If
        Else

        End If
    End Sub
    'cond_for_interfacerangecommand
    Private Sub cond_for_interfacerangecommand()
        ' When dev_used_ind is 2, the name is scmds(1) plus word index 2 of the shared
        ' cmdtypedsplit, with no subinterface handling.
        If dev_used_ind = 2 Then
            ifacetype = scmds(1) & cmdtypedsplit(2)
            int_port = cmdtypedsplit(2)
        ElseIf (scmds(1) = "serial") And (scmds(3) = "point-to-point") Then
            ifacetype = "serial" & int_num
            If Not (int_config_check()) Then
                prompt = "(config-subif)#"
                frame_subint_insert()
            Else
                prompt = "(config)#"
                interface_type = ""
                ifacetype = "nill"
                response = "Please remove the IP address and manual resolution for the interface to configure subinterface"
            End If
        ElseIf (scmds(1) = "ethernet") And ((int_num <> "") And (subint_num <> "")) Then
            ifacetype = "ethernet" & int_num
            If Not (int_config_check()) Then
                prompt = "(config-subif)#"
                frame_subint_insert()
            Else
                prompt = "(config)#"
                interface_type = ""
                ifacetype = "nill"
                response = "Please remove the IP address and manual resolution for the interface to configure subinterface"
            End If
        ElseIf (scmds(1) = "fastethernet") And ((int_num <> "") And (subint_num <> "")) Then
            ifacetype = "fastethernet" & int_num
            If Not (int_config_check()) Then
                prompt = "(config-subif)#"
                frame_subint_insert()
            Else
                prompt = "(config)#"
                interface_type = ""
                ifacetype = "nill"
                response = "Please remove the IP address and manual resolution for the interface to configure subinterface"
            End If
        Else
            ' A plain interface name is the type and number joined together. int_num and
            ' subint_num are cleared so that no subinterface state carries into the next command.
            If scmds(2) <> "" Then
                ifacetype = scmds(1) & scmds(2)
                interface_type = scmds(1) & scmds(2)
            End If
            int_num = ""
            subint_num = ""
        End If
    End Sub
    Private Sub cleararptbl()
        Dim com As OleDbCommand
        Dim dev_ref As Integer
        Dim datereader As OleDbDataReader
        ' The device number comes from rdevtble by name. If no row matches, dev_ref keeps its
        ' default 0 and the delete targets ARP rows with ref 0.
        com = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        datereader = com.ExecuteReader
        If datereader.HasRows Then
            datereader.Read()
            dev_ref = datereader(0)
        End If
        datereader.Close()
        com = New OleDbCommand("delete * from ARP where ref = " & dev_ref, con)
        com.ExecuteNonQuery()
    End Sub
End Module
