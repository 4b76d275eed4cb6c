' Turns a show command into text in the shared buffer1 for a simulated router or switch.
' showcmddisplay first rewrites the query, swapping variable arguments such as a VLAN number, a
' FastEthernet port or an MPLS destination for fixed placeholder words while keeping the real
' values in locals. It then compares the result against a list of exact command strings and hands
' off to one display routine per command. The three database routines at the end look up the
' selected device's number from deviceused and read through the shared OleDb connection con. All
' four routines defined here put their result in buffer1 rather than returning it, so callers read
' buffer1 after the call.
Imports System.Data.OleDb

Partial Module Modcon
    ''' <summary>
    ''' Normalizes showquery and dispatches it. It relies on the module-level scmds, query_rec,
    ''' interface_type and loopback_int_num being set for the current command before it is called.
    ''' </summary>
    Private Sub showcmddisplay(ByVal showquery As String)
        Dim remdev As String = ""
        Dim portnum As String
        Dim strspaceip As String
        ' portnum comes from the query as passed in, but showquery is then replaced by the
        ' functo_retipv6det result, and every later comparison and the split below use that
        ' replaced form.
        portnum = functo_retportnum(showquery)
        strspaceip = functo_retipv6det(showquery)
        showquery = strspaceip
        Dim mplsfwdtab() As String
        Dim compdevmode() As String
        Dim dateval As Date
        Dim spanvln() As String
        Dim vlnnum As Integer
        ' For "show Router interfaces serial" the tokens are show, Router, interfaces, serial, so
        ' UBound is 3 and indices 2 and 3 hold the two words tested further down.
        Dim spliparr() As String = Split(showquery, " ")

        If scmds(1) = "mpls" And scmds(2) = "forwarding-table" Then
            mplsfwdtab = Split(query_rec, " ")
            If (UBound(mplsfwdtab) = 3) Then
                remdev = mplsfwdtab(3)
                showquery = "show Router mpls forwarding-table " & remdev
            End If
        End If

        ' The VLAN number is swapped for the placeholder vln_num so a single comparison covers
        ' every VLAN. CInt needs query_rec to have a numeric fourth token; "show spanning-tree
        ' vlan 20" gives vlnnum 20.
        If scmds(1) = "spanning-tree" And scmds(2) = "vlan" Then
            showquery = "show Switch spanning-tree vlan vln_num"
            spanvln = Split(query_rec, " ")
            vlnnum = CInt(spanvln(3))
        End If

        ' Reads scmds(4), so scmds must have at least five entries when the first two words match.
        ' The port taken from query_rec replaces the value functo_retportnum returned.
        If scmds(1) = "interfaces" And scmds(2) = "FastEthernet" And scmds(4) = "switchport" Then
            showquery = "show Switch interfaces FastEthernet port_num switchport"
            spanvln = Split(query_rec, " ")
            portnum = spanvln(3)
        End If

        ' Changes shared state: an interface_type of exactly "loopback" gets its number appended,
        ' for example "loopback0", so the ipv6 interface comparison further down sees the full
        ' name.
        If interface_type = "loopback" Then
            interface_type = "loopback" & loopback_int_num
        End If

        If scmds(1) = "controller" Then 'This is done basically since the controller contains a space so because of
            'that functo_ret address is not called instead this is directly done
            compdevmode = Split(query_rec, " ")
            portnum = compdevmode(2) & " " & compdevmode(3) 'here in portnum it holds the interface
            showquery = "show Router controller " & portnum
        End If

        If UBound(spliparr) = 3 Then
            If spliparr(2) = "interfaces" And spliparr(3) = "serial" Then
                ' When the frame-relay check returns True the sub ends here. Otherwise the query
                ' falls through to the serial/ethernet interface branch below.
                If (condtocheck_encapsulation_isframe_relay(showquery) = True) Then Exit Sub
            End If
        End If
        ' From here the first exact match wins and exits. A query that matches nothing leaves
        ' buffer1 as it was, since no branch clears it.
        If showquery = "show Switch version" Then
            disp_switch_versdet()
            Exit Sub
        End If

        If showquery = "show Router version" Then
            disp_router_versdet()
            Exit Sub
        End If

        If showquery = "show history" Then
            proctodisp_historycomand()
            Exit Sub
        End If

        If showquery = "show Switch flash" Then
            disp_switchflashdet()
            Exit Sub
        End If

        If showquery = "show Router flash" Then
            disp_routerflashdet()
            Exit Sub
        End If

        ' Compares with whatever portnum holds at this point, which is the controller interface
        ' whenever the controller branch above ran.
        If showquery = "show Router controller " & portnum Then
            procto_showcontroller(portnum)
            Exit Sub
        End If

        If showquery = "show Switch banner" Or showquery = "show Router banner" Then
            disp_routerswitchbanner()
            Exit Sub
        End If

        If showquery = "show Switch interfaces" Then
            disp_switchintdet()
            Exit Sub
        End If

        If showquery = "show Router interfaces" Then
            disp_routerintdet()
            Exit Sub
        End If

        If showquery = "show Router interfaces serial" Or showquery = "show Router interfaces ethernet" Then
            disp_routerintdet1()
            Exit Sub
        End If

        If showquery = "show Router ip interface brief" Then
            disp_routerip_interfacedet()
            Exit Sub
        End If

        If showquery = "show Switch ip interface brief" Then
            display_switchipintdet()
            Exit Sub
        End If

        If showquery = "show clock" Then
            dateval = Date.Now()
            ' The hour, minute and second fields are zero-padded, so five minutes past prints
            ' as "05". "HH" is the 24-hour clock, so no AM/PM marker is needed.
            buffer1 = dateval.ToString("HH:mm:ss dddd, dd MMMM yyyy") & vbCrLf
            Exit Sub
        End If

        If showquery = "show Router running-config" Then
            disp_routerrunningconfigdet()
            Exit Sub
        End If

        If showquery = "show Switch running-config" Then
            disp_switch_running_config()
            Exit Sub
        End If

        If showquery = "show Switch startup-config" Then
            disp_switch_startupconfig()
            Exit Sub
        End If

        If showquery = "show Router startup-config" Then
            disp_router_startupconfig()
            Exit Sub
        End If

        If showquery = "show Router compress" Then
            disp_routercompressdet()
            Exit Sub
        End If

        If showquery = "show Router hosts" Then
            disp_routerhostdet()
            Exit Sub
        End If

        If showquery = "show Router cdp" Then
            disp_routercdpdet()
            Exit Sub
        End If

        If showquery = "show Router cdp interface" Then
            disp_routercdpinterfacedet()
            Exit Sub
        End If

        If showquery = "show Router cdp traffic" Then
            disp_routercdptrafficdet()
            Exit Sub
        End If

        If showquery = "show Router cdp neighbors" Then
            disp_routercdpneighdet()
            Exit Sub
        End If

        If showquery = "show Router access-list" Then
            disp_routeracclistdet()
            Exit Sub
        End If

        If showquery = "show Router arp" Or showquery = "show Router ip arp" Then
            disp_routerarpdet()
            Exit Sub
        End If

        If showquery = "show Router protocols" Then
            procto_showrouter_protocols()
            Exit Sub
        End If

        If showquery = "show Router users" Then
            disp_routerusersdet()
            Exit Sub
        End If

        If showquery = "show Router sessions" Then
            disp_routersessiondet()
            Exit Sub
        End If

        If showquery = "show Router frame-relay lmi" Then
            disp_routerframerelaylmidet()
            Exit Sub
        End If

        If showquery = "show Router frame-relay map" Then
            disp_routerframerelaymapdet()
            Exit Sub
        End If

        If showquery = "show Router frame-relay pvc" Then
            ' The query string is passed on to this handler and to the two ipv6 handlers below
            ' that take it. "ipv6 rip" and "ipv6 protocols" call the same disp_ripinfo and differ
            ' only in that string.
            disp_routerframerelaypvcdet(showquery)
            Exit Sub
        End If

        If showquery = "show Router route-map" Then
            disp_routemap_detail()
            Exit Sub
        End If

        ' interface_type here already carries any loopback number appended above.
        If showquery = "show Router ipv6 interface " & interface_type Then
            disp_routeripv6det()
            Exit Sub
        End If

        If showquery = "show Router ipv6 rip" Then
            disp_ripinfo(showquery)
            Exit Sub
        End If

        If showquery = "show Router ipv6 protocols" Then
            disp_ripinfo(showquery)
            Exit Sub
        End If

        If showquery = "show Router ipv6 ospf" Then
            disp_ipv6ospfinfo(showquery)
            Exit Sub
        End If

        If showquery = "show Router ipv6 route" Then
            disp_ipv6route_info()
            Exit Sub
        End If

        If showquery = "show Router ip interface" Then
            disp_routeripinterfacedet()
            Exit Sub
        End If

        If showquery = "show Router ip bgp" Then
            disp_bgpipinfo()
            Exit Sub
        End If

        If showquery = "show Router ip bgp neighbors" Then
            disp_bgpneginfo()
            Exit Sub
        End If

        If showquery = "show Router ip bgp summary" Then
            disp_bgpsummaryinfo()
            Exit Sub
        End If

        If showquery = "show Router ip protocols" Then
            procto_showipprotocols()
            Exit Sub
        End If

        If showquery = "show Router ip eigrp neighbors" Then
            disp_routereigrpnegdet()
            Exit Sub
        End If

        If showquery = "show Router ip eigrp topology" Then
            disp_routereigrptopology()
            Exit Sub
        End If

        If showquery = "show Router ip route" Then
            disp_routeriproutedet()
            Exit Sub
        End If

        If showquery = "show Router ip ospf" Then
            disp_routeripospf()
            Exit Sub
        End If

        If showquery = "show Router ip ospf database" Then
            disp_routeripospfdatabase()
            Exit Sub
        End If

        If showquery = "show Router ip ospf neighbor" Then
            disp_routeripospfneighbors()
            Exit Sub
        End If

        If showquery = "show Router ip ospf interface" Then
            disp_routerospfinterface()
            Exit Sub
        End If

        If showquery = "show Router ip nat translations" Then
            disp_routernattransdet()
            Exit Sub
        End If

        If showquery = "show Router ip dhcp binding" Then
            disp_dhcp_info()
            Exit Sub
        End If

        If showquery = "show Switch interfaces trunk" Then
            disp_switcginterfacetrunkdet()
            Exit Sub
        End If

        ' The placeholder form is reached only through the FastEthernet rewrite, so portnum holds
        ' the port read from query_rec.
        If showquery = "show Switch interfaces FastEthernet port_num switchport" Then
            disp_switch_portdet(portnum)
            Exit Sub
        End If

        If showquery = "show Switch mac-address-table" Then
            disp_switch_macaddtbldet()
            Exit Sub
        End If

        If showquery = "show Switch vlan" Then
            disp_switch_vlandet()
            Exit Sub
        End If

        If showquery = "show Switch vlan-membership" Then
            disp_switch_vlanmembershipdet()
            Exit Sub
        End If

        If showquery = "show Switch vtp status" Then
            disp_switch_vtpstatus()
            Exit Sub
        End If

        If showquery = "show Switch spanning-tree" Then
            disp_spanningtree_info()
            Exit Sub
        End If

        If showquery = "show Switch spanning-tree vlan vln_num" Then
            ' VLAN 1 calls proctosel_desport before its display. Every other VLAN number goes to
            ' display_pvst_vlaninfo without that step.
            If vlnnum = 1 Then
                proctosel_desport()
                display_spanningtree_vlaninfo(vlnnum)
            Else
                display_pvst_vlaninfo(vlnnum)
            End If
            Exit Sub
        End If

        If showquery = "show Switch spanning-tree summary" Then
            ' The summary runs the same proctosel_desport step first, as the VLAN 1 case does.
            proctosel_desport()
            display_stp_summary()
            Exit Sub
        End If

        If showquery = "show Router mpls interfaces" Then
            mpls_interface_det()
            Exit Sub
        End If

        If showquery = "show Router mpls ldp neighbor" Then
            mpls_ldpneighbordet()
            Exit Sub
        End If

        If showquery = "show Router mpls forwarding-table" Then
            mpls_forwardingtabledet()
            Exit Sub
        End If

        ' Checked after the plain form. When remdev is empty this string ends in a space, so it
        ' cannot match. A bare "show Router mpls forwarding-table" has already been caught by the
        ' branch above.
        If showquery = "show Router mpls forwarding-table " & remdev Then
            mpls_forwardingtabledet_foragivenip(remdev)
            Exit Sub
        End If


        If showquery = "show Router ip cef" Then
            proctodisp_ipcefdet()
            Exit Sub
        End If


        If showquery = "show Router ip cef summary" Then
            proctodisp_ipcefsummarydet()
            Exit Sub
        End If

        If showquery = "show Router tacacs" Then
            procto_disptacacsdet()
            Exit Sub
        End If

        If showquery = "show Router privilege" Then
            procto_dispprevilegelevel()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Builds a CEF-style listing from the device's rip table rows, using only interfaces on which
    ''' checkmplsenabled returns True. The header is dropped when no such interface exists. If any
    ''' interface qualifies, it also collects the device's own network addresses into stripaddarr
    ''' before calling fetchotheripsofthe_nexthopdev1_forcef.
    ''' </summary>
    Private Sub proctodisp_ipcefdet()

        Dim datareader As OleDbDataReader
        Dim cnt As Integer
        Dim ipcomd As OleDbCommand
        Dim intname As String
        Dim remstrip As String, netmask As String
        Dim nexthopdev As String, nexthopip As String
        Dim addstr As String
        Dim cefstr As String = ""
        Dim mplsfound As Boolean = False
        nexthopip = ""
        netmask = ""
        addstr = ""
        ' Both shared arrays are reset to one empty slot, so nothing from an earlier call remains
        ' in them.
        ReDim stripaddarr(0), deviceinfoarr(0)
        cnt = functoret_devnumfrom_routdevtable(deviceused)                 '---the function that returns the device number from the routdev table for a given device to be searched 
        'here the device selected is stored in deviceused
        ipcomd = New OleDbCommand("select int_name,next_hop_devname,next_hopip from " & _
        riptbl & " where ref=" & cnt & " and next_hop_devname<>'UA'", con)
        datareader = ipcomd.ExecuteReader()
        cefstr = "Prefix                Next Hop              Interface" & vbCrLf
        Do While datareader.Read()
            intname = CStr(datareader.Item(0))      '------storing the name of the interface in intname
            If checkmplsenabled(CStr(datareader.Item(0)), cnt, deviceused) = True Then
                mplsfound = True
                nexthopdev = CStr(datareader.Item(1))
                nexthopip = CStr(datareader.Item(2))
                cefstr = cefstr & fetch_negipnetworkaddrdet1(nexthopdev, nexthopip, intname)
            End If
        Loop
        datareader.Close()
        ' Without this, a device with no MPLS interfaces would print a header with nothing under
        ' it. With it, buffer1 ends up holding only a line break.
        If Not mplsfound Then
            cefstr = "" '-----to reset the result to null string so that when there is no mpls enabled devices
            '------on any interface then no result will be displayed
        End If
        ' The second query and the extra lines are built only when at least one MPLS row was
        ' added.
        If cefstr <> "" Then
            ipcomd = New OleDbCommand("select ip,mask from " & riptbl & " where ref=" & _
        cnt & " and ip<>'UA'", con)
            datareader = ipcomd.ExecuteReader()
            Do While datareader.Read()
                remstrip = CStr(datareader.Item(0))
                netmask = CStr(datareader.Item(1))
                ' subnetanding combines each ip with its mask, and the combined result is what
                ' goes into stripaddarr.
                remstrip = subnetanding(remstrip, netmask)
                stripaddarr(UBound(stripaddarr)) = remstrip
                ' The array grows by one after each store, so it always ends with one unfilled
                ' slot. Two rows give three elements: two values and a trailing empty entry.
                ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)
            Loop
            datareader.Close()
            ' Called only after stripaddarr has been filled by the loop above.
            addstr = fetchotheripsofthe_nexthopdev1_forcef()
        End If
        buffer1 = cefstr + addstr + vbCrLf
    End Sub

    ''' <summary>
    ''' Shows the TACACS settings from the aaaservtbl row for the selected device. If there is no
    ''' row, or the server column is empty, buffer1 holds just a line break.
    ''' </summary>
    Private Sub procto_disptacacsdet()
        Dim datareader As OleDbDataReader
        Dim cmd As OleDbCommand, cnt As Integer
        Dim dataval As String
        Dim keyval As String
        Dim tacacsstr As String = ""
        dataval = ""
        keyval = ""
        cnt = functoret_devnumfrom_routdevtable(deviceused)
        cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & cnt, con)
        datareader = cmd.ExecuteReader()
        ' Only the first row for the device is read, even if several share the same dev_no.
        If datareader.HasRows Then
            datareader.Read()
            ' Columns are taken by position from select *, so the server is the fifth column and
            ' the key the sixth. A database null in either becomes an empty string.
            dataval = IIf(IsDBNull(datareader(4)), "", datareader(4))
            keyval = IIf(IsDBNull(datareader(5)), "", datareader(5))
            If dataval = "" Then
                tacacsstr = ""
            Else
                ' The server name is padded to 18 columns before "primary". For example, an
                ' 8-character server gets 10 spaces. A name of 18 characters or more gets a single
                ' space. Timeout and retransmit are fixed text,
                ' not read from the table.
                tacacsstr = "TACACS Configuration:" & vbCrLf & "---------------------" & vbCrLf & "Key        = " & keyval & vbCrLf & "Timeout    = 5 seconds" & vbCrLf & "Retransmit = 2 times" & vbCrLf & "Server            (Status)" & vbCrLf & "--------------------------" & vbCrLf & dataval & Space(Math.Max(1, 18 - Len(dataval))) & "primary"
            End If
        Else
            tacacsstr = ""
        End If
        datareader.Close()
        buffer1 = tacacsstr + vbCrLf
    End Sub

    ''' <summary>
    ''' Reports the privilege level held in the ninth column of the device's aaaservtbl row.
    ''' </summary>
    Private Sub procto_dispprevilegelevel()
        Dim datareader As OleDbDataReader
        Dim cmd As OleDbCommand, cnt As Integer
        Dim dataval As Integer
        Dim privstring As String = ""
        cnt = functoret_devnumfrom_routdevtable(deviceused)
        cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & cnt, con)
        datareader = cmd.ExecuteReader()
        If datareader.HasRows Then
            datareader.Read()
            ' A database null maps to 0, and the check below treats 0 the same as a missing row. A
            ' stored 15 prints "Current privilege level is 15".
            dataval = IIf(IsDBNull(datareader(8)), 0, datareader(8))
            If (dataval = 0) Then
                privstring = "privilege level is not set"
            Else
                privstring = "Current privilege level is " & dataval
            End If
        Else
            privstring = "privilege level is not set"
        End If
        datareader.Close()
        buffer1 = privstring + vbCrLf
    End Sub

    ''' <summary>
    ''' Lists forwarding entries for one destination address. Only rip table rows of the selected
    ''' device whose ip equals mpls_ip and whose interface has MPLS enabled contribute lines.
    ''' </summary>
    Private Sub mpls_forwardingtabledet_foragivenip(ByVal mpls_ip As String)

        Dim com As OleDbCommand
        Dim outint As String
        Dim reader As OleDbDataReader
        Dim nxthopdev As String, nxthopip As String
        Dim cntval As Integer
        Dim fwdstr As String = ""
        nxthopip = ""
        cntval = functoret_devnumfrom_routdevtable(deviceused)
        com = New OleDbCommand("select int_name,next_hop_devname,next_hopip from " & riptbl & _
        " where ref=" & cntval & " and ip=?", con)
        ' A Nothing argument is bound as an empty string rather than passed through as Nothing.
        com.Parameters.AddWithValue("@ip", If(mpls_ip, ""))
        reader = com.ExecuteReader()
        ' Unlike the CEF listing, this header is kept even when no row qualifies, so an unmatched
        ' address prints the header alone.
        fwdstr = "Local Tag  Outgoing Tag  Prefix or tunnel Id   Out going interface   Next hop"
        Do While reader.Read()
            outint = CStr(reader.Item(0))
            If checkmplsenabled(CStr(reader.Item(0)), cntval, deviceused) = True Then
                nxthopdev = CStr(reader.Item(1))
                nxthopip = CStr(reader.Item(2))
                ' Each qualifying row adds a line break followed by the text from
                ' fetch_negipnetworkaddrdet for its next hop and outgoing interface.
                fwdstr = fwdstr + vbCrLf & fetch_negipnetworkaddrdet(nxthopdev, nxthopip, outint)
            End If
        Loop
        reader.Close()
        buffer1 = fwdstr + vbCrLf

    End Sub

End Module
