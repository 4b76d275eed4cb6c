' Reads, fills and clears lab tables through the shared OleDb connection con, with most table
' names held in shared variables such as rvblestble, rdevtble and riptbl. fetchthedevusedandind
' sets the shared device, deviceused, dev_used_ind and prompt values, and the later routines
' branch on dev_used_ind. Several routines walk one reader and run a second query per row on the
' same connection, closing the inner reader before the next row. delcolumn empties the tables, and
' two routines read tagged sections from a text file. path_find seeds the path array from source
' addresses and hands each one to fetch_therecords_forsrcip, which follows next hops and returns
' True when a destination condition holds.
Imports System.Data.OleDb
Imports System.IO


Partial Module Modcon


    ''' <summary>
    ''' Sets device and prevdev to the hostname value, and deviceused to the name of the column that
    ''' holds it. deviceused is then looked up in the device table to get the indicator and
    ''' category. Example: if column 1 is named X and holds "R1", then device is "R1" and deviceused
    ''' is "X".
    ''' </summary>
    Public Sub fetchthedevusedandind()

        Dim cmd As New OleDbCommand("SELECT * from " & rvblestble & " where Config_Variable = 'hostname'  ", con)
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        ' The result of Read is not tested, so a hostname row must exist; Item(1) fails on an
        ' empty result.
        dr.Read()
        device = dr.Item(1)
        prevdev = device
        deviceused = dr.GetName(1)

        dr.Close()
        cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
        cmd.Parameters.AddWithValue("@Device_Name", deviceused)
        dr = cmd.ExecuteReader
        ' When no device row matches, dev_used_ind and device_cat keep whatever values they held
        ' before.
        If dr.HasRows = True Then
            dr.Read()
            dev_used_ind = dr.Item(0)
            device_cat = dr.Item(1)
        End If
        dr.Close()

        ' Indicator 3 gives the prompt ":" and any other value gives ">". For example, device "R1"
        ' with indicator 1 gives prompt1 "R1>".
        If dev_used_ind = 3 Then
            prompt = ":"
            prompt1 = device & prompt
        Else
            prompt = ">"
            prompt1 = device & prompt
        End If
    End Sub

    ''' <summary>
    ''' For each row of rdevtble whose device name (column 1) has indicator 3 in the device table,
    ''' uses the row's column 0 as ref. It sets int_status to yes in the three ip tables and sets
    ''' shutdown to 'up' in int_det.
    ''' </summary>
    Public Sub updateintstatefor_pc()
        Dim cmd As New OleDbCommand("select * from " & rdevtble & " ", con)
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        Dim dev_ind As Integer
        Dim dev_name As String
        Dim dev_indx As Integer
        While dr.Read
            dev_name = dr.Item(1)


            ' Reassigning cmd does not disturb dr, which was already executed and keeps reading
            ' the outer rows.
            cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
            cmd.Parameters.AddWithValue("@Device_Name", dev_name)
            Dim drdev As OleDbDataReader = cmd.ExecuteReader
            If drdev.HasRows = True Then
                drdev.Read()
                dev_ind = drdev.Item(0)

                If dev_ind = 3 Then
                    dev_indx = dr.Item(0)
                    ' dev_indx is an Integer that is concatenated into the SQL; yes is the Access
                    ' boolean literal.
                    cmd = New OleDbCommand("UPDATE " & riptbl & " SET  int_status = yes where ref = " & dev_indx, con)
                    cmd.ExecuteNonQuery()

                    cmd = New OleDbCommand("UPDATE " & osiptbl & " SET  int_status = yes where ref = " & dev_indx, con)
                    cmd.ExecuteNonQuery()
                    cmd = New OleDbCommand("UPDATE " & eiiptbl & " SET  int_status = yes where ref = " & dev_indx, con)
                    cmd.ExecuteNonQuery()

                    cmd = New OleDbCommand("UPDATE int_det SET  shutdown = 'up' where ref = " & dev_indx, con)
                    cmd.ExecuteNonQuery()

                End If

            End If


            drdev.Close()
        End While
        dr.Close()

    End Sub


    ''' <summary>
    ''' Copies every joined device and interface row into ARP unless its ip is "UA" or "NA". ARP is
    ''' not emptied here; delcolumn clears it.
    ''' </summary>
    Public Sub populate_arptable()

        Dim dr_arp As OleDbDataReader
        Dim ref As Integer
        Dim intname, ipaddr, macaddr As String
        Dim cmd As OleDbCommand
        ' Column order is 0 dev_name, 1 ip, 2 mac_addr, 3 int_name and 4 ref. The reads below
        ' depend on this order, and dev_name is not used.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[mac_addr],[" & riptbl & "].[int_name],[" & riptbl & "].[ref] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        dr_arp = cmd.ExecuteReader
        While dr_arp.Read

            intname = dr_arp.Item(3)
            ipaddr = dr_arp.Item(1)
            macaddr = dr_arp.Item(2)
            ref = dr_arp.Item(4)

            If ipaddr <> "UA" And ipaddr <> "NA" Then
                ' OleDb binds ? markers by position, so the three AddWithValue calls must stay in
                ' the same order as int_name, ip_addr and mac_addr. ref is an Integer placed
                ' directly into the SQL.
                cmd = New OleDbCommand("insert into ARP(int_name,ip_addr,mac_addr,ref) values(?,?,?," & ref & ")", con)
                cmd.Parameters.AddWithValue("@int_name", intname)
                cmd.Parameters.AddWithValue("@ip_addr", ipaddr)
                cmd.Parameters.AddWithValue("@mac_addr", macaddr)
                cmd.ExecuteNonQuery()
            End If

        End While

        dr_arp.Close()
    End Sub

    ''' <summary>
    ''' For each int_device row whose device (column 1) has indicator 2 or 3, takes the row's column
    ''' 0 as the key. It deletes matching rows from int_device, int_det, frdevtble (by dev_no) and
    ''' friptble (by ref).
    ''' </summary>
    Public Sub rempcswitchfrom_inttbl()
        Dim tdev As String
        Dim cat As Integer
        Dim cmd As New OleDbCommand("select * from int_device", con)
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        Dim drdev As OleDbDataReader
        Dim ref As Integer
        While dr.Read
            tdev = dr.Item(1)
            cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
            cmd.Parameters.AddWithValue("@Device_Name", tdev)
            drdev = cmd.ExecuteReader
            If drdev.HasRows = True Then
                drdev.Read()
                cat = drdev.Item(0)
                ' Only indicators 2 and 3 are removed; all other values leave the interface row
                ' untouched.
                If cat = 2 Or cat = 3 Then

                    ref = dr.Item(0)
                    cmd = New OleDbCommand("DELETE * from int_device where int_index = " & ref, con)
                    cmd.ExecuteNonQuery()

                    cmd = New OleDbCommand("DELETE * from int_det where ref = " & ref, con)
                    cmd.ExecuteNonQuery()

                    cmd = New OleDbCommand("DELETE * from " & frdevtble & " where dev_no = " & ref, con)
                    cmd.ExecuteNonQuery()

                    cmd = New OleDbCommand("DELETE * from " & friptble & " where ref = " & ref, con)
                    cmd.ExecuteNonQuery()


                End If
            End If

            drdev.Close()
        End While
        dr.Close()
    End Sub


    ''' <summary>
    ''' Passes the ip and mask of each joined interface to ip_router_populate_new. The interface
    ''' must belong to a device with indicator 1 and have a name containing "ethernet".
    ''' </summary>
    Public Sub fetchdatafrom_ethiplisttable()
        Dim dev_indx As Integer
        Dim cmd As New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] ,[" & riptbl & "].[mask],[" & riptbl & "].[int_name]  FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        Dim int_name As String
        Dim ipaddress As String
        Dim dev_name As String
        Dim mask As String
        Dim drdevcat As OleDbDataReader
        While dr.Read
            dev_name = dr.Item(0)
            int_name = dr.Item(3)
            ipaddress = dr.Item(1)
            mask = dr.Item(2)

            cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
            cmd.Parameters.AddWithValue("@Device_Name", dev_name)
            drdevcat = cmd.ExecuteReader
            If drdevcat.HasRows = True Then
                drdevcat.Read()
                dev_indx = drdevcat.Item(0)
            Else
                ' A device name missing from the device table gets 0, so its interfaces never
                ' qualify.
                dev_indx = 0
            End If

            drdevcat.Close()

            ' The InStr tests ignore case, so "FastEthernet0/0" and "Ethernet1" both pass.
            If dev_indx = 1 And (InStr(1, int_name, "ethernet", vbTextCompare) <> 0 Or InStr(1, int_name, "fastethernet", vbTextCompare) <> 0) Then
                ip_router_populate_new(ipaddress, mask)
            End If

        End While
        dr.Close()

    End Sub

    ''' <summary>
    ''' When rvblestble is "routervariables", drops every column of that table except the first and
    ''' empties the router-side tables. The fixed list of shared tables after End If is emptied
    ''' whatever rvblestble is.
    ''' </summary>
    Public Sub delcolumn()

        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim num, colcount As Integer
        Dim arr(0) As String
        If rvblestble = "routervariables" Then
            cmd = New OleDbCommand("select * from " & rvblestble & "", con)
            dr = cmd.ExecuteReader
            dr.Read()
            ' FieldCount comes from the result schema, so it holds even if the table has no rows.
            colcount = dr.FieldCount
            If colcount > 1 Then
                ' Column 0 is kept. With 4 columns, arr(0..2) receives the names of columns 1 to
                ' 3.
                ReDim arr(colcount - 2)
                For num = 1 To colcount - 1
                    arr(num - 1) = dr.GetName(num)
                Next
                ' The reader is closed before ALTER TABLE changes the table it reads.
                dr.Close()

                Dim num1 As Integer
                For num1 = 0 To UBound(arr)
                    ' Column names are concatenated without brackets.
                    cmd = New OleDbCommand("ALTER TABLE " & rvblestble & " DROP COLUMN " & arr(num1), con)
                    cmd.ExecuteNonQuery()
                Next
            End If
            ' This close covers the case where colcount is 1 or less and the earlier close was
            ' skipped.
            dr.Close()
            cmd = New OleDbCommand("DELETE * from " & rdevtble, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("DELETE * from " & riptbl, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("DELETE * from " & osdevtble, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("DELETE * from " & osiptbl, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("DELETE * from " & eidevtble, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("DELETE * from " & eiiptbl, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand(" DELETE * from " & frdevtble, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand(" DELETE * from " & friptble, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand(" DELETE * from " & frmaptble, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("delete * from " & bgpdevtbl, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("delete * from " & bgpiptbl, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("delete * from eigrp_asnum", con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("DELETE * from " & tbl_nat_dev, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("DELETE * from " & tbl_nat_inout, con)
            cmd.ExecuteNonQuery()

        End If
        ' These deletes run on every call, not only for "routervariables".
        cmd = New OleDbCommand("DELETE * from access_list", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("Delete * from Ext_Aclist", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from Namd_Aclist", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from Namd_Aclist_Det", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from staticroutedet", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from ARP", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("DELETE * from nat_pool", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("Delete * from rout_map_tbl", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from bgp_negtbl", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from redist_tbl", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from MPLS_prot_det", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from aaaservtbl", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from ntpservtbl", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from group_policy", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from Add_Addresspools", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from Accprofile", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from clientprofile", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from pcipv4prop", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from sitetositevpnconf", con)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Sets net_des to the trimmed lines after the "&lt;description&gt;" line, each followed by
    ''' vbCrLf. Reading stops at "&lt;switchmacaddress&gt;", "&lt;subint information&gt;", "&lt;bgp
    ''' information&gt;" or end of file. Example: lines "&lt;description&gt;", "  lab A ", "&lt;bgp
    ''' information&gt;" give "lab A" &amp; vbCrLf. A missing file or a missing start tag leaves
    ''' net_des as "".
    ''' </summary>
    Public Sub fetch_netdesfromfile(ByVal fname As String)
        net_des = ""
        Dim sr As FileStream
        Dim sd As StreamReader
        Dim rline, line As String
        line = ""
        rline = ""
        If File.Exists(fname) Then
            sr = New FileStream(fname, FileMode.Open, FileAccess.Read)
            sd = New StreamReader(sr)

            ' Peek returns -1 at end of stream, so the first loop skips forward until the start
            ' tag or consumes the whole file.
            While sd.Peek <> -1
                rline = sd.ReadLine()
                rline = Trim(rline)
                If (rline = "<description>") Then
                    Exit While
                End If
            End While

            While sd.Peek <> -1
                rline = sd.ReadLine
                rline = Trim(rline)
                If rline = "<switchmacaddress>" Or rline = "<subint information>" Or rline = "<bgp information>" Then

                    Exit While
                End If
                net_des = net_des & rline & vbCrLf
            End While
            ' Closing the StreamReader also closes the FileStream beneath it.
            sd.Close()

        End If
    End Sub

    ''' <summary>
    ''' Returns every trimmed line after the "&lt;img_coordinates&gt;" line up to end of file, each
    ''' preceded by vbCrLf. Example: "&lt;img_coordinates&gt;" followed by "10,20" returns vbCrLf
    ''' &amp; "10,20". The result is "" if the file is missing or the tag is absent. No return type
    ''' is declared, so the result is typed Object.
    ''' </summary>
    Public Function image_coordinates_fromfile(ByVal fname As String)
        Dim sr As FileStream
        Dim sd As StreamReader
        Dim rline, line As String
        line = ""
        rline = ""
        If File.Exists(fname) Then
            sr = New FileStream(fname, FileMode.Open, FileAccess.Read)
            sd = New StreamReader(sr)

            While sd.Peek <> -1
                rline = sd.ReadLine()
                rline = Trim(rline)
                If (rline = "<img_coordinates>") Then
                    Exit While
                End If
            End While

            While sd.Peek <> -1
                rline = sd.ReadLine
                rline = Trim(rline)


                line = line & vbCrLf & rline
            End While
            sd.Close()

        End If
        Return line
    End Function

    ''' <summary>
    ''' Gets the source addresses from NAT mapping when nat_status_check(src_dev) is True, and
    ''' otherwise from the source interface lookup. It exits if that lookup gives an index below 1.
    ''' Each address not already used, with a route present and in_check True, becomes path(0) and
    ''' is passed on. The first True result from fetch_therecords_forsrcip triggers calculatepath
    ''' and ends the search.
    ''' </summary>
    Private Sub path_find()

        Dim i, ind, j As Integer
        Dim alreadyknown_ip, bl, isroutepresent As Boolean
        Dim arr1() As String
        Dim src_ip As String
        Dim uipind As Integer = 0
        ReDim path(0)

        Dim used_ip(0) As String
        Dim uip_index As Integer
        ReDim current_dev_int(0)
        src_ip = funct_toret_sourceprot()
        current_dev_int = functoret_curdevinterfacedet()

        Dim srcipaddress() As String

        If nat_status_check(src_dev) = True Then
            srcipaddress = get_natmapped_ip(src_dev)
        Else
            ind = fetch_srcinterfacesdet(src_ip)
            If ind < 1 Then
                Exit Sub
            End If

            srcipaddress = fetch_sourceipaddresses(ind, src_ip)
        End If

        uipind = 0

        Dim ipaddr As String
        For i = 0 To UBound(srcipaddress)
            ipaddr = srcipaddress(i)

            If dev_used_ind = 1 Then
                source_ip = srcipaddress(i)
            End If

            ' All three filter flags start True. Only devices with an indicator other than 1 get
            ' them recomputed against the source address.
            in_check = True
            in_check1 = True
            incheckforname = True
            If dev_used_ind <> 1 Then

                in_check = False
                in_check1 = False
                in_check = in_out_bound_check(ipaddr, "inbound_check")
                in_check1 = in_out_bound_check1(ipaddr, des_ip, "inbound_check")
                incheckforname = inoutboundcheckfornamedaclist(ipaddr, des_ip, "inbound_check")

            End If
            If src_prot = "" Then
                checkfor_srcprotocol(ipaddr)
            End If

            ' ind is reset to 0 so each candidate starts the path at index 0. uipind is never
            ' changed here, so used_ip stays one element.
            ind = 0
            alreadyknown_ip = False
            ReDim Preserve used_ip(uipind)
            ReDim Preserve path(ind)
            For j = 0 To UBound(used_ip)
                If ipaddr = used_ip(j) Then
                    alreadyknown_ip = True
                    Exit For
                End If
            Next
            Dim varr As String
            varr = l2_routechecking(ipaddr, deviceused)
            ' The route check result is split on "#"; the first part is converted to Boolean and
            ' the second to Integer. Example: "True#2" gives isroutepresent True and uip_index 2.
            arr1 = Split(varr, "#")

            isroutepresent = arr1(0)
            uip_index = arr1(1)
            If alreadyknown_ip = False And isroutepresent = True And in_check = True Then
                used_ip(uipind) = ipaddr
                path(ind) = ipaddr

                ' By position, the route index goes to the eiasnum parameter, uipind goes to
                ' uip_index and ind goes to uip_index1.
                bl = fetch_therecords_forsrcip(ipaddr, uip_index, uipind, ind, used_ip)
                If bl = True Then
                    calculatepath()
                    Exit Sub
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Finds the interface record for srcint_ip. With indicator 1 it takes the stored next-hop ip,
    ''' mask and device and reruns the three inbound checks on that next hop. With any other
    ''' indicator, srcint_ip itself is the next hop and its own mask is used. It appends an accepted
    ''' next hop to used_ip and path and returns True when a destination condition holds. Otherwise
    ''' it updates the area state or calls condfor_l, and it ends returning the default False.
    ''' </summary>
    Private Function fetch_therecords_forsrcip(ByVal srcint_ip As String, ByVal eiasnum As Integer, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String) As Boolean


        Dim cmd As OleDbCommand
        Dim nxth_arr() As String
        Dim nextdev As String = ""
        Dim eiasnum1, i As Integer
        Dim isroutepresent As Boolean

        Dim levnum As Integer
        Dim l3Protocol, curip As String
        l3Protocol = funct_toret_sourceprot1()
        nexthop_ip = ""


        If dev_used_ind = 1 Then
            Dim dr As OleDbDataReader
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
            cmd.Parameters.AddWithValue("@ip", srcint_ip)
            dr = cmd.ExecuteReader
            If dr.HasRows = True Then
                dr.Read()
                nextdev = dr.Item(3)
                nexthop_ip = dr.Item(2)
                nexthop_mask = dr.Item(6)
                current_dev = dr.Item(0)
                in_check = False
                in_check1 = False
                incheckforname = False
                in_check = in_out_bound_check(nexthop_ip, "inbound_check")
                in_check1 = in_out_bound_check1(nexthop_ip, des_ip, "inbound_check")
                incheckforname = inoutboundcheckfornamedaclist(nexthop_ip, des_ip, "inbound_check")

            End If
            dr.Close()
        Else

            If dev_used_ind <> 1 Then

                Dim dr As OleDbDataReader
                cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
                cmd.Parameters.AddWithValue("@ip", srcint_ip)
                dr = cmd.ExecuteReader
                If dr.HasRows = True Then
                    dr.Read()
                    nextdev = dr.Item(0)
                    nexthop_ip = srcint_ip
                    nexthop_mask = dr.Item(1)
                    current_dev = dr.Item(0)

                End If
                dr.Close()
            End If



        End If

        Dim route_exists As Boolean = False
        Dim nextdevexists As Boolean
        ' "UA", "NA" and "" count as no next hop. route_exists and nextdevexists then stay False,
        ' so the check at 546 fails.
        If nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" Then

            ' l3Protocol is cleared and refilled from rout_tabl only for src_prot "r", "o" or "e";
            ' otherwise "" reaches fetch_otherips.
            l3Protocol = ""

            If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
                cmd = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", con)
                cmd.Parameters.AddWithValue("@ip", nexthop_ip)
                Dim dr_route As OleDbDataReader = cmd.ExecuteReader

                If dr_route.HasRows = True Then
                    dr_route.Read()
                    l3Protocol = dr_route.Item(0)
                End If

                dr_route.Close()
            End If
            curip = nexthop_ip
            route_exists = interfaceup_check(curip)
            nextdevexists = True
            ' Only indicator 1 also requires route_subnetcal to accept the next hop; other
            ' indicators keep nextdevexists True.
            If dev_used_ind = 1 Then
                nextdevexists = False
                nextdevexists = route_subnetcal(curip)
            End If
        End If


        Dim iscurdevint As Boolean = False
        ' Both loops reject a next hop that is an interface of the current or source device, but
        ' only when dev_used_ind is 1.
        For i = 0 To UBound(current_dev_int)
            If nexthop_ip = current_dev_int(i) And dev_used_ind = 1 Then
                iscurdevint = True
                Exit For
            End If
        Next
        Dim issource_ip As Boolean = False
        For i = 0 To UBound(source_dev_int)
            If nexthop_ip = source_dev_int(i) And dev_used_ind = 1 Then

                issource_ip = True
                Exit For
            End If
        Next

        isroutepresent = True
        Dim ret As String
        ' The route check here uses srcint_ip with nextdev, and its index must equal the eiasnum
        ' passed in by the caller.
        ret = l2_routechecking(srcint_ip, nextdev)
        nxth_arr = Split(ret, "#")
        isroutepresent = nxth_arr(0)
        eiasnum1 = nxth_arr(1)
        If (nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA") And (nexthop_ip <> ip_current And nexthop_ip <> ip_prev And iscurdevint = False And issource_ip = False) And nextdevexists = True And route_exists = True And isroutepresent = True And int_area_num = nxt_int_area_num And eiasnum = eiasnum1 Then
            ' Both indices grow by one and both arrays by one slot; for example, uip_index1 0
            ' places the next hop in path(1).
            uip_index = uip_index + 1
            uip_index1 = uip_index1 + 1
            uip_index1 = uip_index1
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(uip_index1)
            used_ip(uip_index) = nexthop_ip
            path(uip_index1) = nexthop_ip
            Dim same_subnet As Boolean = True
            ' same_subnet stays True unless check_dest_nat(nextdev) is True, in which case it is
            ' recomputed against des_ip.
            If check_dest_nat(nextdev) = True Then
                same_subnet = False
                If nexthop_ip <> "UA" And nexthop_ip <> "" Then
                    same_subnet = same_subnet_check(nexthop_ip, nexthop_mask, des_ip, nextdev)
                End If
            End If

            ' Every alternative needs all three inbound flags True. The three cases are: des_ip
            ' reached with no NAT, destination NAT with the same subnet, or des_ip reached with
            ' out_glob_des set.
            If (nexthop_ip = des_ip And dest_nat = False And src_nat = False And in_check = True And in_check1 = True And incheckforname = True) Or (dest_nat = True And same_subnet = True And in_check = True And in_check1 = True And incheckforname = True) Or (nexthop_ip = des_ip And out_glob_des = True And in_check = True And in_check1 = True And incheckforname = True) Then


                Return True
            End If


            ' On True, the next area values become the current ones for later hops.
            If fetch_otherips(nextdev, int_area_num, int_area_type, con_to_backbone, eiasnum1, in_check, in_check1, incheckforname, l3Protocol) Then


                int_area_num = nxt_int_area_num
                int_area_type = nxt_int_area_type
                con_to_backbone = nxt_con_to_backbone
            Else
                ' Otherwise, computes the level and both the default-gateway and static-routing
                ' conditions, then hands them with the current indices and used_ip to condfor_l.
                levnum = function_toreturn_levels(l3Protocol, eiasnum1, nextdev)
                Dim iscond_defgateway As Boolean

                iscond_defgateway = condtocheck_defaultgateway(used_ip, nextdev, current_dev)


                Dim condisroutepresent_ip_not_present As Boolean
                condisroutepresent_ip_not_present = condtocheck_staticrouting(nextdev, current_dev_int, current_dev, used_ip)


                condfor_l(levnum, l3Protocol, eiasnum1, iscond_defgateway, condisroutepresent_ip_not_present, nextdev, uip_index, uip_index1, used_ip)

            End If

        End If


    End Function

End Module
