' Builds the PVST spanning-tree port roles for one VLAN in the temppvst table and renders them as
' text rows in the shared buffer1 string. proctosel_desport_forpvst1 drives the build. It empties
' temppvst, finds the root switch, and walks each device's temptbl neighbour rows. Shared links
' are settled by insertupdatestptblforpvst (priority, then MAC) or by condfor_pvst.
' fetch_pvstinfo_forrootswitch packs the root's timers into a '#'-separated string, which
' display_spanningtree_pvstinfo_fordeviceused unpacks for the header before port rows are
' appended. All routines share the module-level con connection, and several read deviceused and
' buffer1.
Imports System.Data.OleDb
Partial Module Modcon
    ''' <summary>
    ''' For device index tmpdevind, appends a row to buffer1 for each temptbl interface that has a
    ''' temppvst row for vlannum, both roles shown BLK. Port lookups use deviceused while interface
    ''' and neighbour lookups use tmpdevind, so rows line up only when both name the same device.
    ''' </summary>
    Private Function display_otherdesportdet(ByVal tmpdevind As Integer, ByVal vlannum As Integer) As String
        Dim com As OleDbCommand
        Dim dr, dr1, dr2 As OleDbDataReader
        Dim rd_desportcost As Long
        Dim nxthopswid As String
        Dim tmpstr, str As String
        Dim tmpport(0) As String
        Dim i, j, pidlen As Integer
        ' Each read fills the slot at UBound and then grows the array, so the last slot always
        ' stays empty and the loop below stops at UBound - 1. Example: two rows give tmpport(0),
        ' tmpport(1) and an empty tmpport(2).
        com = New OleDbCommand("select int_name from temptbl where ref=" & tmpdevind & " order by int_name", con)
        dr = com.ExecuteReader
        Do While dr.Read
            tmpport(UBound(tmpport)) = dr(0)
            ReDim Preserve tmpport(UBound(tmpport) + 1)
        Loop
        dr.Close()
        For j = 0 To UBound(tmpport) - 1
            com = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
            com.Parameters.AddWithValue("@devname", If(deviceused, ""))
            com.Parameters.AddWithValue("@ports", If(tmpport(j), ""))
            dr = com.ExecuteReader()
            If dr.HasRows = True Then
                dr.Read()
                rd_desportcost = dr(0)
            Else
                ' With no stp_portinfo row the value falls back to 128: 8 \ 1 is integer division
                ' giving 8, times 16.
                rd_desportcost = (8 \ 1) * 16
            End If
            dr.Close()
            pidlen = CInt(CStr(rd_desportcost))
            ' pidlen is the digit count of the cost, which sets the Space(10 - pidlen) gap after it.
            pidlen = Len(CStr(pidlen))
            com = New OleDbCommand("select ports from temppvst where devname=? and ports=? and vlannum=" & vlannum, con)
            com.Parameters.AddWithValue("@devname", If(deviceused, ""))
            com.Parameters.AddWithValue("@ports", If(tmpport(j), ""))
            dr = com.ExecuteReader
            If dr.HasRows = True Then
                dr.Read()
                com = New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & tmpdevind, con)
                com.Parameters.AddWithValue("@int_name", If(tmpport(j), ""))
                dr1 = com.ExecuteReader
                If dr1.HasRows Then
                    dr1.Read()
                    nxthopswid = dr1(0)
                    ' A neighbour counts as running PVST only if pvst_info has a row for it on
                    ' this VLAN; the row's contents are not used.
                    com = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, con)
                    com.Parameters.AddWithValue("@devname", If(nxthopswid, ""))
                    dr2 = com.ExecuteReader
                    If dr2.HasRows Then
                        dr2.Read()
                        ' Fixed text fills Role, Sts and Cost (Cost always 19); the stp_portinfo
                        ' value goes under Prio.Nbr, padded to ten characters. Example: 128 has
                        ' three digits, so seven spaces precede P2p.
                        str = tmpport(j) & Space(2) & "NDP     " & "BLK   " & "19" & "    " & rd_desportcost _
                         & Space(10 - pidlen) & "P2p"
                        buffer1 = buffer1 & vbCrLf & str
                    Else
                        str = tmpport(j) & Space(2) & "Altn    " & "BLK   " & "19" & "    " & rd_desportcost _
                         & Space(10 - pidlen) & "P2p"
                        buffer1 = buffer1 & vbCrLf & str
                    End If
                    dr2.Close()
                End If
                dr1.Close()
            End If
            dr.Close()
        Next
    End Function
    ''' <summary>
    ''' Builds row text for ports of deviceused flagged as root port and returns it rather than
    ''' appending to buffer1. Each pass overwrites rd_rootport, so only the last flagged port with a
    ''' temptbl neighbour row is returned, and the empty string is returned when there is none.
    ''' </summary>
    Private Function display_rootportdet(ByVal tmpdevind As Integer, ByVal vlannum As Integer) As String
        Dim com As OleDbCommand
        Dim dr, dr1, dr2 As OleDbDataReader
        Dim rd_rootport As String = ""
        Dim rd_pid As String
        Dim rd_rootportcost As Long
        Dim rd_rtswintname, nxthopswid As String
        Dim pidlen As Integer
        ' The Yes flag is written into the SQL text rather than bound as a parameter.
        com = New OleDbCommand("select ports from temppvst where devname=?" & " and rootport=" & "Yes", con)
        com.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr = com.ExecuteReader
        Do While dr.Read
            rd_pid = dr(0)
            com = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
            com.Parameters.AddWithValue("@devname", If(deviceused, ""))
            com.Parameters.AddWithValue("@ports", If(rd_pid, ""))
            dr1 = com.ExecuteReader()
            If dr1.HasRows = True Then
                dr1.Read()
                rd_rootportcost = dr1(0)
            Else
                rd_rootportcost = (8 \ 1) * 16
            End If
            dr1.Close()
            pidlen = CInt(CStr(rd_rootportcost))
            pidlen = Len(CStr(pidlen))
            com = New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & tmpdevind, con)
            com.Parameters.AddWithValue("@int_name", If(rd_pid, ""))
            dr1 = com.ExecuteReader
            If dr1.HasRows Then
                dr1.Read()
                nxthopswid = dr1(0)
                com = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, con)
                com.Parameters.AddWithValue("@devname", If(nxthopswid, ""))
                dr2 = com.ExecuteReader
                ' RP FWD when the neighbour has a pvst_info row on this VLAN, otherwise Altn BLK,
                ' in the same column layout as the other row builders.
                If dr2.HasRows Then
                    dr2.Read()
                    rd_rootport = rd_pid & Space(2) & "RP      " & "FWD   " & "19" & "    " & rd_rootportcost _
                     & Space(10 - pidlen) & "P2p"
                Else
                    rd_rootport = rd_pid & Space(2) & "Altn    " & "BLK   " & "19" & "    " & rd_rootportcost _
                     & Space(10 - pidlen) & "P2p"
                End If
                dr2.Close()
            End If
            dr1.Close()
        Loop
        dr.Close()
        Return rd_rootport
    End Function
    ''' <summary>
    ''' Replaces buffer1 with the VLAN header block, then appends one row per root-switch interface.
    ''' strpvstinfo must have the name#hello#forward#maxage#priority layout from
    ''' fetch_pvstinfo_forrootswitch; the last element of rtswintname is never printed.
    ''' </summary>
    Private Sub display_spanningtree_pvstinfo_fordeviceused(ByVal vlannum As Integer, ByVal strpvstinfo As String, ByVal rtswintname() As String, ByVal rtmacaddr As String)
        Dim rd_rtswid As String
        Dim maxage, holdtime, fstimer As Integer
        Dim ridval As Long
        Dim com As OleDbCommand
        Dim dr, dr1, dr2 As OleDbDataReader
        Dim rd_portpriority As Long
        Dim rtswintnm, nxthopswid As String
        Dim procstr() As String
        ' Fields are taken by position and converted implicitly; procstr(1) is the hello time even
        ' though it lands in holdtime. "SW1#2#15#20#32768" gives hello 2, forward delay 15, max
        ' age 20, priority 32768.
        procstr = Split(strpvstinfo, "#")
        rd_rtswid = procstr(0)
        holdtime = procstr(1)
        fstimer = procstr(2)
        maxage = procstr(3)
        ridval = procstr(4)
        Dim rtdevind As Integer
        rtdevind = functofnddevid(rd_rtswid)
        Dim pidlen, i As Integer
        Dim rd_interface As String
        Dim str As String

        ' ToString("0000") zero-pads the VLAN, so VLAN 10 prints as VLAN0010; the Cost line is
        ' fixed at 19 and the address comes from rtmacaddr.
        rd_interface = "VLAN" & vlannum.ToString("0000") & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & "Root ID Priority " & ridval & vbCrLf & "Address " & rtmacaddr & vbCrLf & "Cost 19" & vbCrLf & "Hello Time " & holdtime & " sec Max Age " & maxage & " sec Forward Delay " & fstimer & " sec"
        buffer1 = rd_interface
        str = "Interface        Role    Sts   Cost  Prio.Nbr  Type"
        buffer1 = buffer1 & vbCrLf & str

        ' Every row here is a root-switch port, so stp_portinfo is keyed by rd_rtswid, and
        ' interfaces without a temptbl row for rtdevind produce no row.
        For i = 0 To UBound(rtswintname) - 1
            rtswintnm = rtswintname(i)
            com = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
            com.Parameters.AddWithValue("@devname", If(rd_rtswid, ""))
            com.Parameters.AddWithValue("@ports", If(rtswintnm, ""))
            dr = com.ExecuteReader()
            If dr.HasRows = True Then
                dr.Read()
                rd_portpriority = dr(0)
            Else
                rd_portpriority = (8 \ 1) * 16
            End If
            dr.Close()
            pidlen = CInt(CStr(rd_portpriority))
            pidlen = Len(CStr(pidlen))
            com = New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & rtdevind, con)
            com.Parameters.AddWithValue("@int_name", If(rtswintnm, ""))
            dr = com.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                nxthopswid = dr(0)
                com = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, con)
                com.Parameters.AddWithValue("@devname", If(nxthopswid, ""))
                dr1 = com.ExecuteReader
                If dr1.HasRows Then
                    dr1.Read()
                    str = rtswintnm & Space(2) & "Desg    " & "FWD   " & "19" & "    " & rd_portpriority _
                     & Space(10 - pidlen) & "P2p"
                    buffer1 = buffer1 & vbCrLf & str
                Else
                    str = rtswintnm & Space(2) & "Altn    " & "BLK   " & "19" & "    " & rd_portpriority _
                     & Space(10 - pidlen) & "P2p"
                    buffer1 = buffer1 & vbCrLf & str
                End If
                dr1.Close()
            End If
            dr.Close()
        Next
    End Sub
    ''' <summary>
    ''' Returns the root switch's name, hello time, forward delay, max age and priority joined by
    ''' '#', in the order the header builder reads them. Without a rootswitch row the name is empty
    ''' and the integers stay 0, giving "#0#0#0#0".
    ''' </summary>
    Private Function fetch_pvstinfo_forrootswitch(ByVal vlannum As Integer) As String
        Dim com As OleDbCommand
        Dim dr, dr1 As OleDbDataReader
        Dim hellotime, fwtime, maxage As Integer
        Dim priority As Long
        Dim rd_rtswid As String
        Dim procstr(8) As String
        rd_rtswid = ""
        com = New OleDbCommand("select devname from temppvst where rootswitch=Yes and vlannum=" & vlannum, con)
        dr = com.ExecuteReader
        If dr.HasRows() = True Then
            dr.Read()
            rd_rtswid = (dr(0))
            com = New OleDbCommand("select hello_time,forward_time,max_age,switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, con)
            com.Parameters.AddWithValue("@devname", If(rd_rtswid, ""))
            dr1 = com.ExecuteReader
            If dr1.HasRows Then
                dr1.Read()
                hellotime = dr1(0)
                fwtime = dr1(1)
                maxage = dr1(2)
                ' Zero timers are replaced field by field with 2, 15 and 20 seconds; the stored
                ' priority is used as is, even when zero.
                If hellotime = 0 Then
                    hellotime = 2
                End If
                If fwtime = 0 Then
                    fwtime = 15
                End If
                If maxage = 0 Then
                    maxage = 20
                End If
                priority = dr1(3)
            Else
                hellotime = 2
                maxage = 20
                fwtime = 15
                priority = 32768
            End If
            dr1.Close()
        End If
        dr.Close()
        ' Each of the first four pieces carries its own trailing '#', so the result has four
        ' separators and five fields.
        procstr(0) = rd_rtswid & "#"
        procstr(1) = hellotime & "#"
        procstr(2) = fwtime & "#"
        procstr(3) = maxage & "#"
        procstr(4) = priority
        Return String.Concat(procstr(0), procstr(1), procstr(2), procstr(3), procstr(4))
    End Function
    ''' <summary>
    ''' Rebuilds temppvst for one VLAN after clearing rows of every VLAN. For each device from
    ''' insert_pvsttable, a link straight to the root becomes a rootport row, a link to another
    ''' listed device goes to insertupdatestptblforpvst, and any other link goes to condfor_pvst.
    ''' Without a root name, only the clearing and lookups run.
    ''' </summary>
    Private Sub proctosel_desport_forpvst1(ByVal vlannum As Integer)
        Dim tmpdevind, vnum As Integer
        Dim tmprtswid As String = ""
        Dim com As OleDbCommand
        Dim dr As OleDbDataReader
        Dim testdev As String
        Dim tmpdevname2, tmpdevname3 As String
        Dim nxthopswid As String
        Dim devflag As Boolean
        Dim tmpdevname As String
        Dim tmpdevind1 As Integer
        Dim fetstr As String
        Dim vlname As String
        Dim spvlnum As Integer
        Dim tmpdevname1(0) As String
        Dim i, j As Integer
        com = New OleDbCommand("delete * from temppvst", con)
        com.ExecuteNonQuery()
        Dim strfetinf As String
        Dim strbridgeinf(), rootswid As String
        Dim rtdevind As Integer

        Call remove_redundant_connection()

        vlname = functoret_vlanname(vlannum)
        spvlnum = vlannum
        fetstr = functofind_rootswitchforpvst(spvlnum)
        strbridgeinf = Split(fetstr, "#")
        ' The root name is taken only when the string splits into at least two fields; otherwise
        ' tmprtswid stays empty and the block below is skipped.
        If UBound(strbridgeinf) > 0 Then
            tmprtswid = strbridgeinf(0)
        End If
        tmpdevind = functofnddevid(tmprtswid)
        If tmprtswid <> "" Then
            tmpdevname1 = insert_pvsttable(tmpdevind, tmprtswid, spvlnum)
            ' The last element of tmpdevname1 is not visited, as with the trailing-empty-slot
            ' arrays built in this module.
            For i = 0 To UBound(tmpdevname1) - 1
                tmpdevind1 = functofnddevid(tmpdevname1(i))
                ' Next hops named 'UA' are excluded, and sorting by neighbour name fixes the order
                ' links are processed.
                com = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & tmpdevind1 & " and next_hop_devname<>" & "'UA' order by next_hop_devname", con)
                dr = com.ExecuteReader
                Do While dr.Read
                    devflag = False
                    testdev = dr(1)
                    If testdev = tmprtswid Then
                        ' OleDb binds ? markers by position, not by name, so the AddWithValue
                        ' calls must follow the marker order; the rootport flag is the literal
                        ' text True from CStr(True).
                        com = New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & CStr(True) & "," & CStr(spvlnum) & ")", con)
                        com.Parameters.AddWithValue("@devname", If(tmpdevname1(i), ""))
                        com.Parameters.AddWithValue("@ports", dr(0))
                        com.ExecuteNonQuery()
                    Else
                        ' Pairs are passed as "device#port": this device with its int_name, and
                        ' the neighbour with next_hop_intname, its own port on the link.
                        For j = 0 To UBound(tmpdevname1) - 1
                            If testdev = tmpdevname1(j) Then
                                tmpdevname2 = tmpdevname1(i) & "#" & dr(0)
                                tmpdevname3 = testdev & "#" & dr(2)
                                Call insertupdatestptblforpvst(tmpdevname2, tmpdevname3, spvlnum)
                                devflag = True
                                Exit For
                            End If
                        Next
                        If devflag = False Then
                            Call condfor_pvst(testdev, tmpdevname1, tmpdevname1(i), spvlnum)
                        End If
                    End If
                Loop
                dr.Close()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Gives the designated port of a link to the end with the lower switch_priority; on equal
    ''' priority the lower MAC string wins, and equal MACs go to the second end. The winner's row is
    ''' deleted then reinserted with desport set, so a link seen from both sides leaves one row.
    ''' Example: 4096 against 32768 marks the first device's port.
    ''' </summary>
    Private Sub insertupdatestptblforpvst(ByVal s1 As String, ByVal s2 As String, ByVal vlannum As Integer)
        Dim stptoupd, stptoins As String
        Dim procstring1() As String
        Dim procstring2() As String
        Dim tmpdevname1, tmpdevname2 As String
        Dim swpriority1, swpriority2 As Long
        Dim com As OleDbCommand
        Dim dr As OleDbDataReader
        Dim tmpintname1, tmpintname2, macaddress1, macaddress2 As String
        procstring1 = Split(s1, "#")
        procstring2 = Split(s2, "#")
        tmpdevname1 = procstring1(0)
        tmpintname1 = procstring1(1)
        tmpdevname2 = procstring2(0)
        tmpintname2 = procstring2(1)
        '---------populating the priority values for the above fetched device and updating the lower priority one in temppvst---------------
        com = New OleDbCommand("select switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, con)
        com.Parameters.AddWithValue("@devname", If(tmpdevname1, ""))
        dr = com.ExecuteReader
        ' Without a pvst_info row the priority stays at the Long default 0, which beats any stored
        ' nonzero priority.
        If dr.HasRows Then
            dr.Read()
            swpriority1 = dr(0)
        End If
        dr.Close()
        com = New OleDbCommand("select switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, con)
        com.Parameters.AddWithValue("@devname", If(tmpdevname2, ""))
        dr = com.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            swpriority2 = dr(0)
        End If
        dr.Close()
        If swpriority1 < swpriority2 Then
            com = New OleDbCommand("delete from temppvst where devname=? and ports=? and vlannum=" & vlannum, con)
            com.Parameters.AddWithValue("@devname", If(tmpdevname1, ""))
            com.Parameters.AddWithValue("@ports", If(tmpintname1, ""))
            com.ExecuteNonQuery()
            com = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values" & _
                                   "(?,?," & CStr(True) & "," & vlannum & ")", con)
            com.Parameters.AddWithValue("@devname", If(tmpdevname1, ""))
            com.Parameters.AddWithValue("@ports", If(tmpintname1, ""))
            com.ExecuteNonQuery()
        ElseIf swpriority2 < swpriority1 Then
            com = New OleDbCommand("delete from temppvst where devname=? and ports=? and vlannum=" & vlannum, con)
            com.Parameters.AddWithValue("@devname", If(tmpdevname2, ""))
            com.Parameters.AddWithValue("@ports", If(tmpintname2, ""))
            com.ExecuteNonQuery()
            com = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values" & _
                                   "(?,?," & CStr(True) & "," & vlannum & ")", con)
            com.Parameters.AddWithValue("@devname", If(tmpdevname2, ""))
            com.Parameters.AddWithValue("@ports", If(tmpintname2, ""))
            com.ExecuteNonQuery()
        ElseIf swpriority1 = swpriority2 Then
            macaddress1 = functofndmacadd(tmpdevname1)
            macaddress2 = functofndmacadd(tmpdevname2)
            If macaddress1 < macaddress2 Then
                com = New OleDbCommand("delete from temppvst where devname=? and ports=? and vlannum = " & vlannum, con)
                com.Parameters.AddWithValue("@devname", If(tmpdevname1, ""))
                com.Parameters.AddWithValue("@ports", If(tmpintname1, ""))
                com.ExecuteNonQuery()
                com = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values" & _
                                        "(?,?," & CStr(True) & "," & vlannum & ")", con)
                com.Parameters.AddWithValue("@devname", If(tmpdevname1, ""))
                com.Parameters.AddWithValue("@ports", If(tmpintname1, ""))
                com.ExecuteNonQuery()
            Else
                com = New OleDbCommand("delete from temppvst where devname=? and ports=? and vlannum=" & vlannum, con)
                com.Parameters.AddWithValue("@devname", If(tmpdevname2, ""))
                com.Parameters.AddWithValue("@ports", If(tmpintname2, ""))
                com.ExecuteNonQuery()
                com = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values" & _
                                       "(?,?," & CStr(True) & "," & vlannum & ")", con)
                com.Parameters.AddWithValue("@devname", If(tmpdevname2, ""))
                com.Parameters.AddWithValue("@ports", If(tmpintname2, ""))
                com.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles a neighbour that is not in the device list. From its neighbour rows it records
    ''' priority and MAC of each listed neighbour running PVST on the VLAN, and stores a desport row
    ''' for tmpdevname1. When the lowest priority is 0 or 32768, the lowest MAC goes to
    ''' insertupdate_pvsttablefor_priorityzero.
    ''' </summary>
    Private Sub condfor_pvst(ByVal tmpnxthopdev As String, ByVal tmpdevname() As String, ByVal tmpdevname1 As String, ByVal spvlannum As Integer)
        Dim com As OleDbCommand
        Dim dr, dr1 As OleDbDataReader
        Dim smallmacadd, tmpdevind As Integer
        Dim tmpstr As String
        Dim rtswprio(0) As Long
        Dim rd1, rd2, mindevname As Long
        Dim macaddarr(0) As String
        Dim macnm As String
        tmpdevind = functofnddevid(tmpnxthopdev)
        com = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & tmpdevind & " and next_hop_devname<>" & "'UA' order by next_hop_devname", con)
        dr = com.ExecuteReader
        Do While dr.Read
            For i = 0 To UBound(tmpdevname) - 1
                If dr(1) = tmpdevname(i) Then
                    com = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & spvlannum, con)
                    com.Parameters.AddWithValue("@devname", dr(1))
                    dr1 = com.ExecuteReader
                    If dr1.HasRows Then
                        dr1.Read()
                        ' Both arrays grow together, so index k of each describes the same
                        ' neighbour and both keep an empty last slot.
                        rtswprio(UBound(rtswprio)) = func_tofindpriority(dr(1), spvlannum)
                        ReDim Preserve rtswprio(UBound(rtswprio) + 1)
                        macaddarr(UBound(macaddarr)) = functofndmacadd(dr(1))
                        ReDim Preserve macaddarr(UBound(macaddarr) + 1)
                        dr1.Close()
                        Exit For
                    End If
                    dr1.Close()
                End If
            Next
            ' dr(2) is tmpdevname1's own port on this link, so the row is stored under
            ' tmpdevname1.
            If dr(1) = tmpdevname1 Then
                com = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values" & _
                "(?,?," & CStr(True) & "," & spvlannum & ")", con)
                com.Parameters.AddWithValue("@devname", dr(1))
                com.Parameters.AddWithValue("@ports", dr(2))
                com.ExecuteNonQuery()
            End If
        Loop
        dr.Close()
        ' With no recorded neighbour, element 0 is the empty slot, so rd1 is 0 and the MAC branch
        ' runs with macaddarr(0) still Nothing.
        rd1 = rtswprio(0)
        For j = 0 To UBound(rtswprio) - 1
            If rtswprio(j) < rd1 Then
                rd1 = rtswprio(j)
            End If
        Next
        ' Priorities 32768 and 32768 give 32768 and reach the MAC tie-break; 32768 and 4096 give
        ' 4096 and skip it.
        If rd1 = 0 Or rd1 = 32768 Then
            rd1 = 32768
            macnm = macaddarr(0)
            For j = 0 To UBound(macaddarr) - 1
                If macaddarr(j) < macnm Then
                    macnm = macaddarr(j)
                End If
            Next
            insertupdate_pvsttablefor_priorityzero(tmpdevname1, tmpnxthopdev, spvlannum, macnm, tmpdevind)
        End If
    End Sub
    ''' <summary>
    ''' Adds a root-port row for tmpnxthopdev when the switch owning smallmacaddr is tmpdevname1;
    ''' otherwise nothing is written.
    ''' </summary>
    Private Sub insertupdate_pvsttablefor_priorityzero(ByVal tmpdevname1 As String, ByVal tmpnxthopdev As String, ByVal spvlannum As Integer, ByVal smallmacaddr As String, ByVal tmpdevind As Integer)
        Dim com As OleDbCommand
        Dim dr, dr2 As OleDbDataReader
        com = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
        com.Parameters.AddWithValue("@mac_addr", If(smallmacaddr, ""))
        dr = com.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            If dr(0) = tmpdevname1 Then
                ' tmpdevind is tmpnxthopdev's index, so int_name is that device's port toward
                ' tmpdevname1, and only the first such row is used.
                com = New OleDbCommand("select int_name,next_hop_intname from temptbl where next_hop_devname=? and ref=" & tmpdevind, con)
                com.Parameters.AddWithValue("@next_hop_devname", If(tmpdevname1, ""))
                dr2 = com.ExecuteReader
                If dr2.HasRows Then
                    dr2.Read()
                    com = New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values" & _
                                           "(?,?," & CStr(True) & "," & spvlannum & ")", con)
                    com.Parameters.AddWithValue("@devname", If(tmpnxthopdev, ""))
                    com.Parameters.AddWithValue("@ports", dr2(0))
                    com.ExecuteNonQuery()
                End If
                dr2.Close()
            End If
        End If
        dr.Close()
    End Sub
End Module
