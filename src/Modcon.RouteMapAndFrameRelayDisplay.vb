' Produces router show-command text for the device named in deviceused by reading rows over the
' shared OleDb connection con. Each report formats those rows, together with fixed counter text,
' into the shared buffer1. The map and LMI reports assign buffer1 only when they find something.
' functo_retipv6det only turns cmndvalue1 and scmds into a show-command string. Module-level
' fields carry the inputs: deviceused and interface_type select rows, query_rec supplies the PVC
' number, and the map and LMI reports overwrite interface_type and ifacetype while looping.
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Net.Sockets
Imports System.Threading.Thread
Imports System.Text.RegularExpressions

Partial Module Modcon

#Region "ROUTER"
    'related to router..............................  
#Region "IPV6_RIP&OSPF&ROUTE"

    ''' <summary>
    ''' Resolves deviceused to its dev_no, then reads the IPV_Info row for interface_type under that
    ''' ref and writes an interface report into buffer1. If no device row matches, ref stays 0. If
    ''' no interface row matches, buffer1 is only a line break.
    ''' </summary>
    Private Sub disp_routeripv6det()
        Dim ref, indn, bmsg As Integer
        Dim myval, values111, int1, addr6, prefixl, tmp As String
        Dim values(), prefix_parts() As String
        Dim a_rec As String
        Dim mycmd As OleDbCommand
        Dim ds As OleDbDataReader
        values111 = ""
        myval = ""
        prefixl = ""
        int1 = ""
        ' Fixed trailer text appended to both the enabled and the disabled report, whatever the
        ' row holds.
        myval = _
        "MTU is 1500 bytes" & Chr(13) & Chr(10) & _
        "ICMP error messages limited to every 500 milliseconds" _
        & Chr(13) & Chr(10) & "ND advertised reachable time is 0 milliseconds" & Chr(13) & Chr(10) & _
        "ND advertised retransmit interval is 0 milliseconds" & Chr(13) & Chr(10) & "ND router advertisements are sent every 200 seconds" & Chr(13) & Chr(10) & "ND router advertisements live for 1800 seconds" & Chr(13) & Chr(10) & _
        "Hosts use stateles autoconfig for addresses."
        mycmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        mycmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))

        ds = mycmd.ExecuteReader
        If ds.HasRows = True Then
            ds.Read()
            ref = ds.Item(0)
        End If
        ds.Close()
        ' ref is joined into the SQL as an integer, while the interface name is passed as a
        ' parameter.
        mycmd = New OleDbCommand("select ip_fulladd,subnet_mask,interface_id,link_localaddr,ipv6_enable from IPV_Info where int_name=? and ref=" & ref, con)
        mycmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        ds = mycmd.ExecuteReader
        ' The Finally closes the reader even when a field conversion or an array index below
        ' throws.
        Try
        If ds.HasRows = True Then
            ds.Read()
            a_rec = ds.Item(0)
            addr6 = ds.Item(3)
            ' The interface counts as enabled when either the global address or the link-local
            ' address holds something other than the UA marker.
            If a_rec <> "UA" Or addr6 <> "UA" Then
                tmp = "ipv6 is enabled"
                a_rec = ds.Item(0)
                If a_rec <> "UA" Then
                    ' Turns the prefix length into a count of 16-bit groups, so 64 gives 4. A
                    ' partly used group counts as a whole one, so 56 gives 4 and 40 gives 3.
                    indn = (CInt(ds.Item(1)) + 15) \ 16
                    ' For ip_fulladd 2001:db8:1:2:0:0:0:1 with subnet_mask 64, indn is 4 and the
                    ' loop joins the first four groups into 2001:db8:1:2. Left then drops the
                    ' trailing colon.
                    prefix_parts = Split(a_rec, ":")
                    For bmsg = 0 To indn - 1
                        prefixl = prefixl & prefix_parts(bmsg) & ":"
                    Next
                    prefixl = Left(prefixl, Len(prefixl) - 1)
                Else
                    prefixl = "UA"
                End If
                ' A non-UA interface_id marks the prefix as EUI-64, so the subnet reads, for
                ' example, 2001:db8:1:2/64 EUI-64.
                If ds.Item(2) <> "UA" Then
                    prefixl = prefixl & "/" & ds.Item(1) & " EUI-64"
                Else
                    prefixl = prefixl & "/" & ds.Item(1)
                End If
                addr6 = ds.Item(3)
                values = Split(addr6, ":")
                ' Keeps group 0 and groups 4 to 7 around a double colon, so fe80:0:0:0:a:b:c:d
                ' becomes fe80::a:b:c:d. This relies on the stored address having all eight groups
                ' written out.
                If addr6 <> "UA" Then addr6 = values(0) & "::" & values(4) & ":" & values(5) & ":" & values(6) & ":" & values(7)

                int1 = "up"
                values111 = interface_type & " is " & int1 & "," & " line protocol is " & int1 & Chr(13) & Chr(10) & tmp & "," & " link local address is " & addr6 & Chr(13) & Chr(10) & "Global unicast address(es): " & ds.Item(0) & "," _
                            & Chr(13) & Chr(10) & "Subnet is " & prefixl & Chr(13) & Chr(10) & myval & Chr(13) & Chr(10) & "! Lines omitted for brevity"
            Else
                ' In the disabled branch the subnet line shows the raw subnet_mask value with no
                ' address part, and both addresses are printed as stored.
                tmp = "ipv6 is disabled"
                int1 = "down"
                prefixl = ds.Item(1)
                values111 = interface_type & " is " & int1 & "," & " line protocol is " & int1 & Chr(13) & Chr(10) & tmp & "," & " link local address is " & ds.Item(3) & Chr(13) & Chr(10) & "Global unicast address(es): " & ds.Item(0) & "," _
                            & Chr(13) & Chr(10) & "Subnet is " & prefixl & Chr(13) & Chr(10) & myval & Chr(13) & Chr(10) & "! Lines omitted for brevity"

            End If
        End If
        Finally
            ds.Close()
        End Try
        buffer1 = values111 & Chr(13) & Chr(10)
    End Sub

    ''' <summary>
    ''' When cmndvalue1 is ipv6 and scmds(1) is empty, returns the show-command string for the
    ''' subcommand in scmds(2), appending the current interface_type for interface. Any other
    ''' combination returns showquery unchanged.
    ''' </summary>
    Private Function functo_retipv6det(ByVal showquery As String)
        If cmndvalue1 = "ipv6" And scmds(2) = "interface" And scmds(1) = "" Then
            showquery = "show Router ipv6 interface " & interface_type
        ElseIf cmndvalue1 = "ipv6" And scmds(2) = "rip" And scmds(1) = "" Then
            showquery = "show Router ipv6 rip"
        ElseIf cmndvalue1 = "ipv6" And scmds(2) = "protocols" And scmds(1) = "" Then
            showquery = "show Router ipv6 protocols"
        ElseIf cmndvalue1 = "ipv6" And scmds(2) = "ospf" And scmds(1) = "" Then
            showquery = "show Router ipv6 ospf"
        ElseIf cmndvalue1 = "ipv6" And scmds(2) = "route" And scmds(1) = "" Then
            showquery = "show Router ipv6 route"
        End If
        Return showquery
    End Function
    ''' <summary>
    ''' Reads only the first rout_map_tbl row whose ref equals the number from findbgpnegdevid and
    ''' lays its columns out by position as match and set clauses. With no row, buffer1 becomes a
    ''' bare line break.
    ''' </summary>
    Private Sub disp_routemap_detail()
        Dim bgprefno As Integer
        Dim rsq As String
        Dim mycmd As OleDbCommand
        Dim ds As OleDbDataReader
        rsq = ""
        bgprefno = findbgpnegdevid(deviceused)
        mycmd = New OleDbCommand("select * from rout_map_tbl where ref=" & bgprefno, con)
        ds = mycmd.ExecuteReader
        If ds.HasRows = True Then
            ds.Read()
            Dim permit_deny As String
            ' Column 11 is a boolean: True prints permit, anything else prints deny.
            If ds.Item(11) = True Then
                permit_deny = "permit"
            Else
                permit_deny = "deny"
            End If
            rsq = "route-map " & ds.Item(0) & ", " & permit_deny & ", sequence " & ds.Item(12) & Chr(13) & Chr(10) & "  Match clauses:" & Chr(13) & Chr(10) & "    ip address (access-lists): " & ds.Item(3) & Chr(13) & Chr(10) & "    Metric " & ds.Item(4) & Chr(13) & Chr(10) & "    ip next-hop " & ds.Item(1) & Chr(13) & Chr(10) & "    interface " & ds.Item(2) & Chr(13) & Chr(10) & "  Set clauses:" & Chr(13) & Chr(10) & "    interface " & ds.Item(5) & Chr(13) & Chr(10) & "    ip nexthop " & ds.Item(6) & Chr(13) & Chr(10) & "    Metric " & ds.Item(7) & Chr(13) & Chr(10) & "    weight " & ds.Item(8) & Chr(13) & Chr(10) & "    local preference " & ds.Item(9)
        End If
        ds.Close()

        buffer1 = rsq + Chr(13) & Chr(10)
    End Sub
    'frame relay..............................................................
    Private Sub disp_routerframerelaypvcdet(ByVal showquery As String)
        Dim mycmd As OleDbCommand
        Dim ds As OleDbDataReader
        Dim int_name1 As String
        Dim pvc_num1 As Integer
        Dim query_parts() As String
        ' The DLCI comes from query_rec, split on spaces. With exactly four words the fourth is
        ' parsed, so four words ending in 102 give 102. With any other count pvc_num1 stays 0.
        query_parts = Split(query_rec, " ")
        If UBound(query_parts) = 3 Then pvc_num1 = CInt(query_parts(3))

        ' The two inner joins return a row only if this device has an interface whose map entries
        ' include that DLCI. The interface name of the first match goes into the report.
        mycmd = New OleDbCommand("SELECT " + frdevtble + ".dev_name, " + friptble + ".int_name," + frmaptble + ".dlci_num FROM (" & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & frmaptble & " ON " & friptble & ".int_index = " & frmaptble & ".ref where " & frdevtble & ".dev_name = ? and " & frmaptble & ".dlci_num =  " + CStr(pvc_num1) + " ", con)
        mycmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        ds = mycmd.ExecuteReader
        If ds.HasRows = True Then
            ds.Read()
            int_name1 = ds.Item(1)
            ds.Close()
            ' Packet and byte counts and the times are fixed text; only the interface name and
            ' DLCI come from the database.
            buffer1 = "PVC Statistics for interface " & int_name1 & " (Frame Relay DTE)" & Chr(13) & Chr(10) & "DLCI = " & pvc_num1 & " DLCI  USAGE  =  LOCAL,  PVC STATUS = ACTIVE, INTERFACE = " & int_name1 & Chr(13) & Chr(10) & "input pkts 15 output pkts 26 in bytes 508" & _
                     Chr(13) & Chr(10) & "out bytes 638 dropped pkts 1 in FECN pkts 0" & Chr(13) & Chr(10) & "in BECN pkts 0" & Chr(9) & "out FECN pkts 0" & Chr(9) & "out BECN pkts 0" & Chr(13) & Chr(10) & "in DE pkts 0 out DE pkts 0" & Chr(13) & Chr(10) & "out bcast pkts 0 out bcast bytes 0" & Chr(13) & Chr(10) & "pvc create time 10:12:20, last time pvc status changed 11:17:15" & Chr(13) & Chr(10)
        Else
            ' With no match only the header line is written.
            buffer1 = "PVC Statistics for interface" & Chr(13) & Chr(10)
            ds.Close()
        End If

    End Sub
    ''' <summary>
    ''' Lists every frame-relay map row of deviceused, one line each, looking up the interface's
    ''' line value in int_det for the text shown in parentheses. buffer1 is replaced only when at
    ''' least one row was found.
    ''' </summary>
    Private Sub disp_routerframerelaymapdet()
        Dim mycmd, mycmd1 As OleDbCommand
        Dim ds, ds1 As OleDbDataReader
        Dim rsq1, ifa As String
        rsq1 = ""
        ifa = ""
        mycmd = New OleDbCommand("SELECT " + frdevtble + ".dev_name, " + friptble + ".int_name, " + frmaptble + ".dest_ipadd," + frmaptble + ".dlci_num," + frmaptble + ".broadcast," + frmaptble + ".frame_type," + frmaptble + ".subint_num FROM (" & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & frmaptble & " ON " & friptble & ".int_index = " & frmaptble & ".ref where " & frdevtble & ".dev_name = ? ", con)
        mycmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        ds = mycmd.ExecuteReader
        Do While ds.Read()
            ' Overwrites the module-level interface_type with each row's interface name, so after
            ' the loop it holds the last row's name. Other reports, such as the IPv6 one, read
            ' that field.
            interface_type = ds.Item(1)
            ' A second reader is opened while the outer reader is still on its row. It is closed
            ' before the next outer Read.
            mycmd1 = New OleDbCommand("SELECT int_det.line FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
            mycmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            mycmd1.Parameters.AddWithValue("@int_name", If(interface_type, ""))
            ds1 = mycmd1.ExecuteReader
            If ds1.HasRows = True Then
                ds1.Read()
                ' If no int_det row is found, ifa is left empty for this row.
                ifa = ds1.Item(0)
            Else
                ifa = ""
            End If
            ds1.Close()
            ' Each map entry is added to rsq1 on its own line.
            If rsq1 <> "" Then rsq1 = rsq1 & Chr(13) & Chr(10)
            rsq1 = rsq1 & ds.Item(1) & " " & "(" & ifa & ")" & " : ip " & ds.Item(2) & " " & "dlci " & ds.Item(3) & ", Dynamic,"
            If ds.Item(4) = True Then
                rsq1 = rsq1 + " Broadcast,"
            End If
            ' frame_type is appended directly after the preceding comma unless it is the NA
            ' marker.
            If ds.Item(5) <> "NA" Then
                rsq1 = rsq1 & ds.Item(5)
            End If
            rsq1 = rsq1 + " status defined, active"
        Loop
        ds.Close()
        If rsq1 <> "" Then buffer1 = rsq1 & Chr(13) & Chr(10)
    End Sub
    ''' <summary>
    ''' Walks every int_device and int_det row for deviceused and adds a fixed LMI statistics block
    ''' for each row whose type column reads framerelay. The counters are literal text; only the
    ''' interface name and LMI type vary. buffer1 is left unchanged when no such interface exists.
    ''' </summary>
    Private Sub disp_routerframerelaylmidet()
        Dim mycmda As OleDbCommand
        Dim ds As OleDbDataReader
        Dim inttyp, strg1, lmi_enbl As String
        strg1 = ""
        inttyp = ""
        mycmda = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? ", con)
        mycmda.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        ds = mycmda.ExecuteReader
        Do While ds.Read()
            ' Columns are read by position from SELECT *, so they depend on the column order of
            ' both joined tables. ifacetype is a module-level field and keeps the last row's name.
            ifacetype = ds.Item(3)
            inttyp = ds.Item(11)
            lmi_enbl = ds.Item(15)
            If inttyp = "framerelay" Then
                ' Each frame-relay interface is added to strg1 on its own line.
                If strg1 <> "" Then strg1 = strg1 & Chr(13) & Chr(10)
                strg1 = strg1 & "LMI Statistics for interface " & ifacetype & " (Frame Relay DTE)" & " LMI TYPE= " & lmi_enbl _
                        & Chr(13) & Chr(10) & "Invalid Unnumbered info" _
                        & Space(1) & "0" & _
                        "     Invalid Prot Disc" & _
                        Space(5) & "0" & _
                        Chr(13) & Chr(10) & "Invalid dummy call ref" & _
                        Space(2) & "0" & _
                        "     Invalid Msg Type" & _
                        Space(6) & "0" & Chr(13) & Chr(10) & "Invalid Status Message" & _
                        Space(2) & "0" & "     Invalid Lock Shift" & _
                        Space(4) & "0" & Chr(13) & Chr(10) & "Invalid Information ID" & _
                        Space(2) & "0" & "     Invalid Report IE Len 0" & _
                        Chr(13) & Chr(10) & _
                        "Invalid Report Request" & "  " & "0     Invalid Keep IE Len" & _
                        Space(3) & "0" & Chr(13) & Chr(10) & "Num Status Enq. Sent" & _
                        Space(4) & "9" & "     Num Status msgs Rcvd  0" & _
                        Chr(13) & Chr(10) & "Num Update Status Rcvd" & _
                        Space(2) & "0" & "     Num Status Timeouts" & _
                        Space(3) & "9"

            End If
        Loop
        ds.Close()
        If strg1 <> "" Then buffer1 = strg1 & Chr(13) & Chr(10)
    End Sub

#End Region
#End Region
End Module
