' Records the effect of typed configuration commands in a settings table, rvblestble, whose rows
' are keyed by Config_Variable and whose columns hold one value per device. Most methods find the
' column whose name matches the module-level deviceused, compared case-insensitively. They then
' write a fixed value such as 'unassigned', 'disable', 'enable', 'up' or 'down' into that column
' for each variable name passed in routvbles. Side tables are changed as well: eth_iplist and
' staticroutedet when an address or routes are removed, port_security when port security is reset,
' and the interface tables when a loopback is created. All methods share the open connection con
' and the module's current-device state, which must be set before any of them is called.
Imports System.Data.OleDb
Partial Module Modcon
    ' it is used in configuring loopback interface
    ''' <summary>
    ''' Walks routvbles from index routlen down to 0, so the array needs at least routlen + 1
    ''' entries; null entries are looked up as "".
    ''' </summary>
    Private Sub update_confvariable_noiprouteandnobanner(ByVal routlen As Integer, ByVal routvbles() As String, ByVal strcmdtyped As String)
        Dim strcmd As OleDbCommand
        Dim deviceinuse, dev As String
        Dim dbapptr As OleDbDataAdapter
        Dim dbt As New DataTable

        ' dev starts empty, so if the FastEthernet1_ip_address row or the device column is
        ' missing, the eth_iplist delete matches sub_ip = "".
        dev = ""
        ' Example: routlen = 1 with routvbles = {"a", "b"} updates the row for "b" first, then the
        ' row for "a".
        For i = routlen To 0 Step -1
            ' The command text is checked inside the loop, so for "no ip address" the address
            ' lookup and the eth_iplist delete run on each of the routlen + 1 passes.
            If StrComp(strcmdtyped, "no ip address", CompareMethod.Text) = 0 Then

                ' Only the first returned row is read, because of the outer Exit For below; dev
                ' takes the device's stored address from the column matching deviceused.
                dbapptr = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
                dbapptr.Fill(dbt)
                For Each Row As DataRow In dbt.Rows
                    For Each column As DataColumn In dbt.Columns
                        If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then

                            dev = Row(column)
                            Exit For
                        End If
                    Next
                    Exit For
                Next
                ' The eth_iplist entry for that address is removed only when dev_used_ind is not
                ' 1.
                If dev_used_ind <> 1 Then
                    strcmd = New OleDbCommand("DELETE * from eth_iplist where sub_ip = ?", Modcon.con)
                    strcmd.Parameters.AddWithValue("@sub_ip", dev)
                    strcmd.ExecuteNonQuery()
                End If
            End If
            ' dbt is created once per call and Fill appends to it, so rows from earlier passes
            ' stay in it and the UPDATE below runs once for each row held, always with the current
            ' routvbles(i).
            dbapptr = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
            dbapptr.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
            dbapptr.Fill(dbt)
            For Each Row As DataRow In dbt.Rows
                For Each column As DataColumn In dbt.Columns

                    ' The SET clause uses the column's own name rather than deviceused, so the SQL
                    ' keeps the table's spelling even when the case differs; if no column matches,
                    ' nothing is written.
                    If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        deviceinuse = column.ColumnName
                        strcmd = New OleDbCommand("UPDATE  " & rvblestble & " SET " & deviceinuse & " = 'unassigned' where Config_Variable = ? ", Modcon.con)
                        strcmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                        strcmd.ExecuteNonQuery()
                        ' Exit For ends only the column loop; the row loop continues.
                        Exit For
                    End If
                Next
            Next
        Next

        ' "no ip route" and "no ip address" clear the device's static routes; "no banner motd"
        ' leaves them.
        If StrComp(strcmdtyped, "no banner motd", CompareMethod.Text) <> 0 Then
            static_route_remove(deviceused)
        End If


    End Sub
    ''' <summary>
    ''' Finds the device's dev_no in rdevtble and deletes every staticroutedet row whose refdev
    ''' equals it; the name in the lookup comes from deviceused, with null sent as "".
    ''' </summary>
    Sub static_route_remove(ByVal dev_use As String)
        Dim strcmd As OleDbCommand
        Dim rem_code As Integer
        Dim sel As OleDbDataReader
        strcmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        strcmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        sel = strcmd.ExecuteReader
        If sel.HasRows Then
            sel.Read()
            rem_code = sel(0)
        End If
        sel.Close()
        ' If the device has no row in rdevtble, rem_code keeps its default of 0 and the delete
        ' targets refdev = 0.
        strcmd = New OleDbCommand("delete from staticroutedet where refdev = " & rem_code, con)
        strcmd.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Walks routvbles from index routlen down to 0, the same way the other per-variable updates
    ''' do, and writes 'disable' into the device's column for each named row; null names are looked
    ''' up as "".
    ''' </summary>
    Private Sub update_confvariable_noiproutingandothercommand(ByVal routlen As Integer, ByVal routvbles() As String)
        Dim deviceinuse, dev As String
        Dim dbapptr As OleDbDataAdapter
        Dim strcmd As OleDbCommand
        Dim dbt As New DataTable


        For j = routlen To 0 Step -1
            dbapptr = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
            dbapptr.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(j), ""))
            dbapptr.Fill(dbt)
            For Each Row As DataRow In dbt.Rows
                For Each column As DataColumn In dbt.Columns

                    If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        deviceinuse = column.ColumnName
                        strcmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & deviceinuse & " = 'disable' where Config_Variable = ? ", con)
                        strcmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(j), ""))
                        strcmd.ExecuteNonQuery()
                        Exit For
                    End If
                Next
            Next
        Next

    End Sub
    ''' <summary>
    ''' Loads every row of rvblestble and calls setdef_port_security with the name of the column
    ''' matching deviceused. The call is made once per row in the table, each time with the same
    ''' arguments, so repeats write the same values again. An empty table or a missing device column
    ''' means nothing is reset.
    ''' </summary>
    Private Sub update_confvariablefor_noswitchportsecurity(ByVal routvbles() As String)
        Dim dev As String
        Dim dbapptr As OleDbDataAdapter
        Dim dbt As New DataTable

        dbapptr = New OleDbDataAdapter("SELECT * from " & rvblestble & "  ", con)
        dbapptr.Fill(dbt)
        For Each Row As DataRow In dbt.Rows
            For Each column As DataColumn In dbt.Columns
                If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    dev = column.ColumnName
                    'retrieve all default port securit parameters which have been changed 
                    ' to the default setting
                    setdef_port_security(routvbles, dev)
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Resets each named port security variable in column column1 to its default, then clears the
    ''' port_security rows for int_port.
    ''' </summary>
    Private Sub setdef_port_security(ByVal routvbles() As String, ByVal column1 As String)
        Dim deviceinuse, str1 As String
        Dim splitstr() As String
        Dim strcmd As OleDbCommand
        For i = 0 To UBound(routvbles) ' code added to update both the port security parameters and the port security tables

            ' The part before the first underscore is dropped and the rest is joined without
            ' separators: "fa0_sec_max" gives "secmax" and "fa0_sec_violat_mode" gives
            ' "secviolatmode"; each name needs at least one underscore, or splitstr(1) is out of
            ' range.
            splitstr = Split(routvbles(i), "_")
            str1 = splitstr(1)
            For x = 2 To UBound(splitstr)
                str1 = str1 & splitstr(x)

            Next
            ' Names whose remainder matches none of the three forms are left unchanged.
            If str1 = "security" Then
                strcmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & column1 & " = 'disable' where Config_Variable = ? ", con)
                strcmd.Parameters.AddWithValue("@Config_Variable", routvbles(i))
                strcmd.ExecuteNonQuery()

            ElseIf str1 = "secmax" Then
                ' The maximum is written as the number 1 rather than as a quoted string.
                strcmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & column1 & " = 1 where Config_Variable = ? ", con)
                strcmd.Parameters.AddWithValue("@Config_Variable", routvbles(i))
                strcmd.ExecuteNonQuery()
            ElseIf str1 = "secviolatmode" Then
                strcmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & column1 & " = 'shutdown' where Config_Variable = ? ", con)
                strcmd.Parameters.AddWithValue("@Config_Variable", routvbles(i))
                strcmd.ExecuteNonQuery()

            End If
        Next
        ' Runs once per call, after the loop, with a null int_port sent as "".
        strcmd = New OleDbCommand("DELETE * from port_security where port = ?    ", con)
        strcmd.Parameters.AddWithValue("@port", If(int_port, ""))

        strcmd.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Adds a loopback interface for deviceused only when the device has none yet. Its interface
    ''' index is read from int_device; then, if no int_det row joined to the device has a name
    ''' starting with "loopback", a row named "loopback" &amp; loopback_int_num is inserted into
    ''' int_det, into the three tables named by riptbl, osiptbl and eiiptbl, and into IPV_Info, each
    ''' with ref set to that index.
    ''' </summary>
    Private Sub update_confvariablefor_loopbackinterface()
        Dim strcmd As OleDbCommand
        Dim rev As OleDbDataReader
        Dim devno As Integer
        Dim int_index, devloop As String
        Dim str() As String
        strcmd = New OleDbCommand("SELECT int_index from int_device where dev_name = ?  ", con)
        strcmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rev = strcmd.ExecuteReader
        If rev.HasRows Then
            rev.Read()
            ' devno stays 0 when the device has no int_device row.
            devno = rev(0)
        End If
        rev.Close()
        int_index = "loopback%"
        strcmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name like '" & int_index & "' ", con)
        strcmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rev = strcmd.ExecuteReader
        ' Any existing loopback, whatever its number, stops the inserts, so only the first
        ' loopback on a device gets rows.
        If Not rev.HasRows Then
            rev.Read()
            ' Example: loopback_int_num = 0 gives the interface name "loopback0".
            devloop = "loopback" & loopback_int_num
            ' Values are concatenated into the SQL text rather than passed as parameters; the new
            ' interface starts with shutdown, line and prot all set to 'up'.
            str = {"INSERT INTO int_det (int_name,shutdown,line,prot,ref) VALUES ('", devloop, "','up','up','up', '", devno, "')"}
            strcmd = New OleDbCommand(String.Concat(str), con)

            strcmd.ExecuteNonQuery()
            ' Each of the three address tables gets the interface with int_status set to true.
            str = {"INSERT INTO ", riptbl, " (int_name,int_status,ref) VALUES ('", devloop, "',true, '", devno, "')"}
            strcmd = New OleDbCommand(String.Concat(str), con)
            strcmd.ExecuteNonQuery()
            str = {"INSERT INTO ", osiptbl, " (int_name,int_status,ref) VALUES ('", devloop, "',true, '", devno, "')"}
            strcmd = New OleDbCommand(String.Concat(str), con)
            strcmd.ExecuteNonQuery()
            str = {"INSERT INTO ", eiiptbl, " (int_name,int_status,ref) VALUES ('", devloop, "',true, '", devno, "')"}
            strcmd = New OleDbCommand(String.Concat(str), con)
            strcmd.ExecuteNonQuery()
            str = {"insert into IPV_Info(int_name,ref) values ('", devloop, "',", devno, ")"}
            strcmd = New OleDbCommand(String.Concat(str), con)
            strcmd.ExecuteNonQuery()

        End If
        ' Closes the reader from the join query, which stays open while the inserts run.
        rev.Close()


    End Sub
    ''' <summary>
    ''' Writes 'enable' into the device's column for the rows named by routvbles(routlen) down to
    ''' routvbles(0); null names are looked up as "".
    ''' </summary>
    Private Sub update_confvariable_loginandothercommand(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String)
        Dim strcmd As OleDbCommand
        Dim deviceinuse As String
        Dim dbapptr As OleDbDataAdapter
        Dim dbt As New DataTable

        For j = routlen To 0 Step -1
            dbapptr = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
            dbapptr.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(j), ""))
            dbapptr.Fill(dbt)
            For Each Row As DataRow In dbt.Rows
                For Each column As DataColumn In dbt.Columns
                    If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        deviceinuse = column.ColumnName
                        strcmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & deviceinuse & " = 'enable' where Config_Variable = ? ", con)
                        strcmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(j), ""))
                        strcmd.ExecuteNonQuery()
                        Exit For
                    End If
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Same walk over routvbles as the other per-variable updates, writing 'up' into the device's
    ''' column.
    ''' </summary>
    Private Sub update_confvariablefor_noshutdown(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String)
        Dim strcmd As OleDbCommand
        Dim deviceinuse As String
        Dim dbapptr As OleDbDataAdapter
        Dim dbt As New DataTable

        For j = routlen To 0 Step -1

            dbapptr = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
            dbapptr.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(j), ""))
            dbapptr.Fill(dbt)
            For Each Row As DataRow In dbt.Rows
                For Each column As DataColumn In dbt.Columns

                    If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        deviceinuse = column.ColumnName
                        strcmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & deviceinuse & " = 'up' where Config_Variable = ? ", con)
                        strcmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(j), ""))
                        strcmd.ExecuteNonQuery()
                        Exit For
                    End If
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Same walk over routvbles as the other per-variable updates, writing 'down' into the device's
    ''' column.
    ''' </summary>
    Private Sub update_confvariablefor_shutdown(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String)
        Dim strcmd As OleDbCommand
        Dim deviceinuse As String
        Dim dbapptr As OleDbDataAdapter
        Dim dbt As New DataTable

        For j = routlen To 0 Step -1

            dbapptr = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
            dbapptr.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(j), ""))
            dbapptr.Fill(dbt)
            For Each Row As DataRow In dbt.Rows
                For Each column As DataColumn In dbt.Columns

                    If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        deviceinuse = column.ColumnName
                        strcmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & deviceinuse & " = 'down' where Config_Variable = ? ", con)
                        strcmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(j), ""))
                        strcmd.ExecuteNonQuery()

                        Exit For
                    End If
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Acts only for "no ip address" typed while ifacetype is "loopback", then sets the
    ''' loopback_int row to 'disable' in the device's column. The same UPDATE runs once per pass,
    ''' routlen + 1 times, and not at all when routlen is below 0.
    ''' </summary>
    Private Sub update_confvariablefor_noipaddressforloopbackinterface(ByVal strCmdTyped As String, ByVal routlen As Integer)
        Dim strcmd As OleDbCommand
        Dim deviceinuse As String
        Dim dbapptr As OleDbDataAdapter
        Dim dbt As New DataTable
        ' And evaluates both sides; both conditions must hold.
        If StrComp(strCmdTyped, "no ip address", CompareMethod.Text) = 0 And ifacetype = "loopback" Then

            For j = routlen To 0 Step -1

                dbapptr = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'loopback_int' ", con)
                dbapptr.Fill(dbt)
                For Each Row As DataRow In dbt.Rows
                    For Each column As DataColumn In dbt.Columns

                        If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            deviceinuse = column.ColumnName

                            strcmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & deviceinuse & " = 'disable' where Config_Variable = 'loopback_int' ", con)
                            strcmd.ExecuteNonQuery()
                            Exit For
                        End If
                    Next
                Next
            Next

        End If
    End Sub
    ''' <summary>
    ''' For "ipv6 unicast-routing" (case-insensitive), marks unicast_routing as enabled for the
    ''' device and then blanks every entry of the module-level routvalues array.
    ''' </summary>
    Private Sub update_confvariableforipv6unicasting(ByVal strCmdTyped As String, ByVal routvbles() As String)
        If StrComp(strCmdTyped, "ipv6 unicast-routing", CompareMethod.Text) = 0 Then

            updateipv6_routing()
            For i = 0 To UBound(routvalues)
                routvalues(i) = ""
            Next
        End If


    End Sub
    ''' <summary>
    ''' For "ip cef" (case-insensitive), marks ip_cef as enabled for the device and then blanks
    ''' every entry of the module-level routvalues array.
    ''' </summary>
    Private Sub update_confvariablefor_ipcefcommand(ByVal strCmdTyped As String, ByVal routvbles() As String)
        If StrComp(strCmdTyped, "ip cef", CompareMethod.Text) = 0 Then

            update_ipcef()
            For i = 0 To UBound(routvalues)
                routvalues(i) = ""
            Next
        End If


    End Sub
    ''' <summary>
    ''' Reads all of rvblestble only to find the device column. The loop stops after the first row,
    ''' so a single UPDATE sets ip_cef to 'enable' in that column, while an empty table or a missing
    ''' column leaves ip_cef unchanged.
    ''' </summary>
    Private Sub update_ipcef()
        Dim strcmd As OleDbCommand
        Dim deviceinuse As String
        Dim dbapptr As OleDbDataAdapter
        Dim dbt As New DataTable
        deviceinuse = ""
        dbapptr = New OleDbDataAdapter("SELECT * from " & rvblestble & " ", Modcon.con)
        dbapptr.Fill(dbt)
        For Each Row As DataRow In dbt.Rows
            For Each column As DataColumn In dbt.Columns

                If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    deviceinuse = column.ColumnName
                    strcmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & deviceinuse & " = 'enable' where Config_Variable = 'ip_cef' ", con)
                    strcmd.ExecuteNonQuery()
                    Exit For
                End If
            Next
            Exit For
        Next

    End Sub
    ''' <summary>
    ''' Works like update_ipcef, but sets the unicast_routing row to 'enable' in the device's
    ''' column, also reading only the first row of rvblestble.
    ''' </summary>
    Private Sub updateipv6_routing()
        Dim strcmd As OleDbCommand
        Dim deviceinuse As String
        Dim dbapptr As OleDbDataAdapter
        Dim dbt As New DataTable
        deviceinuse = ""
        dbapptr = New OleDbDataAdapter("SELECT * from " & rvblestble & " ", con)
        dbapptr.Fill(dbt)
        For Each Row As DataRow In dbt.Rows
            For Each column As DataColumn In dbt.Columns

                If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    deviceinuse = column.ColumnName
                    strcmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & deviceinuse & " = 'enable' where Config_Variable = 'unicast_routing' ", con)
                    strcmd.ExecuteNonQuery()
                    Exit For
                End If
            Next
            Exit For
        Next

    End Sub
End Module
