' Database helpers on the shared OleDb connection con for Ethernet IP pairs, device lookups and
' subinterface rows of the frame map table. Lookups read the device and interface tables, or a
' variables table with one column per device, and return 0 or an empty string when nothing
' matches. Update routines find frame map rows by a frame interface index and the module-level
' subint_num, and that index comes from fetch_indexfrom_frameiptable. Module state (subint_num,
' interface_type, deviceused, routvalues, scmds) must be set before these routines run, and con
' must be open for the readers.
Imports System.Data
Imports System.Data.OleDb

Partial Module Modcon
    ''' <summary>
    ''' Adds a (master_ip, sub_ip) pair to eth_iplist only if the pair is not already stored,
    ''' neither address is a "UA"/"NA" marker, and both addresses fall in the same network under
    ''' their own masks.
    ''' </summary>
    Private Sub insert_etheriplist_table(ByVal master_ip As String, ByVal sub_ip As String, ByVal master_mask As String, ByVal sub_mask As String)
        Dim cmnd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim master_ipsplit() As String
        Dim subip_split() As String
        Dim mask_split() As String
        Dim submask_split() As String
        Dim master_netaddr As String
        Dim sub_netaddr As String
        Dim ipiddupl_er As Boolean
        Dim okipdupl_er As Boolean
        Dim i As Integer
        Dim j As Integer
        sub_netaddr = ""
        ' Full scan for an exact pair match; column 0 is read as the master address and column 1
        ' as the sub address.
        cmnd = New OleDbCommand("SELECT * FROM  eth_iplist  ", con)
        reader = cmnd.ExecuteReader()
        ipiddupl_er = False
        While reader.Read
            Dim elmaipstr As String
            Dim elsubipstr As String
            elmaipstr = reader(0)
            elsubipstr = reader(1)
            If master_ip = elmaipstr And sub_ip = elsubipstr Then
                ipiddupl_er = True
                Exit While
            End If
        End While
        reader.Close()
        okipdupl_er = False
        ' Marker values skip all the work, so no row is inserted for an unassigned or absent
        ' master.
        If Not (master_ip = "UA") And Not (master_mask = "UA") And Not (master_ip = "NA") And Not (master_mask = "NA") Then
            master_ipsplit = Split(master_ip, ".")
            mask_split = Split(master_mask, ".")
            master_netaddr = CLng(master_ipsplit(0)) And CLng(mask_split(0))
            For i = 1 To 3
                master_netaddr = master_netaddr & "." & (CLng(master_ipsplit(i)) And CLng(mask_split(i)))
            Next
            ' If the sub address or mask is "UA" or "Unassigned", sub_netaddr stays empty, so the
            ' network comparison below fails and nothing is inserted.
            If Not (sub_ip = "UA") And Not (sub_ip = "Unassigned") And Not (sub_mask = "UA") And Not (sub_mask = "Unassigned") Then
                subip_split = Split(sub_ip, ".")
                submask_split = Split(sub_mask, ".")
                sub_netaddr = CLng(subip_split(0)) And CLng(submask_split(0))
                For j = 1 To 3
                    sub_netaddr = sub_netaddr & "." & (CLng(subip_split(j)) And CLng(submask_split(j)))
                Next
            End If
            okipdupl_er = False
            If StrComp(master_netaddr, sub_netaddr, CompareMethod.Text) = 0 Then
                okipdupl_er = True
            End If
            If Not ipiddupl_er And Not (master_ip = "UA") And Not (master_ip = "NA") And Not (sub_ip = "UA") And Not (sub_ip = "NA") And okipdupl_er Then
                cmnd = New OleDbCommand("INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)", con)
                cmnd.Parameters.AddWithValue("?", If(master_ip, ""))
                cmnd.Parameters.AddWithValue("?", If(sub_ip, ""))
                cmnd.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the dev_index of the first device row with this name, or 0 when there is none. A
    ''' caller cannot tell that 0 from a real index of 0.
    ''' </summary>
    Private Function find_devind_fornexthopdev(ByVal next_dev_name As String) As Integer
        Dim cmnd As OleDbCommand
        Dim dev_index As Integer = 0
        cmnd = New OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", con)
        cmnd.Parameters.AddWithValue("?", If(next_dev_name, ""))
        Dim reader As OleDbDataReader = cmnd.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            dev_index = reader(0)
        End If
        reader.Close()
        Return dev_index
    End Function
    ''' <summary>
    ''' Each device is a column of the variables table. This returns that device's cell in the
    ''' FastEthernet1_ip_address row, or an empty string if the row or the column is missing.
    ''' </summary>
    Private Function fetch_ipaddressfor_devind2(ByVal dev_name As String) As String
        Dim adapter As OleDbDataAdapter
        Dim dt As New DataTable
        Dim ip_address As String = ""
        adapter = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        adapter.Fill(dt)
        Dim row As DataRow
        Dim column As DataColumn
        For Each row In dt.Rows
            For Each column In dt.Columns
                If column.ColumnName = dev_name Then
                    ip_address = row(column)
                    Exit For
                End If
            Next
            ' Only the first matching row is examined.
            Exit For
        Next
        Return ip_address
    End Function
    ''' <summary>
    ''' Same lookup as fetch_ipaddressfor_devind2, but on the FastEthernet1_dec_mask row. Both OR
    ''' terms name the same variable.
    ''' </summary>
    Private Function fetch_subnetmaskfor_devind2(ByVal dev_name As String) As String
        Dim adapter As OleDbDataAdapter
        Dim dt As New DataTable
        Dim subnet_mask As String = ""
        adapter = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_dec_mask' or Config_Variable = 'FastEthernet1_dec_mask' ", con)
        adapter.Fill(dt)
        Dim row As DataRow
        Dim column As DataColumn
        For Each row In dt.Rows
            For Each column In dt.Columns
                If column.ColumnName = dev_name Then
                    subnet_mask = row(column)
                    Exit For
                End If
            Next
            Exit For
        Next
        Return subnet_mask
    End Function
    ''' <summary>
    ''' True if ip_address is already in use anywhere else. That covers another device or interface
    ''' in the interface IP table, another device's FastEthernet1 address in the variables table, or
    ''' any subinterface IP in the frame map table.
    ''' </summary>
    Public Function check_iprepeat(ByVal ip_address As String, ByVal dev As String, ByVal int_type As String) As Boolean
        Dim cmnd As OleDbCommand
        Dim adapter As OleDbDataAdapter
        Dim cellvalue As String
        Dim reader As OleDbDataReader
        Dim dt As New DataTable
        Dim ipfound_invbles As Boolean
        Dim ipcount As Integer
        Dim ipfound_inframe As Boolean
        Dim row As DataRow
        Dim column As DataColumn
        ' Joins devices to their interface IPs on dev_no = ref and keeps only rows with this IP.
        cmnd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where ip = ? ", con)
        cmnd.Parameters.AddWithValue("?", If(ip_address, ""))
        reader = cmnd.ExecuteReader()
        ipcount = 0
        While reader.Read
            ' A row counts as a clash unless it is this very device and interface. The interface
            ' name is compared without case, so re-entering the same address on the same interface
            ' is not a repeat.
            If reader(0) <> dev Or Not (StrComp(reader(2), int_type, CompareMethod.Text) = 0) Then
                ipcount = ipcount + 1
            End If
        End While
        reader.Close()
        adapter = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        adapter.Fill(dt)
        ipfound_invbles = False
        For Each row In dt.Rows
            For Each column In dt.Columns
                cellvalue = row(column)
                ' Skips the column of the current device (deviceused), not the dev argument. Only
                ' the first row is scanned because of the outer Exit For below.
                If cellvalue = ip_address And Not (StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    ipfound_invbles = True
                    Exit For
                End If
            Next
            Exit For
        Next
        ' Every subinterface IP in the frame map table is checked, whatever device or interface it
        ' belongs to.
        cmnd = New OleDbCommand("SELECT subint_ip from " & frmaptble & " ", con)
        reader = cmnd.ExecuteReader()
        ipfound_inframe = False
        While reader.Read
            If reader(0) = ip_address Then
                ipfound_inframe = True
                Exit While
            End If
        End While
        reader.Close()
        If ipcount >= 1 Or ipfound_invbles Or ipfound_inframe Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes values to the frame map row for this interface index and subinterface. Field names
    ''' come from routvbles(j), while values come from the module-level routvalues(k).
    ''' </summary>
    Private Sub update_frame_map_table(ByVal frame_ip_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim cmnd As OleDbCommand
        Dim rowfieldname As String
        Dim k As Integer
        Dim ind As Integer
        Dim j As Integer
        ind = 0
        k = 0
        ' Runs from 0 to routlen inclusive, so routvbles needs routlen + 1 entries. k moves
        ' forward only after a write, so a field and its value stay paired only while the values
        ' are non-empty.
        For j = ind To routlen
            If routvalues(k) <> "" Then
                rowfieldname = routvbles(j)
                ' The field name is joined into the SQL text, so it must be a valid column name.
                ' The index is an Integer and is joined in directly.
                cmnd = New OleDbCommand("UPDATE " & frmaptble & " SET " & rowfieldname & "  = ? where ref = " & frame_ip_index & " and subint_num = ?", con)
                cmnd.Parameters.AddWithValue("?", routvalues(k))
                cmnd.Parameters.AddWithValue("?", If(subint_num, ""))
                cmnd.ExecuteNonQuery()
                k = k + 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' index is never assigned, so it is 0. The code writes "dot1q" into routvbles(0) and
    ''' routvalues(0) into routvbles(1) for the current subinterface row.
    ''' </summary>
    Private Sub update_tablefor_encapis_dotlq(ByVal frame_ip_index As Integer, ByVal dev_index As Integer, ByVal routvbles() As String)
        Dim rowfieldname As String
        Dim index As Integer
        Dim cmnd As OleDbCommand
        rowfieldname = routvbles(index)
        cmnd = New OleDbCommand("UPDATE " & frmaptble & " SET " & rowfieldname & "  = '" & "dot1q" & "' where ref = " & frame_ip_index & " and subint_num = ?", con)
        cmnd.Parameters.AddWithValue("?", If(subint_num, ""))
        cmnd.ExecuteNonQuery()
        rowfieldname = routvbles(index + 1)
        cmnd = New OleDbCommand("UPDATE " & frmaptble & " SET " & rowfieldname & "  = ? where ref = " & frame_ip_index & " and subint_num = ?", con)
        cmnd.Parameters.AddWithValue("?", If(routvalues(index), ""))
        cmnd.Parameters.AddWithValue("?", If(subint_num, ""))
        cmnd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Sets the encapsulation field to "framerelay". It then sets the next field to scmds(2), or to
    ''' "cisco" when scmds(2) is empty.
    ''' </summary>
    Private Sub update_tablefor_encapis_framerelay(ByVal frame_ip_index As Integer, ByVal dev_index As Integer, ByVal routvbles() As String)
        Dim rowfieldname As String
        Dim index As Integer
        Dim cmnd As OleDbCommand
        rowfieldname = routvbles(index)
        cmnd = New OleDbCommand("UPDATE " & frmaptble & " SET " & rowfieldname & "  =  '" & "framerelay" & "' where ref = " & frame_ip_index & " and subint_num = ?", con)
        cmnd.Parameters.AddWithValue("?", If(subint_num, ""))
        cmnd.ExecuteNonQuery()
        If scmds(2) = "" Then
            rowfieldname = routvbles(index + 1)
            cmnd = New OleDbCommand("UPDATE " & frmaptble & " SET " & rowfieldname & "  = '" & "cisco" & "' where ref = " & frame_ip_index & " and subint_num = ?", con)
            cmnd.Parameters.AddWithValue("?", If(subint_num, ""))
            cmnd.ExecuteNonQuery()
        ElseIf scmds(2) <> "" Then
            rowfieldname = routvbles(index + 1)
            cmnd = New OleDbCommand("UPDATE " & frmaptble & " SET " & rowfieldname & "  = ? where ref = " & frame_ip_index & " and subint_num = ?", con)
            cmnd.Parameters.AddWithValue("?", scmds(2))
            cmnd.Parameters.AddWithValue("?", If(subint_num, ""))
            cmnd.ExecuteNonQuery()
        End If
        cmnd.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the subinterface name as interface_type &amp; "." &amp; subint_num, for example
    ''' "Serial0" and "1" give "Serial0.1". It sets the frame map shutdown field to yes. It also
    ''' sets int_status to yes for that name and device in all three interface IP tables.
    ''' </summary>
    Private Sub update_tablefor_noshutdowncommand_insubif(ByVal frame_ip_index As Integer, ByVal dev_index As Integer)
        Dim subint_type2 As String
        Dim cmnd As OleDbCommand
        subint_type2 = interface_type & "." & subint_num
        cmnd = New OleDbCommand("UPDATE " & frmaptble & " SET " & " shutdown " & " = yes where ref = " & frame_ip_index & " and subint_num = ?", con)
        cmnd.Parameters.AddWithValue("?", If(subint_num, ""))
        cmnd.ExecuteNonQuery()
        ' Each IP table row is found by interface name and dev_index. The frame map row above is
        ' found by frame_ip_index and subint_num.
        cmnd = New OleDbCommand("UPDATE " & riptbl & " SET int_status = yes " & " where int_name = ? and ref = " & dev_index, con)
        cmnd.Parameters.AddWithValue("?", subint_type2)
        cmnd.ExecuteNonQuery()
        cmnd = New OleDbCommand("UPDATE " & osiptbl & " SET int_status = yes " & " where int_name = ? and ref = " & dev_index, con)
        cmnd.Parameters.AddWithValue("?", subint_type2)
        cmnd.ExecuteNonQuery()
        cmnd = New OleDbCommand("UPDATE " & eiiptbl & " SET int_status = yes " & " where int_name = ? and ref = " & dev_index, con)
        cmnd.Parameters.AddWithValue("?", subint_type2)
        cmnd.ExecuteNonQuery()
        cmnd.Dispose()
    End Sub
    ''' <summary>
    ''' Mirror of update_tablefor_noshutdowncommand_insubif with the same row matching. It writes no
    ''' instead of yes to the frame map shutdown field and to int_status in the three IP tables.
    ''' </summary>
    Private Sub update_tablefor_shutdowncommand_insubif(ByVal frame_ip_index As Integer, ByVal dev_index As Integer)
        Dim subint_type2 As String
        Dim cmnd As OleDbCommand
        subint_type2 = interface_type & "." & subint_num
        cmnd = New OleDbCommand("UPDATE " & frmaptble & " SET " & " shutdown " & " = no where ref = " & frame_ip_index & " and subint_num = ?", con)
        cmnd.Parameters.AddWithValue("?", If(subint_num, ""))
        cmnd.ExecuteNonQuery()
        cmnd = New OleDbCommand("UPDATE " & riptbl & " SET int_status = no " & " where int_name = ? and ref = " & dev_index, con)
        cmnd.Parameters.AddWithValue("?", subint_type2)
        cmnd.ExecuteNonQuery()
        cmnd = New OleDbCommand("UPDATE " & osiptbl & " SET int_status = no " & " where int_name = ? and ref = " & dev_index, con)
        cmnd.Parameters.AddWithValue("?", subint_type2)
        cmnd.ExecuteNonQuery()
        cmnd = New OleDbCommand("UPDATE " & eiiptbl & " SET int_status = no " & " where int_name = ? and ref = " & dev_index, con)
        cmnd.Parameters.AddWithValue("?", subint_type2)
        cmnd.ExecuteNonQuery()
        cmnd.Dispose()
    End Sub
    ''' <summary>
    ''' Finds the int_index of the interface named interface_type on device deviceused in the frame
    ''' device and interface tables. It returns 0 when there is no match.
    ''' </summary>
    Private Function fetch_indexfrom_frameiptable() As Integer
        Dim cmnd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim frame_ip_index As Integer
        cmnd = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", con)
        cmnd.Parameters.AddWithValue("?", If(deviceused, ""))
        cmnd.Parameters.AddWithValue("?", If(interface_type, ""))
        reader = cmnd.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            ' int_index is column 1 of the select list. Only the first matching row is used.
            frame_ip_index = reader(1)
        End If
        reader.Close()
        Return frame_ip_index
    End Function
    ''' <summary>
    ''' Reads int_index from int_device for deviceused and returns it as a device index, or 0 when
    ''' no row matches.
    ''' </summary>
    Private Function find_devind_from_intdevicetable() As Integer
        Dim cmnd As OleDbCommand = New OleDbCommand("SELECT int_index from int_device where dev_name = ?  ", con)
        cmnd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim dev_index As Integer
        Dim reader As OleDbDataReader = cmnd.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            dev_index = reader(0)
        End If
        reader.Close()
        Return dev_index
    End Function
End Module
