' Updates configuration-variable and topology tables through the shared OleDb connection con, and
' turns a partly typed command into a list of possible completions. The configuration routines
' find rows in rvblestble by Config_Variable and overwrite one column with 'nill' or 'trunk'. The
' topology routines read the join of rdevtble and riptbl to fill eth_iplist with same-subnet
' addresses and sw_riplist with devices reachable through next hops. Command help runs as a chain:
' proctolist_availablecmds1 splits the text into cmds, sets cmdlevel and resolves the first word
' into tblind(0). Each deeper level filters its child table by the previous tblind entry, then
' either descends or publishes the message through cmd_help, so the later levels depend on the
' shared state the first one sets.
Imports System.Data.OleDb

Partial Module Modcon

    ''' <summary>
    ''' Acts only on the command "disconnect" in any case. For each name in routvbles, from index
    ''' routlen down to 0, it sets the first column whose value equals strmes1 to 'nill', so
    ''' routvbles needs at least routlen + 1 entries.
    ''' </summary>
    Private Sub update_confvariablefordisconnectcommand(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String, ByVal strmes1 As String)
        Dim dt As New DataTable
        If StrComp(strCmdTyped, "disconnect", CompareMethod.Text) = 0 Then

            For d As Integer = routlen To 0 Step -1
                Dim da As OleDbDataAdapter
                da = New OleDbDataAdapter(("SELECT * from " & rvblestble & " where Config_Variable = ? "), con)
                ' A Nothing entry is sent as an empty string, and the UPDATE repeats this, so both
                ' statements target the same rows.
                da.SelectCommand.Parameters.AddWithValue("?", If(routvbles(d), ""))
                dt.Clear()
                da.Fill(dt)
                For Each drow As DataRow In dt.Rows
                    For Each dcol As DataColumn In dt.Columns
                        ' The null test runs first, and AndAlso skips the string comparison for
                        ' DBNull cells.
                        If Not IsDBNull(drow(dcol)) AndAlso drow(dcol) = strmes1 Then
                            Dim sqlcmd As OleDbCommand
                            Dim colname As String
                            colname = dcol.ColumnName
                            sqlcmd = New OleDbCommand(("UPDATE " & rvblestble & " SET " & colname & " = 'nill' where Config_Variable = ? "), con)
                            sqlcmd.Parameters.AddWithValue("?", If(routvbles(d), ""))
                            sqlcmd.ExecuteNonQuery()
                            ' Leaves only the column loop, so each fetched row changes at most one
                            ' column.
                            Exit For
                        End If
                    Next

                Next

            Next
        End If
    End Sub
    ''' <summary>
    ''' Pairs each qualifying Ethernet interface address on ip_add's subnet with ip_add in
    ''' eth_iplist. Both arguments must be dotted quads with four numeric parts, or the indexing or
    ''' CLng fails.
    ''' </summary>
    Public Sub ip_swpc_populate(ByVal ip_add As String, ByVal mask_add As String)
        Dim pc_counter As Integer

        Dim cmd As OleDbCommand
        Dim dev_int, ip_subnet As String
        Dim ip_address() As String = Split(ip_add, ".")
        Dim mask_address() As String = Split(mask_add, ".")
        Dim no_mask As String
        no_mask = CStr(CLng(ip_address(0)) And CLng(mask_address(0)))
        For c As Integer = 1 To 3
            no_mask = no_mask & "." & CStr(CLng(ip_address(c)) And CLng(mask_address(c)))

        Next

        ' The columns are read by position: 0 device name, 1 address, 2 mask, 3 interface name.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[mask],[" & riptbl & "].[int_name] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        Dim rd As OleDbDataReader
        rd = cmd.ExecuteReader()
        Dim ip As String
        Dim interfacename As String
        Do While rd.Read
            ' ip holds the device name from column 0, which is then looked up by Device_Name.
            ip = rd.Item(0)
            interfacename = rd.Item(3)


            Dim icmd As OleDbCommand
            Dim reader As OleDbDataReader
            icmd = New OleDbCommand("select * from device where Device_Name = ?", con)
            icmd.Parameters.AddWithValue("?", ip)
            ' Reset for each row, so a device with no matching row stays at 0 and is skipped.
            pc_counter = 0
            reader = icmd.ExecuteReader()
            If reader.HasRows Then
                reader.Read()
                pc_counter = reader.Item(0)

            End If
            reader.Close()

            ' An interface qualifies only when its name contains "ethernet" in any case and the
            ' looked-up value is exactly 1.
            If pc_counter = 1 And (InStr(1, interfacename, "ethernet", CompareMethod.Text) <> 0 Or InStr(1, interfacename, "fastethernet", CompareMethod.Text) <> 0) Then


                dev_int = rd.Item(1)
                ip_subnet = rd.Item(2)

                ' UA, Unassigned and NA mark interfaces without an address, so they never reach
                ' the numeric split below.
                If Not StrComp(dev_int, "UA", CompareMethod.Text) = 0 And Not StrComp(dev_int, "Unassigned", CompareMethod.Text) = 0 And Not StrComp(dev_int, "NA", CompareMethod.Text) = 0 Then
                    Dim dev_addr() As String = Split(dev_int, ".")
                    Dim mask_addr() As String = Split(ip_subnet, ".")
                    Dim no_mask_addr As String
                    no_mask_addr = CStr(CLng(dev_addr(0)) And CLng(mask_addr(0)))
                    For c As Integer = 1 To 3
                        no_mask_addr = no_mask_addr & "." & CStr(CLng(dev_addr(c)) And CLng(mask_addr(c)))

                    Next
                    If StrComp(no_mask, no_mask_addr, CompareMethod.Text) = 0 Then
                        cmd = New OleDbCommand("INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)", con)
                        cmd.Parameters.AddWithValue("?", dev_int)
                        cmd.Parameters.AddWithValue("?", ip_add)
                        cmd.ExecuteNonQuery()
                    End If
                End If
            End If
        Loop

        rd.Close()


    End Sub
    ''' <summary>
    ''' For each non-empty ifacetype_range entry from ts2 to ts3, and only for "switchport mode
    ''' trunk", writes 'trunk' into the column named by deviceused on the row
    ''' "&lt;type&gt;_trunk_admode". If no column has that name, nothing changes.
    ''' </summary>
    Private Sub update_confvariable_trunkadmode(ByVal strcmdtyped As String)
        Dim dt As New DataTable
        For x As Integer = ts2 To ts3
            If ifacetype_range(x) <> "" And StrComp(strcmdtyped, "switchport mode trunk", CompareMethod.Text) = 0 Then
                Dim confvblename As String
                confvblename = ifacetype_range(x) & "_trunk_admode"
                Dim da As OleDbDataAdapter
                da = New OleDbDataAdapter(("SELECT * from " & rvblestble & " where Config_Variable = ? "), con)
                da.SelectCommand.Parameters.AddWithValue("?", confvblename)
                ' dt is not cleared between interfaces, so its rows accumulate; each UPDATE still
                ' filters on the current confvblename.
                da.Fill(dt)
                For Each drow As DataRow In dt.Rows
                    For Each dcol As DataColumn In dt.Columns
                        If StrComp(dcol.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            Dim sqlcmd As OleDbCommand
                            Dim colname As String
                            colname = dcol.ColumnName
                            sqlcmd = New OleDbCommand(("UPDATE  " & rvblestble & " SET " & colname & " = 'trunk' where Config_Variable = ? "), con)
                            sqlcmd.Parameters.AddWithValue("?", confvblename)
                            sqlcmd.ExecuteNonQuery()
                            Exit For
                        End If
                    Next
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Works like the admin-mode routine, but for the "_trunk_opmode" variable.
    ''' </summary>
    Private Sub update_confvariable_trunkopmode(ByVal strCmdtyped As String)
        Dim dt As New DataTable
        For x As Integer = ts2 To ts3
            If ifacetype_range(x) <> "" And StrComp(strCmdtyped, "switchport mode trunk", CompareMethod.Text) = 0 Then
                Dim confvblename As String
                confvblename = ifacetype_range(x) & "_trunk_opmode"
                Dim da As OleDbDataAdapter
                da = New OleDbDataAdapter(("SELECT * from " & rvblestble & " where Config_Variable = ? "), con)
                da.SelectCommand.Parameters.AddWithValue("?", confvblename)
                da.Fill(dt)
                For Each drow As DataRow In dt.Rows
                    For Each dcol As DataColumn In dt.Columns
                        If StrComp(dcol.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            Dim sqlcmd As OleDbCommand
                            Dim colname As String
                            colname = dcol.ColumnName
                            sqlcmd = New OleDbCommand(("UPDATE  " & rvblestble & " SET " & colname & " = 'trunk' where Config_Variable = ? "), con)
                            sqlcmd.Parameters.AddWithValue("?", confvblename)
                            sqlcmd.ExecuteNonQuery()
                            Exit For
                        End If
                    Next
                Next
                ' Stops after the first non-empty interface type, so only one entry in ts2..ts3 is
                ' updated.
                Exit For
            End If

        Next
    End Sub
    ''' <summary>
    ''' Walks outward from each interface whose own device has a fetch_deviceid of 0 or 1 and whose
    ''' next hop has neither value. It records that next hop, and every device reached from it, as
    ''' sub devices of the originating interface.
    ''' </summary>
    Sub add_sw_riplist()
        Dim addobj As Boolean = False
        Dim rd, rd1, rd2 As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim deviceid As New Integer
        deviceid = 0
        Dim dev_namem, i_namem, s_ipm, pc_dev, s_dev As String
        Dim r_ary() As String
        Dim i As Integer
        i = 0
        ReDim r_ary(0)

        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        rd1 = cmd.ExecuteReader()

        Do While rd1.Read()
            pc_dev = rd1.Item(0)
            dev_namem = rd1.Item(0)
            i_namem = rd1.Item(1)
            s_ipm = rd1.Item(2)
            ' A result of 0 is folded into 1, so both values take the same path.
            deviceid = fetch_deviceid(pc_dev)
            If deviceid = 0 Then
                deviceid = 1
            End If

            If deviceid = 1 Then
                pc_dev = rd1.Item(3)
                deviceid = fetch_deviceid(pc_dev)
                If deviceid = 0 Then
                    deviceid = 1
                End If

                If Not deviceid = 1 Then

                    ' The returned array ends with one empty slot. For example, two names give
                    ' {"A","B",""} with UBound 2, so i starts at 1, the last filled entry.
                    r_ary = insert_swriplisttable(pc_dev, s_ipm, i_namem, dev_namem)
                    i = UBound(r_ary) - 1
                    ' Works as a stack: i moves down only when a pass over s_dev adds nothing new.
                    Do While i >= 0
                        s_dev = r_ary(i)
                        addobj = False
                        ' Excludes next hops equal to pc_dev, the device just came from. pc_dev is
                        ' reassigned in the inner loop, so the excluded name is its value when
                        ' this query runs.
                        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[next_hop_devname] <> ? ", con)
                        cmd.Parameters.AddWithValue("?", s_dev)
                        cmd.Parameters.AddWithValue("?", pc_dev)
                        rd2 = cmd.ExecuteReader()

                        Do While rd2.Read()
                            pc_dev = rd2.Item(3)
                            deviceid = fetch_deviceid(pc_dev)
                            If deviceid = 0 Then
                                deviceid = 1
                            End If
                            If Not deviceid = 1 Then
                                ' The duplicate check keys on the outer master device and
                                ' interface, so each sub device is recorded only once for a given
                                ' master interface.
                                cmd = New OleDbCommand("select * from sw_riplist where mast_dev = ? And mast_int = ? and sub_dev = ? ", con)
                                cmd.Parameters.AddWithValue("?", dev_namem)
                                cmd.Parameters.AddWithValue("?", i_namem)
                                cmd.Parameters.AddWithValue("?", pc_dev)

                                rd = cmd.ExecuteReader()
                                If Not rd.HasRows Then

                                    rd.Read()
                                    addobj = True
                                    If Not pc_dev = "UA" Then
                                        ' The master values come from rd1, the outer row, so
                                        ' devices found deep in the walk are still attributed to
                                        ' the originating interface.
                                        cmd = New OleDbCommand("INSERT INTO sw_riplist (sub_dev,mast_ip,mast_int,mast_dev) VALUES (?,?,?,?)", con)
                                        cmd.Parameters.AddWithValue("?", pc_dev)
                                        cmd.Parameters.AddWithValue("?", rd1.Item(2))
                                        cmd.Parameters.AddWithValue("?", rd1.Item(1))
                                        cmd.Parameters.AddWithValue("?", rd1.Item(0))
                                        cmd.ExecuteNonQuery()
                                        ' The new device fills the empty last slot, the array
                                        ' grows by one, and i points at the new entry, so the
                                        ' newest device is explored next.
                                        r_ary(UBound(r_ary)) = pc_dev
                                        ReDim Preserve r_ary(UBound(r_ary) + 1)
                                        i = UBound(r_ary) - 1
                                    End If
                                End If
                                rd.Close()
                            End If
                        Loop

                        rd2.Close()
                        If addobj = False Then
                            i = i - 1
                        End If
                    Loop
                End If
            End If
        Loop

        rd1.Close()

    End Sub
    ''' <summary>
    ''' Inserts dev_name unless it is UA, then inserts each non-UA next hop of its interfaces whose
    ''' fetch_deviceid is neither 0 nor 1. It returns those next-hop names in order, followed by one
    ''' empty slot.
    ''' </summary>
    Private Function insert_swriplisttable(ByVal dev_name As String, ByVal master_ip As String, ByVal master_int As String, ByVal master_dev As String) As String()

        Dim cmd As OleDbCommand
        Dim deviceid As Integer
        Dim rd As OleDbDataReader
        Dim r_ary(0) As String
        If Not dev_name = "UA" Then
            cmd = New OleDbCommand("INSERT INTO sw_riplist (sub_dev,mast_ip,mast_int,mast_dev) VALUES (?,?,?,?)", con)
            cmd.Parameters.AddWithValue("?", dev_name)
            cmd.Parameters.AddWithValue("?", master_ip)
            cmd.Parameters.AddWithValue("?", master_int)
            cmd.Parameters.AddWithValue("?", master_dev)
            cmd.ExecuteNonQuery()
        End If
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", dev_name)
        rd = cmd.ExecuteReader()
        ReDim r_ary(0)

        Do While rd.Read
            dev_name = rd.Item(3)
            deviceid = 1
            deviceid = fetch_deviceid(dev_name)
            If deviceid = 0 Then
                deviceid = 1
            End If
            If Not deviceid = 1 Then

                If Not dev_name = "UA" Then
                    cmd = New OleDbCommand("INSERT INTO sw_riplist (sub_dev,mast_ip,mast_int,mast_dev) VALUES (?,?,?,?)", con)
                    cmd.Parameters.AddWithValue("?", dev_name)
                    cmd.Parameters.AddWithValue("?", master_ip)
                    cmd.Parameters.AddWithValue("?", master_int)
                    cmd.Parameters.AddWithValue("?", master_dev)
                    cmd.ExecuteNonQuery()
                    ' Filling the last slot and then growing the array keeps an empty slot at the
                    ' end, which the caller relies on when it sets i to UBound - 1.
                    r_ary(UBound(r_ary)) = dev_name
                    ReDim Preserve r_ary(UBound(r_ary) + 1)

                End If
            End If

        Loop
        rd.Close()
        Return r_ary




    End Function

    ''' <summary>
    ''' Matches the first typed word by prefix in tblsublabcmds for the current prompt and
    ''' dev_used_ind. It stores the row's column 0 in tblind(0) and column 3 in scmds(0) before
    ''' trying deeper levels. tblind needs at least 10 elements for the reset.
    ''' </summary>
    Public Sub proctolist_availablecmds1(ByVal cmdtyped As String)


        Dim mode_used As Boolean
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader

        For x As Integer = 0 To UBound(scmds)
            scmds(x) = ""

        Next
        For i As Integer = 0 To 9

            tblind(i) = 0
        Next
        cmds = Split(cmdtyped, " ")
        cmds = Split(cmdtyped, " ")
        Dim cno As Integer = UBound(cmds)
        ' cmdlevel is the word count minus two: "ip" gives -1, "ip route" 0 and "ip route x" 1.
        ' Doubled spaces produce empty words.
        cmdlevel = UBound(cmds) - 1
        Dim cmditem As String
        cmditem = cmds(0) & "%"
        ' OleDb binds ? placeholders by position, so the parameters must be added in this order:
        ' pattern first, then prompt.
        cmd = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? and ref = " & dev_used_ind & " order by command ", con)
        cmd.Parameters.AddWithValue("?", cmditem)
        cmd.Parameters.AddWithValue("?", If(prompt, ""))

        rd = cmd.ExecuteReader()

        ' A data reader gives no row count, so the rows are counted by reading through them, and
        ' the chosen row is fetched by a second query.
        Dim cmdcount As Integer = 0
        Do While rd.Read
            cmdcount = cmdcount + 1
        Loop
        rd.Close()
        If cmdcount = 0 Then
            Exit Sub
        ElseIf cmdcount >= 2 Then
            ' With several prefix matches, only ip, dial and dialer are resolved, by exact match.
            ' Any other word leaves scmds and tblind cleared.
            If cmds(0) = "ip" Or cmds(0) = "dial" Or cmds(0) = "dialer" Then
                mode_used = True
                cmd = New OleDbCommand("SELECT * From tblsublabcmds WHERE command = ? and commandprompt = ? and ref = " & dev_used_ind & " order by command ", con)
                cmd.Parameters.AddWithValue("?", cmds(0))
                cmd.Parameters.AddWithValue("?", If(prompt, ""))
                rd = cmd.ExecuteReader()
                rd.Read()
                tblind(0) = rd.Item(0)
                scmds(0) = rd.Item(3)
                rd.Close()
                If cmdlevel >= 0 Then
                    check_ambigouscommandin_seclevel()

                End If
            End If
        ElseIf cmdcount = 1 Then
            cmd = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? and ref = " & dev_used_ind & " order by command ", con)
            cmd.Parameters.AddWithValue("?", cmditem)
            cmd.Parameters.AddWithValue("?", If(prompt, ""))

            rd = cmd.ExecuteReader()
            rd.Read()

            mode_used = True
            scmds(0) = rd.Item(3)
            tblind(0) = rd.Item(0)
            ' Column 13 decides whether a second level is searched. The exact-match branch above
            ' descends without this check.
            If rd.Item(13) = True And (cmdlevel >= 0) Then

                check_ambigouscommandin_seclevel()

            End If
            rd.Close()
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Lists the second-level commands under tblind(0) that start with the second typed word.
    ''' cmds(1) must exist, which callers ensure through cmdlevel &gt;= 0.
    ''' </summary>
    Private Sub check_ambigouscommandin_seclevel()
        Dim mode_used2 As Boolean
        Dim cmd As OleDbCommand
        Dim cmditem1 As String
        cmditem1 = cmds(1)
        Dim cmditem As String
        Dim rd As OleDbDataReader
        Dim allownextlev2, helpatsymb As String
        Dim mesg As String = "Possible completions"

        cmditem = cmditem1 & "%"
        helpatsymb = "<%"
        Dim varname As String


        cmd = New OleDbCommand("SELECT * From tblsublabcmds1 WHERE tblsublabcmds1.command like ? and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & ") order by tblsublabcmds1.command ", con)
        cmd.Parameters.AddWithValue("?", cmditem)
        rd = cmd.ExecuteReader()

        Do While rd.Read
            varname = rd.Item(1)
            allownextlev2 = IIf(IsDBNull(rd.Item(9)), "", rd.Item(9))

            ' mode_used2 and tblind(1) keep the values of the last row read, which is the
            ' alphabetically last match. With no matches, only the header is shown.
            mode_used2 = rd.Item(7)
            tblind(1) = rd.Item(0)
            If varname = "end_cmd" Then
                varname = "carriage return"

            End If
            ' Names are padded to 40 characters; for example, "vlan" gets 36 spaces. Names longer
            ' than 40 make Space receive a negative count.
            mesg = mesg & vbNewLine & varname & Space(40 - Len(varname)) & allownextlev2
        Loop
        rd.Close()
        ' Descends only when the last match allows further words and a third word exists;
        ' otherwise the message is published through outputdisp, cmd_help and cont_help1.
        If mode_used2 = True And cmdlevel >= 1 Then
            checkinlevel3()
        Else
            outputdisp = True
            cmd_help = mesg
            cont_help1 = True
        End If

    End Sub
    ''' <summary>
    ''' Matches the third word in tblsublabcmds2 under tblind(1), which is itself constrained by
    ''' tblind(0). It keeps the last match in tblind(2) and calls checkinlevel4 when a fourth word
    ''' exists.
    ''' </summary>
    Private Sub checkinlevel3()
        Dim mode_used As Boolean
        Dim cmd As OleDbCommand
        Dim cmditem1 As String
        cmditem1 = cmds(2)
        Dim cmditem As String
        Dim rd As OleDbDataReader
        Dim allownextlev As String
        Dim mesg As String = "Possible completions"

        cmditem = cmditem1 & "%"

        ' tblind values are written into the SQL text as LIKE literals, and the nested IN clauses
        ' restrict results to children of the resolved first- and second-level rows.
        cmd = New OleDbCommand("SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like ? and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command ", con)
        cmd.Parameters.AddWithValue("?", cmditem)

        Dim varname As String
        rd = cmd.ExecuteReader()

        Do While rd.Read
            varname = rd.Item(1)
            allownextlev = IIf(IsDBNull(rd.Item(9)), "", rd.Item(9))


            mode_used = rd.Item(7)
            tblind(2) = rd.Item(0)
            If varname = "end_cmd" Then

                varname = "carriage return"

            End If
            mesg = mesg & vbNewLine & varname & Space(40 - Len(varname)) & allownextlev

        Loop
        rd.Close()
        If mode_used = True And cmdlevel >= 2 Then
            checkinlevel4()
        Else
            outputdisp = True
            cmd_help = mesg
            cont_help1 = True
        End If
    End Sub
End Module
