' Answers reachability questions for a route between devices by querying device and interface
' tables through the shared OleDb connection con. Subnet tests AND each dotted octet of an address
' with a mask and compare the resulting strings. check_dest_nat and same_subnet_check add NAT
' table lookups, and l2_routechecking compares the source interface's layer-2 encapsulation with
' that of the destination reached through des_ip. Several methods read or write module-level state
' (src_dev, des_ip, src_prot, dest_nat, src_nat, out_glob_des and the OSPF area fields), so
' callers must set the inputs before a call and read the flags after it.
Imports System.Data.OleDb
Partial Module Modcon


    'ospf

    Private Function check_dest_nat(ByVal nexthop_dev As String) As Boolean
        ' Returns the NAT status of nexthop_dev and also sets three module-level values: dest_nat
        ' to that same status, src_nat to the status of src_dev, and possibly out_glob_des. A
        ' device missing from the NAT table yields False for dest_nat and for the result, while
        ' src_nat keeps whatever value it already had.
        Dim returnbool As Boolean
        returnbool = False
        ' dest_nat is cleared first so an unknown next-hop device leaves it False instead of
        ' carrying over an earlier value.
        dest_nat = False
        Dim cmdc As OleDbCommand
        Dim redc As OleDbDataReader
        cmdc = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[nat_status]  FROM " & tbl_nat_dev & " where [" & tbl_nat_dev & "].[dev_name] = ? ", con)
        cmdc.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        redc = cmdc.ExecuteReader
        If redc.HasRows Then
            redc.Read()
            ' Only the first matching row is read, and nat_status is converted to Boolean on
            ' assignment.
            dest_nat = redc(0)
            returnbool = redc(0)
        End If
        redc.Close()
        ''check the nat status of source device
        cmdc = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[nat_status]  FROM " & tbl_nat_dev & " where [" & tbl_nat_dev & "].[dev_name] = ? ", con)
        ' src_dev is module state, not a parameter, so it must be set before this call.
        cmdc.Parameters.AddWithValue("?", If(src_dev, ""))
        redc = cmdc.ExecuteReader
        If redc.HasRows Then
            redc.Read()
            src_nat = redc(0)
        End If
        redc.Close()
        ''check whether destination is assigned a global destination address 
        cmdc = New OleDbCommand("SELECT * FROM " & tbl_nat_dev & " INNER JOIN " & tbl_nat_inout & " ON [" & tbl_nat_dev & "].[dev_no]=[" & tbl_nat_inout & "].[ref] where [" & tbl_nat_dev & "].[dev_name] = ? and [" & tbl_nat_inout & "].[outside_local] <> ?  ", con)
        cmdc.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        cmdc.Parameters.AddWithValue("?", If(des_ip, ""))
        redc = cmdc.ExecuteReader
        ' out_glob_des is set True only when no such entry exists; this step never assigns False,
        ' so a True from an earlier call persists.
        If (Not redc.HasRows) Then
            redc.Read()
            out_glob_des = True
        End If
        redc.Close()


        
        check_dest_nat = returnbool
    End Function

    ''' <summary>
    ''' Returns True when des_ip is reachable on dest_dev in one of two ways. Either it shares the
    ''' next hop's subnet and a NAT outside_global mapping for it leads back to an interface on
    ''' dest_dev, or dest_dev has an interface with address des_ip flagged as a NAT outside
    ''' interface. The des_ip parameter hides the module-level field of the same name inside this
    ''' function.
    ''' </summary>
    Function same_subnet_check(ByVal nexthop_ip As String, ByVal nexthop_mask As String, ByVal des_ip As String, ByVal dest_dev As String) As Boolean
        Dim cmd As OleDbCommand
        Dim returnbool As Boolean
        Dim des_ip_splitarr() As String
        Dim nexthop_mask_arr() As String
        Dim des_ip_andop As String
        Dim nexthop_ip_splitarr() As String
        Dim nexthop_ip_andop As String
        Dim red, red1, red2 As OleDbDataReader
        Dim out_glo_des As String
        Dim master_address, sub_ip As String

        returnbool = False
        nexthop_ip_splitarr = Split(nexthop_ip, ".")
        nexthop_mask_arr = Split(nexthop_mask, ".")
        nexthop_ip_andop = nexthop_ip_splitarr(0) And nexthop_mask_arr(0)
        For octet = 1 To 3
            nexthop_ip_andop = nexthop_ip_andop & "." & (nexthop_ip_splitarr(octet) And nexthop_mask_arr(octet))
        Next ''for nexthop_ip and nexthop_mask anding done
        des_ip_splitarr = Split(des_ip, ".")
        nexthop_mask_arr = Split(nexthop_mask, ".")
        des_ip_andop = des_ip_splitarr(0) And nexthop_mask_arr(0)
        For octet = 1 To 3
            des_ip_andop = des_ip_andop & "." & (des_ip_splitarr(octet) And nexthop_mask_arr(octet))
        Next
        If StrComp(nexthop_ip_andop, des_ip_andop, CompareMethod.Text) = 0 Then returnbool = True
        If returnbool Then
            ' A subnet match alone is not enough: the result is reset and must be earned again
            ' through the NAT mapping below.
            returnbool = False
            cmd = New OleDbCommand("SELECT [" & tbl_nat_inout & "].[outside_local] FROM " & tbl_nat_dev & " INNER JOIN " & tbl_nat_inout & " ON [" & tbl_nat_dev & "].[dev_no]=[" & tbl_nat_inout & "].[ref] where [" & tbl_nat_dev & "].[dev_name] = ? and [" & tbl_nat_inout & "].[outside_global] = ? ", con)
            cmd.Parameters.AddWithValue("?", If(dest_dev, ""))
            cmd.Parameters.AddWithValue("?", If(des_ip, ""))
            red = cmd.ExecuteReader
            ' Each outside_local address mapped to des_ip is tried in turn until one resolves to
            ' an interface on dest_dev.
            While red.Read
                out_glo_des = red(0)
                ''now get the master address of interface out_glo_des
                cmd = New OleDbCommand("SELECT master_ip FROM eth_iplist where sub_ip = ? and sub_ip <> 'UA'  ", con)
                cmd.Parameters.AddWithValue("?", If(out_glo_des, ""))
                red1 = cmd.ExecuteReader
                While red1.Read
                    master_address = red1(0)
                    ''check whether interface with ip address master_address exists on the device dest_dev
                    cmd = New OleDbCommand("SELECT * FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and  [" & riptbl & "].[ip] = ? ", con)
                    cmd.Parameters.AddWithValue("?", If(dest_dev, ""))
                    cmd.Parameters.AddWithValue("?", If(master_address, ""))
                    red2 = cmd.ExecuteReader
                    If red2.HasRows Then
                        red2.Read()

                        red2.Close()
                        returnbool = True
                        ' Exit While leaves only the eth_iplist loop. red2 is closed just before
                        ' because this exit skips the Close below.
                        Exit While
                    End If
                    red2.Close()
                End While
                red1.Close()
                ''any subIp matched, then no need to check the remaining sub ip's
                If returnbool Then Exit While
            End While
            red.Close()
        End If
        ' Runs both when the subnets differ and when no NAT mapping matched, so a des_ip in a
        ' different subnet can still return True if it is a NAT outside interface on dest_dev. A
        ' missing interface row leaves False.
        If returnbool = False Then
            ''To check whether interface with ip address des_ip is a nat outside interface
            cmd = New OleDbCommand("SELECT [" & riptbl & "].[nat_outside_int] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and  [" & riptbl & "].[ip] = ? ", con)
            cmd.Parameters.AddWithValue("?", If(dest_dev, ""))
            cmd.Parameters.AddWithValue("?", If(des_ip, ""))
            red = cmd.ExecuteReader
            If red.HasRows Then
                red.Read()
                returnbool = red(0)
            End If
            red.Close()
        End If
        same_subnet_check = returnbool
    End Function

    ''' <summary>
    ''' Returns True when ipadd is in riptbl and its own network (ipadd AND its mask) equals the
    ''' network of the next hop stored on that row (next_hopip AND next_hopmask). An address not in
    ''' riptbl returns False.
    ''' </summary>
    Function route_subnetcal(ByVal ipadd As String) As Boolean
        Dim cmd As OleDbCommand
        Dim red As OleDbDataReader
        Dim netadd As String
        Dim net_split_arr(), add_split_arr() As String
        Dim addand, netand As String
        Dim returnbool As Boolean
        Dim nexthop_ip, nexthop_mask As String
        Dim nexthop_ip_arr(), nexthop_mask_arr() As String
        Dim cmpres, an As Integer
        'to check whether ip address is sub netted
        cmd = New OleDbCommand("SELECT mask,next_hopip, next_hopmask  from " & riptbl & " where ip = ?", con)
        cmd.Parameters.AddWithValue("?", If(ipadd, ""))
        red = cmd.ExecuteReader
        If red.HasRows Then ''subnetted
            red.Read()
            ' The reader stays open until the next-hop columns of the same row are read below.
            netadd = red(0)

            add_split_arr = Split(ipadd, ".")
            net_split_arr = Split(netadd, ".")
            addand = add_split_arr(0) And net_split_arr(0)
            For an = 1 To 3
                addand = addand & "." & (add_split_arr(an) And net_split_arr(an))
            Next
            If ((red(1) <> "" Or red(2) <> "") And (red(1) <> "UA" Or red(2) <> "UA")) Then
                nexthop_ip = red(1)
                nexthop_mask = red(2)
                nexthop_ip_arr = Split(nexthop_ip, ".")
                nexthop_mask_arr = Split(nexthop_mask, ".")
                netand = nexthop_ip_arr(0) And nexthop_mask_arr(0)
                For an = 1 To 3
                    netand = netand & "." & (nexthop_ip_arr(an) And nexthop_mask_arr(an))
                Next
                cmpres = StrComp(addand, netand, CompareMethod.Text) ''finding if both are in the same group
                If cmpres = 0 Then
                    returnbool = True
                Else : returnbool = False
                End If
            Else
                returnbool = False
            End If

        End If
        red.Close()
        Return returnbool
    End Function

    ''' <summary>
    ''' Returns the int_status flag of the interface holding ip_add. An unknown address returns
    ''' False because int_up starts False.
    ''' </summary>
    Function interfaceup_check(ByVal ip_add As String) As Boolean
        Dim cmd As OleDbCommand
        Dim red As OleDbDataReader
        Dim int_up As Boolean
        Dim dev_name As String = deviceused
        ''check interface status up or down
        cmd = New OleDbCommand("SELECT int_status from " & riptbl & " where ip = ? ", con)
        cmd.Parameters.AddWithValue("?", If(ip_add, ""))
        red = cmd.ExecuteReader
        If red.HasRows Then
            red.Read()

            int_up = red(0)
        End If
        red.Close()
        Return int_up
    End Function

    ''' <summary>
    ''' Decides whether the layer-2 settings of the source interface srcint_ip allow a link to the
    ''' destination interface found through des_ip, and returns a string of the form Boolean#number.
    ''' The number is the AS number read by fetchasnum from eigrp_asnum when src_prot is e, and 0
    ''' otherwise, e.g. True#0 or False#100.
    ''' </summary>
    Private Function l2_routechecking(ByVal srcint_ip As String, ByVal strdev As String) As String
        Dim m_cmd1 As OleDbCommand
        Dim m_red1 As OleDbDataReader
        Dim int_name, res, destencaptyp, nxt_areatype As String
        Dim src_isdn, src_foremac, des_isdn, des_foremac, lmi_typ As Boolean
        Dim actdeslmityp, rstr As String
        Dim interfatype As Integer
        int_name = ""
        res = ""
        src_foremac = False
        ' lmi_typ starts True, so interfaces that are neither Serial nor IsdnBri, or that have no
        ' int_det row, pass.
        lmi_typ = True
        interfatype = 0
        ' src_prot picks the table pair: r and e each use their own device and interface tables,
        ' and any other value uses the OSPF tables. All three queries return dev_name, int_name,
        ' l2_isdn and l2_frame as their first four columns, and the shared read below depends on
        ' that order.
        If src_prot = "r" Then
            rstr = "SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name],[" & riptbl & "].[l2_isdn],[" & riptbl & "].[l2_frame] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? "
            m_cmd1 = New OleDbCommand(rstr, con)
            m_cmd1.Parameters.AddWithValue("?", If(srcint_ip, ""))
            m_red1 = m_cmd1.ExecuteReader
        ElseIf src_prot = "e" Then
            rstr = "SELECT [" & eidevtble & "].[dev_name],[" & eiiptbl & "].[int_name],[" & eiiptbl & "].[l2_isdn],[" & eiiptbl & "].[l2_frame] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eiiptbl & "].[ip] = ? "
            m_cmd1 = New OleDbCommand(rstr, con)
            m_cmd1.Parameters.AddWithValue("?", If(srcint_ip, ""))
            m_red1 = m_cmd1.ExecuteReader
            interfatype = fetchasnum(strdev)
        Else
            rstr = "SELECT [" & osdevtble & "].[dev_name],[" & osiptbl & "].[int_name],[" & osiptbl & "].[l2_isdn],[" & osiptbl & "].[l2_frame],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? "
            m_cmd1 = New OleDbCommand(rstr, con)
            m_cmd1.Parameters.AddWithValue("?", If(srcint_ip, ""))
            m_red1 = m_cmd1.ExecuteReader
            ' Only this branch reads its row here, copying area number, area type and backbone
            ' flags into fields outside this function; nxt_areatype and virtuallink stay local.
            If m_red1.HasRows Then
                m_red1.Read()
                int_area_num = m_red1(4)
                int_area_type = m_red1(5)
                con_to_backbone = m_red1(6)
                Dim virtuallink As Boolean
                virtuallink = m_red1(10)
                nxt_int_area_num = m_red1(7)
                nxt_areatype = m_red1(8)
                nxt_con_to_backbone = m_red1(9)

            End If
            m_red1.Close()
        End If
        ' Closes the reader from the r or e branch, which was opened but not read; in the other
        ' branch it is already closed.
        m_red1.Close()
        ' The chosen query runs again so the first four columns are read the same way for every
        ' protocol.
        m_cmd1 = New OleDbCommand(rstr, con)
        m_cmd1.Parameters.AddWithValue("?", If(srcint_ip, ""))
        m_red1 = m_cmd1.ExecuteReader
        If m_red1.HasRows Then
            m_red1.Read()
            int_name = m_red1(1)
            res = m_red1(0)
            ' l2_frame of the source interface becomes src_foremac, which a frame-relay match
            ' requires later; l2_isdn becomes src_isdn for the ISDN case.
            src_foremac = m_red1(3)
            src_isdn = m_red1(2)

        End If
        m_red1.Close()
        ' Serial is tested before IsdnBri, both by substring, so an interface name containing both
        ' strings is treated as serial.
        If InStr(int_name, "Serial") <> 0 Then
            m_cmd1 = New OleDbCommand("SELECT int_det.encap_short,int_det.lmi_type FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
            m_cmd1.Parameters.AddWithValue("?", If(res, ""))
            m_cmd1.Parameters.AddWithValue("?", If(int_name, ""))
            m_red1 = m_cmd1.ExecuteReader
            If m_red1.HasRows Then
                m_red1.Read()
                Dim srclmityp As String
                srclmityp = m_red1(1)
                ' The destination's LMI type and encapsulation are looked up through the
                ' module-level des_ip, always in rdevtble and riptbl, whatever src_prot is.
                actdeslmityp = finddestlmityp()
                destencaptyp = finddestencaptype()
                ' Frame relay on both ends passes only when the source l2_frame flag is set and
                ' both LMI types are equal. Frame relay on exactly one end fails, and neither end
                ' using frame relay leaves True. A destination that isn't found comes back as
                ' Nothing, which compares as an empty string and so never equals framerelay.
                If ((m_red1(0) = "framerelay") And (destencaptyp = "framerelay")) Then
                    lmi_typ = False
                    If ((src_foremac) And srclmityp = actdeslmityp) Then
                        lmi_typ = True
                    End If
                ElseIf ((m_red1(0) = "framerelay") And (destencaptyp <> "framerelay")) Then
                    lmi_typ = False
                ElseIf ((m_red1(0) <> "framerelay") And (destencaptyp = "framerelay")) Then
                    lmi_typ = False
                End If
            End If
            m_red1.Close()

        ElseIf InStr(int_name, "IsdnBri") <> 0 Then
            ' An ISDN BRI source passes only when its l2_isdn flag is set; the destination is not
            ' examined.
            lmi_typ = False
            If (src_isdn) Then lmi_typ = True
        End If ''isdn check

        ' A Boolean concatenates as True or False, so the caller receives e.g. False#0 and must
        ' split on #.
        Return lmi_typ & "#" & interfatype

    End Function

    ''' <summary>
    ''' Finds the interface holding the module-level des_ip, then returns its lmi_type from int_det,
    ''' or Nothing if either lookup finds no row. When the first lookup misses, the second still
    ''' runs, with empty device and interface names.
    ''' </summary>
    Private Function finddestlmityp() As String ''checking for lmi protocol
        Dim m_cmd1 As OleDbCommand
        Dim m_red1 As OleDbDataReader
        Dim int_name As String
        Dim res As String
        Dim lmitype As String
        int_name = ""
        res = ""

        m_cmd1 = New OleDbCommand("SELECT int_name,dev_no,dev_name FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?", con)
        m_cmd1.Parameters.AddWithValue("?", If(des_ip, ""))
        m_red1 = m_cmd1.ExecuteReader
        If m_red1.HasRows Then
            m_red1.Read()
            int_name = m_red1(0)
            res = m_red1(2)
        End If
        m_red1.Close()
        m_cmd1 = New OleDbCommand("SELECT int_det.encap_short,int_det.lmi_type FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
        m_cmd1.Parameters.AddWithValue("?", If(res, ""))
        m_cmd1.Parameters.AddWithValue("?", If(int_name, ""))
        m_red1 = m_cmd1.ExecuteReader
        If m_red1.HasRows Then
            m_red1.Read()
            lmitype = m_red1(1)

        End If
        m_red1.Close()
        Return lmitype
    End Function

    ''' <summary>
    ''' Same two-step lookup as finddestlmityp, but returns encap_short; Nothing when no int_det row
    ''' matches.
    ''' </summary>
    Private Function finddestencaptype() As String ''checking for encapsulation type
        Dim m_cmd1 As OleDbCommand
        Dim m_red1 As OleDbDataReader
        Dim int_name As String
        Dim res As String
        Dim destencaptyp As String
        int_name = ""
        res = ""

        m_cmd1 = New OleDbCommand("SELECT int_name,dev_no,dev_name FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?", con)
        m_cmd1.Parameters.AddWithValue("?", If(des_ip, ""))
        m_red1 = m_cmd1.ExecuteReader
        If m_red1.HasRows Then
            m_red1.Read()
            int_name = m_red1(0)
            res = m_red1(2)
        End If
        m_red1.Close()
        m_cmd1 = New OleDbCommand("SELECT int_det.encap_short,int_det.lmi_type FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
        m_cmd1.Parameters.AddWithValue("?", If(res, ""))
        m_cmd1.Parameters.AddWithValue("?", If(int_name, ""))
        m_red1 = m_cmd1.ExecuteReader
        If m_red1.HasRows Then
            m_red1.Read()
            destencaptyp = m_red1(0)


        End If
        m_red1.Close()
        Return destencaptyp
    End Function
    ''' <summary>
    ''' Maps a device name to its dev_no by reading the first column of its rdevtble row, then
    ''' returns column 1 of the eigrp_asnum row for that dev_no. An unknown device leaves as_devno
    ''' at 0, and a missing AS row returns 0.
    ''' </summary>
    Private Function fetchasnum(ByVal devname As String) As Integer
        Dim asnumcmd As OleDbCommand
        Dim as_devno As Integer
        Dim asreader As OleDbDataReader
        Dim asnumber As Integer
        asnumcmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        asnumcmd.Parameters.AddWithValue("?", If(devname, ""))
        asreader = asnumcmd.ExecuteReader
        If asreader.HasRows Then
            asreader.Read()
            as_devno = asreader(0)
        End If
        asreader.Close()
        ' as_devno is an Integer, so it is concatenated into the SQL as a plain number.
        asnumcmd = New OleDbCommand("select * from eigrp_asnum where dev_no=" & as_devno, con)
        asreader = asnumcmd.ExecuteReader
        If asreader.HasRows Then
            asreader.Read()
            asnumber = asreader(1)
        End If
        asreader.Close()
        Return asnumber
    End Function


End Module
