' Handles a telnet request from the console: it finds a route from the current device to a target
' IP and switches the session to the device that owns that IP. route_telnet checks whether the
' starting device holds the IP itself. If not, it collects the source device's addressed
' interfaces, sets the routing protocol table through find_src_dev_category and runs path_find. On
' success, resolve_telneted_device turns the target into a hostname and condtocheckfor_vtypassword
' swaps the module-level device, deviceused, prevdev and prevdevused. The prompt and
' password-entry state are then set, and update_telnetsessionid records the session id and host
' chain, reading the already swapped names. updateipv6_linklocaladdr separately gives the current
' device's interface a generated IPv6 link-local address.
Imports System.Data.OleDb

Partial Module Modcon

    Private Function route_telnet(ByVal ip_add As String) As Boolean
        Dim cmd As OleDbCommand
        Dim str_arr() As String
        Dim dr As OleDbDataReader
        Dim i As Integer

        Dim telratio As Integer

        str_arr = Split(query_rec, " ")
        des_ip = ip_add
        ' The join gives one row per device interface: device name, IP and active status. It is
        ' reopened for each pass because a data reader only moves forward.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" &
                               rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        dr = cmd.ExecuteReader()

        While dr.Read
            ' Direct case: the target IP is on an active interface of start_dev itself, so no path
            ' search is run. The reader is closed before resolve_telneted_device opens its own
            ' readers.
            If dr(1) = des_ip And dr(0) = start_dev And dr(1) <> "UA" And dr(2) = True Then
                route_telnet = True
                dr.Close()

                resolve_telneted_device()

                Exit Function
            End If
        End While
        dr.Close()
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" &
                           rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        dr = cmd.ExecuteReader()
        i = 0

        ' The first pass counts src_dev's interfaces that have a usable address (not "UA" and not
        ' empty), so source_dev_int can be sized exactly. The second pass fills it with the same
        ' test, e.g. 3 matching rows give ReDim (2), indices 0 to 2.
        While dr.Read
            If dr(0) = src_dev And (dr(1) <> "UA" And dr(1) <> "") Then i = i + 1
        End While
        dr.Close()

        ' On a zero count the array is left as it was, and the fill loop adds nothing because it
        ' uses the same condition.
        If i > 0 Then ReDim source_dev_int(i - 1)
        i = 0
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" &
                           rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        dr = cmd.ExecuteReader()
        While dr.Read
            If dr(0) = src_dev And (dr(1) <> "UA" And dr(1) <> "") Then
                source_dev_int(i) = dr(1)
                i = i + 1
            End If
        End While
        dr.Close()


        ' The path state is reset to single-element arrays before path_find. Success is judged by
        ' UBound(all_paths), so an array still holding only index 0 means no route was found.
        telratio = 0
        ReDim all_paths_ind(telratio)
        all_paths_ind(telratio) = 0
        ReDim all_paths(0)
        find_src_dev_category()
        path_find()
        ' On failure the current device stays active and the prompt is reset: ":" when
        ' dev_used_ind is 3, "#" otherwise.
        If UBound(all_paths) <= 0 Then
            route_telnet = False
            If dev_used_ind = 3 Then
                prompt = ":"
            Else
                prompt = "#"
            End If
        Else
            resolve_telneted_device()
            route_telnet = True
        End If
        ' The next, previous and current IPs are cleared on every exit except the direct one,
        ' which returns earlier.
        ip_next = ""
        ip_prev = ""
        ip_current = ""
    End Function

    Private Sub find_src_dev_category()
        Dim cmd As OleDbCommand
        Dim src_dev_companyadd As String
        Dim cat_src_dev As Integer
        Dim dr As OleDbDataReader

        src_dev_companyadd = ""
        ' Only category 3 gets a protocol here. For any other category src_prot stays "" and
        ' rout_tabl is left untouched.
        cat_src_dev = fetch_deviceid(deviceused)
        src_prot = ""
        If cat_src_dev = 3 Then
            ' Takes the next-hop IP of deviceused's Ethernet0 interface. Without such a row the
            ' address stays "" and the lookups below search for "".
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[int_name],[" & riptbl & "].[next_hopip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" &
                            rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name]= ? and [" & riptbl & "].[int_name] = 'Ethernet0' ", con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                dr.Read()
                src_dev_companyadd = dr(2)
            End If
            dr.Close()

            ' Tables are tried in the order riptbl, osiptbl, eiiptbl. The first with a row for the
            ' address whose nw_protocol is not "d" sets src_prot and rout_tabl, and later tables
            ' are skipped because src_prot is no longer "".
            cmd = New OleDbCommand("SELECT nw_protocol from " & riptbl & " where ip = ? ", con)
            cmd.Parameters.AddWithValue("?", If(src_dev_companyadd, ""))
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                dr.Read()
                If dr(0) <> "d" Then
                    src_prot = dr(0)
                    rout_tabl = riptbl    'added for rip
                End If
            End If
            dr.Close()
            If src_prot = "" Then
                cmd = New OleDbCommand("SELECT nw_protocol from " & osiptbl & " where ip = ? ", con)
                cmd.Parameters.AddWithValue("?", If(src_dev_companyadd, ""))
                dr = cmd.ExecuteReader()
                If dr.HasRows Then
                    dr.Read()
                    If dr(0) <> "d" Then
                        src_prot = dr(0)
                        rout_tabl = osiptbl     'added for ospf
                    End If
                End If
                dr.Close()
            End If
            If src_prot = "" Then
                cmd = New OleDbCommand("SELECT nw_protocol from " & eiiptbl & " where ip = ? ", con)
                cmd.Parameters.AddWithValue("?", If(src_dev_companyadd, ""))
                dr = cmd.ExecuteReader()
                If dr.HasRows Then
                    dr.Read()
                    If dr(0) <> "d" Then
                        src_prot = dr(0)
                        rout_tabl = eiiptbl     'added for eigrp
                    End If
                End If
                dr.Close()
            End If
        End If
    End Sub

    Private Sub resolve_telneted_device()
        Dim cmd As OleDbCommand
        Dim host_add As String
        Dim str_arr() As String
        Dim str_arr2() As String
        Dim dr As OleDbDataReader


        ' The host is the second space-separated token of query_rec, so query_rec needs at least
        ' two tokens or str_arr(1) throws.
        str_arr = Split(query_rec, " ")
        host_add = str_arr(1)
        str_arr2 = Split(host_add, ".")
        If UBound(str_arr2) = 3 Then
            host_add = find_hostname(str_arr(1))
        End If
        ' This must run before the dev_index lookup, because it may switch deviceused to the
        ' target. The index and session bookkeeping below then refer to the new device.
        condtocheckfor_vtypassword(host_add)
        cmd = New OleDbCommand("select dev_index from  device where Device_Name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = cmd.ExecuteReader()
        ' When no row matches, dev_used_ind keeps its previous value.
        If dr.HasRows Then
            dr.Read()
            dev_used_ind = dr(0)
        End If
        dr.Close()


        If dev_used_ind = 3 Then     'the index device catg=3 (switch is 3)
            prompt = ":"
        End If
        ' "nill" marks a line without a password. Otherwise password entry is armed, and passchr
        ' gets passwdlen+1 slots (indices 0 to passwdlen).
        If pass <> "nill" Then
            passwdlen = Len(pass)
            prompt1 = "password:"
            linepass = True

            ReDim passchr(passwdlen)

            telnetpass = True

        End If

        update_telnetsessionid()
    End Sub

    Private Sub update_telnetsessionid()
        Dim cmd As OleDbCommand
        Dim reqrow, vtycmd As String
        Dim da As OleDbDataAdapter
        Dim dr As OleDbDataReader
        Dim dt As New DataTable

        reqrow = ""
        ' Only the first returned row is examined, because the outer loop exits after it. Within
        ' that row, the column named like deviceused is found by case-insensitive comparison.
        da = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'telnetsession_id' ", con)
        da.Fill(dt)

        For Each r As DataRow In dt.Rows
            For Each c As DataColumn In dt.Columns

                If StrComp(c.ColumnName, deviceused, CompareMethod.Text) = 0 Then

                    ' A session id is given once per device. Only while the column still holds
                    ' "nill" is tel_id incremented and written, so a device that already has an id
                    ' keeps it.
                    If (r(c) = "nill") Then
                        reqrow = c.ColumnName
                        tel_id = tel_id + 1
                        cmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & reqrow & " = ? where Config_Variable = 'telnetsession_id' ", con)
                        cmd.Parameters.AddWithValue("?", CStr(tel_id))
                        cmd.ExecuteNonQuery()
                    End If
                    Exit For
                End If
            Next
            Exit For
        Next
        dt.Rows.Clear()
        da.Dispose()

        da = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'telneted_host1' or Config_Variable = 'telneted_host2' or Config_Variable = 'telneted_host3' ", con)
        da.Fill(dt)


        ' The DataTable supplies the column names, while this separate reader supplies the row
        ' values in turn.
        cmd = New OleDbCommand("SELECT * from " & rvblestble & " where Config_Variable = 'telneted_host1' or Config_Variable = 'telneted_host2' or Config_Variable = 'telneted_host3' ", con)
        dr = cmd.ExecuteReader()

        For Each r As DataRow In dt.Rows
            For Each c As DataColumn In dt.Columns

                ' The column for prevdevused, the device the telnet came from, holds the hosts
                ' reached from it across the three telneted_host rows.
                If StrComp(c.ColumnName, prevdevused, CompareMethod.Text) = 0 Then

                    reqrow = c.ColumnName

                    ' If any host row already holds deviceused, Exit For leaves the column loop
                    ' without writing, so a host is not recorded twice.
                    While dr.Read

                        If dr(reqrow) = deviceused Then
                            Exit For
                        End If
                    End While

                    dr.Close()
                    cmd = New OleDbCommand("SELECT * from " & rvblestble & " where Config_Variable = 'telneted_host1' or Config_Variable = 'telneted_host2' or Config_Variable = 'telneted_host3' ", con)
                    dr = cmd.ExecuteReader()

                    ' Otherwise the first slot still holding "nill" in that column receives
                    ' deviceused, keyed by the row's first column value. If all three slots are
                    ' filled, nothing is written.
                    While dr.Read
                        If dr(reqrow) = "nill" Then


                            vtycmd = dr(0)
                            cmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & reqrow & " = ? where Config_Variable = ? ", con)
                            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
                            cmd.Parameters.AddWithValue("?", If(vtycmd, ""))
                            cmd.ExecuteNonQuery()
                            Exit For
                        End If
                    End While
                    dr.Close()
                    Exit For
                End If
            Next
            Exit For
        Next
        dr.Close()
        da.Dispose()
        dt.Rows.Clear()
    End Sub

    Private Sub checkthiscode()
    End Sub

    Private Sub condtocheckfor_vtypassword(ByVal host_name As String)
        ' The first Read consumes one row, so the While loop matches host_name only against the
        ' rows after it. The password comes from the first row through the restarted dr2, so the
        ' result depends on the order the two rows come back in.
        Dim cmd = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'hostname' or Config_Variable = 'linevty_pass' ", con)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        dr.Read()
        Dim dr2 As OleDbDataReader
        Dim fieldcnt As Integer

        ' For routervariables every column after the first is a device column. For other tables
        ' only even-numbered columns from 2 onward are checked.
        If rvblestble = "routervariables" Then
            fieldcnt = dr.FieldCount
            While dr.Read
                For idx As Integer = 1 To fieldcnt - 1
                    ' The matching column index ties the values together: the password sits at the
                    ' same index and the column name becomes the new deviceused. The old device
                    ' and deviceused are kept as prevdev and prevdevused. If nothing matches, all
                    ' of these, pass included, stay unchanged.
                    If dr(idx) = host_name Then
                        If Not dr.HasRows Then
                            dr.Close()
                        End If

                        cmd = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'hostname' or Config_Variable = 'linevty_pass' ", con)
                        dr2 = cmd.ExecuteReader()
                        dr2.Read()

                        pass = dr2(idx)
                        prevdev = device
                        prevdevused = deviceused
                        deviceused = dr.GetName(idx)
                        device = host_name
                        dr2.Close()
                        Exit While
                    End If
                Next idx
            End While
            dr.Close()
        Else
            fieldcnt = dr.FieldCount
            While dr.Read
                For idx As Integer = 2 To fieldcnt - 1 Step 2
                    If dr(idx) = host_name Then
                        If Not dr.HasRows Then
                            dr.Close()
                        End If

                        cmd = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'hostname' or Config_Variable = 'linevty_pass' ", con)

                        dr2 = cmd.ExecuteReader()
                        dr2.Read()
                        pass = dr2(idx)
                        prevdev = device
                        prevdevused = deviceused
                        deviceused = dr.GetName(idx)
                        device = host_name
                        dr2.Close()
                        Exit While
                    End If
                Next idx
            End While
            dr.Close()
        End If
        dr.Close()
    End Sub

    Private Function find_hostname(ByVal stripadd As String) As String
        Dim dt As New DataTable
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim da As OleDbDataAdapter
        Dim reqrow, stripdevname As String

        reqrow = ""
        stripdevname = ""
        Dim i, clomnno As Integer

        ' The device owning the address in the IP table gives the key column name.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?  ", con)
        cmd.Parameters.AddWithValue("?", If(stripadd, ""))

        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            reqrow = dr(0)
        Else
            ' Fallback: a column of the FastEthernet1_ip_address row whose value equals the
            ' address gives the key instead.
            da = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
            da.Fill(dt)

            For Each r As DataRow In dt.Rows
                For Each c As DataColumn In dt.Columns
                    If (r(c) = stripadd) Then
                        reqrow = c.ColumnName
                        Exit For
                    End If
                Next
            Next
        End If
        dr.Close()
        cmd = New OleDbCommand("SELECT * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        dr = cmd.ExecuteReader()
        dr.Read()
        clomnno = dr.FieldCount
        ' Column 0, the Config_Variable label, is skipped. The function returns the hostname under
        ' the key column, or "" when no column matches, e.g. for an unknown address.
        For i = 1 To (clomnno - 1)
            If dr.GetName(i) = reqrow Then
                stripdevname = dr(i)
                Exit For
            End If
        Next i
        dr.Close()

        Return stripdevname
    End Function

    Private Sub updateipv6_linklocaladdr()
        Dim cmd As OleDbCommand
        Dim devid As Integer
        Dim dr As OleDbDataReader
        Dim tdr As Integer
        Dim ipv6_ex_prart As String

        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))

        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            ' devid is the device row's first column. It stays 0 when deviceused is not found, so
            ' the update then targets ref=0.
            devid = dr(0)
        End If
        dr.Close()

        ' The suffix is one more than the count of assigned addresses (those not 'UA'). For
        ' example, 9 assigned give 10, hex "000A", so the address is
        ' FE80:0000:0000:0000:0000:FEFF:FE00:000A. "X4" only pads to at least four digits, so
        ' 65536 gives five.
        cmd = New OleDbCommand("select count(link_localaddr) from IPV_Info where link_localaddr<>'UA'", con)
        dr = cmd.ExecuteReader()
        dr.Read()
        tdr = dr.Item(0)
        dr.Close()

        If tdr <> 0 Then
            tdr = tdr + 1
        Else
            tdr = tdr + 1
        End If

        ipv6_ex_prart = "FE80:0000:0000:0000:0000:FEFF:FE00:" & tdr.ToString("X4")
        ' IPv6 is enabled and the address set only on the interface_type row of that device. If no
        ' row matches, nothing changes and no error is raised.
        cmd = New OleDbCommand("update IPV_Info set ipv6_enable=1 , link_localaddr=? where int_name=? and ref=?", con)
        cmd.Parameters.AddWithValue("?", ipv6_ex_prart)
        cmd.Parameters.AddWithValue("?", If(interface_type, ""))
        cmd.Parameters.AddWithValue("?", devid)
        cmd.ExecuteNonQuery()
    End Sub

End Module
