' Builds simulated router and switch command output from an OleDb database: LDP neighbor detail
' text, an MPLS interface table, a frame-relay interface configuration block, and per-VLAN
' spanning-tree port roles written into the temppvst table. The work is driven by module-level
' state: the open connection con, table-name variables such as riptbl, rdevtble and the fr*
' tables, the current device name deviceused, the current interface interface_type, and the output
' string buffer1. fetch_ldpneighbordet gets its peer address from functo_retldpneighboripaddr and
' its bound-address list from functoret_alladdressofneg. The PVST routines fill temppvst through a
' mix of inserts and helper calls. Each data reader is closed after its rows are consumed.
Imports System.Data.OleDb

Partial Module Modcon


    ''' <summary>
    ''' Returns LDP neighbor detail text for the neighbor device ldpnegname, or "" when that device
    ''' has neither a usable loopback nor a link back to deviceused. The message counters, the TCP
    ''' ports 646 and 17752 and the up time are fixed literals, so only the addresses and interface
    ''' names change between calls.
    ''' </summary>
    Private Function fetch_ldpneighbordet(ByVal strldpident As String, ByVal strldpintname As String, ByVal ldpnegname As String) As String
        Dim devnum As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim ipaddlist As String
        Dim nexthopaddr, nexthopintname As String
        Dim temparr() As String
        Dim bufer As String = ""
        Dim strsrc_ip As String = ""
        Dim alllocaladdresses As String

        ' devnum is concatenated directly into the SQL text of the queries that follow and into
        ' the helper calls.
        devnum = functoret_devnumfrom_routdevtable(ldpnegname)
        ' Only the first loopback row returned is used; a null ip is turned into "" so that the
        ' test below falls through to the next-hop branch.
        cmd = New OleDbCommand("select ip from " & riptbl & " where int_name like 'loopback%' and ref=" & devnum, con)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            strsrc_ip = IIf(IsDBNull(dr(0)), "", dr(0))
        End If
        dr.Close()

        ' The bound-address list is built before the branch because both output layouts end with
        ' it.
        alllocaladdresses = functoret_alladdressofneg(devnum)


        ' "UA" is the database marker for an unassigned value, so an unassigned loopback is
        ' treated the same as a missing one.
        If strsrc_ip <> "" And strsrc_ip <> "UA" Then
            bufer = "Peer LDP Ident: " & strsrc_ip & ":0;  Local LDP Ident " & strldpident & ":0" & vbCrLf & _
            "TCP connection: " & strsrc_ip & ".646 - " & strldpident & ".17752" & vbCrLf & _
            "State: Oper; Msgs sent/rcvd: 15/15; Downstream" & vbCrLf & _
            "Up time: 00:05:24" & vbCrLf & _
            "LDP discovery sources:"

            ' In the loopback branch a missing link row leaves the text ending at "LDP discovery
            ' sources:", with no source line and no bound addresses.
            ipaddlist = functo_retldpneighboripaddr(devnum)
            If ipaddlist <> "" Then
                temparr = Split(ipaddlist, "#")
                nexthopaddr = temparr(0)
                nexthopintname = temparr(1)

                ' strldpintname is the caller's local interface name, and it is paired here with
                ' the neighbor's address.
                bufer = bufer & vbCrLf & strldpintname & ", Src IP addr: " & nexthopaddr & vbCrLf & _
                "Addresses bound to peer LDP Ident:" & vbCrLf & alllocaladdresses

            End If

        Else
            ' With no usable loopback, the neighbor's link address serves as both the peer LDP
            ' ident and the TCP endpoint.
            ipaddlist = functo_retldpneighboripaddr(devnum)
            If ipaddlist <> "" Then
                temparr = Split(ipaddlist, "#")
                nexthopaddr = temparr(0)
                nexthopintname = temparr(1)
                bufer = "Peer LDP Ident: " & nexthopaddr & ":0;  Local LDP Ident " & strldpident & ":0" & vbCrLf & _
              "TCP connection: " & nexthopaddr & ".646 - " & strldpident & ".17752" & vbCrLf & _
              "State: Oper; Msgs sent/rcvd: 15/15; Downstream" & vbCrLf & _
              "Up time: 00:05:24" & vbCrLf & _
              "LDP discovery sources:" & vbCrLf & strldpintname & ", Src IP addr: " & nexthopaddr & vbCrLf & _
              "Addresses bound to peer LDP Ident:" & vbCrLf & alllocaladdresses
            End If

        End If

        Return bufer

    End Function

    Private Function functoret_alladdressofneg(ByVal dev_id As Integer) As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim tempstr() As String
        Dim endstring As String
        Dim tempipstr As String
        Dim c2 As Integer
        ReDim tempstr(0)

        cmd = New OleDbCommand("select ip from " & riptbl & " where ref=" & dev_id, con)
        dr = cmd.ExecuteReader()
        Do While dr.Read()

            tempipstr = dr(0)
            If tempipstr <> "UA" Then
                ' The array always keeps one empty spare slot at its end: each value fills the
                ' last slot and then the array grows by one.
                tempstr(UBound(tempstr)) = tempipstr
                ReDim Preserve tempstr(UBound(tempstr) + 1)
            End If

        Loop
        dr.Close()

        endstring = ""

        ' A UBound of 0 means only the spare slot exists, so no address was found and "" is
        ' returned; the loop stops before the spare slot.
        If UBound(tempstr) > 0 Then

            For c2 = 0 To UBound(tempstr) - 1
                endstring = endstring & tempstr(c2) & " "
            Next
        End If

        Return endstring

    End Function

    ''' <summary>
    ''' Finds the first row of dev_id whose next hop is deviceused, which is the neighbor's own
    ''' interface facing the current device, and returns it as "ip#int_name". When no row matches,
    ''' ipaddlist stays Nothing, which VB's string comparison treats as equal to "", so the callers'
    ''' &lt;&gt; "" test skips it.
    ''' </summary>
    Private Function functo_retldpneighboripaddr(ByVal dev_id As Integer) As String

        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim ipaddlist As String

        cmd = New OleDbCommand("select int_name,ip,next_hop_intname from " & riptbl & " where next_hop_devname=? and ref=" & dev_id, con)
        ' OleDb binds "?" parameters by position, and a Nothing device name is sent as "".
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            ipaddlist = dr(1) & "#" & dr(0)
        End If
        dr.Close()

        Return ipaddlist

    End Function

    ''' <summary>
    ''' Writes an interface table for deviceused into buffer1 and replaces any previous content. If
    ''' the device name is not found, devnum stays 0 and the MPLS query runs for device 0.
    ''' </summary>
    Private Sub mpls_interface_det()
        Dim devnum As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim int_ldp_enable As Boolean
        Dim inli, int_tev, msg As String

        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            devnum = dr(0)
        End If
        dr.Close()


        ' Columns are read by position: 1 is the interface name, 2 is the LDP-enabled flag, and 3
        ' is the tunnel or protocol text, where null is read as "".
        cmd = New OleDbCommand("select * from MPLS_prot_det where dev_num=" & devnum, con)
        dr = cmd.ExecuteReader

        If dr.HasRows Then
            msg = "Interface             IP          Tunnel  Operational"

            Do While dr.Read()
                inli = dr(1)
                int_ldp_enable = dr(2)
                int_tev = IIf(IsDBNull(dr(3)), "", dr(3))

                ' Only LDP-enabled rows whose third column is empty or "ldp" produce a line, so
                ' other rows are dropped silently and the table can end up holding only its
                ' header.
                If int_ldp_enable = True And int_tev = "" Then

                    ' The name is padded to 22 characters so the flags line up under the header;
                    ' for example "FastEthernet0/0" (15 characters) gets 7 spaces.
                    msg = msg & vbCrLf & inli & Space(22 - Len(inli)) & "Yes         No        Yes"

                ElseIf int_ldp_enable = True And int_tev = "ldp" Then
                    msg = msg & vbCrLf & inli & Space(22 - Len(inli)) & "Yes (ldp)   No        Yes"

                End If

            Loop

            dr.Close()

        Else
            msg = "MPLS is not configured on the interface or MPLS protocol LDP is not configured"
            dr.Close()

        End If

        buffer1 = msg & vbCrLf

    End Sub

    ''' <summary>
    ''' Returns True and writes a frame-relay configuration block to buffer1 when map rows exist for
    ''' deviceused and interface_type. Otherwise it reads the interface's encapsulation name and
    ''' returns False without touching buffer1.
    ''' </summary>
    Private Function condtocheck_encapsulation_isframe_relay(ByVal showquery As String) As Boolean
        Dim iseframerelay As Boolean = False
        Dim cmd As OleDbCommand
        Dim dataadapter As OleDbDataAdapter
        Dim comment As String
        Dim soaceip As String = ""
        Dim dr, dr1 As OleDbDataReader
        Dim dt As New DataTable
        Dim subint_ip As String
        Dim is_speeder_cmd As Boolean
        Dim encap_type, dlci_no, subint_mask, descstring, strinterface As String
        Dim subint_num As Integer

        dataadapter = New OleDbDataAdapter("SELECT " & frmaptble & ".subint_num, " & frmaptble & ".subint_ip, " & frmaptble & ".subint_mask," & frmaptble & ".dlci_num," & frmaptble & ".shutdown," & frmaptble & ".description FROM (" & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & frmaptble & " ON " & friptble & ".int_index = " & frmaptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name =  ? ", con)
        dataadapter.SelectCommand.Parameters.AddWithValue("?", If(deviceused, ""))
        dataadapter.SelectCommand.Parameters.AddWithValue("?", If(interface_type, ""))

        dataadapter.Fill(dt)
        If dt.Rows.Count > 0 Then
            iseframerelay = True
            ' The main interface address comes from column 4 of a SELECT *, so it depends on the
            ' column order of the joined int_device and int_det tables.
            cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_name=?", con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd.Parameters.AddWithValue("?", If(interface_type, ""))
            dr1 = cmd.ExecuteReader
            dr1.Read()
            soaceip = dr1(4)
            dr1.Close()

            buffer1 = "interface " & interface_type & vbCrLf & "ip address " & soaceip & vbCrLf & "encapsulation frame-relay" & vbCrLf & "no shut" & vbCrLf & "!"
            For Each row As DataRow In dt.Rows
                ' Row positions follow the select list above: 0 subinterface number, 1 ip, 2 mask,
                ' 3 DLCI, 4 shutdown flag, 5 description.
                subint_num = row(0)
                subint_ip = row(1)
                subint_mask = row(2)
                dlci_no = row(3)
                is_speeder_cmd = row(4)
                descstring = row(5)
                ' A subinterface number of -1 marks an entry without a subinterface; otherwise,
                ' for example, Serial0/0 with number 2 becomes "Serial0/0.2 Point-to-Point".
                If subint_num = -1 Then
                    strinterface = interface_type & " Sub Interface NA"
                Else
                    strinterface = interface_type & "." & subint_num & " Point-to-Point"
                End If

                ' Each field starts as "Unassigned" and is replaced by the column value only when
                ' that value is not the "UA" marker.
                subint_ip = "Unassigned"
                subint_mask = "Unassigned"
                descstring = "Unassigned"

                If CStr(row(1)) <> "UA" Then
                    subint_ip = CStr(row(1))
                End If
                If CStr(row(2)) <> "UA" Then
                    subint_mask = CStr(row(2))
                End If
                ' A DLCI of "0" is shown as Unassigned.
                If dlci_no = "0" Then
                    dlci_no = "Unassigned"
                Else
                    dlci_no = dlci_no
                End If
                ' A False value in the shutdown column produces "shutdown", and True produces "no
                ' shut".
                If is_speeder_cmd = False Then
                    comment = "shutdown"
                Else
                    comment = "no shut"
                End If

                If CStr(row(5)) <> "UA" Then
                    descstring = CStr(row(5))

                End If
                buffer1 = buffer1 & vbCrLf & "interface " & strinterface
                buffer1 = buffer1 & vbCrLf & "description " & descstring
                buffer1 = buffer1 & vbCrLf & "ip address " & subint_ip & " mask address " & subint_mask
                buffer1 = buffer1 & vbCrLf & "frame-relay interface-dlci " & dlci_no
                buffer1 = buffer1 & vbCrLf & comment & vbCrLf & "!"
            Next

            buffer1 = buffer1 & vbCrLf
            iseframerelay = True

        Else
            ' With no map rows, the interface's short encapsulation name is the only thing
            ' checked.
            cmd = New OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd.Parameters.AddWithValue("?", If(interface_type, ""))
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                encap_type = dr(0)
                dr.Close()
                If encap_type = "framerelay" Then
                    showquery = showquery & " " & "framerelay"

                End If
            End If
            iseframerelay = False

            dr.Close()

        End If
        dataadapter.Dispose()
        Return iseframerelay
    End Function

    ''' <summary>
    ''' Rebuilds PVST data for deviceused. It empties temppvst, calls remove_redundant_connection,
    ''' and then, for each VLAN other than 0 in ascending order, asks functofind_rootswitchforpvst
    ''' for the root details and takes the first "#"-separated field as destport. When the result
    ''' contains no "#", destport keeps the value from the previous VLAN.
    ''' </summary>
    Private Sub proctosel_desport_forpvst()

        Dim destport As String = ""
        Dim rootswdevnum As Integer
        Dim cmd As OleDbCommand
        ' Clearing first keeps rows from an earlier run from mixing with the new ones.
        cmd = New OleDbCommand("delete * from temppvst", con)
        cmd.ExecuteNonQuery()

        remove_redundant_connection()

        cmd = New OleDbCommand("select vlan_num,vlan_name from pvst_info where vlan_num<>0  and devname=? order by vlan_num ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim dr = cmd.ExecuteReader
        Do While dr.Read()
            Dim onevlannum As Integer = dr(0)
            Dim vlanname As String = dr(1)

            Dim rootswitchdet As String = functofind_rootswitchforpvst(onevlannum)
            Dim tempstrar() As String = Split(rootswitchdet, "#")

            If (UBound(tempstrar) > 0) Then
                destport = tempstrar(0)
            End If

            rootswdevnum = functofnddevid(destport)

            If destport <> "" Then

            End If
        Loop
        dr.Close()

    End Sub

    ''' <summary>
    ''' Fills temppvst for VLAN spvlannum, treating brdgdevname as the root. Every linked port of
    ''' the root is stored as a designated root-switch port. Then, for each direct neighbor, each of
    ''' its links is classified. A link back to the root becomes a root port. For any other link, a
    ''' link to another first-ring neighbor is passed to insertupdatestptblforpvst. For every such
    ''' other link, the far device also elects, among its first-ring neighbors that run the VLAN,
    ''' the one with the lowest priority, or the lowest MAC when priorities are at the default. If
    ''' that winner is the current neighbor, the far device's port toward it is stored as a root
    ''' port.
    ''' </summary>
    Private Sub condfor_pvst1(ByVal brdgdev_ind As Integer, ByVal brdgdevname As String, ByVal spvlannum As Integer)
        Dim wmacaddr As String
        Dim cmd, cmd1, cmd2 As OleDbCommand
        Dim dr, dr1, dr2 As OleDbDataReader
        Dim counter As Integer
        Dim setdevnameforloop(0) As String
        Dim setdevindex As Integer
        Dim macaddressvalue() As String
        Dim setbridgpriority(0) As Long
        Dim rootpresflag As Boolean
        Dim counter4, counter3, counter5, counter6 As Integer

        ReDim macaddressvalue(0)

        cmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & brdgdev_ind & " and next_hop_devname<>'UA'", con)
        dr = cmd.ExecuteReader

        Do While dr.Read()
            Dim devn As String
            devn = dr(1)
            setdevnameforloop(UBound(setdevnameforloop)) = devn
            ' Concatenating True writes the literal True into the SQL text as a Boolean value.
            cmd1 = New OleDbCommand("insert into temppvst(rootswitch,devname,ports,desport,vlannum) values(" & True & ",'" & brdgdevname & "','" & dr(0) & "'," & True & "," & spvlannum & ")", con)
            cmd1.ExecuteNonQuery()

            ' setdevnameforloop uses the same spare-last-slot pattern, so the loops run to UBound
            ' - 1.
            ReDim Preserve setdevnameforloop(UBound(setdevnameforloop) + 1)

        Loop
        dr.Close()

        For counter3 = 0 To UBound(setdevnameforloop) - 1

            setdevindex = functofnddevid(setdevnameforloop(counter3))

            cmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & setdevindex & " and next_hop_devname<>'UA' order by next_hop_devname", con)
            dr = cmd.ExecuteReader

            Do While dr.Read()
                rootpresflag = False

                Dim rootsrcdevname As String = dr(1)

                If rootsrcdevname = brdgdevname Then
                    cmd = New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & spvlannum & ")", con)
                    cmd.Parameters.AddWithValue("?", setdevnameforloop(counter3))
                    cmd.Parameters.AddWithValue("?", dr(0))
                    cmd.ExecuteNonQuery()
                Else
                    For counter = 0 To UBound(setdevnameforloop) - 1
                        If rootsrcdevname = setdevnameforloop(counter) Then
                            Dim setdes_destination As String

                            setdes_destination = setdevnameforloop(counter3) & "#" & dr(0)
                            Dim setsrcport As String = rootsrcdevname & "#" & dr(2)
                            insertupdatestptblforpvst(setdes_destination, setsrcport, spvlannum)
                            rootpresflag = True
                            Exit For


                        End If
                    Next

                    ReDim setbridgpriority(0)
                    ReDim macaddressvalue(0)
                    ' setdevindex now refers to the far device, and the queries at the election
                    ' step reuse it.
                    setdevindex = functofnddevid(dr(1))
                    cmd1 = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & setdevindex & " and next_hop_devname<>'UA' order by next_hop_devname", con)
                    dr1 = cmd1.ExecuteReader
                    Do While dr1.Read()
                        ' For each far-device link that reaches a first-ring neighbor with this
                        ' VLAN in pvst_info, that neighbor's priority and MAC are appended; Exit
                        ' For stops after the first matching name.
                        For counter4 = 0 To UBound(setdevnameforloop) - 1
                            If dr1(1) = setdevnameforloop(counter4) Then
                                cmd2 = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & spvlannum, con)
                                cmd2.Parameters.AddWithValue("?", dr1(1))
                                dr2 = cmd2.ExecuteReader
                                If dr2.HasRows Then
                                    dr2.Read()
                                    setbridgpriority(UBound(setbridgpriority)) = func_tofindpriority(dr1(1), spvlannum)
                                    ReDim Preserve setbridgpriority(UBound(setbridgpriority) + 1)

                                    macaddressvalue(UBound(macaddressvalue)) = functofndmacadd(dr1(1))
                                    ReDim Preserve macaddressvalue(UBound(macaddressvalue) + 1)
                                    dr2.Close()
                                    Exit For
                                End If
                                dr2.Close()
                            End If
                        Next

                        ' When the far device links back to the current neighbor, the neighbor's
                        ' interface on that link is stored as a designated port.
                        If dr1(1) = setdevnameforloop(counter3) Then

                            cmd1 = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & spvlannum & ")", con)
                            cmd1.Parameters.AddWithValue("?", dr1(1))
                            cmd1.Parameters.AddWithValue("?", dr1(2))
                            cmd1.ExecuteNonQuery()
                        End If
                    Loop
                    dr1.Close()

                    Dim leastkey As Long
                    Dim definedroot As String

                    ' The minimum is taken over filled slots only. If nothing was collected, slot
                    ' 0 holds 0, which goes to the default branch.
                    leastkey = setbridgpriority(0)
                    For counter6 = 0 To UBound(setbridgpriority) - 1
                        If setbridgpriority(counter6) < leastkey Then
                            leastkey = setbridgpriority(counter6)

                        End If
                    Next

                    ' A result of 0 or 32768 is treated as the default priority, and the tie is
                    ' broken by the smallest MAC string. For example, priorities 32768 and 4096
                    ' give 4096, which goes to the Else branch instead.
                    If leastkey = 0 Or leastkey = 32768 Then

                        leastkey = 32768
                        wmacaddr = macaddressvalue(0)
                        For counter5 = 0 To UBound(macaddressvalue) - 1
                            If macaddressvalue(counter5) < wmacaddr Then
                                wmacaddr = macaddressvalue(counter5)
                            End If

                        Next

                        ' The winning MAC is mapped back to a device name, and a root port is
                        ' stored only when that device is the current neighbor.
                        cmd2 = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
                        cmd2.Parameters.AddWithValue("?", If(wmacaddr, ""))
                        dr2 = cmd2.ExecuteReader()
                        If dr2.HasRows Then
                            dr2.Read()
                            If dr2(0) = setdevnameforloop(counter3) Then
                                ' The far device's interface toward the current neighbor becomes
                                ' its root port, with dr(1) being the far device's name.
                                cmd1 = New OleDbCommand("select int_name,next_hop_intname from temptbl where next_hop_devname=? and ref=" & setdevindex, con)
                                cmd1.Parameters.AddWithValue("?", setdevnameforloop(counter3))
                                dr1 = cmd1.ExecuteReader

                                If dr1.HasRows Then
                                    dr1.Read()

                                    cmd = New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & spvlannum & ")", con)
                                    cmd.Parameters.AddWithValue("?", dr(1))
                                    cmd.Parameters.AddWithValue("?", dr1(0))
                                    cmd.ExecuteNonQuery()
                                End If
                                dr1.Close()


                            End If
                        End If
                        dr2.Close()
                    Else

                        ' With a non-default minimum, the device is found by priority through
                        ' functofinddevname, and this path reads its link from riptbl rather than
                        ' temptbl.
                        definedroot = functofinddevname(leastkey)
                        If definedroot = setdevnameforloop(counter3) Then
                            Dim querystring As String


                            querystring = "select int_name,next_hop_intname from " & riptbl & " where next_hop_devname=? and ref=" & setdevindex
                            cmd1 = New OleDbCommand(querystring, con)
                            cmd1.Parameters.AddWithValue("?", setdevnameforloop(counter3))
                            dr1 = cmd1.ExecuteReader

                            If dr1.HasRows Then
                                dr1.Read()


                                cmd = New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & spvlannum & ")", con)
                                cmd.Parameters.AddWithValue("?", dr(1))
                                cmd.Parameters.AddWithValue("?", dr1(0))
                                cmd.ExecuteNonQuery()
                            End If
                            dr1.Close()
                        End If
                    End If

                End If


            Loop
            dr.Close()
        Next

    End Sub


End Module
