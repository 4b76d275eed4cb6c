' Applies one typed configuration command to a device's stored settings, which live in an OLE DB
' table (rvblestble) with one row per Config_Variable and one column per device. ConfigureDevice
' is the entry point: it rewrites the incoming variable names for the current interface and
' rejects an IP address or host name that is already in use by setting response and returning.
' Otherwise it hands the command to one writer, picked by the exact command text. Each writer
' looks for the column whose name matches deviceused, compared case-insensitively, and updates
' that column on the row for each variable. Values come from the shared routvalues array, and con,
' ifacetype, deviceused, response and device are shared module state.
Imports System.Data.OleDb


Partial Module Modcon


    ''' <summary>
    ''' routvbles holds configuration-variable names and is rewritten in place. strCmdTyped is
    ''' matched as whole text, so arguments such as addresses and names are read from query_rec
    ''' instead. On a duplicate address or host name the method returns with response set, before
    ''' any writer or the trailing updates run.
    ''' </summary>
    Private Sub ConfigureDevice(ByVal routvbles As String(), ByVal strCmdTyped As String)
        Dim rout_ip_addr, rout_ip_subnet As String
        Dim good As Boolean

        Dim cmds As String()
        Dim qu As String()
        Dim i, ts As Integer

        ' With dev_used_ind 3, an "ip address" command in scmds forces the interface to ethernet0,
        ' so the address and its prefixed names land on ethernet0 rows.
        If ((dev_used_ind = 3) And (scmds(0) = "ip") And (scmds(1) = "address")) Then
            ifacetype = "ethernet0"
            interface_type = "ethernet0"
        End If


        ' ts is the last index, and the loops below run 0 To ts inclusive.
        ts = UBound(routvbles)
        ' For a query "ip address A M", qu(2) is A and qu(3) is M. For "hostname N", qu(1) is N.
        qu = Split(query_rec, " ")


        ' Trailing spaces are trimmed so the exact StrComp tests below still match.
        strCmdTyped = RTrim(strCmdTyped)
        cmds = Split(strCmdTyped)

        ' When ifacetype is "nill", the names stay unprefixed.
        If ifacetype <> "nill" Then
            ' Each name gets the interface prefix: with ifacetype "ethernet0", "mtu" becomes
            ' "ethernet0_mtu". With dev_used_ind 2, the commands "ip address", "no ip address …"
            ' and "description" exit at i = 0. Because cmds never changes inside the loop, either
            ' every name is prefixed or none is. The final Else covers an empty command, whose
            ' Split has upper bound -1.
            For i = 0 To ts
                If UBound(cmds) = 1 Then
                    If (cmds(0) = "ip") And (cmds(1) = "address") And (dev_used_ind = 2) Then
                        Exit For
                    Else
                        routvbles(i) = ifacetype + "_" + routvbles(i)
                    End If
                ElseIf (UBound(cmds) > 1) Then
                    If (cmds(0) = "no") And (cmds(1) = "ip") And (cmds(2) = "address") And (dev_used_ind = 2) Then
                        Exit For
                    Else
                        routvbles(i) = ifacetype + "_" + routvbles(i)
                    End If
                ElseIf (UBound(cmds) = 0) Then
                    If (cmds(0) = "description") And (dev_used_ind = 2) Then
                        Exit For
                    Else
                        routvbles(i) = ifacetype + "_" + routvbles(i)
                    End If
                Else
                    routvbles(i) = ifacetype + "_" + routvbles(i)
                End If
            Next
        End If

        ' Both trunk-mode helpers run for every command, before the vlan1 remapping.
        update_confvariable_trunkopmode(strCmdTyped)
        update_confvariable_trunkadmode(strCmdTyped)
        ' With ifacetype "vlan1", "line" becomes "vlan1_line" above and is redirected here to the
        ' FastEthernet1_line row. The same holds for prot and shutdown.
        For i = 0 To ts
            If routvbles(i) = "vlan1_line" Then
                routvbles(i) = "FastEthernet1_line"
            ElseIf routvbles(i) = "vlan1_prot" Then
                routvbles(i) = "FastEthernet1_prot"
            ElseIf routvbles(i) = "vlan1_shutdown" Then
                routvbles(i) = "FastEthernet1_shutdown"
            End If
        Next
        ' check_iprepeat returning True means the address is taken, so nothing is written.
        ' rout_ipadd runs only for dev_used_ind 3, while ip_swpc_populate runs for every accepted
        ' address.
        If UBound(cmds) = 1 Then
            If (cmds(0) = "ip") And (cmds(1) = "address") Then
                rout_ip_addr = qu(2)
                rout_ip_subnet = qu(3)
                good = check_iprepeat(rout_ip_addr, deviceused, ifacetype)
                If good Then
                    response = "This address is already assigned.Please choose another Address"
                    Exit Sub
                End If
                If dev_used_ind = 3 Then
                    rout_ipadd(rout_ip_addr, rout_ip_subnet, deviceused, ifacetype)
                End If
                ip_swpc_populate(rout_ip_addr, rout_ip_subnet)
            End If
        End If

        If StrComp(strCmdTyped, "disconnect", vbTextCompare) = 0 Then
            ' The second word of the query is passed to the disconnect handler.
            update_confvariablefordisconnectcommand(strCmdTyped, ts, routvbles, qu(1))
        End If
        ' These three helpers are called for every command, ahead of the dispatch below.
        update_confvariableforipv6unicasting(strCmdTyped, routvbles)
        update_confvariablefor_ipcefcommand(strCmdTyped, routvbles)
        update_confvariablefor_noipaddressforloopbackinterface(strCmdTyped, ts)

        ' Exactly one branch runs, comparing the whole trimmed command case-insensitively. The
        ' switchport-mode branches also require an interface to be selected.
        If StrComp(strCmdTyped, "shutdown", vbTextCompare) = 0 Then
            update_confvariablefor_shutdown(strCmdTyped, ts, routvbles)
        ElseIf StrComp(strCmdTyped, "no shutdown", vbTextCompare) = 0 Then
            update_confvariablefor_noshutdown(strCmdTyped, ts, routvbles)
        ElseIf StrComp(strCmdTyped, "login", vbTextCompare) = 0 Or _
            StrComp(strCmdTyped, "ip routing", vbTextCompare) = 0 Or _
            StrComp(strCmdTyped, "ipx routing", vbTextCompare) = 0 Or _
            StrComp(strCmdTyped, "cdp run", vbTextCompare) = 0 Or _
            StrComp(strCmdTyped, "cdp advertise-v2", vbTextCompare) = 0 Or _
            StrComp(strCmdTyped, "vtp pruning", vbTextCompare) = 0 Or _
            StrComp(strCmdTyped, "snmp-server enable traps vtp", vbTextCompare) = 0 Or _
            StrComp(strCmdTyped, "switchport port-security", vbTextCompare) = 0 Or _
            StrComp(strCmdTyped, "interface loopback", vbTextCompare) = 0 Then
            update_confvariable_loginandothercommand(strCmdTyped, ts, routvbles)
            ' "interface loopback" gets the generic update first and then the loopback-specific
            ' one.
            If StrComp(strCmdTyped, "interface loopback", vbTextCompare) = 0 Then
                update_confvariablefor_loopbackinterface()
            End If
        ElseIf StrComp(strCmdTyped, "no switchport port-security", vbTextCompare) = 0 Then
            update_confvariablefor_noswitchportsecurity(routvbles)
        ElseIf StrComp(strCmdTyped, "no ip routing", vbTextCompare) = 0 Or _
            StrComp(strCmdTyped, "no ip domain-lookup", vbTextCompare) = 0 Or _
            StrComp(strCmdTyped, "no ipx routing", vbTextCompare) = 0 Or _
            StrComp(strCmdTyped, "no cdp run", vbTextCompare) = 0 Or _
            StrComp(strCmdTyped, "no cdp run", vbTextCompare) = 0 And ifacetype = "loopback0" Then
            update_confvariable_noiproutingandothercommand(ts, routvbles)
        ElseIf StrComp(strCmdTyped, "no ip route", vbTextCompare) = 0 Or _
            StrComp(strCmdTyped, "no banner motd", vbTextCompare) = 0 Or _
            StrComp(strCmdTyped, "no ip address", vbTextCompare) = 0 Then

            update_confvariable_noiprouteandnobanner(ts, routvbles, strCmdTyped)
        ElseIf StrComp(strCmdTyped, "switchport mode trunk", vbTextCompare) = 0 And ifacetype <> "nill" Then
            updateconfvariable_switchporttrunk(routvbles, ts)
        ElseIf StrComp(strCmdTyped, "no switchport mode", vbTextCompare) = 0 And ifacetype <> "nill" Then
            updateconfvariable_noswitchportmode(routvbles, ts)
        ElseIf StrComp(strCmdTyped, "switchport mode access", vbTextCompare) = 0 And ifacetype <> "nill" Then
            updateconfvariable_switchportmodeaccess(routvbles, ts)


        ElseIf StrComp(strCmdTyped, "hostname", vbTextCompare) = 0 Then
            ' True means some cell of the hostname row already equals the new name, so the command
            ' is refused.
            good = update_hostname_configurevariable(qu(1))
            If good Then
                response = "this host name is already assigned"
                Exit Sub
            End If
            ' An accepted host name is then stored like any other value.
            update_otherconfiguredevicetable(routvbles, ts, strCmdTyped)
        Else
            ' Every command not matched above goes through the generic name-to-value writer.
            update_otherconfiguredevicetable(routvbles, ts, strCmdTyped)
        End If

        ' Both trailing updates run for every command that was not rejected earlier.
        updateconfvariablefor_switchportaccvlannum()
        fetch_devicenamefor_assignedhostname(strCmdTyped)
    End Sub

    ''' <summary>
    ''' Runs only for "hostname". It copies the stored host name from this device's column into
    ''' device. If no column matches deviceused, device keeps its old value.
    ''' </summary>
    Private Sub fetch_devicenamefor_assignedhostname(ByVal strCmdTyped As String)
        Dim ds As New DataTable
        Dim da As OleDbDataAdapter
        Dim dr As DataRow
        Dim dc As DataColumn
        If StrComp(strCmdTyped, "hostname", vbTextCompare) = 0 Then

            da = New OleDbDataAdapter("SELECT * from " + rvblestble + " where Config_Variable = 'hostname' ", con)
            da.Fill(ds)

            For Each dr In ds.Rows
                For Each dc In ds.Columns
                    If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                        device = dr(dc)
                        ' The jump leaves both loops at the first matching column.
                        GoTo 1
                    Else
                        Continue For
                    End If
                Next
            Next
        End If
1:

        ds.Rows.Clear()
    End Sub

    ''' <summary>
    ''' For each interface in ifacetype_range(ts2..ts3), writes routvalues(0) into that interface's
    ''' "_vlan" row under this device's column. For example, range entries "p1" and "p2" with value
    ''' "10" set p1_vlan and p2_vlan to "10". Blank range entries are skipped, and nothing happens
    ''' when routvalues(0) is empty.
    ''' </summary>
    Private Sub updateconfvariablefor_switchportaccvlannum()
        Dim m As OleDbCommand
        Dim field_name, str2 As String

        Dim ds As New DataTable
        Dim da As OleDbDataAdapter
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim k As Integer

        For k = ts2 To ts3
            If Not (ifacetype_range(k) = "") And Not (routvalues(0) = "") Then
                str2 = ifacetype_range(k) + "_vlan"
                da = New OleDbDataAdapter("SELECT * from " + rvblestble + " where Config_Variable = ? ", con)
                da.SelectCommand.Parameters.AddWithValue("?", str2)
                da.Fill(ds)
                For Each dr In ds.Rows
                    For Each dc In ds.Columns
                        If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                            field_name = dc.ColumnName
                            ' The column name is concatenated into the SQL because identifiers
                            ' cannot be parameters; it comes from the table's own column list.
                            ' Every row with that Config_Variable is updated.
                            m = New OleDbCommand("UPDATE  " + rvblestble + " SET " + field_name + " = ? where Config_Variable = ? ", con)
                            m.Parameters.AddWithValue("?", routvalues(0))
                            m.Parameters.AddWithValue("?", str2)
                            m.ExecuteNonQuery()
                            GoTo 1
                        Else
                            Continue For
                        End If
                    Next
                Next
1:
            End If
        Next
        ds.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Pairs names with values: i walks routvbles and j walks routvalues, and j advances only after
    ''' a write. A name with no row or no device column therefore hands its value to the next name.
    ''' Example: names {a, b}, values {x}, and a has no row: b receives x.
    ''' </summary>
    Private Sub update_otherconfiguredevicetable(ByVal routvbles As String(), ByVal routlen As Integer, ByVal strcmdtyped As String)
        Dim m As OleDbCommand
        Dim field_name As String
        Dim ds As New DataTable
        Dim da As OleDbDataAdapter
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim i, j As Integer
        Dim mr As OleDbDataReader
        For i = 0 To routlen
            ' An empty value at j skips the name without advancing j, so every later name is
            ' skipped too.
            If Not (routvalues(j) = "") Then
                ' "switchport access vlan" first checks that the VLAN exists for this device
                ' before any value is written.
                If StrComp(strcmdtyped, "switchport access vlan", vbTextCompare) = 0 Then
                    Dim devnum As Integer = 0
                    ' The device number comes from dev_no in rdevtble, falling back to the first
                    ' column of the device table. devnum stays 0 when neither table has the
                    ' device.
                    m = New OleDbCommand("SELECT [" + rdevtble + "].[dev_no]  FROM " + rdevtble + " where [" + rdevtble + "].[dev_name] = ? ", con)
                    m.Parameters.AddWithValue("?", If(deviceused, ""))
                    mr = m.ExecuteReader
                    If mr.HasRows = True Then
                        mr.Read()
                        devnum = mr(0)
                    Else
                        mr.Close()
                        m = New OleDbCommand("select * from device where Device_Name = ?", con)
                        m.Parameters.AddWithValue("?", If(deviceused, ""))
                        mr = m.ExecuteReader
                        If mr.HasRows = True Then
                            mr.Read()
                            devnum = mr(0)
                        End If
                    End If
                    mr.Close()
                    m = New OleDbCommand("select * from vlan_info where vlan_num = ? and ref_dev = ?", con)
                    ' Val turns the text into a number, giving 0 for non-numeric input.
                    m.Parameters.AddWithValue("?", Val(routvalues(j)))
                    m.Parameters.AddWithValue("?", devnum)
                    mr = m.ExecuteReader
                    ' When no vlan_info row matches, response is set and the method returns. Names
                    ' written at earlier values of i stay written.
                    If mr.HasRows = False Then
                        mr.Read()

                        response = "This Vlan number doesn't exist,so you cant assign this no. to a port"
                        mr.Close()
                        Exit Sub
                    End If
                    mr.Close()
                ElseIf StrComp(strcmdtyped, "ip default-gateway", vbTextCompare) = 0 Then
                    ' This replaces the caller's array element too, since the array itself is
                    ' shared even when passed ByVal.
                    routvbles(i) = "default_gateway"
                End If

                da = New OleDbDataAdapter("SELECT * from " + rvblestble + " where Config_Variable = ? ", con)
                da.SelectCommand.Parameters.AddWithValue("?", routvbles(i))
                da.Fill(ds)
                For Each dr In ds.Rows
                    For Each dc In ds.Columns
                        If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                            field_name = dc.ColumnName
                            m = New OleDbCommand("UPDATE " + rvblestble + " SET " + field_name + " = ? where Config_Variable = ? ", con)
                            m.Parameters.AddWithValue("?", routvalues(j))
                            m.Parameters.AddWithValue("?", routvbles(i))
                            m.ExecuteNonQuery()
                            j = j + 1
                            GoTo 1
                        Else
                            Continue For
                        End If
                    Next
                Next
1:
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True when strmes equals any non-null cell of the hostname row, in any column. That
    ''' includes the device's own current name and the Config_Variable cell itself. So re-entering
    ''' the same name, or the word "hostname", is reported as taken.
    ''' </summary>
    Private Function update_hostname_configurevariable(ByVal strmes As String) As Boolean

        Dim ds As New DataTable
        Dim da As OleDbDataAdapter
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim ussed As Boolean

        update_hostname_configurevariable = False
        da = New OleDbDataAdapter("SELECT * from " + rvblestble + " where Config_Variable = 'hostname' ", con)
        da.Fill(ds)
        For Each dr In ds.Rows
            For Each dc In ds.Columns
                ' AndAlso keeps null cells from reaching the comparison.
                ussed = Not IsDBNull(dr(dc)) AndAlso dr(dc) = strmes
                If ussed Then
                    update_hostname_configurevariable = True
                    GoTo 1
                End If
            Next
        Next
1:

    End Function

    ''' <summary>
    ''' Sets each named row to 'access' in this device's column, working from the last name to the
    ''' first.
    ''' </summary>
    Private Sub updateconfvariable_switchportmodeaccess(ByVal routvbles As String(), ByVal routlen As Integer)
        Dim m As New OleDbCommand
        Dim field_name As String
        Dim ds As New DataTable
        Dim da As OleDbDataAdapter
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim i As Integer
        For i = routlen To 0 Step -1
            da = New OleDbDataAdapter("SELECT * from " + rvblestble + " where Config_Variable = ? ", con)
            da.SelectCommand.Parameters.AddWithValue("?", routvbles(i))
            da.Fill(ds)
            For Each dr In ds.Rows
                For Each dc In ds.Columns
                    If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                        field_name = dc.ColumnName
                        m = New OleDbCommand("UPDATE  " + rvblestble + " SET " + field_name + " = 'access' where Config_Variable = ? ", con)
                        m.Parameters.AddWithValue("?", routvbles(i))
                        m.ExecuteNonQuery()
                        GoTo 1
                    Else
                        Continue For
                    End If
                Next
            Next
1:
        Next

    End Sub

    Private Sub updateconfvariable_noswitchportmode(ByVal routvbles As String(), ByVal routlen As Integer)
        Dim m As OleDbCommand
        Dim field_name As String
        Dim ds As New DataTable
        Dim da As OleDbDataAdapter
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim i As Integer
        For i = routlen To 0 Step -1
            da = New OleDbDataAdapter("SELECT * from " + rvblestble + " where Config_Variable = ? ", con)
            da.SelectCommand.Parameters.AddWithValue("?", routvbles(i))
            da.Fill(ds)
            For Each dr In ds.Rows
                For Each dc In ds.Columns
                    If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                        field_name = dc.ColumnName
                        ' Only the trunk_opmode row becomes 'down' and the trunk_admode row
                        ' becomes 'dynamic desirable'. The match is exact against the ifacetype
                        ' prefix, so names must already be prefixed by ConfigureDevice. Other
                        ' names are left untouched.
                        If routvbles(i) = ifacetype + "_trunk_opmode" Then
                            m = New OleDbCommand("UPDATE  " + rvblestble + " SET " + field_name + " = 'down' where Config_Variable = ? ", con)
                            m.Parameters.AddWithValue("?", routvbles(i))
                            m.ExecuteNonQuery()
                        ElseIf routvbles(i) = ifacetype + "_trunk_admode" Then
                            m = New OleDbCommand("UPDATE  " + rvblestble + " SET " + field_name + " = 'dynamic desirable' where Config_Variable = ? ", con)
                            m.Parameters.AddWithValue("?", routvbles(i))

                            m.ExecuteNonQuery()
                        End If
                        GoTo 1
                    Else
                        Continue For
                    End If
                Next
            Next
1:
        Next
    End Sub

    ''' <summary>
    ''' Sets each named row to 'trunk' in this device's column. The label sits inside the row loop,
    ''' so a write ends only that row's column scan. Rows from earlier fills remain in ds, so the
    ''' same UPDATE runs once for each accumulated row.
    ''' </summary>
    Private Sub updateconfvariable_switchporttrunk(ByVal routvbles As String(), ByVal routlen As Integer)

        Dim m As OleDbCommand
        Dim field_name As String
        Dim ds As New DataTable
        Dim da As OleDbDataAdapter
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim i As Integer
        For i = routlen To 0 Step -1
            da = New OleDbDataAdapter("SELECT * from " + rvblestble + " where Config_Variable = ? ", con)
            da.SelectCommand.Parameters.AddWithValue("?", routvbles(i))
            da.Fill(ds)
            For Each dr In ds.Rows
                For Each dc In ds.Columns
                    If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                        field_name = dc.ColumnName
                        m = New OleDbCommand("UPDATE  " + rvblestble + " SET " + field_name + " = 'trunk' where Config_Variable = ? ", con)
                        m.Parameters.AddWithValue("?", routvbles(i))
                        m.ExecuteNonQuery()
                        GoTo 1
                    Else
                        Continue For
                    End If
                Next
1:
            Next
        Next
    End Sub


End Module
