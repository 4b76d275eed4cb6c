' Records in eth_iplist pairs of a next-hop address and an interface address that fall in the same
' network, after an address and mask are assigned to an interface. adding_ipmaskto_routingtable is
' the entry point: it refuses when the interface already has a DHCP address, stores the address,
' and for ethernet interfaces on devices with dev_used_ind 1 calls ip_router_populate_new. That
' method walks every riptbl interface on devices whose dev_index is not 1 and hands each to one of
' two insert routines. insert_etheriplist_table_notrouter checks the next hop's neighbours, then
' condfor_nextroutercheck keeps walking neighbour devices until one has a neighbour of index 1.
' All of them share the module connection con and the table names in rdevtble and riptbl.
Imports System.Math
Imports Microsoft.VisualBasic

Partial Module Modcon

    ''' <summary>
    ''' Assigns ip_add and mask_add to the current interface and writes the remaining interface
    ''' settings into int_det. The module values dev_used_ind, interface_type and deviceused must be
    ''' set before the call; on a DHCP conflict only response is set and nothing is written.
    ''' </summary>
    Private Sub adding_ipmaskto_routingtable(ByVal ip_add As String, ByVal mask_add As String, ByVal routvbles() As String, _
                                            ByVal routlen As Integer, ByVal dev_index As Integer)
        Dim dterouting As OleDb.OleDbCommand
        Dim dtereadrout As OleDb.OleDbDataReader
        Dim lpstr As Integer
        Dim i As Integer
        Dim dup As String

        Dim deviceid As Integer = 0

        ' deviceid is the ref key used to find this interface's DHCP row; it is separate from
        ' dev_index, which keys the int_det update below.
        deviceid = functo_retdevidfrom_routdevtable()
        ' For dev_used_ind 2 both the DHCP check and rout_ipadd are skipped, and the int_det loop
        ' below still runs.
        If dev_used_ind <> 2 Then
            ' OleDb parameters are positional, so the AddWithValue calls must stay in the same
            ' order as the ? marks. Rows whose ip_add is 'UA' count as having no DHCP address.
            dterouting = New OleDb.OleDbCommand("select ip_add from dhcp_info_tbl where ref=? and int_name=? and ip_add<>'UA'", con)
            dterouting.Parameters.AddWithValue("?", deviceid)
            ' If(x, "") sends an empty string instead of Nothing, which OleDb would treat as a
            ' parameter with no value.
            dterouting.Parameters.AddWithValue("?", If(interface_type, ""))
            dtereadrout = dterouting.ExecuteReader

            If dtereadrout.HasRows Then
                dtereadrout.Read()
                dtereadrout.Close()
                ' Leaves through Exit Sub, so neither rout_ipadd, the sw_riplist update nor the
                ' int_det loop runs; callers read response to learn of the refusal.
                response = "Address is already assigned to this interface through DHCP server,first remove that address using no ip address dhcp command"
                Exit Sub
            End If
            dtereadrout.Close()
            rout_ipadd(ip_add, mask_add, deviceused, interface_type)

        End If

        ' InStr returns 0 when the text is absent, so any interface name containing "ethernet"
        ' qualifies, "fastethernet" names included.
        If dev_used_ind = 1 And (InStr(interface_type, "ethernet") <> 0 Or InStr(interface_type, "fastethernet") <> 0) Then
            ' Goes through all riptbl interfaces, not only this one, adding the eth_iplist pairs
            ' that are missing.
            ip_router_populate_new(ip_add, mask_add)
            ' Stores the new address as mast_ip on every sw_riplist row for this device and
            ' interface; zero matching rows is not an error.
            dterouting = New OleDb.OleDbCommand("UPDATE sw_riplist SET mast_ip = ? where mast_dev = ? and mast_int = ? ", con)
            dterouting.Parameters.AddWithValue("?", If(ip_add, ""))
            dterouting.Parameters.AddWithValue("?", If(deviceused, ""))
            dterouting.Parameters.AddWithValue("?", If(interface_type, ""))
            dterouting.ExecuteNonQuery()
        End If

        ' Runs routlen + 1 times, so routvbles needs at least routlen + 1 entries. Column names
        ' come from routvbles(lpstr) while values come from the module array routvalues(i), and i
        ' only advances when routvalues(i) is non-empty.
        For lpstr = 0 To routlen
            If routvalues(i) <> "" Then
                dup = routvbles(lpstr)
                ' A column name cannot be an OleDb parameter, so it is spliced into the SQL text;
                ' the value, interface name and dev_index still go through ? parameters in that
                ' order.
                dterouting = New OleDb.OleDbCommand("UPDATE int_det SET " & dup & " = ? where int_name = ? and ref = ?", con)
                dterouting.Parameters.AddWithValue("?", routvalues(i))
                dterouting.Parameters.AddWithValue("?", If(interface_type, ""))
                dterouting.Parameters.AddWithValue("?", dev_index)
                dterouting.ExecuteNonQuery()
                i = i + 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' First collects (device, interface) pairs from the riptbl join and closes that reader, then
    ''' for each pair reads its addresses and chooses an insert routine by the next hop's dev_index.
    ''' </summary>
    Public Sub ip_router_populate_new(ByVal ip_add As String, ByVal mask_add As String)
        Dim dtecommand_ripjn As OleDb.OleDbCommand
        Dim dtecommand As OleDb.OleDbCommand
        Dim stripdevnmjn, mastipadd, master_mask, dev_ipadd, dev_mask As String
        Dim d, i As Integer
        Dim dev_index As Integer
        Dim dteread_ripjoin, dteread As OleDb.OleDbDataReader
        Dim rip_values(,), devmast As String
        Dim strnhdnm As String
        dev_ipadd = ""
        dev_mask = ""
        master_mask = ""


        ' Joins devices to their riptbl interface rows; only dev_name (0) and int_name (1) are
        ' read in this pass. The table names come from module variables and are placed in the SQL
        ' text because table names cannot be parameters.
        dtecommand_ripjn = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[int_name],[" & riptbl & "].[ip], [" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & _
                                                    riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        dteread_ripjoin = dtecommand_ripjn.ExecuteReader()

        i = 0
        d = 0
        ' rip_values is 2 by n: row 0 holds device names, row 1 interface names. ReDim Preserve
        ' can only resize the last dimension, so the count grows in the second index. The array
        ' always ends with one empty column, and i counts the filled ones: after two kept rows i
        ' is 2, columns 0 and 1 are filled and column 2 is empty.
        ReDim Preserve rip_values(1, i)

        Do While dteread_ripjoin.Read()
            stripdevnmjn = dteread_ripjoin(0)
            dtecommand = New OleDb.OleDbCommand("SELECT dev_index FROM device where Device_Name = ? ", con)
            dtecommand.Parameters.AddWithValue("?", stripdevnmjn)
            dteread = dtecommand.ExecuteReader()
            If dteread.HasRows Then
                dteread.Read()
                dev_index = dteread(0)
            Else
                dev_index = 0
            End If
            dteread.Close()
            ' When a device name has no row in device, dev_index is 0.
            If dev_index <> 1 Then
                ' Devices missing from the device table (index 0) are kept, along with every index
                ' other than 1.
                rip_values(0, i) = dteread_ripjoin(0)
                rip_values(1, i) = dteread_ripjoin(1)
                i = i + 1
                ReDim Preserve rip_values(1, i)

            End If

        Loop

        dteread_ripjoin.Close()


        ' Runs zero times when no row was kept, since i is still 0 then.
        For d = 0 To i - 1



            Dim intnm As String
            devmast = rip_values(0, d)
            intnm = rip_values(1, d)
            dtecommand = New OleDb.OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", con)
            dtecommand.Parameters.AddWithValue("?", devmast)
            dteread_ripjoin = dtecommand.ExecuteReader()
            ' If the device has no row, dev_index keeps its value from the previous pair or from
            ' the first pass.
            If dteread_ripjoin.HasRows Then
                dteread_ripjoin.Read()
                dev_index = dteread_ripjoin(0)
            End If
            dteread_ripjoin.Close()

            ' For index 2 the interface address and mask come from fetch_ipaddressfor_devind2 and
            ' fetch_subnetmaskfor_devind2 on the device name; for every other index they come from
            ' the ip and mask columns of the riptbl row read below.
            If dev_index = 2 Then
                dev_ipadd = fetch_ipaddressfor_devind2(devmast)
                dev_mask = fetch_subnetmaskfor_devind2(devmast)
            End If
            dtecommand_ripjn = New OleDb.OleDbCommand("SELECT [" & riptbl & "].[next_hop_devname],[" & riptbl & "].[ip],[" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hopmask],[" & _
                                                        riptbl & "].[mask] FROM " & rdevtble & _
                                                        " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where dev_name = ? and int_name = ? ", con)
            dtecommand_ripjn.Parameters.AddWithValue("?", devmast)
            dtecommand_ripjn.Parameters.AddWithValue("?", intnm)
            dteread_ripjoin = dtecommand_ripjn.ExecuteReader()
            ' Read's result is not checked, so each pair needs a matching row. Columns are
            ' next_hop_devname (0), ip (1), next_hopip (2), next_hopmask (3) and mask (4).
            dteread_ripjoin.Read()


            ' The next hop's address and mask become the master side of the eth_iplist pair; the
            ' interface's own address is the sub side.
            mastipadd = dteread_ripjoin(2)
            master_mask = dteread_ripjoin(3)
            If dev_index <> 2 Then
                dev_ipadd = dteread_ripjoin(1)
                dev_mask = dteread_ripjoin(4)
            End If

            strnhdnm = dteread_ripjoin(0)
            dteread_ripjoin.Close()

            dev_index = find_devind_fornexthopdev(strnhdnm) ''to find the device index for the next hop device
            ' A next hop of index 1 whose name is neither "UA" nor "NA" goes straight to
            ' insert_etheriplist_table; otherwise the next-hop device's own neighbours are
            ' searched for one of index 1.
            If dev_index = 1 And strnhdnm <> "UA" And strnhdnm <> "NA" Then
                insert_etheriplist_table(mastipadd, dev_ipadd, master_mask, dev_mask)
            Else
                insert_etheriplist_table_notrouter(mastipadd, dev_ipadd, master_mask, dev_mask, strnhdnm)
                ''fn added for considering more no.of parts and not using .1 rule n always checks
            End If

        Next
    End Sub
    ''' <summary>
    ''' Looks among the neighbours of next_dev_name for devices of index 1 and, for each, pairs that
    ''' neighbour's next-hop address with sub_ip in eth_iplist when both are in the same network. It
    ''' then passes the last master address and mask, and whether any such neighbour was found, to
    ''' condfor_nextroutercheck to search further.
    ''' </summary>
    Private Sub insert_etheriplist_table_notrouter(ByVal master_ip As String, ByVal sub_ip As String, ByVal master_mask As String, ByVal sub_mask As String, ByVal next_dev_name As String)
        Dim dev_index, lpstr, lpstr2 As Integer
        Dim dtecommand, nextdtecommand As OleDb.OleDbCommand
        Dim dterouteip, dteread As OleDb.OleDbDataReader
        Dim alreadyrecorded, insert As Boolean
        Dim masnetip, subnetip As String
        Dim next_router_check As Boolean
        Dim nxtmastip As String
        Dim nxtmastsubnet As String
        Dim masnetparts(), subnetparts() As String

        Dim maknetparts(), sbknetparts() As String
        ' next_dev_name is overwritten with each neighbour's name inside the loop, so the starting
        ' device is kept here for the final call.
        Dim next_hop_dev As String = next_dev_name
        dev_index = 0
        alreadyrecorded = False


        ''Starting extraction of data from sw_riplist
        ''but n everytime , only one result will be fetched
        ''this loop will be exited only after complete fal of sw_riplist irrespective of the record
        ''but while inserting , the flag insert will b used which will be set to 1 if the valid part ip add is fetched
        dtecommand = New OleDb.OleDbCommand("SELECT [" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & _
                                                    " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
        ' Each row is one interface of the next-hop device: its own next hop's name (0), address
        ' (1) and mask (2).
        dtecommand.Parameters.AddWithValue("?", If(next_hop_dev, ""))
        dterouteip = dtecommand.ExecuteReader()
        next_router_check = False
        Do While dterouteip.Read()

            ''extracting the data to the fields
            ''reading whose neighbour ip address we are having currently. it shd also be an interface (a valid device)

            next_dev_name = dterouteip(0)
            nextdtecommand = New OleDb.OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", con)
            nextdtecommand.Parameters.AddWithValue("?", next_dev_name)
            dteread = nextdtecommand.ExecuteReader()
            If dteread.HasRows Then
                dteread.Read()
                dev_index = dteread(0)
            Else
                dev_index = 0
            End If
            dteread.Close()



            ' Only neighbours of index 1 are used. master_ip and master_mask are overwritten with
            ' that row's next-hop address and mask, so after the loop they hold the last such
            ' row's values, or the arguments if none matched.
            If dev_index = 1 And next_dev_name <> "UA" And next_dev_name <> "NA" Then
                next_router_check = True
                master_ip = dterouteip(1)
                master_mask = dterouteip(2)

                ' Full scan of eth_iplist comparing its first two columns; an exact match on both
                ' master_ip and sub_ip, ignoring UA and NA, marks the pair as recorded so it is
                ' not inserted twice.
                nextdtecommand = New OleDb.OleDbCommand("SELECT * FROM  eth_iplist  ", con)
                dteread = nextdtecommand.ExecuteReader()
                alreadyrecorded = False
                Do While dteread.Read()
                    masnetip = dteread(0)
                    subnetip = dteread(1)

                    If master_ip = masnetip And master_ip <> "UA" And master_ip <> "NA" And sub_ip = subnetip And sub_ip <> "UA" And sub_ip <> "NA" Then
                        alreadyrecorded = True
                        Exit Do
                    End If
                Loop
                dteread.Close()

                If master_ip <> "UA" And master_mask <> "UA" And master_ip <> "NA" And master_mask <> "NA" Then
                    maknetparts = Split(master_ip, ".")
                    sbknetparts = Split(master_mask, ".")
                    nxtmastip = CStr(CLng(maknetparts(0)) And CLng(sbknetparts(0)))
                    For lpstr = 1 To 3
                        nxtmastip = nxtmastip & "." & CStr(CLng(maknetparts(lpstr)) And CLng(sbknetparts(lpstr)))
                    Next
                    ' A sub_ip or sub_mask of "UA" or "Unassigned" skips the comparison and the
                    ' insert.
                    If sub_ip <> "UA" And sub_ip <> "Unassigned" And sub_mask <> "UA" And sub_mask <> "Unassigned" Then
                        masnetparts = Split(sub_ip, ".")
                        subnetparts = Split(sub_mask, ".")
                        nxtmastsubnet = CStr(CLng(masnetparts(0)) And CLng(subnetparts(0)))
                        For lpstr2 = 1 To 3
                            nxtmastsubnet = nxtmastsubnet & "." & CStr(CLng(masnetparts(lpstr2)) And CLng(subnetparts(lpstr2)))
                        Next

                        insert = False
                        If StrComp(nxtmastip, nxtmastsubnet, vbTextCompare) = 0 Then
                            insert = True
                        End If
                        If alreadyrecorded = False And master_ip <> "UA" And master_ip <> "NA" And sub_ip <> "UA" And sub_ip <> "NA" And insert = True Then

                            nextdtecommand = New OleDb.OleDbCommand("INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)", con)
                            nextdtecommand.Parameters.AddWithValue("?", master_ip)
                            nextdtecommand.Parameters.AddWithValue("?", sub_ip)
                            nextdtecommand.ExecuteNonQuery()
                        End If

                    End If

                End If
            End If


        Loop
        dterouteip.Close()

        ' Called even when no neighbour matched; condfor_nextroutercheck does nothing unless
        ' next_router_check is True.
        condfor_nextroutercheck(next_router_check, next_hop_dev, master_ip, sub_ip, master_mask, sub_mask)

    End Sub
    ''' <summary>
    ''' Continues the search from next_hop_dev device by device until some device has a neighbour of
    ''' index 1. It then records that neighbour's next-hop address with sub_ip in eth_iplist under
    ''' the same duplicate and same-network rules as insert_etheriplist_table_notrouter. maindevlist
    ''' holds devices already expanded, and nextdeviceslist is a stack of names still to visit.
    ''' </summary>
    Private Sub condfor_nextroutercheck(ByVal next_router_check As Boolean, ByVal next_hop_dev As String, _
                                        ByVal master_ip As String, ByVal sub_ip As String, ByVal master_mask As String, _
                                        ByVal sub_mask As String)
        Dim nxtmastip As String

        Dim dteread, nextdteread As OleDb.OleDbDataReader
        Dim dtecommand, nextdtecommand As OleDb.OleDbCommand

        Dim lpstr, lpstr2, lpstr3, dev_index As Integer
        ' Both arrays keep one empty slot at the end: a name is written at UBound and the array
        ' then grows by one, so the filled entries run from 0 to UBound - 1.
        Dim nextdeviceslist(0), maindevlist(0) As String
        Dim lpstr1 As Integer
        Dim masnetip, subnetip As String
        Dim next_dev_name As String
        Dim nxtmastsubnet As String
        Dim maknetparts(), sbknetparts(), masnetparts(), subnetparts() As String
        Dim alreadyrecorded, insert As Boolean
        Dim checkforduplicatedevices As Boolean
        lpstr = 0

        ''logic for dicovering the newer set of objectives
        ''starting from the master device, noting down all the next hop devices
        ''those thus noted for each next hope device will be searched sepreated to look wheteher it is again master device
        ''by checking each interface. the corresponding nextdevices are noted down
        ''the process is repeated until there are no next hop devices

        checkforduplicatedevices = False
        ' Runs only when the caller found at least one neighbour of index 1; otherwise the method
        ' returns without doing anything.
        If next_router_check = True Then
            maindevlist(UBound(maindevlist)) = next_hop_dev
            ReDim Preserve maindevlist(UBound(maindevlist) + 1)
            dtecommand = New OleDb.OleDbCommand("SELECT [" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & _
                                                    " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
            dtecommand.Parameters.AddWithValue("?", If(next_hop_dev, ""))
            dteread = dtecommand.ExecuteReader()

            Do While dteread.Read()
                nextdeviceslist(UBound(nextdeviceslist)) = dteread(0)
                ReDim Preserve nextdeviceslist(UBound(nextdeviceslist) + 1)
            Loop
            dteread.Close()
            '' here the loop is started backwards
            '' in such a way that if any perticular device is already taken cared and added to the list for iplist module toads
            ''then, it won't be processed twice , especially when it come across earlier as forward.
            lpstr = UBound(nextdeviceslist) - 1
            Do
                ' An entry flagged as a duplicate is skipped here, and lpstr just moves down by
                ' one below.
                If lpstr >= 0 And Not checkforduplicatedevices Then

                    next_hop_dev = nextdeviceslist(lpstr)
                    dtecommand = New OleDb.OleDbCommand("SELECT [" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & _
                                                            " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
                    dtecommand.Parameters.AddWithValue("?", If(next_hop_dev, ""))
                    dteread = dtecommand.ExecuteReader()

                    next_router_check = False
                    Do While dteread.Read()
                        ''this dtreading process is to look for the next it should b an interface

                        next_dev_name = dteread(0)
                        nextdtecommand = New OleDb.OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", con)
                        nextdtecommand.Parameters.AddWithValue("?", next_dev_name)
                        nextdteread = nextdtecommand.ExecuteReader()
                        ' Read is called before HasRows; when the name has no device row,
                        ' dev_index keeps its previous value.
                        nextdteread.Read()
                        If nextdteread.HasRows Then

                            dev_index = nextdteread(0)

                        End If
                        nextdteread.Close()



                        ' The first neighbour of index 1 ends the search: lpstr is set to 0, so
                        ' the decrement below makes it -1 and the outer loop exits after the
                        ' insert step.
                        If dev_index = 1 And next_dev_name <> "UA" And next_dev_name <> "NA" Then
                            next_router_check = True
                            lpstr = 0
                            master_ip = dteread(1)
                            master_mask = dteread(2)

                            nextdtecommand = New OleDb.OleDbCommand("SELECT * FROM  eth_iplist  ", con)
                            nextdteread = nextdtecommand.ExecuteReader()
                            alreadyrecorded = False
                            Do While nextdteread.Read()
                                masnetip = nextdteread(0)
                                subnetip = nextdteread(1)

                                If master_ip = masnetip And master_ip <> "UA" And master_ip <> "NA" And sub_ip = subnetip And sub_ip <> "UA" And sub_ip <> "NA" Then
                                    alreadyrecorded = True
                                    Exit Do
                                End If
                            Loop
                            nextdteread.Close()

                            If master_ip <> "UA" And master_mask <> "UA" And master_ip <> "NA" And master_mask <> "NA" Then
                                maknetparts = Split(master_ip, ".")
                                sbknetparts = Split(master_mask, ".")
                                nxtmastip = CStr(CLng(maknetparts(0)) And CLng(sbknetparts(0)))
                                For lpstr1 = 1 To 3
                                    nxtmastip = nxtmastip & "." & CStr(CLng(maknetparts(lpstr1)) And CLng(sbknetparts(lpstr1)))
                                Next
                                If sub_ip <> "UA" And sub_ip <> "Unassigned" And sub_mask <> "UA" And sub_mask <> "Unassigned" Then
                                    masnetparts = Split(sub_ip, ".")
                                    subnetparts = Split(sub_mask, ".")
                                    nxtmastsubnet = CStr(CLng(masnetparts(0)) And CLng(subnetparts(0)))
                                    For lpstr2 = 1 To 3
                                        nxtmastsubnet = nxtmastsubnet & "." & CStr(CLng(masnetparts(lpstr2)) And CLng(subnetparts(lpstr2)))
                                    Next

                                    insert = False
                                    If StrComp(nxtmastip, nxtmastsubnet, vbTextCompare) = 0 Then
                                        insert = True
                                    End If
                                    If alreadyrecorded = False And master_ip <> "UA" And master_ip <> "NA" And sub_ip <> "UA" And sub_ip <> "NA" And insert = True Then

                                        nextdtecommand = New OleDb.OleDbCommand("INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)", con)
                                        nextdtecommand.Parameters.AddWithValue("?", master_ip)
                                        nextdtecommand.Parameters.AddWithValue("?", sub_ip)
                                        nextdtecommand.ExecuteNonQuery()
                                    End If

                                End If

                            End If
                            ' Stops reading this device's neighbours after the first one of index
                            ' 1, so each call inserts at most one pair.
                            Exit Do
                        End If


                    Loop
                    dteread.Close()

                    ' With no neighbour of index 1, the device is marked as expanded in
                    ' maindevlist and its neighbours are pushed onto nextdeviceslist by reading
                    ' the same rows again, because the first reader has already been consumed.
                    If next_router_check = False Then
                        ''this is done to avoid checking other records of the major list
                        dtecommand = New OleDb.OleDbCommand("SELECT [" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & _
                                            " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
                        dtecommand.Parameters.AddWithValue("?", If(next_hop_dev, ""))
                        dteread = dtecommand.ExecuteReader()
                        maindevlist(UBound(maindevlist)) = next_hop_dev
                        ReDim Preserve maindevlist(UBound(maindevlist) + 1)
                        Do While dteread.Read()
                            nextdeviceslist(UBound(nextdeviceslist)) = dteread(0)
                            ReDim Preserve nextdeviceslist(UBound(nextdeviceslist) + 1)
                        Loop
                        dteread.Close()
                        ' lpstr points at the empty slot so that the decrement below lands on the
                        ' last neighbour pushed. Example: list [B, C, empty] with lpstr 1 takes C;
                        ' if C's neighbours D and E have no index 1, the list becomes [B, C, D, E,
                        ' empty], lpstr goes from 4 to 3, and E is visited next.
                        lpstr = UBound(nextdeviceslist)
                    End If
                End If
                lpstr = lpstr - 1
                ' Before the next round the entry is checked against maindevlist. Names already
                ' expanded set checkforduplicatedevices and are skipped, and the walk ends when
                ' lpstr drops below 0.
                If lpstr >= 0 Then
                    checkforduplicatedevices = False
                    For lpstr3 = 0 To UBound(maindevlist)
                        If nextdeviceslist(lpstr) = maindevlist(lpstr3) Then
                            checkforduplicatedevices = True
                            Exit For
                        End If
                    Next
                Else
                    Exit Do
                End If
            Loop
        End If
    End Sub
End Module
