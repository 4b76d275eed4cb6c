' Searches for a route toward des_ip, starting from the addresses of a next-hop device. It grows
' the module arrays path and used_ip as it goes, and calls calculatepath once des_ip is reached.
' find_otherips reads the device's addresses from rdevtble joined with IPV_Info and counts the
' usable ones. condfor_pathfindforipv6_when_liszero copies those into a candidate array, and
' condfor_pathfindforipv6_when_kgreaterthanzero tries the candidates from the highest index down.
' For each candidate, condforpathfind_for_nexthopip follows its stored next hop, and
' fetch_otheripsfor_nexthopdev1 either appends that device's unused addresses to the candidates or
' trims path. Each reader is closed before the next query or call runs, so con never has two
' readers open.
Imports System.Data.OleDb
Partial Module Modcon

    ''' <summary>
    ''' Returns True only when one of nexthop_dev's own addresses is des_ip and routemode is
    ''' "enable", after calculatepath has run. Otherwise it passes the count of usable addresses on
    ''' and returns the default False. nexthop_ip is the module-level value, not a parameter.
    ''' </summary>
    Private Function find_otherips(ByVal nexthop_dev As String, ByVal routemode As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String, ByVal src_ipaddress() As String, ByVal strSrcIFaceProt As String) As Boolean
        Dim strsql As String
        Dim rs1 As System.Data.OleDb.OleDbDataReader
        Dim cmd As OleDbCommand
        Dim l As Integer
        Dim nexthop_addr As String
        Dim nh_nlsp As Boolean
        Dim nexthop_intname As String
        Dim r As Boolean
        Dim s As Boolean
        Dim t As Boolean

        ' Apostrophes in the device name are doubled so the literal stays intact; a name a'b is
        ' sent as a''b.
        strsql = "SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.int_name,IPV_Info.subnet_mask FROM " & rdevtble & " INNER JOIN IPV_Info  ON [" & rdevtble & "].[dev_no]=IPV_Info.ref where [" & rdevtble & "].[dev_name] = '" & Replace(nexthop_dev, "'", "''") & "'"
        cmd = New OleDbCommand(strsql, con)
        rs1 = cmd.ExecuteReader
        strsql = "SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.int_name,IPV_Info.subnet_mask FROM " & rdevtble & " INNER JOIN IPV_Info  ON [" & rdevtble & "].[dev_no]=IPV_Info.ref where [" & rdevtble & "].[dev_name] = '" & Replace(nexthop_dev, "'", "''") & "'"
        Do While rs1.Read
            ' s, r and t are set True just before the des_ip test, so that test depends only on
            ' the address and on routemode.
            If rs1.Item(1) <> "" And rs1.Item(1) <> "UA" And rs1.Item(1) <> nexthop_ip Then ' Check for next-hop gateway address it is not blank
                nexthop_addr = rs1.Item(1)
                nexthop_intname = rs1.Item(2)
                nh_nlsp = False
                s = True
                r = True
                t = True
                If rs1.Item(1) = des_ip And routemode = "enable" And s = True And t = True And r = True Then
                    ' The reader is closed before calculatepath runs, leaving con free for any
                    ' query made there.
                    rs1.Close()
                    calculatepath()
                    find_otherips = True
                    Exit Function
                End If
            End If
        Loop
        rs1.Close()
        ' The second pass counts candidates: addresses that are not blank, "UA", "Unassigned" in
        ' any letter case, or nexthop_ip, and only while routemode is "enable". Example: rows
        ' blank, A (equal to nexthop_ip), B and C give l = 2. Any other routemode leaves l at 0.
        l = 0
        strsql = "SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.int_name,IPV_Info.subnet_mask FROM " & rdevtble & " INNER JOIN IPV_Info  ON [" & rdevtble & "].[dev_no]=IPV_Info.ref where [" & rdevtble & "].[dev_name] = '" & Replace(nexthop_dev, "'", "''") & "'"
        cmd = New OleDbCommand(strsql, con)
        rs1 = cmd.ExecuteReader
        Do While rs1.Read
            ' s, t and r keep their values between rows, but every row that can pass the count
            ' test sets them True first.
            nh_nlsp = False
            If rs1.Item(1) <> "" And rs1.Item(1) <> "UA" Then
                nexthop_addr = rs1.Item(1)
                nexthop_intname = rs1.Item(2)
                s = True
                t = True
                r = True
            End If
            If rs1.Item(1) <> nexthop_ip And rs1.Item(1) <> "UA" And rs1.Item(1) <> "" And StrComp(rs1.Item(1), "Unassigned", CompareMethod.Text) <> 0 And routemode = "enable" And s = True And r = True And t = True Then
                l = l + 1
            End If
        Loop
        rs1.Close()
        ' strsql still holds the same device query, so the next step reruns it to fill exactly l
        ' slots.
        condfor_pathfindforipv6_when_liszero(strsql, l, nexthop_ip, routemode, uip_index, uip_index1, used_ip, src_ipaddress, strSrcIFaceProt)
    End Function
    Private Sub condfor_pathfindforipv6_when_liszero(ByVal strsql As String, ByVal l As Integer, ByVal nexthop_ip As String, ByVal routemode As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String, ByVal src_ipaddress() As String, ByVal strSrcIFaceProt As String)

        Dim ipaddress() As String
        Dim k As Integer
        Dim i As Integer
        Dim cmd As OleDbCommand
        Dim rs1 As System.Data.OleDb.OleDbDataReader
        Dim new_nexthop_ip As String
        Dim la_zone As String
        Dim look_ipsfor_nxthop As Boolean
        Dim rip_cond As Boolean
        Dim ospf_cond As Boolean
        Dim eigrp_cond As Boolean
        cmd = New OleDbCommand(strsql, con)
        rs1 = cmd.ExecuteReader
        rs1.Close()
        ' With l = 0 this gives an empty array with upper bound -1; with l = 3 it gives slots 0 to
        ' 2. The fill below uses the same filter as the count, so for unchanged data k ends equal
        ' to l.
        ReDim Preserve ipaddress(l - 1)
        k = 0
        cmd = New OleDbCommand(strsql, con)
        rs1 = cmd.ExecuteReader
        If l > 0 Then
            Do While rs1.Read
                look_ipsfor_nxthop = False
                If rs1.Item(1) <> "" And rs1.Item(1) <> "UA" Then
                    new_nexthop_ip = rs1.Item(1)
                    la_zone = rs1.Item(2)
                    rip_cond = True
                    eigrp_cond = True
                    ospf_cond = True
                End If
                ' rip_cond, ospf_cond and eigrp_cond start False but are set True for every
                ' non-blank, non-"UA" row before this test.
                If rs1.Item(1) <> nexthop_ip And rs1.Item(1) <> "UA" And rs1.Item(1) <> "" And StrComp(rs1.Item(1), "Unassigned", CompareMethod.Text) <> 0 And routemode = "enable" And rip_cond = True And ospf_cond = True And eigrp_cond = True Then
                    ipaddress(k) = rs1.Item(1)
                    k = k + 1
                End If
            Loop
            ' i is the index of the last filled slot, which is where the next step starts its
            ' downward walk.
            i = k - 1
            rs1.Close()
        Else
            ' With i = -1 the next step's loop never runs. path is left as one blank slot, and the
            ' new uip_index1 only reaches the value handed to that call.
            i = -1
            rs1.Close()
            ReDim path(0)
            uip_index1 = 0
        End If
        condfor_pathfindforipv6_when_kgreaterthanzero(i, ipaddress, uip_index, uip_index1, used_ip, routemode, src_ipaddress, strSrcIFaceProt)
    End Sub
    ''' <summary>
    ''' Walks candidates from ipaddress(k) downward. A candidate already in used_ip is cut out of
    ''' path along with everything after it, and k drops by one. A new candidate is appended to
    ''' used_ip and path and then followed. The callee gets used_ip by value, so after it returns
    ''' this copy still holds the candidate. The next outer pass therefore finds it used, trims path
    ''' back to before it and moves on to k - 1, which is the backtracking step.
    ''' </summary>
    Private Sub condfor_pathfindforipv6_when_kgreaterthanzero(ByVal k As Integer, ByVal ipaddress() As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String, ByVal routemode As String, ByVal src_ipaddress() As String, ByVal strSrcIFaceProt As String)
        Dim ipaddr As String
        Dim jj As Integer
        Dim z As Integer
        Dim m As Integer
        Dim path_exists As Boolean
        Do While k >= 0
            ipaddr = ipaddress(k)
            path_exists = False
            Do While k >= 0
                ipaddr = ipaddress(k)
                For z = 0 To UBound(used_ip)
                    If ipaddr = used_ip(z) Then
                        path_exists = True
                        Exit For
                    End If
                Next z
                If path_exists = True Then
                    path_exists = False
                    ' If the candidate is path(0), the whole path is reset. Otherwise the first
                    ' match at m keeps only path(0) to path(m - 1): path {A, B, C} with ipaddr B
                    ' leaves {A}.
                    If path(0) = ipaddr Then
                        ReDim path(0)
                    Else
                        For m = 0 To UBound(path)
                            If path(m) = ipaddr Then
                                ReDim Preserve path(m - 1)
                                Exit For
                            End If
                        Next
                    End If
                    k = k - 1
                Else
                    uip_index = uip_index + 1
                    ' A blank or Nothing last slot, as left by ReDim path(0), is reused rather
                    ' than leaving a gap. path {""} gives jj = 0, and path {A} gives jj = 1.
                    If path(UBound(path)) <> "" Then
                        jj = UBound(path) + 1
                    Else
                        jj = UBound(path)
                    End If
                    ReDim Preserve used_ip(uip_index), path(jj)
                    used_ip(uip_index) = ipaddr
                    path(jj) = ipaddr
                    Exit Do
                End If
            Loop
            ' k falls below 0 only inside the inner loop, when every remaining candidate was
            ' already in used_ip.
            If k < 0 Then Exit Sub
            condforpathfind_for_nexthopip(ipaddr, routemode, src_ipaddress, strSrcIFaceProt, uip_index, uip_index1, used_ip, k, ipaddress)
            uip_index = uip_index + 1
        Loop
    End Sub

    ''' <summary>
    ''' Follows the next hop stored for src1_ip. The hop is accepted only if it is not blank, "UA"
    ''' or "NA", is not one of src_ipaddress, passes route_subnetcalforipv6 and the protocol check
    ''' chosen by strSrcIFaceProt, and its device's mode is "enable". ipaddress is by reference, so
    ''' candidates appended later reach the caller's array.
    ''' </summary>
    Private Sub condforpathfind_for_nexthopip(ByVal src1_ip As String, ByVal routemode As String, ByVal src_ipaddress() As String, ByVal strSrcIFaceProt As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String, ByVal k As Integer, ByRef ipaddress() As String)
        Dim strsql As String
        Dim rs1 As System.Data.OleDb.OleDbDataReader
        Dim cmd As OleDbCommand
        Dim look_ipsfor_nxthop As Boolean
        Dim nexthop_dev As String = ""
        Dim nexthop_ip As String = ""
        Dim nexthop_mask As String
        Dim nexthop_intname As String = ""
        Dim strg As String
        Dim zone As String = ""
        Dim j As Integer
        Dim routesubflag As Boolean
        Dim rip_cond As Boolean
        Dim eigrp_cond As Boolean
        Dim ospf_cond As Boolean
        strsql = "SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.next_hopip,IPV_Info.next_hop_dev,IPV_Info.next_hop_intname,IPV_Info.next_hopmask,IPV_Info.int_name FROM " & rdevtble & " INNER JOIN IPV_Info  ON [" & rdevtble & "].[dev_no]=IPV_Info.ref where IPV_info.ip_fulladd = '" & Replace(src1_ip, "'", "''") & "' "
        cmd = New OleDbCommand(strsql, con)
        rs1 = cmd.ExecuteReader
        ' Only the first row matching src1_ip is read. With no rows the next-hop values stay
        ' blank, and neither branch below changes path.
        If rs1.HasRows Then
            rs1.Read()
            look_ipsfor_nxthop = False
            nexthop_dev = rs1.Item(3)
            nexthop_ip = rs1.Item(2)
            nexthop_mask = rs1.Item(5)
            nexthop_intname = rs1.Item(4)
            zone = rs1.Item(6)
            If nexthop_ip <> "" And nexthop_ip <> "UA" Then
                strg = nexthop_ip
                ' The caller's routemode is replaced by the next-hop device's own mode, so the
                ' passed value counts only when there is no usable next hop.
                routemode = fndipv6routingmode(nexthop_dev)
            End If
        End If
        rs1.Close()
        Dim bfrnt As Boolean = False
        Dim flg As Boolean = False
        ' flg marks a hop that leads back to one of the source addresses; such a hop is never
        ' added to path.
        For j = 0 To UBound(src_ipaddress)
            If nexthop_ip = src_ipaddress(j) Then
                flg = True
                Exit For
            End If
        Next
        Dim path_index As String
        ' routesubflag keeps its default False when the hop is blank, "UA" or "NA", which also
        ' blocks the accept branch.
        If nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" Then
            routesubflag = route_subnetcalforipv6(src1_ip)
        End If
        rip_cond = True
        eigrp_cond = True
        ospf_cond = True
        ' At most one protocol check runs. For any other strSrcIFaceProt value all three flags
        ' stay True.
        If strSrcIFaceProt = "r" Then
            rip_cond = rip_cond_check(src1_ip, nexthop_ip, zone, nexthop_intname)
        ElseIf strSrcIFaceProt = "e" Then
            eigrp_cond = eigrp_cond_check(src1_ip, nexthop_ip, zone, nexthop_intname)
        ElseIf strSrcIFaceProt = "o" Then
            ospf_cond = ospf_cond_check(src1_ip, nexthop_ip, zone, nexthop_intname)
        End If
        If nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" And flg = False And routesubflag = True And routemode = "enable" And ospf_cond = True And rip_cond = True And eigrp_cond = True Then
            uip_index = uip_index + 1
            ' Same slot rule as the caller: a blank last slot is overwritten, otherwise path grows
            ' by one.
            If path(UBound(path)) <> "" Then
                path_index = UBound(path) + 1
            Else
                path_index = UBound(path)
            End If
            ReDim Preserve used_ip(uip_index), path(path_index)
            used_ip(uip_index) = nexthop_ip
            path(path_index) = nexthop_ip
            ' Reaching des_ip ends this branch of the search; otherwise the next device's
            ' addresses are examined.
            If nexthop_ip = des_ip And ospf_cond = True And eigrp_cond = True And rip_cond = True Then
                calculatepath()
                Exit Sub
            Else
                fetch_otheripsfor_nexthopdev1(nexthop_dev, nexthop_ip, used_ip, ipaddress, routemode)
            End If
        ElseIf nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" Then
            ' A real but rejected hop drops the last path entry, so path {A, B} becomes {A} and
            ' path {A} becomes one blank slot. k is a by-value copy, so its decrement stays local.
            k = k - 1
            path_index = UBound(path) - 1
            If path_index < 0 Then ReDim path(0) Else ReDim Preserve path(path_index)
        End If
    End Sub
    ''' <summary>
    ''' Reads nexthop_dev1's addresses with the same query up to three times. The first pass looks
    ''' for des_ip, the second counts addresses not yet in used_ip, and the third appends those to
    ''' ipaddress. When none are new, it either finishes at des_ip or trims path.
    ''' </summary>
    Private Sub fetch_otheripsfor_nexthopdev1(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal used_ip() As String, ByRef ipaddress() As String, ByVal routemode As String)
        Dim rs1 As System.Data.OleDb.OleDbDataReader
        Dim cmd As OleDbCommand
        Dim flag As Boolean
        Dim cnt As Integer
        Dim cnt2 As Integer
        Dim cnt3 As Integer
        Dim ip_index As Integer
        Dim removed_ip As String
        Dim addr As String
        Dim look_ipsfor_nxthop As Boolean
        Dim look_ipsfor_ospf As Boolean
        Dim look_ipsfor_rip As Boolean
        Dim look_ipsfor_eigrp As Boolean
        Dim nexthop_out_int As String
        Dim new_next_hop_ip As String
        Dim cnt4 As Integer
        Dim b As Integer
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_info.int_name FROM " & rdevtble & " INNER JOIN IPV_Info  ON [" & rdevtble & "].[dev_no]=IPV_Info.ref where [" & rdevtble & "].[dev_name] = '" & Replace(nexthop_dev1, "'", "''") & "'", con)
        rs1 = cmd.ExecuteReader
        Do While rs1.Read
            look_ipsfor_nxthop = False
            ' Once any earlier row sets the three look_ipsfor flags, they stay True for every
            ' later row.
            If rs1.Item(1) <> "" And rs1.Item(1) <> "UA" And rs1.Item(1) <> nexthop_ip1 Then ' Check for next-hop gateway address it is not blank
                new_next_hop_ip = rs1.Item(1)
                nexthop_out_int = rs1.Item(2)
                look_ipsfor_rip = True
                look_ipsfor_ospf = True
                look_ipsfor_eigrp = True
            End If
            If (rs1.Item(1) = des_ip) And look_ipsfor_ospf = True And look_ipsfor_eigrp = True And look_ipsfor_rip = True Then
                rs1.Close()
                calculatepath()
                Exit Sub
            End If
        Loop
        rs1.Close()
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_info.int_name FROM " & rdevtble & " INNER JOIN IPV_Info  ON [" & rdevtble & "].[dev_no]=IPV_Info.ref where [" & rdevtble & "].[dev_name] = '" & Replace(nexthop_dev1, "'", "''") & "'", con)
        rs1 = cmd.ExecuteReader
        cnt4 = 0
        ' cnt4 counts addresses that pass the same filter as the caller's candidates and are
        ' absent from used_ip. The third pass needs this count to size ipaddress before filling
        ' it.
        Do While rs1.Read
            look_ipsfor_nxthop = False
            If rs1.Item(1) <> "" And rs1.Item(1) <> "UA" Then ' Check for next-hop gateway address it is not blank
                new_next_hop_ip = rs1.Item(1)
                nexthop_out_int = rs1.Item(2)
                look_ipsfor_rip = True
                look_ipsfor_ospf = True
                look_ipsfor_eigrp = True
            End If
            If rs1.Item(1) <> nexthop_ip1 And rs1.Item(1) <> "UA" And rs1.Item(1) <> "" And StrComp(rs1.Item(1), "Unassigned", CompareMethod.Text) <> 0 And look_ipsfor_ospf = True And look_ipsfor_eigrp = True And look_ipsfor_rip = True Then
                flag = False
                For cnt = 0 To UBound(used_ip)
                    If rs1.Item(1) = used_ip(cnt) Then
                        flag = True
                        Exit For
                    End If
                Next
                If flag = False Then
                    cnt4 = cnt4 + 1
                End If
            End If
        Loop
        rs1.Close()
        If cnt4 > 0 Then
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_info.int_name FROM " & rdevtble & " INNER JOIN IPV_Info  ON [" & rdevtble & "].[dev_no]=IPV_Info.ref where [" & rdevtble & "].[dev_name] = '" & Replace(nexthop_dev1, "'", "''") & "'", con)
            rs1 = cmd.ExecuteReader
            ' New entries go after the current last slot. Example: an upper bound of 2 with cnt4 =
            ' 2 gives b = 4; new addresses fill slots 3 and 4 in query order, and ip_index ends at
            ' 4.
            b = cnt4 + UBound(ipaddress)
            cnt2 = UBound(ipaddress) + 1
            ReDim Preserve ipaddress(b)
            Do While rs1.Read
                look_ipsfor_nxthop = False
                If rs1.Item(1) <> "" And rs1.Item(1) <> "UA" Then
                    new_next_hop_ip = rs1.Item(1)
                    nexthop_out_int = rs1.Item(2)
                    look_ipsfor_rip = True
                    look_ipsfor_ospf = True
                    look_ipsfor_eigrp = True
                End If
                If rs1.Item(1) <> nexthop_ip1 And rs1.Item(1) <> "UA" And rs1.Item(1) <> "" And StrComp(rs1.Item(1), "Unassigned", CompareMethod.Text) <> 0 And look_ipsfor_ospf = True And look_ipsfor_eigrp = True And look_ipsfor_rip = True Then
                    flag = False
                    For cnt = 0 To UBound(used_ip)
                        If rs1.Item(1) = used_ip(cnt) Then
                            flag = True
                            Exit For
                        End If
                    Next
                    If flag = False Then
                        ipaddress(cnt2) = rs1.Item(1)
                        cnt2 = cnt2 + 1
                    End If
                End If
            Loop
            rs1.Close()
            ip_index = cnt2 - 1
        ElseIf cnt4 = 0 Then
            ' This is the dead end: nexthop_dev1 offers no address that has not already been used.
            look_ipsfor_nxthop = False
            addr = nexthop_ip1
            If addr <> "" And addr <> "UA" Then
            End If
            If nexthop_ip1 = des_ip And routemode = "enable" Then
                calculatepath()
                Exit Sub
            Else
                ' ip_index is still 0 in this branch, so the entry taken is ipaddress(0), and path
                ' is cut at its first occurrence, keeping only the entries before it.
                removed_ip = ipaddress(ip_index)
                ip_index = ip_index - 1
                For cnt3 = 0 To UBound(path)
                    If path(cnt3) = removed_ip Then
                        ' When cnt3 is 0, path restarts as one blank slot.
                        If cnt3 = 0 Then
                            ReDim path(0)
                        Else
                            ReDim Preserve path(cnt3 - 1)
                        End If
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub
End Module
