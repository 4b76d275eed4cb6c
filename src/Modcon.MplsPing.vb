' Simulates router command behaviour against an OLE DB database of devices and interfaces. It
' registers a frame subinterface across the per-protocol interface tables, decides whether an
' interface counts as configured, reads a device's VTP mode, and builds ping and MPLS ping
' replies. All methods share the module-level connection con, the table-name variables, and the
' current device and interface held in deviceused and interface_type. An MPLS ping runs
' condtocheck_mplsping, which calls checkforipv4_mplsping; that fills source_dev_int, resets
' all_paths, runs path discovery, and accepts the result only if mplsenabled_forallpaths agrees.
' Output text goes to the shared response variable rather than being returned.
Imports System.Data.OleDb
Partial Module Modcon

    ''' <summary>
    ''' Registers subinterface subint_num under interface_type of deviceused. It resolves the device
    ''' number and the interface index, and returns early if the subinterface is already mapped.
    ''' Otherwise it adds the mapping row and one "interface.subint" row to each of riptbl, osiptbl
    ''' and eiiptbl. If a lookup finds no row, frdid or subid keeps its default 0, and that 0 is
    ''' what gets written as ref.
    ''' </summary>
    Public Sub frame_subint_insert()
        Dim frdid As Integer
        Dim cmd1 As OleDbCommand
        Dim rdr1 As OleDbDataReader
        Dim subid As Integer
        ' The first column of the device row is taken as its number; it becomes the ref of every
        ' interface row inserted below.
        cmd1 = New OleDbCommand("SELECT * from " + rdevtble + " where dev_name = ? ", con)
        cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rdr1 = cmd1.ExecuteReader()
        If rdr1.HasRows = True Then
            rdr1.Read()
            frdid = rdr1.Item(0)
        End If
        rdr1.Close()
        ' Column 1 of this join is int_index, which frmaptble rows point to through their ref
        ' column.
        cmd1 = New OleDbCommand("SELECT " + frdevtble + ".dev_name, " + friptble + ".int_index, " + friptble + ".int_name FROM " + frdevtble + " INNER JOIN " + friptble + " ON " + frdevtble + ".dev_no = " + friptble + ".ref where " + frdevtble + ".dev_name = ? and " + friptble + ".int_name = ? ", con)
        cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd1.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        rdr1 = cmd1.ExecuteReader()
        If rdr1.HasRows = True Then
            rdr1.Read()
            subid = rdr1.Item(1)
        End If
        rdr1.Close()
        ' Lists the subinterface numbers already mapped to this interface, so a second call with
        ' the same subint_num adds nothing.
        cmd1 = New OleDbCommand("SELECT [" & frdevtble & "].[dev_name], [" & friptble & "].[int_index], [" & friptble & "].[int_name], [" & frmaptble & "].[subint_num] FROM (" & frdevtble & " INNER JOIN " & friptble & " ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " + friptble + ".int_name = ? ", con)
        cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd1.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        rdr1 = cmd1.ExecuteReader()
        Dim sintexists As Boolean = False
        While rdr1.Read()
            ' The reader is closed before leaving so con is not left holding an open reader for
            ' the next command.
            If rdr1.Item(3) = subint_num Then
                rdr1.Close()
                Exit Sub
            End If
        End While
        rdr1.Close()
        ' subid is concatenated into the SQL text, while the subinterface number goes through a
        ' parameter.
        cmd1 = New OleDbCommand("INSERT INTO " + frmaptble + " (subint_num,ref) VALUES (?," & (subid) & ")", con)
        cmd1.Parameters.AddWithValue("@subint_num", If(subint_num, ""))
        cmd1.ExecuteNonQuery()
        Dim intnamervble As String
        ' Example: interface_type "Serial0" and subint_num 100 give "Serial0.100".
        intnamervble = interface_type & "." & subint_num
        ' UCase makes the match case-insensitive, so "fastethernet0" also takes this branch.
        If UCase(interface_type) = "ETHERNET0" Or UCase(interface_type) = "FASTETHERNET0" Then
            '''''insert connected routes into rvbltble whereever necessary..coz doing show ip route is useful...
            cmd1 = New OleDbCommand("SELECT * from " + riptbl + " where int_name = ? and ref = " & (frdid) & "   ", con)
            cmd1.Parameters.AddWithValue("@int_name", If(interface_type, ""))
            rdr1 = cmd1.ExecuteReader()
            rdr1.Read()
            Dim nxtdev As String
            Dim nxtint As String
            nxtdev = rdr1.Item(5)
            nxtint = rdr1.Item(6)
            rdr1.Close()

            ' Only this branch sets the new row's int_status to Yes; the other inserts leave that
            ' column out.
            cmd1 = New OleDbCommand("INSERT into " + riptbl + " (nwnum,int_name,next_hop_devname,next_hop_intname,int_status,ref) values('UA',?,?,?,Yes, " & (frdid) & ")  ", con)
            cmd1.Parameters.AddWithValue("@int_name", intnamervble)
            cmd1.Parameters.AddWithValue("@next_hop_devname", nxtdev)
            cmd1.Parameters.AddWithValue("@next_hop_intname", nxtint)
            cmd1.ExecuteNonQuery()
        Else
            ' Subinterfaces of other interfaces get 'UA' placeholders for network and next hop in
            ' riptbl.
            cmd1 = New OleDbCommand("INSERT into " + riptbl + " (nwnum,int_name,next_hop_devname,next_hop_intname,ref) values('UA',?,'UA','UA'," & (frdid) & ")  ", con)
            cmd1.Parameters.AddWithValue("@int_name", intnamervble)
            cmd1.ExecuteNonQuery()
        End If

        ' osiptbl and eiiptbl receive a placeholder row for the new subinterface whichever branch
        ' ran above.
        cmd1 = New OleDbCommand("INSERT into " + osiptbl + " (nwnum,int_name,next_hop_devname,next_hop_intname,ref) values('UA',?,'UA','UA'," & (frdid) & ")  ", con)
        cmd1.Parameters.AddWithValue("@int_name", intnamervble)
        cmd1.ExecuteNonQuery()
        cmd1 = New OleDbCommand("INSERT into " + eiiptbl + " (nwnum,int_name,next_hop_devname,next_hop_intname,ref) values('UA',?,'UA','UA'," & (frdid) & ")  ", con)
        cmd1.Parameters.AddWithValue("@int_name", intnamervble)
        cmd1.ExecuteNonQuery()
    End Sub

    'checks for whether the interface is configured which means configured rvble has the interface or any sub instns
    'of the interface are present in rvbltble

    Public Function int_config_check() As Boolean
        ' Returns True when the interface's ip in riptbl is anything other than "UA", or when a
        ' subint_num of -1 is mapped to it in frmaptble.
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim intipnotua As Boolean
        Dim subintpres As Boolean
        ' intipnotua keeps its default False when the device has no riptbl row for this interface
        ' name.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[int_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[int_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        rdr = cmd.ExecuteReader()
        If rdr.HasRows = True Then
            rdr.Read()
            ' Only the first matching row is read, so a duplicate interface row further down is
            ' ignored.
            If rdr.Item(2) <> "UA" Then
                intipnotua = True
            Else
                intipnotua = False
            End If
        End If
        rdr.Close()

        subintpres = False
        cmd = New OleDbCommand("SELECT [" & frmaptble & "].[subint_num] FROM (" & frdevtble & " INNER JOIN " & friptble & " ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " + friptble + ".int_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        rdr = cmd.ExecuteReader()
        While rdr.Read()
            ' Only a subint_num of -1 sets the flag; any other mapped number leaves it False.
            If rdr.Item(0) = -1 Then
                subintpres = True
                Exit While
            End If
        End While
        rdr.Close()

        If intipnotua Or subintpres = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the cell under the column whose name matches strdevname, ignoring case, in the
    ''' vtp_mode row of rvblestble. Example: strdevname "Switch1" and a column "switch1" holding
    ''' "server" give "server". With no matching column or no rows, the result is Nothing.
    ''' </summary>
    Private Function findvtpmode(ByVal strdevname As String) As String
        Dim dt As New DataTable
        Dim da As OleDbDataAdapter
        Dim vtpmode As String
        Dim mystring As String = ""
        Dim column As DataColumn
        da = New OleDbDataAdapter("SELECT * from " + rvblestble + " where Config_Variable = 'vtp_mode' ", con)
        da.Fill(dt)

        For Each row As DataRow In dt.Rows
            For Each column In dt.Columns
                mystring = column.ColumnName
                If StrComp(mystring, strdevname, CompareMethod.Text) = 0 Then
                    vtpmode = row(column)
                    Exit For
                End If
            Next
            ' This Exit For ends the outer loop after the first row, so any later vtp_mode rows
            ' are never read.
            Exit For
        Next

        findvtpmode = vtpmode
    End Function


    ''' <summary>
    ''' Turns the result of checkforipv6_ping into the response text. When des_ip is empty, the
    ''' failure text echoes the third command token scmds(2) instead.
    ''' </summary>
    Private Sub condtocheck_pingsucforipv6addr()
        ping_success = checkforipv6_ping()
        If ping_success = False Then
            If (des_ip <> "") Then
                response = "Trying " + des_ip + vbNewLine & "% Destination unreachable; gateway or host down"
            Else
                response = "Trying " + scmds(2) + vbNewLine & "% Destination unreachable; gateway or host down"
            End If
        End If

        ' Each of the three spellings of the IPv6 loopback address gets the short loopback reply
        ' below instead of the five-echo summary.
        If ping_success = True And (des_ip <> "::1") And (des_ip <> "0000:0000:0000:0000:0000:0000:0000:0001") And (des_ip <> "0:0:0:0:0:0:0:1") Then
            response = vbNewLine & "Type escape sequence to abort." + vbNewLine + "Sending 5,100-byte ICMP Echos to  " + des_ip + " ," + vbNewLine + "Timeout is 2 seconds:" + vbNewLine + " !!!!! " + vbNewLine + "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
        End If
        If ping_success = True And (des_ip = "::1" Or des_ip = "0000:0000:0000:0000:0000:0000:0000:0001" Or des_ip = "0:0:0:0:0:0:0:1") Then
            response = vbNewLine & "64 bytes from ::1 icmp_seq=1 tt1=64 time=0.026 ms"
        End If

    End Sub

    ''' <summary>
    ''' Same shape for MPLS: failure echoes des_ip or scmds(2), and success gives a fixed five-echo
    ''' report. When checkforipv4_mplsping succeeded on its early branch, this overwrites response
    ''' with the same text.
    ''' </summary>
    Private Sub condtocheck_mplsping()
        ping_success = checkforipv4_mplsping()
        If ping_success = False Then
            If (des_ip <> "") Then
                response = "Trying " + des_ip + vbNewLine + "% Destination unreachable; gateway or host down"
            Else
                response = "Trying " + scmds(2) + vbNewLine + "% Destination unreachable; gateway or host down"
            End If
        End If
        If ping_success = True Then
            response = vbNewLine + "Sending 5, 100-byte MPLS Echos to " + des_ip + " ," + vbNewLine + "timeout is 2 seconds, send interval is 0 msec:" + vbNewLine + vbNewLine + "Codes '!' - success, 'Q' - request not sent, '.' - timeout," + vbNewLine + vbNewLine + "'L' - labeled output interface, 'B' - unlabeled output interface," + vbNewLine + "'D' - DS Map mismatch, 'F' - no FEC mapping, 'f' - FEC mismatch," + vbNewLine + "'M' - malformed request, 'm' - unsupported tlvs, 'N' - no label entry," + vbNewLine + "'P' - no rx intf label prot, 'p' - premature termination of LSP," + vbNewLine + "'R' - transit router, 'I' - unknown upstream index," + vbNewLine + "'X' - unknown return code, 'x' - return code 0" + vbNewLine + vbNewLine + "Type escape sequence to abort." + vbNewLine + "!!!!!!" + vbNewLine + "Success rate is 100 percent (5/5)"
        End If
    End Sub


    Private Function checkforipv4_mplsping() As Boolean
        Dim found As Integer
        Dim deststr As String
        Dim strarr() As String
        Dim flag As Boolean
        Dim cmd1 As OleDbCommand
        Dim rdr1 As OleDbDataReader
        Dim ipcheck As Boolean
        Dim tot_paths_ind As Integer
        checkforipv4_mplsping = False
        flag = False

        strarr = Split(query_rec)
        deststr = strarr(3)
        des_ip = deststr
        start_dev = deviceused
        src_dev = deviceused

        found = 0
        ipcheck = check_ipcefenabled(deviceused)
        cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        rdr1 = cmd1.ExecuteReader()
        While rdr1.Read
            ' Scans every device-interface row; a match must belong to start_dev, carry a real
            ' address, and have ip cef enabled on the device.
            If rdr1.Item(1) = des_ip And rdr1.Item(0) = start_dev And rdr1.Item(1) <> "UA" And ipcheck Then
                response = vbNewLine & "Sending 5, 100-byte MPLS Echos to " + des_ip + " ," + vbNewLine + "timeout is 2 seconds, send interval is 0 msec:" + vbNewLine + vbNewLine + "Codes '!' - success, 'Q' - request not sent, '.' - timeout," + vbNewLine + vbNewLine + "'L' - labeled output interface, 'B' - unlabeled output interface," + vbNewLine + "'D' - DS Map mismatch, 'F' - no FEC mapping, 'f' - FEC mismatch," + vbNewLine + "'M' - malformed request, 'm' - unsupported tlvs, 'N' - no label entry," + vbNewLine + "'P' - no rx intf label prot, 'p' - premature termination of LSP," + vbNewLine + "'R' - transit router, 'I' - unknown upstream index," + vbNewLine + "'X' - unknown return code, 'x' - return code 0" + vbNewLine + vbNewLine + "Type escape sequence to abort." + vbNewLine + "!!!!!!" + vbNewLine + "Success rate is 100 percent (5/5)"
                checkforipv4_mplsping = True
                ' Leaving here skips path discovery and leaves ip_next, ip_prev and ip_current as
                ' they were.
                rdr1.Close()
                Exit Function
            End If
        End While
        rdr1.Close()
        found = 0
        cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        rdr1 = cmd1.ExecuteReader()
        While rdr1.Read
            If rdr1.Item(0) = src_dev And rdr1.Item(1) <> "UA" And rdr1.Item(1) <> "" Then
                found = found + 1
            End If
        End While

        rdr1.Close()
        If found > 0 Then
            ' When found is 0 the array is not resized, and the fill pass writes nothing because
            ' no row matches.
            ReDim source_dev_int(found - 1)
        End If

        cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        rdr1 = cmd1.ExecuteReader()
        found = 0
        While rdr1.Read
            If rdr1.Item(0) = src_dev And rdr1.Item(1) <> "UA" And rdr1.Item(1) <> "" Then
                source_dev_int(found) = rdr1.Item(1)
                found = found + 1
            End If
        End While
        rdr1.Close()

        tot_paths_ind = 0
        ' all_paths_ind starts as a single 0 and all_paths as one empty slot before
        ' find_src_dev_category and path_find run.
        ReDim all_paths_ind(tot_paths_ind)
        all_paths_ind(tot_paths_ind) = 0
        ReDim all_paths(0)
        find_src_dev_category()
        path_find()

        If mplsenabled_forallpaths() = True Then
            If (UBound(all_paths) <= 0) Then
                checkforipv4_mplsping = False
            Else
                checkforipv4_mplsping = True
            End If
        Else
            checkforipv4_mplsping = False
        End If


        ' Clears the shared hop addresses after path discovery so the next command starts without
        ' them.
        ip_next = ""
        ip_prev = ""
        ip_current = ""
    End Function

    ''' <summary>
    ''' Walks all_paths from index 0 to UBound-1, leaving out the last slot. For each address found
    ''' in riptbl, it resolves the interface and device and asks checkmplsenabled. The result is
    ''' True only if at least one address was found and none failed; addresses with no riptbl row
    ''' leave it unchanged. Example: with UBound 2, indices 0 and 1 are checked; if 0 passes and 1
    ''' has no row, the result is True. With UBound 0 the loop never runs and the result is False.
    ''' </summary>
    Private Function mplsenabled_forallpaths() As Boolean
        Dim cmd As OleDbCommand
        Dim custrdr As OleDbDataReader
        Dim i As Integer
        Dim devid As Integer
        Dim devname As String
        Dim int_selected As String
        mplsenabled_forallpaths = False
        For i = 0 To UBound(all_paths) - 1
            cmd = New OleDbCommand("select int_name,ref from " + riptbl + " where ip=?", con)
            cmd.Parameters.AddWithValue("@ip", If(all_paths(i), ""))
            custrdr = cmd.ExecuteReader()
            If custrdr.HasRows = True Then
                custrdr.Read()
                int_selected = custrdr.Item(0)
                devid = custrdr.Item(1)
                devname = fetchdevnamefor_devid(devid)
                If checkmplsenabled(int_selected, devid, devname) = True Then
                    mplsenabled_forallpaths = True
                Else
                    mplsenabled_forallpaths = False
                    ' The reader is closed here because Exit For skips the Close at the end of the
                    ' loop body.
                    custrdr.Close()
                    Exit For
                End If
            End If
            custrdr.Close()
        Next
    End Function

    ''' <summary>
    ''' Returns the dev_name for dev_no, or "" when no device row has that number; dev_id is an
    ''' Integer, so it is concatenated into the SQL without quotes.
    ''' </summary>
    Private Function fetchdevnamefor_devid(ByVal dev_id As Integer) As String
        Dim cmd As OleDbCommand
        Dim custrdr As OleDbDataReader
        fetchdevnamefor_devid = ""
        cmd = New OleDbCommand("select dev_name from " + rdevtble + " where dev_no=" & dev_id, con)
        custrdr = cmd.ExecuteReader()
        If custrdr.HasRows = True Then
            custrdr.Read()
            fetchdevnamefor_devid = custrdr.Item(0)
        End If
        custrdr.Close()
    End Function


    ''' <summary>
    ''' Collects the source device's assigned addresses into src_ints, then tries each distinct one
    ''' as a starting point. Each is recorded in path_list and path and passed to
    ''' fetch_nexthopdev_detail_formpls; the first True calls calculatepath and stops. tot_paths_ind
    ''' and ind_path start at 0 locally.
    ''' </summary>
    Private Sub pathfind_foripv4mpls()
        Dim cmd1 As OleDbCommand
        Dim rdr1 As OleDbDataReader
        Dim found As Integer
        Dim i As Integer
        Dim lkup_ip As String
        Dim count As Integer
        Dim samesubnet As Boolean
        Dim src_ints() As String
        Dim path_list() As String
        Dim tot_paths_ind As Integer
        Dim ind_path As Integer

        'initializations
        found = 0
        ' current_dev_int and source_dev_int are shared arrays, reset here to a single slot.
        ReDim src_ints(0)
        ReDim current_dev_int(0)
        ReDim source_dev_int(0)

        'fetch frm rvbltble the src ips information
        cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        rdr1 = cmd1.ExecuteReader()
        'to find number of interfaces
        found = 0
        While rdr1.Read
            If rdr1.Item(0) = src_dev And rdr1.Item(1) <> "" And rdr1.Item(1) <> "UA" Then
                found = found + 1
            End If
        End While
        rdr1.Close()
        If found > 0 Then
            ReDim src_ints(found - 1)
        End If

        'to populate the interfaces
        cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        rdr1 = cmd1.ExecuteReader()
        found = 0
        While rdr1.Read
            If rdr1.Item(0) = src_dev And rdr1.Item(1) <> "" And rdr1.Item(1) <> "UA" Then
                src_ints(found) = rdr1.Item(1)
                found = found + 1
            End If
        End While
        rdr1.Close()


        If found > 0 Then
            For count = 0 To UBound(src_ints)
                lkup_ip = src_ints(count)
                ' ReDim Preserve keeps earlier entries of path_list, while path is cleared each
                ' time because its ReDim has no Preserve.
                ReDim Preserve path_list(tot_paths_ind)
                ReDim path(ind_path)
                samesubnet = False
                ' An address already in path_list is skipped, so a duplicate source address is
                ' tried only once.
                For i = 0 To UBound(path_list)
                    If (lkup_ip = path_list(i)) Then
                        samesubnet = True
                        Exit For
                    End If
                Next
                If samesubnet = False Then
                    path_list(tot_paths_ind) = lkup_ip
                    path(ind_path) = lkup_ip
                    ' If no starting address yields True, the sub ends without calling
                    ' calculatepath.
                    If (fetch_nexthopdev_detail_formpls(lkup_ip, src_ints, tot_paths_ind, ind_path, path_list)) Then

                        calculatepath()
                        Exit Sub
                    End If
                End If

            Next
        End If
    End Sub

End Module
