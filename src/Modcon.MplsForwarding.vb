' Builds two text reports for the device named by the module-level deviceused and leaves each one
' in buffer1: an MPLS forwarding table and an LDP neighbour listing. Both read the interface and
' next-hop table whose name is in riptbl, over the shared connection con. The forwarding report
' must run in a fixed order. mpls_forwardingtabledet first clears stripaddarr and deviceinfoarr.
' The directly reached prefixes are then recorded in stripaddarr, and only after that does
' fetchotheripsofthe_nexthopdev walk one hop further. It skips any prefix already recorded, so
' each prefix is printed once. checkmplsenabled gates every interface that is reported.
Imports System.Data.OleDb
Imports System.Math
Partial Module Modcon
    ''' <summary>
    ''' Writes the forwarding table into buffer1. It starts with a header, then adds rows for
    ''' prefixes reached through each neighbour, then rows for prefixes one hop beyond those
    ''' neighbours.
    ''' </summary>
    Private Sub mpls_forwardingtabledet()
        Dim tmpqrystring As String
        Dim cmd As OleDbCommand
        Dim Dr As OleDbDataReader
        Dim strint1 As String
        Dim loopcntr As Integer
        Dim strtmpdevip As String
        Dim tmpdevname As String
        Dim strtmpipaddr As String
        Dim tmpdevipadd As String
        Dim strresult As String = ""
        ' Both arrays follow the same rule everywhere in this module: filled entries sit at 0 to
        ' UBound-1 and the last slot is always an empty spare. Resetting them here keeps the
        ' duplicate checks of an earlier report from leaking into this one.
        ReDim stripaddarr(0)
        ReDim deviceinfoarr(0)
        strint1 = ""
        strtmpipaddr = ""
        ' The number returned here is used as the ref key for every row of deviceused in riptbl.
        loopcntr = functoret_devnumfrom_routdevtable(deviceused)
        tmpqrystring = "select int_name,next_hop_devname,next_hopip from " & riptbl & " where ref=" & loopcntr & " and next_hop_devname<>'UA'"

        cmd = New OleDbCommand(tmpqrystring, con)
        ' The header's column gaps match the Space widths used in fetch_negipnetworkaddrdet: 11,
        ' 14, 22 and 22 characters.
        Dr = cmd.ExecuteReader()
        strresult = "Local Tag  Outgoing Tag  Prefix or tunnel Id   Out going interface   Next hop" & vbNewLine
        While Dr.Read()

            tmpdevname = Dr.Item(0)
            ' Only interfaces that pass checkmplsenabled add rows, and each row comes from the
            ' neighbour named in column 1 as seen through next-hop address column 2.
            If checkmplsenabled(Dr.Item(0), loopcntr, deviceused) = True Then

                tmpdevipadd = fetch_negipnetworkaddrdet(Dr.Item(1), Dr.Item(2), tmpdevname)
                strresult = strresult + tmpdevipadd
            Else
                strresult = ""
            End If


        End While
        Dr.Close()
        ' The device's own networks and the second hop are added only when the text built so far
        ' is non-empty.
        If strresult <> "" Then

            ' The device's own subnets go into stripaddarr so the second-hop pass does not list
            ' them as remote prefixes.
            tmpqrystring = "select ip,mask from " & riptbl & " where ref=" & loopcntr & " and ip<>'UA'"
            cmd = New OleDbCommand(tmpqrystring, con)
            Dr = cmd.ExecuteReader()
            While Dr.Read()
                strtmpdevip = Dr.Item(0)
                strtmpipaddr = Dr.Item(1)
                strtmpdevip = subnetanding(strtmpdevip, strtmpipaddr)
                ' Store in the spare slot, then grow by one, which keeps the spare-slot rule used
                ' by checknegipexistalready.
                stripaddarr(UBound(stripaddarr)) = strtmpdevip
                ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)
            End While
            Dr.Close()
            strint1 = fetchotheripsofthe_nexthopdev()
        End If
        ' A trailing newline is added even when both parts are empty.
        buffer1 = strresult & strint1 & vbNewLine

    End Sub

    ''' <summary>
    ''' Uses the same query and filtering as fetch_negipnetworkaddrdet, but the row it writes is
    ''' prefix, next-hop address and interface, with no label columns.
    ''' </summary>
    Private Function fetch_negipnetworkaddrdet1(ByVal strnegdevname As String, ByVal strnegip As String, ByVal strdevintname As String) As String
        Dim tmpqrystring As String
        Dim cmd As OleDbCommand
        Dim loopcntr As Integer
        Dim Dr As OleDbDataReader
        Dim tmplabel1, tmplabel2 As Integer
        Dim strnegipmaxconn As String
        Dim devroutingid As String
        Dim local_tag As String
        Dim outgoing_tag As String
        Dim strtmpoutintname As String
        fetch_negipnetworkaddrdet1 = ""
        strtmpoutintname = ""
        loopcntr = functoret_devnumfrom_routdevtable(strnegdevname)
        ' The ip<>? parameter leaves out the neighbour's row holding the next-hop address itself,
        ' so the link back to deviceused is not listed.
        tmpqrystring = "select * from " & riptbl & " where ref=" & loopcntr & " and ip<>?"
        cmd = New OleDbCommand(tmpqrystring, con)
        cmd.Parameters.AddWithValue("@ip", If(strnegip, ""))
        Dr = cmd.ExecuteReader()

        While Dr.Read()

            ' With select *, column 2 is treated as an interface name (checked for MPLS and for
            ' LOOPBACK), column 3 as an address and column 4 as its mask.
            If checkmplsenabled(Dr.Item(2), loopcntr, strnegdevname) = True Then
                local_tag = Dr.Item(2)
                outgoing_tag = Dr.Item(3)
                devroutingid = Dr.Item(4)
                strnegipmaxconn = Dr.Item(5)
                If outgoing_tag <> "UA" Then
                    tmplabel1 = generatempls_label()
                    tmplabel2 = generatempls_label()

                    If InStr(UCase(local_tag), "LOOPBACK") > 0 Then
                        outgoing_tag = outgoing_tag
                    Else
                        outgoing_tag = subnetanding(outgoing_tag, devroutingid)
                    End If

                    stripaddarr(UBound(stripaddarr)) = outgoing_tag
                    ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)

                    fetch_negipnetworkaddrdet1 = fetch_negipnetworkaddrdet1 & outgoing_tag & Space(22 - Len(outgoing_tag)) & strnegip & Space(22 - Len(strnegip)) & strdevintname & vbNewLine
                End If

            End If

        End While
        Dr.Close()
    End Function

    ''' <summary>
    ''' Returns one forwarding row for each MPLS-enabled interface on the neighbour strnegdevname,
    ''' not counting the interface at address strnegip. Each row carries two random labels, the
    ''' prefix, the local outgoing interface strdevintname and the next hop strnegip.
    ''' </summary>
    Private Function fetch_negipnetworkaddrdet(ByVal strnegdevname As String, ByVal strnegip As String, ByVal strdevintname As String) As String
        Dim tmpqrystring As String
        Dim cmd As OleDbCommand
        Dim loopcntr As Integer
        Dim Dr As OleDbDataReader
        Dim tmplabel1, tmplabel2 As Integer
        Dim strnegipmaxconn As String
        Dim devroutingid As String
        Dim local_tag As String
        Dim outgoing_tag As String
        Dim strtmpoutintname As String
        fetch_negipnetworkaddrdet = ""
        strtmpoutintname = ""
        loopcntr = functoret_devnumfrom_routdevtable(strnegdevname)
        tmpqrystring = "select * from " & riptbl & " where ref=" & loopcntr & " and ip<>?"
        cmd = New OleDbCommand(tmpqrystring, con)
        cmd.Parameters.AddWithValue("@ip", If(strnegip, ""))
        Dr = cmd.ExecuteReader()

        While Dr.Read()

            ' The interface check uses the neighbour's own device number and name, not those of
            ' deviceused.
            If checkmplsenabled(Dr.Item(2), loopcntr, strnegdevname) = True Then
                local_tag = Dr.Item(2)
                outgoing_tag = Dr.Item(3)
                devroutingid = Dr.Item(4)
                strnegipmaxconn = Dr.Item(5)
                If outgoing_tag <> "UA" Then
                    tmplabel1 = generatempls_label()
                    tmplabel2 = generatempls_label()

                    ' A loopback address is kept whole, while any other address is reduced with
                    ' subnetanding against column 4. The LOOPBACK match ignores case and can fall
                    ' anywhere in the name, so "Loopback0" matches.
                    If InStr(UCase(local_tag), "LOOPBACK") > 0 Then
                        outgoing_tag = outgoing_tag
                    Else
                        outgoing_tag = subnetanding(outgoing_tag, devroutingid)
                    End If

                    ' Recording the prefix here is what lets fetchotheripsofthe_nexthopdev1 skip
                    ' it later.
                    stripaddarr(UBound(stripaddarr)) = outgoing_tag
                    ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)

                    ' Columns are padded to 11, 14, 22 and 22 characters. For example, label 516
                    ' is followed by 8 spaces. The prefix and interface name must each be at most
                    ' 22 characters, because Space rejects a negative count.
                    fetch_negipnetworkaddrdet = fetch_negipnetworkaddrdet & tmplabel1 & Space(11 - Len(CStr(tmplabel1))) & tmplabel2 & Space(14 - Len(CStr(tmplabel2))) & outgoing_tag & Space(22 - Len(outgoing_tag)) & strdevintname & Space(22 - Len(strdevintname)) & strnegip & vbNewLine
                End If

            End If

        End While
        Dr.Close()
    End Function

    ''' <summary>
    ''' Works like fetchotheripsofthe_nexthopdev1 and applies the same two duplicate checks, but
    ''' writes rows of prefix, next-hop address and interface, with no labels.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev1_1(ByVal strint1, ByVal strdevip1, ByVal strtmpnxthopdev) As String
        Dim strtmpdevip, tmpqrystring, strtmpipaddr As String
        Dim strtmpintname As String
        Dim Dr As OleDbDataReader
        Dim loopcntr As Integer
        Dim tmplabel1, tmplabel2 As Integer
        Dim cmd As OleDbCommand
        fetchotheripsofthe_nexthopdev1_1 = ""
        loopcntr = functoret_devnumfrom_routdevtable(strtmpnxthopdev)
        tmpqrystring = "select int_name,ip,mask from " & riptbl & " where ref=" & loopcntr & " and ip<>'UA'"
        cmd = New OleDbCommand(tmpqrystring, con)
        Dr = cmd.ExecuteReader()
        While Dr.Read()
            strtmpintname = Dr.Item(0)
            strtmpdevip = Dr.Item(1)
            strtmpipaddr = Dr.Item(2)

            If InStr(UCase(strtmpintname), "LOOPBACK") > 0 Then
                strtmpdevip = strtmpdevip
            Else
                strtmpdevip = subnetanding(strtmpdevip, strtmpipaddr)
            End If
            If checknegipexistalready(strtmpdevip) = False Then
                tmplabel1 = generatempls_label()
                tmplabel2 = generatempls_label()

                If checkipaddfinalrepeat(deviceinfoarr, strtmpdevip, strdevip1) = False Then
                    fetchotheripsofthe_nexthopdev1_1 = fetchotheripsofthe_nexthopdev1_1 & strtmpdevip & Space(22 - Len(strtmpdevip)) & strdevip1 & Space(22 - Len(strdevip1)) & strint1 & vbNewLine
                End If
                deviceinfoarr(UBound(deviceinfoarr)) = strtmpdevip & "#" & strdevip1
                ReDim Preserve deviceinfoarr(UBound(deviceinfoarr) + 1)


            End If
        End While
        Dr.Close()

    End Function

    ''' <summary>
    ''' Works like fetchotheripsofthe_nexthopdev, but builds its rows through
    ''' fetchotheripsofthe_nexthopdev1_1.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev1_forcef() As String
        Dim strarr() As String
        Dim strarrloop As String
        Dim strdevip, strint1, strnexthopdev, tmpqrystring, tmpdevname, strtmpdevip, strtmpipaddr As String
        Dim strresult As String
        Dim strloopintname As String
        Dim strtmpintname As String
        Dim Dr As OleDbDataReader
        Dim loopcntr, l As Integer
        Dim loopcntr1 As Integer
        Dim tmplabel1, tmplabel2 As Integer
        Dim cmd As OleDbCommand
        Dim strresultarr() As String
        fetchotheripsofthe_nexthopdev1_forcef = ""
        ReDim strresultarr(0)
        loopcntr = functoret_devnumfrom_routdevtable(deviceused)
        'New code has been added for not to get repeated appear in the result.That is extra information should not be displayed to user.
        tmpqrystring = "select int_name,next_hop_devname,next_hopip from " & riptbl & " where ref=" & loopcntr & " and next_hop_devname<>'UA'"
        cmd = New OleDbCommand(tmpqrystring, con)
        Dr = cmd.ExecuteReader()
        ' The return variable briefly holds each joined row, and it is reset afterwards.
        While Dr.Read()
            fetchotheripsofthe_nexthopdev1_forcef = Dr.Item(0) & "#" & Dr.Item(1) & "#" & Dr.Item(2)
            strresultarr(UBound(strresultarr)) = fetchotheripsofthe_nexthopdev1_forcef
            ReDim Preserve strresultarr(UBound(strresultarr) + 1)
        End While
        Dr.Close()
        fetchotheripsofthe_nexthopdev1_forcef = ""
        For l = 0 To UBound(strresultarr) - 1
            strarr = Split(strresultarr(l), "#")
            strint1 = strarr(0)
            strdevip = strarr(1)
            strtmpdevip = strarr(2)
            loopcntr1 = functoret_devnumfrom_routdevtable(strdevip)
            tmpqrystring = "select next_hop_devname from " & riptbl & " where ref=" & loopcntr1 & " and next_hop_devname<>'UA'  and next_hop_devname<>?"
            cmd = New OleDbCommand(tmpqrystring, con)
            cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            Dr = cmd.ExecuteReader()
            While Dr.Read()
                tmpdevname = Dr.Item(0)
                fetchotheripsofthe_nexthopdev1_forcef = fetchotheripsofthe_nexthopdev1_forcef & fetchotheripsofthe_nexthopdev1_1(strint1, strtmpdevip, tmpdevname)
            End While
            Dr.Close()
        Next l
    End Function

    ''' <summary>
    ''' Lists prefixes two hops away. For each neighbour of deviceused, it finds that neighbour's
    ''' own neighbours, leaving out deviceused itself. It then asks fetchotheripsofthe_nexthopdev1
    ''' for their subnets. Those subnets are reported through deviceused's local interface and the
    ''' first neighbour's next-hop address.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev() As String
        Dim strarr() As String
        Dim strarrloop As String
        Dim strdevip, strint1, strnexthopdev, tmpqrystring, tmpdevname, strtmpdevip, strtmpipaddr As String
        Dim strresult As String
        Dim strloopintname As String
        Dim strtmpintname As String
        Dim Dr As OleDbDataReader
        Dim loopcntr, l As Integer
        Dim loopcntr1 As Integer
        Dim tmplabel1, tmplabel2 As Integer
        Dim cmd As OleDbCommand
        Dim strresultarr() As String
        fetchotheripsofthe_nexthopdev = ""
        ReDim strresultarr(0)
        loopcntr = functoret_devnumfrom_routdevtable(deviceused)
        'New code has been added for not to get repeated appear in the result.That is extra information should not be displayed to user.
        tmpqrystring = "select int_name,next_hop_devname,next_hopip from " & riptbl & " where ref=" & loopcntr & " and next_hop_devname<>'UA'"
        cmd = New OleDbCommand(tmpqrystring, con)
        Dr = cmd.ExecuteReader()
        ' Rows are saved as "interface#neighbour#nexthopip" so the reader can close before the
        ' loop opens more commands on con. Values containing "#" would split wrongly.
        While Dr.Read()
            fetchotheripsofthe_nexthopdev = Dr.Item(0) & "#" & Dr.Item(1) & "#" & Dr.Item(2)
            strresultarr(UBound(strresultarr)) = fetchotheripsofthe_nexthopdev
            ReDim Preserve strresultarr(UBound(strresultarr) + 1)
        End While
        Dr.Close()
        ' Clears the scratch value so only the second-hop rows are returned.
        fetchotheripsofthe_nexthopdev = ""
        For l = 0 To UBound(strresultarr) - 1
            strarr = Split(strresultarr(l), "#")
            strint1 = strarr(0)
            ' Despite its name, strdevip holds the neighbour's device name, and strtmpdevip holds
            ' the next-hop address.
            strdevip = strarr(1)
            strtmpdevip = strarr(2)
            loopcntr1 = functoret_devnumfrom_routdevtable(strdevip)
            ' Leaving out deviceused stops the walk from coming back to the starting device.
            tmpqrystring = "select next_hop_devname from " & riptbl & " where ref=" & loopcntr1 & " and next_hop_devname<>'UA'  and next_hop_devname<>?"
            cmd = New OleDbCommand(tmpqrystring, con)
            cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            Dr = cmd.ExecuteReader()
            While Dr.Read()
                tmpdevname = Dr.Item(0)
                fetchotheripsofthe_nexthopdev = fetchotheripsofthe_nexthopdev & fetchotheripsofthe_nexthopdev1(strint1, strtmpdevip, tmpdevname)
            End While
            Dr.Close()
        Next l
    End Function

    ''' <summary>
    ''' Does a linear search over the filled part of stripaddarr, stopping at the first exact string
    ''' match.
    ''' </summary>
    Private Function checknegipexistalready(ByVal strtmpip As String) As Boolean
        checknegipexistalready = False
        Dim i As Integer
        For i = 0 To UBound(stripaddarr) - 1
            If stripaddarr(i) = strtmpip Then
                checknegipexistalready = True
                Exit For
            End If
        Next i
    End Function

    ''' <summary>
    ''' Lists the subnets of device strtmpnxthopdev that are not already in stripaddarr. strint1 and
    ''' strdevip1 are printed as the outgoing interface and next hop.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev1(ByVal strint1, ByVal strdevip1, ByVal strtmpnxthopdev) As String
        Dim strtmpdevip, tmpqrystring, strtmpipaddr As String
        Dim strtmpintname As String
        Dim Dr As OleDbDataReader
        Dim loopcntr As Integer
        Dim tmplabel1, tmplabel2 As Integer
        Dim cmd As OleDbCommand
        fetchotheripsofthe_nexthopdev1 = ""
        loopcntr = functoret_devnumfrom_routdevtable(strtmpnxthopdev)
        tmpqrystring = "select int_name,ip,mask from " & riptbl & " where ref=" & loopcntr & " and ip<>'UA'"
        cmd = New OleDbCommand(tmpqrystring, con)
        Dr = cmd.ExecuteReader()
        While Dr.Read()
            strtmpintname = Dr.Item(0)
            strtmpdevip = Dr.Item(1)
            strtmpipaddr = Dr.Item(2)

            If InStr(UCase(strtmpintname), "LOOPBACK") > 0 Then
                strtmpdevip = strtmpdevip
            Else
                strtmpdevip = subnetanding(strtmpdevip, strtmpipaddr)
            End If
            ' Prefixes printed in earlier steps, including deviceused's own subnets, are skipped
            ' here.
            If checknegipexistalready(strtmpdevip) = False Then
                tmplabel1 = generatempls_label()
                tmplabel2 = generatempls_label()

                ' The same prefix reached through the same next hop from several second-hop
                ' devices is printed once. The pair is still recorded on every pass.
                If checkipaddfinalrepeat(deviceinfoarr, strtmpdevip, strdevip1) = False Then
                    fetchotheripsofthe_nexthopdev1 = fetchotheripsofthe_nexthopdev1 & tmplabel1 & Space(11 - Len(CStr(tmplabel1))) & tmplabel2 & Space(14 - Len(CStr(tmplabel2))) & strtmpdevip & Space(22 - Len(strtmpdevip)) & strint1 & Space(22 - Len(strint1)) & strdevip1 & vbNewLine
                End If
                ' Entries are stored as "prefix#nexthop", which is the form checkipaddfinalrepeat
                ' splits on.
                deviceinfoarr(UBound(deviceinfoarr)) = strtmpdevip & "#" & strdevip1
                ReDim Preserve deviceinfoarr(UBound(deviceinfoarr) + 1)


            End If
        End While
        Dr.Close()

    End Function

    ''' <summary>
    ''' Returns True when strfinalresarr already holds the prefix and next-hop pair. It only checks
    ''' entries 0 to UBound-1, so the spare slot is never split.
    ''' </summary>
    Private Function checkipaddfinalrepeat(ByVal strfinalresarr() As String, ByVal stripadd As String, ByVal strdevip1 As String) As Boolean
        checkipaddfinalrepeat = False
        Dim strtmparr() As String
        Dim strdevip1tmp, strtmpip As String
        Dim j As Integer
        For j = 0 To UBound(strfinalresarr) - 1
            strtmparr = Split(strfinalresarr(j), "#")
            strtmpip = strtmparr(0)
            strdevip1tmp = strtmparr(1)
            If strtmpip = stripadd And strdevip1 = strdevip1tmp Then
                checkipaddfinalrepeat = True
                Exit For
            End If

        Next j

    End Function

    ''' <summary>
    ''' Returns a random label from 16 to 1015. Rnd gives a value in [0,1), so 0.5 gives 1000*0.5+16
    ''' = 516, and values near 1 floor to 1015.
    ''' </summary>
    Private Function generatempls_label() As Integer
        Randomize()
        generatempls_label = CInt(Int(1000 * Rnd() + 16))
    End Function

    ''' <summary>
    ''' Builds the LDP neighbour report in buffer1. It keeps only links where both the local
    ''' interface and the neighbour's facing interface pass checkmplsenabled.
    ''' </summary>
    Private Sub mpls_ldpneighbordet()
        Dim cmd As OleDbCommand
        Dim strnexthopdev, ldpmaxaddrdev, tmpqrystring As String
        Dim Dr As OleDbDataReader
        Dim tmpnexthopdev, strintname, tmpnexthopintname As String
        Dim ldpdevid1, ldpdevid, loopcntr As Integer
        strnexthopdev = ""
        ldpmaxaddrdev = ""
        loopcntr = functoret_devnumfrom_routdevtable(deviceused)
        tmpqrystring = "select max(ip) from " & riptbl & " where ip<>'UA' and ref=" & loopcntr & " and int_name not like 'loopback%'"
        cmd = New OleDbCommand(tmpqrystring, con)
        Dr = cmd.ExecuteReader()

        If Dr.HasRows = True Then
            Dr.Read()
            ' max returns NULL when no row qualifies, and that becomes an empty string.
            ldpmaxaddrdev = IIf(IsDBNull(Dr.Item(0)), "", Dr.Item(0))
        End If


        Dr.Close()
        tmpqrystring = "select int_name,next_hop_devname,next_hop_intname from " & riptbl & " where ref=" & loopcntr & " and next_hop_devname<>'UA'"
        cmd = New OleDbCommand(tmpqrystring, con)
        Dr = cmd.ExecuteReader()
        While Dr.Read()
            If checkmplsenabled(Dr.Item(0), loopcntr, deviceused) = True Then
                ldpdevid = functoret_devnumfrom_routdevtable(Dr.Item(1))
                ' The neighbour's interface is checked under the neighbour's own device number and
                ' name.
                If checkmplsenabled(Dr.Item(2), ldpdevid, Dr.Item(1)) = True Then
                    ' Each neighbour block is preceded by two newlines, so blocks are separated by
                    ' a blank line.
                    strnexthopdev = strnexthopdev & vbNewLine & vbNewLine & fetch_ldpneighbordet(ldpmaxaddrdev, Dr.Item(0), Dr.Item(1))
                End If
            End If
        End While
        Dr.Close()
        buffer1 = strnexthopdev & vbNewLine
    End Sub

    ''' <summary>
    ''' Returns False whenever check_ipcefenabled fails for the device. Past that check, a loopback
    ''' interface always counts as enabled. Any other interface needs a row in MPLS_prot_det whose
    ''' column 2 is True and whose column 3 equals "ldp".
    ''' </summary>
    Private Function checkmplsenabled(ByVal devintname As String, ByVal dev_id As Integer, ByVal strtmpdevname As String) As Boolean
        Dim tmpvar As Boolean
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim tmpqrystring As String
        Dim strgivdevoptstatus As String
        strgivdevoptstatus = ""
        If check_ipcefenabled(strtmpdevname) = True Then
            If InStr(UCase(devintname), "LOOPBACK") > 0 Then
                checkmplsenabled = True

            Else
                tmpqrystring = "select * from MPLS_prot_det where dev_num=" & dev_id & " and interface_name=?"
                cmd = New OleDbCommand(tmpqrystring, con)
                cmd.Parameters.AddWithValue("@intname", If(devintname, ""))
                dr = cmd.ExecuteReader()
                ' Only the first matching row is read. A missing row means the interface is not
                ' enabled.
                If dr.HasRows = True Then
                    dr.Read()
                    tmpvar = dr.Item(2)
                    strgivdevoptstatus = dr.Item(3)
                    If tmpvar = True And strgivdevoptstatus = "ldp" Then
                        checkmplsenabled = True
                    Else
                        checkmplsenabled = False
                    End If

                Else
                    checkmplsenabled = False
                End If
                dr.Close()
            End If
        Else
            checkmplsenabled = False
        End If

    End Function

End Module
