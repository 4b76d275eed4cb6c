' Builds text reports shaped like router show-command output for the device named in deviceused.
' Each report comes from queries on the connection con and ends up in buffer1. The readers are
' closed before buffer1 is set. In a few places a nested lookup opens a second reader while the
' outer reader is still being read. disp_routeripospfdatabase finds the router id and then, for
' each distinct area, appends the strings returned by fetch_ospfinterfacedet and fetch_lsatypedet.
' Columns line up by padding each value with Space(width - Len(value)).
Partial Module Modcon
    ''' <summary>
    ''' Builds a NAT translation table for the device. It writes one line per joined row of the two
    ''' NAT tables, then possibly one extra line built from the first access_list row and the first
    ''' nat_pool row. Both of those rows are found through the device number looked up in rdevtble.
    ''' </summary>
    Private Sub disp_routernattransdet()
        Dim cmd As OleDb.OleDbCommand
        Dim id, tempval, ll As String
        Dim row As OleDb.OleDbDataReader
        Dim intrefid As Integer
        Dim ss(3) As String
        Dim i As Integer
        Dim buffer2 As String = ""
        intrefid = 0
        id = ""
        ll = ""
        tempval = "SELECT [" & tbl_nat_inout & "].[inside_global],[" & _
              tbl_nat_inout & "].[inside_local],[" & _
              tbl_nat_inout & "].[outside_local],[" & _
              tbl_nat_inout & "].[outside_global] FROM " & tbl_nat_dev & " INNER JOIN " & tbl_nat_inout & " ON [" & tbl_nat_dev & "].[dev_no]=[" & _
              tbl_nat_inout & "].[ref]" & " where [" & tbl_nat_dev & "].[dev_name] = ? "
        cmd = New OleDb.OleDbCommand(tempval, con)
        ' If(deviceused, "") swaps Nothing for an empty string, so the parameter always has a
        ' string value.
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        row = cmd.ExecuteReader()
        buffer2 = "Pro    Inside global     Inside local      Outside local     Outside global"
        While row.Read
            ' Indices 0 to 3 follow the SELECT order: inside_global, inside_local, outside_local
            ' and outside_global. A stored value of "UA" is printed as "---".
            For i = 0 To 3
                If row(i) = "UA" Then
                    ss(i) = "---"
                Else
                    ss(i) = row(i)
                End If
            Next i
            buffer2 = buffer2 & vbCrLf & "---" & "    " & ss(0) & Space(18 - Len(ss(0))) & ss(1) & Space(18 - Len(ss(1))) & ss(2) & Space(18 - Len(ss(2))) & ss(3)
        End While
        row.Close()
        ' This looks up the device number used to filter access_list and nat_pool. If the device
        ' has no row here, intrefid stays 0.
        tempval = "SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & _
                  " where [" & rdevtble & "].[dev_name] = ? "
        cmd = New OleDb.OleDbCommand(tempval, con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        row = cmd.ExecuteReader()
        If row.HasRows() Then
            row.Read()
            intrefid = row(0)
        End If
        row.Close()
        ' Only the first matching access_list row is read, and its column 1 goes into id. If no
        ' row matches, id stays empty.
        cmd = New OleDb.OleDbCommand("select * from access_list where ref_devce = " & intrefid, con)
        row = cmd.ExecuteReader()
        If row.HasRows() Then
            row.Read()
            id = row(1)
        End If
        row.Close()
        ' The extra line is written only when nat_pool has a row for the device. Column 1 of that
        ' row fills the first address column and id fills the second. The last two columns are
        ' fixed "---" text.
        cmd = New OleDb.OleDbCommand("select * from nat_pool where dev_ref=" & intrefid, con)
        row = cmd.ExecuteReader()
        If row.HasRows() Then
            row.Read()
            ll = row(1)
            buffer2 = buffer2 & vbCrLf & "---" & "    " & ll & Space(18 - Len(ll)) & id & Space(18 - Len(id)) & "---" & Space(15) & "---"
        End If
        row.Close()
        ' The table ends with a line break, unlike the interface and neighbour reports.
        buffer1 = buffer2 & vbCrLf
    End Sub
    ''' <summary>
    ''' Writes one four-line block per interface of the device, taken from int_device joined to
    ''' int_det. The status text comes from columns 7 and 8 of that join. The address and area come
    ''' from the matching OSPF interface row. Process ID, network type and cost are fixed text,
    ''' whatever the data holds.
    ''' </summary>
    Private Sub disp_routerospfinterface()
        Dim cmd As OleDb.OleDbCommand
        Dim ipads, intpads, rtid As String
        Dim row, row2 As OleDb.OleDbDataReader
        Dim areanum As Integer
        Dim buffer2 As String = ""
        ipads = ""
        intpads = ""
        'A sample output for a router
        'Serial0/0/1 is up, line protocol is up
        'Internet Address 10.1.1.1/30, Area 0
        'Process ID 1, Router Id 10.241.6.40, Network type POINT_TO_POINT, Cost 1562 
        cmd = New OleDb.OleDbCommand("SELECT [" & osdevtble & "].[device_id] FROM " & osdevtble & " where [" & osdevtble & "].[dev_name] = ?", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        ' Convert.ToString turns a missing row (Nothing) or DBNull into an empty string, so rtid
        ' is never Nothing.
        rtid = Convert.ToString(cmd.ExecuteScalar())
        cmd = New OleDb.OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ?", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        row = cmd.ExecuteReader()
        While row.Read
            ' This inner command runs while the outer reader row is still open. It matches the
            ' OSPF interface row by the interface name in row(3).
            cmd = New OleDb.OleDbCommand("SELECT * FROM " & osdevtble & " INNER JOIN " & osiptbl & _
                    " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ?" & _
                    " and [" & osiptbl & "].[int_name] = ? ", con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd.Parameters.AddWithValue("?", row(3).ToString())
            row2 = cmd.ExecuteReader()
            If row2.HasRows() Then
                row2.Read()
                ' Indices 2, 10 and 22 count columns of SELECT * across both joined tables. Adding
                ' or reordering columns in either table shifts them. When no row matches, ipads,
                ' intpads and areanum are empty and 0.
                ipads = row2(2)
                intpads = row2(10)
                areanum = row2(22)
            Else
                ipads = "" : intpads = "" : areanum = 0
            End If
            row2.Close()
            ' Each block ends with vbCrLf, so consecutive blocks run on without a blank line
            ' between them. The printed address is intpads (column 10).
            buffer2 = buffer2 & row(3) & " is " & row(7) & " , line protocol is " & row(8) & vbCrLf & "Internet address is " & _
                    intpads & vbCrLf & "Area is " & areanum & vbCrLf & "Process ID is 1, Router Id is " & rtid & " , Network type is POINT_TO_POINT, Cost:1562" & vbCrLf
        End While
        row.Close()
        buffer1 = buffer2
    End Sub
    ''' <summary>
    ''' Lists OSPF neighbours. It reads the next hop of each OSPF interface ('o') whose int_status
    ''' equals the unquoted word yes. It then looks up the neighbour's own row for the interface
    ''' that points back.
    ''' </summary>
    Private Sub disp_routeripospfneighbors()
        Dim cmd As OleDb.OleDbCommand
        Dim row, row2 As OleDb.OleDbDataReader
        Dim tempid1, temp3, tempupiname, tempdownip, buffer2 As String
        tempid1 = ""
        temp3 = ""
        buffer2 = "Neighbor ID       pri    State    Dead Time    Address           Interface"
        ' Columns 0, 1 and 2 are the next-hop device name, the next-hop interface name and the
        ' next-hop address.
        tempupiname = "SELECT next_hop_devname,next_hop_intname,next_hopip FROM " & osdevtble & " INNER JOIN " & osiptbl & _
                    " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ?" & _
                    " and [" & osiptbl & "].[nw_protocol] = 'o'" & " and [" & osiptbl & "].[int_status] = " & "yes" & " "
        cmd = New OleDb.OleDbCommand(tempupiname, con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        row = cmd.ExecuteReader()
        While row.Read
            ' tempid1 and temp3 change only for rows with a usable next-hop address, and only
            ' those rows run the lookup below.
            If row(2) <> "UA" And row(2) <> "" Then
                tempid1 = row(0)
                temp3 = row(1)
            ' This looks up the neighbour device's row for the next-hop interface, under the same
            ' OSPF and status filters. That row supplies the neighbour's device_id as Neighbor ID,
            ' its ip as Address and its next_hop_intname as Interface.
            tempdownip = "SELECT [" & osdevtble & "].[device_id],[" & osiptbl & "].[ip],[" & osiptbl & "].[next_hop_intname] FROM " & osdevtble & _
                    " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ?" & _
                    " and [" & osiptbl & "].[int_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o'" & " and [" & osiptbl & "].[int_status] = " & "yes" & " "
            cmd = New OleDb.OleDbCommand(tempdownip, con)
            cmd.Parameters.AddWithValue("?", tempid1)
            cmd.Parameters.AddWithValue("?", temp3)
            row2 = cmd.ExecuteReader()
            If row2.HasRows() Then
                row2.Read()
                If row2(1) <> "UA" And row2(1) <> "" Then
                    ' Priority, state and dead time are fixed text. Each entry both starts and
                    ' ends with vbCrLf, so entries after the first are separated by a blank line.
                    buffer2 = buffer2 & vbCrLf & row2(0) & Space(18 - Len(row2(0))) & "1      " & "FULL     " & "00:00:36     " & row2(1) & Space(18 - Len(row2(1))) & row2(2) & vbCrLf
                End If
            End If
            row2.Close()
            End If
        End While
        row.Close()
        buffer1 = buffer2
    End Sub
    ''' <summary>
    ''' Builds an OSPF database listing. The router id is the device_id from the first OSPF
    ''' interface row of the device. Then, for each distinct area on those interfaces, the router
    ''' link states are appended, followed by the net link states.
    ''' </summary>
    Private Sub disp_routeripospfdatabase()
        Dim cmd As OleDb.OleDbCommand
        Dim tempqry, buffer2, rtid As String
        Dim row As OleDb.OleDbDataReader
        Dim areanum As Integer
        buffer2 = ""
        tempqry = "SELECT  [" & osdevtble & "].[device_id] FROM " & osdevtble & " INNER JOIN " & osiptbl & _
                  " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & _
                  osiptbl & "].[nw_protocol] = 'o' "
        cmd = New OleDb.OleDbCommand(tempqry, con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        row = cmd.ExecuteReader()
        rtid = "0.0.0.0"
        If row.HasRows() Then
            row.Read()
            rtid = row(0)
        End If
        row.Close()
        If rtid <> "0.0.0.0" Then
            buffer2 = "        OSPF Router with ID (" & rtid & ") (process ID 1)"
            ' DISTINCT ensures that an area shared by several interfaces produces its two sections
            ' only once.
            tempqry = "SELECT DISTINCT [" & osiptbl & "].[int_area_num] FROM " & osdevtble & " INNER JOIN " & osiptbl & _
                      " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & _
                      osiptbl & "].[nw_protocol] = 'o' "
            cmd = New OleDb.OleDbCommand(tempqry, con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            row = cmd.ExecuteReader()
            While row.Read
                ' int_area_num is converted to Integer because the helper functions splice it
                ' unquoted into their SQL.
                areanum = CType(row(0), Integer)
                buffer2 = buffer2 & vbCrLf & fetch_ospfinterfacedet(areanum, rtid)
                buffer2 = buffer2 & vbCrLf & fetch_lsatypedet(areanum, rtid)
            End While
            row.Close()
        End If
        buffer1 = buffer2 & vbCrLf
    End Sub
    ''' <summary>
    ''' Builds the "Net Link States" section for one area. It covers only active OSPF interfaces of
    ''' the device whose int_name is LIKE 'Ethernet%'. It returns an empty string when there are
    ''' none.
    ''' </summary>
    Private Function fetch_lsatypedet(ByVal area_num As Integer, ByVal device_id As String) As String
        Dim intrstr As String
        Dim tempval, w1, upintname, nbr_id As String
        Dim m As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim row0, row1, row2 As OleDb.OleDbDataReader
        Dim specintname As String = "Ethernet" & "%"
        intrstr = ""
        tempval = "SELECT [" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname] FROM " & osdevtble & " INNER JOIN " & osiptbl & _
                         " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[int_area_num] = " & area_num & " and [" & osiptbl & _
                         "].[int_status] = " & "yes" & " and [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o'" & " and [" & _
                         osiptbl & "].[int_name] like '" & specintname & "' "
        cmd = New OleDb.OleDbCommand(tempval, con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        row0 = cmd.ExecuteReader()
        ' The header and the device's own line appear only if at least one matching interface
        ' exists. The link count of 5 on that own line is fixed.
        If row0.HasRows() Then
            intrstr = intrstr & vbCrLf & " " & vbCrLf & "                         Net Link States (Area " & area_num & ")" & vbCrLf & " "
            intrstr = intrstr & vbCrLf & "Link ID               ADV Router            Age   Seq#          Checksum    Link Count"
            intrstr = intrstr & vbCrLf & device_id & Space(22 - Len(device_id)) & device_id & Space(22 - Len(device_id)) & "128   0x80000007    0XCEFF         5"
        End If
        While row0.Read
            w1 = row0(0)
            upintname = row0(1)
            ' Only next hops whose interface name contains "Ethernet" add a neighbour line.
            If InStr(upintname, "Ethernet") <> 0 Then
                ' This finds the neighbour's device_id on its interface that faces this device, in
                ' the same area.
                tempval = "SELECT [" & osdevtble & "].[device_id] FROM " & osdevtble & " INNER JOIN " & osiptbl & _
                          " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name]= ? and [" & osiptbl & _
                          "].[int_name] = ? and [" & osiptbl & _
                          "].[int_area_num] = " & area_num & " and [" & osiptbl & _
                          "].[int_status] = " & "yes" & " and [" & osiptbl & "].[nw_protocol] = 'o'" & " and [" & _
                          osiptbl & "].[int_name] like '" & specintname & "' "
                cmd = New OleDb.OleDbCommand(tempval, con)
                cmd.Parameters.AddWithValue("?", w1)
                cmd.Parameters.AddWithValue("?", upintname)
                row1 = cmd.ExecuteReader()
                If row1.HasRows() Then
                    row1.Read()
                    nbr_id = row1(0)
                    ' row1 is closed here so that the counting query can run. The Else branch
                    ' closes it when there is no match.
                    row1.Close()
                    tempval = "SELECT [" & osiptbl & "].[int_name] FROM " & osdevtble & " INNER JOIN " & osiptbl & _
                            " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name]= ? and [" & osiptbl & _
                            "].[int_area_num] = " & area_num & " and [" & osiptbl & "].[int_status] = " & "yes" & " and [" & osiptbl & "].[nw_protocol] = 'o' "
                    ' This counts the neighbour's active OSPF interfaces in this area. Serial
                    ' interfaces add 2 and all others add 1. For example, Serial0/0/0, Serial0/0/1
                    ' and FastEthernet0/0 give m = 2 + 2 + 1 = 5.
                    cmd = New OleDb.OleDbCommand(tempval, con)
                    cmd.Parameters.AddWithValue("?", w1)
                    row2 = cmd.ExecuteReader()
                    ' m is reset for each neighbour, so every link count covers only that
                    ' neighbour's interfaces.
                    m = 0
                    While row2.Read
                        If InStr(row2(0), "Serial") <> 0 Then
                            m = m + 2
                        Else
                            m = m + 1
                        End If
                    End While
                    row2.Close()
                    ' Link ID and ADV Router both show the neighbour's id, padded to 22
                    ' characters. Age, sequence and checksum are fixed text.
                    intrstr = intrstr & vbCrLf & nbr_id & Space(22 - Len(nbr_id)) & nbr_id & Space(22 - Len(nbr_id)) & "128   0x80000007    0XCEFF         " & m
                Else
                    row1.Close()
                End If
            End If
        End While
        row0.Close()
        Return (intrstr)
    End Function
    ''' <summary>
    ''' Builds the "Router Link States" section for one area. It covers every active OSPF interface
    ''' of the device in that area. Neighbour lines are added only for next-hop interfaces whose
    ''' name lacks "Ethernet"; Ethernet next hops are covered by fetch_lsatypedet.
    ''' </summary>
    Private Function fetch_ospfinterfacedet(ByVal area_num As Integer, ByVal device_id As String) As String
        Dim cmd As OleDb.OleDbCommand
        Dim row0, row1 As OleDb.OleDbDataReader
        Dim k As Integer
        Dim lststr As String = ""
        Dim nbr_id As String
        Dim w1 As String = ""
        Dim upintname As String = ""
        Dim tempval As String
        nbr_id = ""
        k = 0
        tempval = "SELECT [" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname] FROM " & osdevtble & " INNER JOIN " & osiptbl & _
                        " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[int_area_num] = " & area_num & " and [" & osiptbl & _
                        "].[int_status] = " & "yes" & " and [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o'" & " "
        cmd = New OleDb.OleDbCommand(tempval, con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        row0 = cmd.ExecuteReader()
        ' If the area has no matching interface, the function returns an empty string and writes
        ' no header.
        If row0.HasRows() Then
            lststr = lststr & vbCrLf & " " & vbCrLf & "                         Router Link States (Area " & area_num & ")" & vbCrLf & " "
            lststr = lststr & vbCrLf & "Link ID               ADV Router            Age   Seq#          Checksum    Link Count"
            lststr = lststr & vbCrLf & device_id & Space(22 - Len(device_id)) & device_id & Space(22 - Len(device_id)) & "128   0x80000007    0XCEFF         5"
            While row0.Read
                w1 = row0(0)
                upintname = row0(1)
                ' This is the opposite test to fetch_lsatypedet. A next hop such as "Serial0/0/1"
                ' is handled here, while any name containing "Ethernet" is skipped.
                If InStr(upintname, "Ethernet") = 0 Then
                    tempval = "SELECT [" & osdevtble & "].[device_id] FROM " & osdevtble & " INNER JOIN " & osiptbl & _
                              " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name]= ? and [" & osiptbl & _
                              "].[int_name] = ? and [" & osiptbl & _
                              "].[int_area_num] = " & area_num & " and [" & osiptbl & "].[int_status] = " & "yes" & " and [" & osiptbl & "].[nw_protocol] = 'o'" & " "
                    cmd = New OleDb.OleDbCommand(tempval, con)
                    cmd.Parameters.AddWithValue("?", w1)
                    cmd.Parameters.AddWithValue("?", upintname)
                    row1 = cmd.ExecuteReader()
                    If row1.HasRows() Then
                        row1.Read()
                        nbr_id = row1(0)
                        ' The first row1 reader is closed before row1 is reused for the counting
                        ' query.
                        row1.Close()
                        tempval = "SELECT [" & osiptbl & "].[int_name] FROM " & osdevtble & " INNER JOIN " & osiptbl & _
                                  " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name]= ? and [" & osiptbl & _
                                          "].[int_area_num] = " & area_num & " and [" & osiptbl & "].[int_status] = " & "yes" & " and [" & osiptbl & "].[nw_protocol] = 'o'" & " "
                        cmd = New OleDb.OleDbCommand(tempval, con)
                        cmd.Parameters.AddWithValue("?", w1)
                        row1 = cmd.ExecuteReader()
                        ' k restarts at 0 for each neighbour. The count uses the same Serial = 2,
                        ' other = 1 rule as fetch_lsatypedet.
                        k = 0
                        While row1.Read
                            If InStr(row1(0), "Serial") <> 0 Then
                                k = k + 2
                            Else
                                k = k + 1
                            End If
                        End While
                        row1.Close()
                        lststr = lststr & vbCrLf & nbr_id & Space(22 - Len(nbr_id)) & nbr_id & Space(22 - Len(nbr_id)) & "128   0x80000007    0XCEFF         " & k
                    Else
                        row1.Close()
                    End If
                End If
            End While
        End If
        ' row0 is closed whether or not it had rows, since the While loop sits inside the HasRows
        ' branch.
        row0.Close()
        Return (lststr)
    End Function
End Module
