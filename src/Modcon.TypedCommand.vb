Imports System.Drawing.Drawing2D
Imports System.Net
Imports System.Text.RegularExpressions

Imports System.Net.Sockets

Partial Module Modcon

    ''' <summary>
    ''' Routes one parsed command to the routine that updates the simulated device. Branches are
    ''' tested top to bottom and only the first match runs, so a narrower pattern must stay above
    ''' any broader one that would also match it. scmds is read instead of the parameters, so it
    ''' must already hold the split command.
    ''' </summary>
    Private Sub procto_checkthecomandtyped(ByVal int_type As String, ByVal comp_cmd_typed As String)
        Dim vtpmodeused As String = ""
        Dim device_inuse As String

        ' VB And/Or evaluate every operand, so each condition below reads scmds(1) to scmds(3)
        ' even when scmds(0) differs. Any command that gets past "show" needs scmds to hold at
        ' least four entries.
        If (scmds(0) = "show") Then
            ' This is tested first, and its condition reads only scmds(0), so a one-word "show"
            ' still reaches this branch.
            condfor_showcommands()

        ElseIf (scmds(0) = "copy") And (scmds(1) <> "tftp:") And (scmds(2) <> "tftp:") Then

            ' 1 means router and 2 means switch; any other value leaves device_cat as it was.
            If dev_used_ind = 1 Then
                device_cat = "Router"
            ElseIf dev_used_ind = 2 Then
                device_cat = "Switch"
            End If

            ' Copies with tftp: in neither the second nor the third word land here, for example
            ' "copy running-config startup-config". A tftp: in either place leaves the command to
            ' the two branches that follow.
            fncopy()

        ElseIf ((scmds(0) = "copy") And (scmds(1) = "running-config") And (scmds(2) = "tftp:")) Then

            ' In both TFTP directions, dev_select ends up False before the prompt asks for a host.
            If (dev_select = True) Then
                dev_select = False
            End If

            ' Uses the same 1 and 2 mapping as the non-TFTP copy branch.
            If dev_used_ind = 1 Then
                device_cat = "Router"
            ElseIf dev_used_ind = 2 Then
                device_cat = "Switch"
            End If

            ' Only the prompt changes here; the transfer waits for the address the user types
            ' next.
            prompt = "Enter host address:"

        ElseIf ((scmds(0) = "copy") And (scmds(1) = "tftp:") And ((scmds(2) = "running-config") Or (scmds(2) = "startup-config"))) Then
            If (dev_select = True) Then
                dev_select = False
            End If

            ' Repeats the router and switch mapping for the download direction.
            If dev_used_ind = 1 Then
                device_cat = "Router"
            ElseIf dev_used_ind = 2 Then
                device_cat = "Switch"
            End If

            ' Keeps the typed copy command in query_rec1 while the prompt asks for the remote
            ' host.
            query_rec1 = query_rec
            prompt = "Enter address of remote host[]:"

        ElseIf (scmds(0) = "erase") Then

            ' The word after erase is passed on, so "erase startup-config" gives
            ' fnerase("startup-config").
            device_inuse = scmds(1)
            fnerase(device_inuse)

        ElseIf scmds(0) = "resume" Then
            Resume_Telnet()

        ElseIf ((scmds(0) = "ping") And (scmds(1) <> "ipv6") And (scmds(1) <> "mpls")) Then
            ' Excluding ipv6 and mpls here is what lets "ping ipv6 ..." and "ping mpls ..." reach
            ' their own branches further down.
            checkforping()

        ElseIf ((scmds(0) = "ipv6") And (scmds(1) = "enable")) Then
            updateipv6_linklocaladdr()

        ElseIf ((scmds(0) = "traceroute") And (scmds(1) <> "ipv6") And (scmds(1) <> "mpls")) Then
            ' Uses the same two exclusions as ping, so the IPv6 and MPLS traceroute branches below
            ' can be reached.
            procfortracerout()

        ElseIf ((scmds(0) = "ping") And (scmds(1) = "ipv6")) Then
            condtocheck_pingsucforipv6addr()

        ElseIf ((scmds(0) = "traceroute") And (scmds(1) = "ipv6")) Then
            routetrace_foripv6()

        ElseIf ((scmds(0) = "vlan") And (scmds(1) = "database")) Then
            ' This branch sits above the general vlan branch, and that branch also excludes
            ' database, so "vlan database" is handled only here.
            vtpmodeused = findvtpmode(deviceused)

            ' The VTP configuration revision rises by one each time vlan database is entered, but
            ' only on a switch in server mode.
            If (dev_used_ind = 2) And (vtpmodeused = "server") Then
                ' For example, a switch in server mode with conf_Rev 3 moves to 4, while client or
                ' transparent mode leaves it at 3.
                conf_Rev = conf_Rev + 1
            End If

        ElseIf (scmds(0) = "spanning-tree") Then
            update_stptbl(query_rec)
        ElseIf ((scmds(0) = "no") And (scmds(1) = "spanning-tree") And (scmds(2) = "vlan")) Then
            ' Adding and removing STP VLAN settings share one routine, which receives the full
            ' typed line in both cases.
            update_stptbl(query_rec)

        ElseIf ((scmds(0) = "interface") And (scmds(1) <> "range")) Then

            ' Single interfaces go to cond_for_interfacerangecommand; "range" is handled in the
            ' next branch.
            cond_for_interfacerangecommand()

        ElseIf scmds(0) = "clear" And scmds(1) = "arp-cache" Then
            ' This sits between the two interface branches, but its first word differs from
            ' theirs, so its position does not matter.
            cleararptbl()

        ElseIf ((scmds(0) = "interface") And (scmds(1) = "range")) Then
            ' Interface ranges apply to switches only; on a router the command changes nothing.
            If dev_used_ind = 2 Then
                interface_range_gen()
                ' The prompt moves to range mode only after interface_range_gen has run, and only
                ' on a switch.
                prompt = "(config-if-range)#"
            End If

        ElseIf scmds(0) = "line" Then
            ' Joined with no space, so "line" and "vty" give "linevty".
            ifacetype = scmds(0) + scmds(1)
        ElseIf ((scmds(0) = "no") And (scmds(1) = "router") And ((scmds(2) = "rip") Or (scmds(2) = "ospf") Or (scmds(2) = "eigrp") Or (scmds(2) = "bgp"))) Then
            ' Only these four protocol names match. "no router" followed by any other word reaches
            ' no branch, because the later router branch needs scmds(0) to be "router".
            condfor_routingprotocol()
        ElseIf ((scmds(0) = "no") And (scmds(1) = "network")) Then
            condfor_nonetworkcommand()
        ElseIf ((scmds(0) = "vlan") Or ((scmds(0) = "no") And (scmds(1) = "vlan"))) And (scmds(1) <> "database") Then

            ' This takes both "vlan 10" and "no vlan 10". "no spanning-tree vlan" never gets here,
            ' because the earlier branch caught it by its second word.
            condfor_switchvlancommand()

        ElseIf ((scmds(0) = "vtp") And ((scmds(1) = "client") Or (scmds(1) = "server") Or (scmds(1) = "transparent"))) Then
            ' The mode word itself is stored, so "vtp server" passes "server". Any other mode word
            ' matches no branch.
            vtpmode_insert(scmds(1))
        ElseIf (scmds(0) = "network") And (prompt <> "(config-dhcp)#") Then
            ' "network" under the DHCP pool prompt is excluded here and is handled by the DHCP
            ' branch further down.
            condto_endisprotocols()
        ElseIf (scmds(0) = "version") And (scmds(1) = "2") Then
            ' Only "version 2" is matched, so this routine never sets versno back from 2.
            versno = 2
        ElseIf (scmds(0) = "router") Then
            procto_store_protcolused()

        ElseIf scmds(0) = "redistribute" Then
            condfor_redistributecommand()

        ElseIf (scmds(0) = "default-metric") Then
            proctoupdateredist()
        ElseIf (scmds(0) = "area") Then
            condfor_areacommand()
        ElseIf scmds(0) = "write" Then
            condfor_writecommand()
        ElseIf scmds(0) = "telnet" Then
            procfor_telnet()
        ElseIf scmds(0) = "mac-address-table" Then
            mac_add(query_rec)
        ElseIf ((scmds(0) = "switchport") And (scmds(1) = "port-security")) And ((scmds(2) = "mac-address") And (scmds(3) = "sticky") And (UBound(cmdtypedsplit) = 4)) Then
            ' This reads cmdtypedsplit, not scmds. UBound 4 means five words, so "switchport
            ' port-security mac-address sticky 0000.1111.2222" matches, while a bare four-word
            ' "... sticky" does not.
            portsec_mac_add(query_rec)
        ElseIf ((scmds(0) = "frame-relay") And (scmds(1) = "map")) And (UCase(int_type) = "SERIAL") Then
            ' UCase makes the check ignore case, so "Serial" and "serial" both pass.
            frame_map_insert(query_rec)
        ElseIf ((scmds(0) = "frame-relay") And (scmds(1) = "map")) And (UCase(int_type) <> "SERIAL") Then
            ' Frame Relay maps are valid only on serial interfaces. Elsewhere cmdfnd is set to
            ' False and nothing is stored.
            cmdfnd = False
        ElseIf ((scmds(0) = "no") And (scmds(1) = "frame-relay") And (scmds(2) = "map")) And (UCase(int_type) = "SERIAL") Then
            ' Removal mirrors insertion: it runs only on a serial interface, and cmdfnd is cleared
            ' on any other interface.
            frame_map_remove(query_rec)
        ElseIf ((scmds(0) = "no") And (scmds(1) = "frame-relay") And (scmds(2) = "map")) And (UCase(int_type) <> "SERIAL") Then
            cmdfnd = False
        ElseIf ((scmds(0) = "no") And (scmds(1) = "ip") And (scmds(2) = "address")) And (prompt = "(config-subif)#") Then
            ' This must stay above the general "no ip address" branch below, which would also
            ' match this command on a subinterface.
            frame_subint_remove()
        ElseIf ((scmds(0) = "ip") And (scmds(1) = "address")) And (prompt = "(config-subif)#") Then
            ' At the subinterface prompt this also catches "ip address dhcp", because it is tested
            ' before the DHCP client branch.
            condfor_ipaddresscommand()
        ElseIf ((scmds(0) = "frame-relay") And (scmds(1) = "interface-dlci")) And (UCase(int_type)) = "SERIAL" And (prompt = "(config-subif)#") Then
            ' A serial interface outside the subinterface prompt matches neither DLCI branch, so
            ' cmdfnd is left untouched.
            frame_dlci_insert()
        ElseIf ((scmds(0) = "frame-relay") And (scmds(1) = "interface-dlci")) And (UCase(int_type) <> "SERIAL") Then
            cmdfnd = False
        ElseIf (scmds(0) = "access-list") Then
            ' This receives comp_cmd_typed, the parameter, rather than query_rec.
            condfor_acclistcommand(comp_cmd_typed)

        ElseIf ((scmds(0) = "ip") And (scmds(1) = "access-group")) Then
            condfor_ipaccgroup(comp_cmd_typed)

        ElseIf ((scmds(0) = "no") And (scmds(1) = "ip") And (scmds(2) = "access-group")) Then
            remove_acc_grp(query_rec)
        ElseIf ((scmds(0) = "ip") And (scmds(1) = "access-list") And (scmds(2) = "extended")) Then
            prompt = "(config-ext-acl)#"
            ' The prompt is switched before the list is stored, and the deny and permit branch
            ' below depends on the prompt staying "(config-ext-acl)#".
            Namedaclist_populate(query_rec)
        ElseIf ((scmds(0) = "deny") Or (scmds(0) = "permit")) And (prompt = "(config-ext-acl)#") Then
            ' Outside that prompt, deny and permit match no branch.
            Namedaclistdet_populate(query_rec)

        ElseIf ((scmds(0) = "ip") And (scmds(1) = "nat")) Then
            condfor_ipnatcommand()
        ElseIf ((scmds(0) = "no") And (scmds(1) = "ip") And (scmds(2) = "nat")) Then
            condfor_noipnatcommand()
        ElseIf ((scmds(0) = "ip") And (scmds(1) = "route")) Then
            staticrouteinsert(query_rec)
        ElseIf ((scmds(0) = "no") And (scmds(1) = "access-list")) Then
            del_acc_list(query_rec)

        ElseIf ((scmds(0) = "no") And (scmds(1) = "ip") And (scmds(2) = "address") And (scmds(3) <> "dhcp")) Then
            ' Excluding dhcp sends "no ip address dhcp" to the DHCP client removal branch further
            ' down.
            rout_ipremove(deviceused, interface_type)



        ElseIf ((scmds(0) = "ipv6") And (scmds(1) = "address")) And (prompt = "(config-if)#") Then
            ' This passes stripvaddr, not query_rec.
            ipv6addr_add(stripvaddr)
        ElseIf ((scmds(0) = "ipv6") And (scmds(1) = "ospf")) And (prompt = "(config-if)#") Then
            update_ipv6_ospfinfo(query_rec)
        ElseIf ((scmds(0) = "ipv6") And (scmds(1) = "router") And (scmds(2) = "ospf")) Then
            ' Unlike the interface form, the router form also moves the prompt to router mode.
            update_ipv6_ospfinfo(query_rec)
            prompt = "(config-router)#"
        ElseIf ((scmds(0) = "ipv6") And (scmds(1) = "rip")) And (prompt = "(config-if)#") Then
            update_ipv6_ripinfo(query_rec)
        ElseIf ((scmds(0) = "ipv6") And (scmds(1) = "router") And (scmds(2) = "rip")) Then
            update_ipv6_ripinfo(query_rec)
            prompt = "(config-router)#"
        ElseIf ((scmds(0) = "maximum-paths") Or (scmds(0) = "timers")) And (prompt = "(config-router)#") Then

            ' Any maximum-paths or timers line in router mode goes to the IPv6 RIP routine,
            ' whichever protocol opened that mode.
            update_ipv6_riprouterinfo(query_rec)
        ElseIf ((scmds(0) = "ipv6") And (scmds(1) = "eigrp")) And (prompt = "(config-if)#") Then

            update_ipv6_eigrpinfo(query_rec)
        ElseIf (scmds(0) = "ipv6") And (scmds(1) = "router") And (scmds(2) = "eigrp") Then

            update_ipv6_eigrpinfo(query_rec)
            prompt = "(config-router)#"
        ElseIf (scmds(0) = "router-id") And (prompt = "(config-router)#") Then

            ' router-id in router mode always goes to the EIGRP routine.
            update_ipv6_eigrpinfo(query_rec)
        ElseIf ((scmds(0) = "no") And (scmds(1) = "shutdown")) And (prompt = "(config-router)#") Then
            ' query_rec is cut down to "no shutdown", so any words after the first two are not
            ' passed on.
            query_rec = scmds(0) & " " & scmds(1)
            update_ipv6_eigrpinfo(query_rec)
        ElseIf (scmds(0) = "ip") And (scmds(1) = "dhcp") And (scmds(2) = "pool") Then
            prompt = "(config-dhcp)#"
            ' The prompt changes to DHCP pool mode here, which makes the pool branches below
            ' reachable for the lines typed next.
            update_dhcp_tbl(query_rec)

        ElseIf (scmds(0) = "service") And (scmds(1) = "dhcp") Then
            update_dhcp_tbl(query_rec)

        ElseIf (scmds(0) = "domain-name") And prompt = "(config-dhcp)#" Then
            update_dhcp_tbl(query_rec)

        ElseIf (scmds(0) = "dns-server") And prompt = "(config-dhcp)#" Then
            update_dhcp_tbl(query_rec)

        ElseIf (scmds(0) = "network") And prompt = "(config-dhcp)#" Then
            ' This is reached only at the DHCP prompt, because the earlier network branch excludes
            ' that prompt.
            update_dhcp_tbl(query_rec)

        ElseIf (scmds(0) = "lease") And prompt = "(config-dhcp)#" Then
            update_dhcp_tbl(query_rec)
        ElseIf (scmds(0) = "default-router") And prompt = "(config-dhcp)#" Then
            update_dhcp_tbl(query_rec)

        ElseIf ((scmds(0) = "ip") And (scmds(1) = "address") And (scmds(2) = "dhcp")) Then
            ' This handles "ip address dhcp" outside the subinterface prompt, since the earlier ip
            ' address branch takes it there.
            procto_genipaddfordhcpclient()
        ElseIf ((scmds(0) = "no") And (scmds(1) = "ip") And (scmds(2) = "address") And (scmds(3) = "dhcp")) Then
            ' This receives interface_type, while the plain address removal also passes
            ' deviceused.
            proctodeletedhcp_clientadd(interface_type)
        ElseIf ((scmds(0) = "clear") And (scmds(1) = "ip") And (scmds(2) = "dhcp") And (scmds(3) = "binding")) Then
            procto_clear_clientadd(query_rec)
        ElseIf ((scmds(0) = "debug") And (scmds(1) = "ip") And (scmds(2) = "rip")) Then
            ' Debug commands are accepted but change no state.
            Exit Sub
        ElseIf ((scmds(0) = "debug") And (scmds(1) = "ip") And (scmds(2) = "eigrp")) Then
            ' Like the RIP form, this returns at once, and Exit Sub here has the same effect as
            ' reaching End If.
            Exit Sub
        ElseIf (scmds(0) = "neighbor") And ((scmds(2) = "remote-as") Or (scmds(2) = "password") Or (scmds(2) = "peer-group") Or (scmds(2) = "weight")) Then
            proc_toset_neighborconn(query_rec)
        ElseIf (scmds(0) = "neighbor") And (scmds(2) = "shutdown") Then
            proc_to_disneighbor(query_rec)
        ElseIf (scmds(0) = "clear") And (scmds(1) = "ip") And (scmds(2) = "bgp") Then
            ' This comes after the DHCP binding clear, whose third word is "dhcp" rather than
            ' "bgp", so the two never overlap.
            proc_to_resetneighbor(query_rec)
        ElseIf (scmds(0) = "bgp") And (scmds(1) = "default") And (scmds(2) = "local-preference") Then
            proc_to_updatebgptbl(query_rec)
        ElseIf (scmds(0) = "route-map") Then
            procto_update_routmaptbl(query_rec)
        ElseIf ((scmds(0) = "match") Or (scmds(0) = "set")) Then
            ' This matches match and set at any prompt, and passes the full line to the route-map
            ' routine.
            proctoupdate_routmap_match(query_rec)
        ElseIf ((scmds(0) = "mpls") And (scmds(1) = "ip")) Then
            procto_update_mplstable()
        ElseIf ((scmds(0) = "mpls") And (scmds(1) = "label")) Then

            ' Both MPLS configuration forms call the same routine with no argument.
            procto_update_mplstable()
        ElseIf ((scmds(0) = "ping") And (scmds(1) = "mpls")) Then
            ' Reached only because the general ping branch excluded mpls.
            condtocheck_mplsping()
        ElseIf ((scmds(0) = "traceroute") And (scmds(1) = "mpls")) Then

            routetrace_formpls()
        ElseIf ((scmds(0) = "aaa") And (scmds(1) = "new-model")) Then
            ' All AAA, TACACS, HTTP server and telnet-transport commands share one routine, which
            ' must tell them apart itself.
            procto_update_aaaservtable()
        ElseIf ((scmds(0) = "no") And (scmds(1) = "aaa") And (scmds(2) = "new-model")) Then
            procto_update_aaaservtable()
        ElseIf (scmds(0) = "tacacs-server") And (scmds(1) = "host") Then
            procto_update_aaaservtable()
        ElseIf ((scmds(0) = "aaa") And (scmds(1) = "authentication")) Then
            procto_update_aaaservtable()
        ElseIf ((scmds(0) = "aaa") And (scmds(1) = "authorization")) Then
            procto_update_aaaservtable()
        ElseIf ((scmds(0) = "username") And (scmds(2) = "privilege")) Then
            ' This takes any username line whose third word is privilege, whatever the name in the
            ' second word.
            procto_update_aaaservtable()
        ElseIf ((scmds(0) = "ip") And (scmds(1) = "http") And (scmds(2) = "server")) Then
            procto_update_aaaservtable()
        ElseIf ((scmds(0) = "ip") And (scmds(1) = "http") And (scmds(2) = "secure-server")) Then
            procto_update_aaaservtable()
        ElseIf ((scmds(0) = "ip") And (scmds(1) = "http") And (scmds(2) = "authentication")) Then
            procto_update_aaaservtable()
        ElseIf ((scmds(0) = "transport") And (scmds(1) = "input") And (scmds(2) = "telnet")) Then
            ' This is the last branch, so a command that matches none of the conditions leaves all
            ' state, including cmdfnd, unchanged.
            procto_update_aaaservtable()
        End If
    End Sub

End Module
