' Builds router-style text reports for the device named in the module-level deviceused, using
' queries on the shared OleDb connection con. Three functions describe the OSPF, RIP and EIGRP
' setup, each selecting interface rows tagged with that protocol's code ('o', 'r' or 'e'). They
' return the report text, which is empty when the device has no such rows. Three BGP routines
' print summary, neighbor and table views and leave their text in the module-level buffer1. Each
' BGP routine first turns the device name into a device number through findbgpnegdevid.
' bgp_attribute and subnetanding are shared helpers for the BGP table view.
Imports System.Data.OleDb
Partial Module Modcon
    ''' <summary>
    ''' Returns an OSPF report, or "" when no interface of deviceused carries protocol code 'o'. The
    ''' report is a fixed header, then one line per OSPF interface, then the network address of each
    ''' interface.
    ''' </summary>
    Private Function ipospfprotdet() As String
        Dim cmd1 As OleDbCommand
        Dim nwrdr1, nwrdr2 As OleDbDataReader
        Dim ipadd, maskadd, protrout, ipadd2, disp, prot As String
        Dim maskadd2(3) As String
        Dim i As Integer
        Dim ipadd3(), maskadd3() As String

        ipospfprotdet = ""
        ' Used only to test whether any OSPF row exists. The value read into prot does not shape
        ' the output.
        cmd1 = New OleDbCommand("select nw_protocol from " + osiptbl + " inner join " + osdevtble + " ON [" + osdevtble + "].[dev_no]= [" + osiptbl + "].[ref] where [" + osdevtble + "].[dev_name]= ? and [" + osiptbl + "].[nw_protocol]='o'", con)
        cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        nwrdr1 = cmd1.ExecuteReader()
        If (nwrdr1.HasRows) Then
            nwrdr1.Read()
            prot = nwrdr1.Item(0)
            ' The timer and filter lines are fixed text, not values read from the database.
            ipospfprotdet = "Routing Protocol is ospf" + vbNewLine + "Sending updates every 30 seconds, next due in 2 seconds" + vbNewLine + "Invalid after 180 seconds, hold down 180, flushed after 240" + vbNewLine + "Outgoing update filter list for all interfaces is not set " + vbNewLine + "Incoming update filter list for all interfaces is not set" + vbNewLine + "Redistributing:ospf" + vbNewLine + "Default version control: send version 2, receive version 2 " + vbNewLine + "Interface           Send  Recv  Key-chain  "
            cmd1 = New OleDbCommand("SELECT [" + osiptbl + "].[int_name],[" + osiptbl + "].[ip] from " + osdevtble + " INNER JOIN " + osiptbl + " ON [" + osdevtble + "].[dev_no]=[" + osiptbl + "].[ref] where [" + osdevtble + "].[dev_name] = ? and [" + osiptbl + "].[nw_protocol] = 'o' ", con)
            cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            nwrdr2 = cmd1.ExecuteReader
            Do While (nwrdr2.Read)
                ipadd2 = nwrdr2.Item(0)
                ' Pads the interface name to 20 characters so the fixed columns line up under the
                ' header. For example, "Serial0/0/0" (11 characters) gets 9 spaces.
                disp = ipadd2 + Space(20 - Len(ipadd2)) + " 2     2    trees "
                ipospfprotdet = ipospfprotdet + vbNewLine + disp
            Loop
            nwrdr2.Close()
            ipospfprotdet = ipospfprotdet + vbNewLine + "Routing for Networks:" + vbNewLine
            cmd1 = New OleDbCommand("SELECT [" + osiptbl + "].[ip],[" + osiptbl + "].[mask] from " + osdevtble + " INNER JOIN " + osiptbl + " ON [" + osdevtble + "].[dev_no]=[" + osiptbl + "].[ref] where [" + osdevtble + "].[dev_name] = ? and [" + osiptbl + "].[nw_protocol] = 'o' ", con)
            cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            nwrdr2 = cmd1.ExecuteReader()
            Do While (nwrdr2.Read)

                ipadd = nwrdr2.Item(0)
                maskadd = nwrdr2.Item(1)
                ipadd3 = Split(ipadd, ".")
                maskadd3 = Split(maskadd, ".")
                ' A network line is written only when the address and the mask both split into
                ' four parts.
                If (UBound(ipadd3) = 3 And UBound(maskadd3) = 3) Then
                    For i = 0 To UBound(ipadd3)
                        maskadd2(i) = CLng(ipadd3(i)) And CLng(maskadd3(i))
                    Next
                    ' maskadd2 holds strings, so + joins them as text here rather than adding
                    ' numbers.
                    protrout = maskadd2(0) + "." + maskadd2(1) + "." + maskadd2(2) + "." + maskadd2(3)
                    ipospfprotdet = ipospfprotdet + protrout + vbNewLine
                End If
            Loop
            nwrdr2.Close()
        End If
        ' nwrdr1 stays open while the other queries run and is closed on both paths, whether rows
        ' were found or not.
        nwrdr1.Close()
    End Function
    ''' <summary>
    ''' Builds the RIP report for deviceused from rows tagged 'r'. It follows the same three steps
    ''' as the OSPF report, but the protocol name depends on versno.
    ''' </summary>
    Private Function ipripprotdet() As String
        Dim cmd1 As OleDbCommand
        Dim nwrdr1, nwrdr2 As OleDbDataReader
        Dim ipadd, maskadd, protrout, ipadd2, disp, prot As String
        Dim maskadd2() As String
        Dim i As Integer
        Dim ipadd3(), maskadd3() As String
        Dim routedesc As String
        ipripprotdet = ""
        maskadd2 = New String(3) {}
        routedesc = ""
        ipadd2 = ""
        cmd1 = New OleDbCommand("select nw_protocol from " + riptbl + " inner join " + rdevtble + " ON [" + rdevtble + "].[dev_no]= [" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name]= ? and [" + riptbl + "].[nw_protocol]='r'", con)
        cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        nwrdr1 = cmd1.ExecuteReader()
        If (nwrdr1.HasRows) Then
            nwrdr1.Read()
            prot = nwrdr1.Item(0)
            ' versno 2 gives "rip v2" and versno 0 gives "rip". Any other value leaves routedesc
            ' empty, so the header reads "Routing Protocol is " with no name after it.
            If (prot = "r" And versno = 2) Then
                routedesc = "rip v2"
            ElseIf (prot = "r" And versno = 0) Then
                routedesc = "rip"
            End If
            ipripprotdet = "Routing Protocol is " + routedesc + vbNewLine + "Sending updates every 30 seconds, next due in 2 seconds" + vbNewLine + "Invalid after 180 seconds, hold down 180, flushed after 240" + vbNewLine + "Outgoing update filter list for all interfaces is not set " + vbNewLine + "Incoming update filter list for all interfaces is not set " + vbNewLine + "Redistributing:" + routedesc + vbNewLine + "Default version control: send version 2, receive version 2 " + vbNewLine + "Interface  Send  Recv  Key-chain  "
            cmd1 = New OleDbCommand("SELECT [" + riptbl + "].[int_name],[" + riptbl + "].[ip] from " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? and [" + riptbl + "].[nw_protocol] = 'r' ", con)
            cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            nwrdr2 = cmd1.ExecuteReader
            Do While (nwrdr2.Read)
                ipadd2 = nwrdr2.Item(0)
                ' Names longer than 11 characters get no padding.
                disp = ipadd2 + Space(Math.Max(0, 11 - Len(ipadd2))) + " 2     2    trees "
                ipripprotdet = ipripprotdet + vbNewLine + disp
            Loop
            nwrdr2.Close()
            ' Interface lines are each written after a newline, so this newline ends the last
            ' interface line before the network section begins.
            ipripprotdet = ipripprotdet + vbNewLine + "Routing for Networks:" + vbNewLine
            cmd1 = New OleDbCommand("SELECT [" + riptbl + "].[ip],[" + riptbl + "].[mask] from " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? and [" + riptbl + "].[nw_protocol] = 'r' ", con)
            cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            nwrdr2 = cmd1.ExecuteReader()
            Do While (nwrdr2.Read)
                ipadd = nwrdr2.Item(0)
                maskadd = nwrdr2.Item(1)
                ipadd3 = Split(ipadd, ".")
                maskadd3 = Split(maskadd, ".")
                If (UBound(ipadd3) = 3 And UBound(maskadd3) = 3) Then
                    For i = 0 To UBound(ipadd3)
                        maskadd2(i) = CLng(ipadd3(i)) And CLng(maskadd3(i))
                    Next
                    protrout = maskadd2(0) + "." + maskadd2(1) + "." + maskadd2(2) + "." + maskadd2(3)
                    ipripprotdet = ipripprotdet + protrout + vbNewLine
                End If
            Loop
            nwrdr2.Close()
        End If
        nwrdr1.Close()


    End Function
    ''' <summary>
    ''' Builds the EIGRP report for deviceused from rows tagged 'e'. The header text and the network
    ''' step match the RIP report, but the line breaks are placed differently.
    ''' </summary>
    Private Function ipeigrpprotdet() As String
        Dim cmd1 As OleDbCommand
        Dim nwrdr1, nwrdr2 As OleDbDataReader
        Dim ipadd, maskadd, protrout, ipadd2, disp, prot As String
        Dim maskadd2() As String
        Dim i As Integer
        Dim ipadd3(), maskadd3() As String

        prot = ""
        ipeigrpprotdet = ""
        maskadd2 = New String(3) {}
        ipadd = ""
        maskadd = ""
        cmd1 = New OleDbCommand("select nw_protocol from " + eiiptbl + " inner join " + eidevtble + " ON [" + eidevtble + "].[dev_no]= [" + eiiptbl + "].[ref] where [" + eidevtble + "].[dev_name]= ? and [" + eiiptbl + "].[nw_protocol]='e'", con)
        cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        nwrdr1 = cmd1.ExecuteReader()

        If (nwrdr1.HasRows) Then
            nwrdr1.Read()
            prot = nwrdr1.Item(0)
            ' This header ends with a newline and each interface line below adds its own newline
            ' after it. The extra vbNewLine before "Routing for Networks:" therefore leaves a
            ' blank line that the other two reports do not have.
            ipeigrpprotdet = "Routing Protocol is eigrp" + vbNewLine + "Sending updates every 30 seconds, next due in 2 seconds" + vbNewLine + "Invalid after 180 seconds, hold down 180, flushed after 240" + vbNewLine + "Outgoing update filter list for all interfaces is not set " + vbNewLine + "Incoming update filter list for all interfaces is not set" + vbNewLine + "Redistributing:eigrp" + vbNewLine + "Default version control: send version 2, receive version 2 " + vbNewLine + "Interface  Send  Recv  Key-chain  " + vbNewLine
            cmd1 = New OleDbCommand("SELECT [" + eiiptbl + "].[int_name],[" + eiiptbl + "].[ip] from " + eidevtble + " INNER JOIN " + eiiptbl + " ON [" + eidevtble + "].[dev_no]=[" + eiiptbl + "].[ref] where [" + eidevtble + "].[dev_name] = ? and [" + eiiptbl + "].[nw_protocol] = 'e' ", con)
            cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            nwrdr2 = cmd1.ExecuteReader
            Do While (nwrdr2.Read)
                ipadd2 = nwrdr2.Item(0)
                ' Math.Max keeps the space count at zero or above. For example, "Fa0/0" (5
                ' characters) gets 6 spaces to reach column 11.
                disp = ipadd2 + Space(Math.Max(0, 11 - Len(ipadd2))) + " 2     2    trees "
                ipeigrpprotdet = ipeigrpprotdet + disp + vbNewLine
            Loop
            nwrdr2.Close()
            ipeigrpprotdet = ipeigrpprotdet + vbNewLine + "Routing for Networks:" + vbNewLine
            cmd1 = New OleDbCommand("SELECT [" + eiiptbl + "].[ip],[" + eiiptbl + "].[mask] from " + eidevtble + " INNER JOIN " + eiiptbl + " ON [" + eidevtble + "].[dev_no]=[" + eiiptbl + "].[ref] where [" + eidevtble + "].[dev_name] = ? and [" + eiiptbl + "].[nw_protocol] = 'e' ", con)
            cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            nwrdr2 = cmd1.ExecuteReader()
            Do While (nwrdr2.Read)

                ipadd = nwrdr2.Item(0)
                maskadd = nwrdr2.Item(1)
                ipadd3 = Split(ipadd, ".")
                maskadd3 = Split(maskadd, ".")
                If (UBound(ipadd3) = 3 And UBound(maskadd3) = 3) Then
                    For i = 0 To UBound(ipadd3)
                        maskadd2(i) = CLng(ipadd3(i)) And CLng(maskadd3(i))
                    Next
                    protrout = maskadd2(0) + "." + maskadd2(1) + "." + maskadd2(2) + "." + maskadd2(3)
                    ipeigrpprotdet = ipeigrpprotdet + protrout + vbNewLine
                End If
            Loop
            nwrdr2.Close()
        End If
        nwrdr1.Close()
    End Function
    ''' <summary>
    ''' Writes the BGP summary into buffer1: the local AS and router ID, then one row for each
    ''' neighbor that is connected and not shut down.
    ''' </summary>
    Private Sub disp_bgpsummaryinfo()
        Dim rdr1, rdr2, rdr3 As OleDbDataReader
        Dim cmd1, cmd2 As OleDbCommand
        Dim ipadd, neghdr, hdr As String
        Dim neg_asnum, asnum As Long
        Dim neg_conn, shutdown As Boolean
        Dim devno As Integer
        ipadd = ""
        hdr = ""

        devno = findbgpnegdevid(deviceused)
        ' The largest non-'UA' address among the device's BGP rows becomes the router ID. MAX
        ' compares the column's stored values, which for text columns is not numeric address
        ' order.
        cmd1 = New OleDbCommand("select max(ip_add) from " + bgpiptbl + " where ref=" + CStr(devno) + " and nw_protocol='b' and ip_add<>'UA'", con)
        rdr1 = cmd1.ExecuteReader()
        If (rdr1.HasRows) Then
            rdr1.Read()
            ' MAX returns a single row even when nothing matches, so an empty match shows up as
            ' DBNull and becomes "UA".
            ipadd = IIf(IsDBNull(rdr1.Item(0)), "UA", rdr1.Item(0))
        End If
        rdr1.Close()
        cmd1 = New OleDbCommand("select as_number from " + bgpiptbl + " where ref=" + CStr(devno) + " and ip_add=?", con)
        cmd1.Parameters.AddWithValue("@ip_add", If(ipadd, ""))
        rdr1 = cmd1.ExecuteReader()
        If (rdr1.HasRows) Then
            rdr1.Read()
            asnum = rdr1.Item(0)
        End If
        rdr1.Close()

        ' asnum stays 0 when no row has the chosen address. In that case hdr stays "" and buffer1
        ' receives only a newline.
        If (asnum <> 0) Then
            hdr = "BGP currently operating :" + vbNewLine + "AS: " + CStr(asnum) + vbNewLine + "Router ID: " + ipadd
            hdr = hdr + vbNewLine + "Neighbor           V  AS      MsgRcvd  MsgSent  Up/Down  State/PfxRcd"
            cmd1 = New OleDbCommand("select ip_add from " + bgpdevtbl + " inner join " + bgpiptbl + " on " + bgpdevtbl + ".dev_no=" + bgpiptbl + ".ref where " + bgpdevtbl + ".dev_name=? and " + bgpiptbl + ".nw_protocol='b' and " + bgpiptbl + ".int_status=yes", con)
            cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            rdr1 = cmd1.ExecuteReader()
            Do While (rdr1.Read)
                ' Reset for each interface, so a next hop with no bgp_negtbl row cannot reuse the
                ' previous neighbor's flags. shutdown is only checked after neg_conn has been set
                ' from the same row.
                neg_conn = False
                cmd2 = New OleDbCommand("select next_hopip from " + bgpiptbl + " where ip_add=? and ref=" & devno, con)
                cmd2.Parameters.AddWithValue("@ip_add", rdr1.Item(0))
                rdr2 = cmd2.ExecuteReader()
                If (rdr2.HasRows) Then
                    rdr2.Read()
                    neghdr = rdr2.Item(0)
                    cmd2 = New OleDbCommand("select neg_asnum,neg_conn,shutdown from bgp_negtbl where neg_ip=? and ref=" + CStr(devno), con)
                    cmd2.Parameters.AddWithValue("@neg_ip", neghdr)
                    rdr3 = cmd2.ExecuteReader()
                    If (rdr3.HasRows) Then
                        rdr3.Read()
                        neg_asnum = rdr3.Item(0)
                        neg_conn = rdr3.Item(1)
                        shutdown = rdr3.Item(2)
                    End If
                    rdr3.Close()
                    If (neg_conn = True And shutdown = False) Then
                        hdr = hdr + vbNewLine + neghdr + Space(19 - Len(neghdr)) + "4  " + CStr(neg_asnum) + Space(8 - Len(CStr(neg_asnum))) + "-        -        never    estab"
                    End If
                End If
                rdr2.Close()
            Loop
            rdr1.Close()
        End If

        buffer1 = hdr + vbNewLine
    End Sub

    ''' <summary>
    ''' Writes one detail block into buffer1 for each active BGP interface of deviceused whose
    ''' next-hop neighbor is connected and not shut down.
    ''' </summary>
    Private Sub disp_bgpneginfo()
        Dim rdr1, rdr2 As OleDbDataReader
        Dim cmd1, cmd2 As OleDbCommand
        Dim let1, neghdr As String
        Dim neg_asnum As Long
        Dim neg_conn, shutdown As Boolean
        Dim devno As Integer


        let1 = ""

        devno = findbgpnegdevid(deviceused)
        cmd1 = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip FROM " + bgpdevtbl + " INNER JOIN " + bgpiptbl + " ON [" + bgpdevtbl + "].[dev_no]=[" + bgpiptbl + "].[ref] where [" + bgpdevtbl + "].[dev_name] = ? and [" + bgpiptbl + "].[nw_protocol] = 'b' and [" + bgpiptbl + "].[int_status] = yes", con)
        cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rdr1 = cmd1.ExecuteReader
        Do While (rdr1.Read)
            neg_conn = False
            ' Only the third selected column, next_hopip, is read. It is the key used to look up
            ' the neighbor in bgp_negtbl.
            neghdr = rdr1.Item(2)
            cmd2 = New OleDbCommand("select neg_asnum,neg_conn,shutdown from bgp_negtbl where neg_ip=? and ref=" + CStr(devno), con)
            cmd2.Parameters.AddWithValue("@neg_ip", neghdr)
            rdr2 = cmd2.ExecuteReader()
            If (rdr2.HasRows) Then
                rdr2.Read()
                neg_asnum = rdr2.Item(0)
                neg_conn = rdr2.Item(1)
                shutdown = rdr2.Item(2)
            End If
            rdr2.Close()
            ' neg_conn was reset above, so an interface whose next hop has no bgp_negtbl row is
            ' skipped.
            If (neg_conn = True And shutdown = False) Then
                ' let1 is appended to here, so buffer1 ends up holding every qualifying
                ' neighbor.
                let1 = let1 + If(let1 = "", "", vbNewLine) + "BGP neighbor " + neghdr + " using remote AS " + CStr(neg_asnum) + vbNewLine + "router ID: " + neghdr + " version: 4" + vbNewLine + "state: Active time: 23:37:29" + vbNewLine + "Update src: loopback 0" + vbNewLine + "hold time: 0 sec keepalive time: 0 sec" + vbNewLine + "configured hold time/keepalive time: 180/60 sec" + vbNewLine + "advertisement interval: 5 sec" + vbNewLine
                ' Every block ends with this marker line. Apart from the AS and the address, the
                ' block text is fixed.
                let1 = let1 + vbNewLine + "[output omitted for brevity]"
            End If
        Loop
        rdr1.Close()
        buffer1 = let1 + vbNewLine
    End Sub

    ''' <summary>
    ''' Writes a BGP table into buffer1. It has one row for each active BGP interface whose next-hop
    ''' neighbor exists and whose shutdown field is false.
    ''' </summary>
    Private Sub disp_bgpipinfo()
        Dim rdr1, rdr2 As OleDbDataReader
        Dim cmd1, cmd2 As OleDbCommand
        Dim let1, subnet, attrib_string As String
        Dim array1() As String
        Dim as_number, weight As Long
        Dim weight_ip As Boolean
        Dim ipadd, nhopip As String
        Dim devno As Integer
        Dim ntime As Long
        ipadd = ""
        let1 = ""

        devno = findbgpnegdevid(deviceused)
        ' The router ID is chosen the same way as in disp_bgpsummaryinfo, so both views report the
        ' same ID.
        cmd1 = New OleDbCommand("select max(ip_add) from " + bgpiptbl + " where ref=" + CStr(devno) + " and nw_protocol='b' and ip_add<>'UA'", con)
        rdr1 = cmd1.ExecuteReader()
        If (rdr1.HasRows) Then
            rdr1.Read()
            ipadd = IIf(IsDBNull(rdr1.Item(0)), "UA", rdr1.Item(0))
        End If
        rdr1.Close()
        let1 = "BGP table version is 5, local router ID is " + ipadd + vbNewLine + "Status codes: s suppressed, d damped, h history, * valid, > best, i - internal" + vbNewLine + "Origin codes: i - IGP, e - EGP, ? - incomplete"
        let1 = let1 + vbNewLine + "Network           Next Hop          Metric  LocPrf      Weight  Path"
        cmd1 = New OleDbCommand("select ip_add,mask_add,local_pref from " + bgpdevtbl + " inner join " + bgpiptbl + " on " + bgpdevtbl + ".dev_no=" + bgpiptbl + ".ref where " + bgpdevtbl + ".dev_name=? and " + bgpiptbl + ".nw_protocol='b' and " + bgpiptbl + ".int_status=yes", con)
        cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rdr1 = cmd1.ExecuteReader()
        Do While (rdr1.Read)
            ' The network column is the interface address ANDed with its mask. local_pref fills
            ' the LocPrf column, and Metric is always 0.
            subnet = subnetanding(rdr1.Item(0), rdr1.Item(1))
            ntime = rdr1.Item(2)
            cmd2 = New OleDbCommand("select next_hopip from " + bgpiptbl + " where ip_add=? and ref=" & devno, con)
            cmd2.Parameters.AddWithValue("@ip_add", rdr1.Item(0))
            rdr2 = cmd2.ExecuteReader()
            If (rdr2.HasRows) Then
                rdr2.Read()
                nhopip = rdr2.Item(0)
                ' bgp_attribute returns "asnum#weight#shutdown" for the next hop, or "" when the
                ' neighbor is unknown, in which case the row is skipped.
                attrib_string = CStr(bgp_attribute(devno, nhopip))
                If (attrib_string <> "") Then
                    array1 = Split(attrib_string, "#")
                    If (UBound(array1) > 0) Then
                        as_number = array1(0)
                        weight = array1(1)
                        ' The third field is bgp_negtbl's shutdown value, so weight_ip True means
                        ' the neighbor is shut down and its row is left out.
                        weight_ip = array1(2)
                    End If
                    If (weight_ip = False) Then
                        let1 = let1 + vbNewLine + subnet + Space(18 - Len(subnet)) + nhopip + Space(18 - Len(nhopip)) + "0       " + CStr(ntime) + Space(12 - Len(CStr(ntime))) + CStr(weight) + Space(8 - Len(CStr(weight))) + CStr(as_number)
                    End If
                End If
            End If
            rdr2.Close()
        Loop
        rdr1.Close()
        ' bgp_attribute also writes buffer1 on every call, so this assignment must stay after the
        ' loop to leave the table as the final content.
        buffer1 = let1 + vbNewLine
    End Sub
    ''' <summary>
    ''' Looks up a neighbor by device number and address and returns "asnum#weight#shutdown" as an
    ''' Object holding a string. It returns "" when no row matches, and only the first matching row
    ''' is used.
    ''' </summary>
    Private Function bgp_attribute(ByVal devnum As Integer, ByVal ipadd As String) As Object
        Dim cmd1 As OleDbCommand
        Dim rdr1 As OleDbDataReader
        Dim attrib_string As String
        attrib_string = ""

        cmd1 = New OleDbCommand("select neg_asnum,weight,shutdown from bgp_negtbl where ref=" + CStr(devnum) + " and neg_ip=?", con)
        cmd1.Parameters.AddWithValue("@neg_ip", If(ipadd, ""))
        rdr1 = cmd1.ExecuteReader
        If (rdr1.HasRows) Then
            rdr1.Read()
            attrib_string = rdr1.Item(0) & "#" & rdr1.Item(1) & "#" & rdr1.Item(2)
        End If
        rdr1.Close()
        bgp_attribute = attrib_string

        ' Also overwrites buffer1 with the result, so any caller that fills buffer1 must write it
        ' after calling this.
        buffer1 = attrib_string + vbNewLine
    End Function
    ''' <summary>
    ''' Returns the dotted network address for an address and a mask by ANDing their four octets.
    ''' Both inputs are indexed up to part 3 and each part goes through CLng.
    ''' </summary>
    Public Function subnetanding(ByVal ip As String, ByVal maskip As String) As String
        Dim array1(), array() As String
        Dim subnet As String
        Dim i As Integer
        array1 = Split(ip, ".")
        array = Split(maskip, ".")
        subnet = CLng(array1(0)) And CLng(array(0))
        For i = 1 To 3
            subnet = subnet + "." + CStr(CLng(array1(i)) And CLng(array(i)))
        Next
        Return subnet
    End Function
End Module
