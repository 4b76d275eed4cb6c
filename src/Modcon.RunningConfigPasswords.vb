' Builds router and switch configuration text and an interface status table for the device named
' in deviceused, using queries on the shared connection con. Table names come from the
' module-level strings and are pasted into the SQL, while the device name is always passed as a
' parameter. The device-variable tables keep one row per Config_Variable and one column per
' device, so each lookup picks the column whose name matches deviceused. Functions return their
' text, and the two Subs leave theirs in buffer1 for the caller to read.
Imports System.Data.OleDb
Partial Module Modcon
    ''' <summary>
    ''' Table names that are concatenated into SQL text. They must hold valid table names before any
    ''' routine runs, because they are not passed as parameters.
    ''' </summary>
    Public rvblestble As String
    Public rdevtble As String
    Public osdevtble As String
    Public osiptbl As String
    ''' <summary>
    ''' Device name that is used both as a query parameter and as the column name searched for in
    ''' the variable tables. A Nothing value is sent to queries as an empty string.
    ''' </summary>
    Public deviceused As String
    ''' <summary>
    ''' Shared interface name that functoret_ipintdet and disp_routerip_interfacedet overwrite on
    ''' each row. After either routine runs, it holds the last interface read.
    ''' </summary>
    Public interface_type As String
    ''' <summary>
    ''' Output of the two Subs, which replace its whole contents and end it with a CRLF.
    ''' </summary>
    Public buffer1 As String
    Private int_area_num As Integer
    ''' <summary>
    ''' Returns an OSPF block, or an empty string if the device has no OSPF interfaces. It contains
    ''' a "router OSPF 1" header plus one "network" line per OSPF address whose address and mask
    ''' both have four octets.
    ''' </summary>
    Private Function functoret_ospfprotdet() As String
        Dim cmd As OleDbCommand
        Dim dtd As OleDbDataReader
        Dim rst As OleDbDataReader
        Dim strp() As String
        Dim strp1() As String
        Dim ospfipstr As String
        Dim ospfwildstr As String
        Dim ospfipar(3) As String
        Dim ospfwildar(3) As String
        Dim i As Integer
        Dim j As Integer

        functoret_ospfprotdet = ""
        ' First query is only a presence check for rows with nw_protocol 'o'. Only HasRows decides
        ' whether the block is built.
        cmd = New OleDbCommand("select nw_protocol from " & osiptbl & " inner join " & osdevtble & " ON [" & osdevtble & "].[dev_no]= [" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name]= ? and [" & osiptbl & "].[nw_protocol]='o'", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dtd = cmd.ExecuteReader

        If dtd.HasRows = True Then
            dtd.Read()
            functoret_ospfprotdet = "router OSPF 1" & vbCrLf
            ' Second query fetches the address, mask and area for every OSPF row. Columns are read
            ' by position: 0 is ip, 1 is mask and 2 is area.
            cmd = New OleDbCommand("SELECT [" & osiptbl & "].[ip],[" & osiptbl & "].[mask],[" & osiptbl & "].[int_area_num] from " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o' ", con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            rst = cmd.ExecuteReader

            Do While rst.Read
                ospfipstr = rst(0)
                ospfwildstr = rst(1)
                strp = Split(ospfipstr, ".")
                strp1 = Split(ospfwildstr, ".")
                If UBound(strp) = 3 And UBound(strp1) = 3 Then
                    For i = 0 To UBound(strp)
                        ospfipar(i) = strp(i) And strp1(i)
                    Next
                End If
                If UBound(strp1) = 3 Then
                    For j = 0 To UBound(strp1)
                        ospfwildar(j) = 255 - strp1(j)
                    Next
                End If
                ospfipstr = ospfipar(0) & "." & ospfipar(1) & "." & ospfipar(2) & "." & ospfipar(3)
                ospfwildstr = ospfwildar(0) & "." & ospfwildar(1) & "." & ospfwildar(2) & "." & ospfwildar(3)

                ' Rows where the address or mask does not split into exactly four parts add no
                ' line.
                If UBound(strp) = 3 And UBound(strp1) = 3 Then
                    functoret_ospfprotdet = functoret_ospfprotdet & "network " & ospfipstr & " " & ospfwildstr & " area " & rst(2) & vbCrLf
                End If

            Loop
            rst.Close()
        End If
        dtd.Close()
    End Function
    ''' <summary>
    ''' Returns the console line password held in the device's column of the 'lineconsole_pass' row.
    ''' Returns an empty string when there is no such row or no column named like deviceused.
    ''' </summary>
    Private Function fetchlineconsolpass() As String
        Dim qwe01 As OleDbDataAdapter
        Dim tb As DataTable
        Dim rowcnt As Integer
        Dim reccnt1 As String
        Dim clm As String

        fetchlineconsolpass = ""
        tb = New DataTable
        rowcnt = 0
        clm = ""
        qwe01 = New OleDbDataAdapter("SELECT * from routervariables_def  where Config_Variable = 'lineconsole_pass' ", con)
        qwe01.Fill(tb)
        For Each qwdr1 As DataRow In tb.Rows
            For Each qwtb1 As DataColumn In tb.Columns
                clm = qwtb1.ColumnName
                ' Column names are compared case-insensitively, so "R1" matches a column named
                ' "r1".
                If StrComp(clm, deviceused, CompareMethod.Text) = 0 Then
                    reccnt1 = qwdr1(qwtb1)
                    fetchlineconsolpass = reccnt1
                    Exit For
                End If
            Next
            ' Only the first returned row is examined. The inner Exit For leaves only the column
            ' loop, and this one stops the row loop.
            Exit For
        Next
    End Function
    ''' <summary>
    ''' Same column lookup as fetchlineconsolpass, applied to the 'lineaux_pass' row.
    ''' </summary>
    Private Function fetchauxpass() As String
        Dim qwe01 As OleDbDataAdapter
        Dim tb As DataTable
        Dim rowcnt As Integer
        Dim reccnt1 As String
        Dim clm As String

        fetchauxpass = ""
        tb = New DataTable
        rowcnt = 0
        clm = ""
        qwe01 = New OleDbDataAdapter("SELECT * from routervariables_def  where Config_Variable = 'lineaux_pass' ", con)
        qwe01.Fill(tb)
        For Each qwdr1 As DataRow In tb.Rows
            For Each qwtb1 As DataColumn In tb.Columns
                clm = qwtb1.ColumnName
                If StrComp(clm, deviceused, CompareMethod.Text) = 0 Then
                    reccnt1 = qwdr1(qwtb1)
                    fetchauxpass = reccnt1
                    Exit For
                End If
            Next
            Exit For
        Next
    End Function
    ''' <summary>
    ''' Same column lookup as fetchlineconsolpass, applied to the 'linevty_pass' row.
    ''' </summary>
    Private Function fetchvtypass() As String
        Dim qwe01 As OleDbDataAdapter
        Dim tb As DataTable
        Dim rowcnt As Integer
        Dim reccnt1 As String
        Dim clm As String

        fetchvtypass = ""
        tb = New DataTable
        rowcnt = 0
        clm = ""
        qwe01 = New OleDbDataAdapter("SELECT * from routervariables_def  where Config_Variable = 'linevty_pass' ", con)
        qwe01.Fill(tb)
        For Each qwdr1 As DataRow In tb.Rows
            For Each qwtb1 As DataColumn In tb.Columns
                clm = qwtb1.ColumnName
                If StrComp(clm, deviceused, CompareMethod.Text) = 0 Then
                    reccnt1 = qwdr1(qwtb1)
                    fetchvtypass = reccnt1
                    Exit For
                End If
            Next
            Exit For
        Next
    End Function
    ''' <summary>
    ''' Returns six text lines per interface of the device. They are the interface name, IPv4
    ''' address, mask, IPv6 address, IPv6 mask and description.
    ''' </summary>
    Private Function functoret_ipintdet() As String
        Dim rs As OleDbDataReader
        Dim rd As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim int_ip_add As String
        Dim int_netmask As String
        Dim int_desc As String
        Dim ipint_add As String
        Dim ipint_mask As String
        Dim dev_index As Integer

        functoret_ipintdet = ""
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        rs = cmd.ExecuteReader

        ' dev_index takes the first column of the first matching device row. If the device is not
        ' found, it stays 0, and the IPv6 lookups then search with ref 0.
        If rs.HasRows = True Then
            rs.Read()
            dev_index = rs(0)
        End If
        rs.Close()
        ' Fields are read by ordinal from SELECT *, so the results depend on the column order of
        ' int_device followed by int_det.
        cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref " & _
 "where int_device.dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))

        rs = cmd.ExecuteReader
        Do While rs.Read
            ' Ordinals 3, 4, 5 and 9 give the interface name, address, netmask and description.
            interface_type = rs(3)
            int_ip_add = rs(4)
            int_netmask = rs(5)
            int_desc = rs(9)
            ' IPv6 entries are matched on interface name and device index, and rows whose address
            ' is 'UA' are skipped. Only the first remaining row is used.
            cmd = New OleDbCommand("select ip_fulladd,subnet_mask from IPV_Info where int_name=? and ref=? and ip_fulladd<>'UA'", con)
            cmd.Parameters.AddWithValue("?", If(interface_type, ""))
            cmd.Parameters.AddWithValue("?", dev_index)
            rd = cmd.ExecuteReader
            ' When no usable IPv6 row exists, both IPv6 values print as "Not Set".
            If rd.HasRows = True Then
                rd.Read()
                ipint_add = rd(0)
                ipint_mask = rd(1)
            Else
                ipint_add = "Not Set"
                ipint_mask = "Not Set"
            End If
            rd.Close()
            functoret_ipintdet = functoret_ipintdet & "interface " & interface_type & vbCrLf & "ip address " & int_ip_add & vbCrLf & "mask address " & int_netmask & vbCrLf & "ipv6 address " & ipint_add & vbCrLf & "ipv6 mask address " & ipint_mask & vbCrLf & "description " & int_desc & vbCrLf

        Loop
        rs.Close()
    End Function
    ''' <summary>
    ''' Builds a fixed switch running-config into buffer1. Only the hostname and the Vlan 1 address,
    ''' mask and shutdown values come from the device's columns in rvblestble.
    ''' </summary>
    Private Sub disp_switch_running_config()
        Dim rt01 As String
        Dim rm01 As String
        Dim sd01 As String
        Dim hst As String
        Dim qwe01 As OleDbDataAdapter
        Dim tb As DataTable
        Dim pce As String
        Dim reccnt1 As String
        Dim reccnt2 As String
        Dim reccnt3 As String
        Dim reccnt4 As String
        Dim clm As String
        Dim int_str As String
        Dim dev_str As String
        pce = ""
        clm = ""
        dev_str = ""
        reccnt1 = ""
        reccnt2 = ""
        reccnt3 = ""
        reccnt4 = ""
        int_str = ""
        tb = New DataTable
        ' Each of the four lookups reads only the first row and takes the column matching
        ' deviceused. A missing value leaves an empty string in the output.
        qwe01 = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        qwe01.Fill(tb)
        For Each qwdr As DataRow In tb.Rows
            For Each qwtb As DataColumn In tb.Columns
                clm = qwtb.ColumnName
                If StrComp(clm, deviceused, CompareMethod.Text) = 0 Then
                    reccnt1 = qwdr(qwtb)
                    Exit For
                End If
            Next
            Exit For
        Next
        hst = reccnt1
        ' Clearing rows but keeping the columns lets the next Fill reuse the same DataTable. It
        ' also ensures that row 0 belongs to the new query.
        tb.Rows.Clear()
        qwe01 = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        qwe01.Fill(tb)
        For Each qwdr1 As DataRow In tb.Rows
            For Each qwtb1 As DataColumn In tb.Columns
                clm = qwtb1.ColumnName
                If StrComp(clm, deviceused, CompareMethod.Text) = 0 Then
                    reccnt2 = qwdr1(qwtb1)
                    Exit For
                End If
            Next
            Exit For
        Next
        rt01 = reccnt2
        tb.Rows.Clear()
        qwe01 = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'FastEthernet1_dec_mask' ", con)
        qwe01.Fill(tb)
        For Each qwdr2 As DataRow In tb.Rows
            For Each qwtb2 As DataColumn In tb.Columns
                clm = qwtb2.ColumnName
                If StrComp(clm, deviceused, CompareMethod.Text) = 0 Then
                    reccnt3 = qwdr2(qwtb2)
                    Exit For
                End If
            Next
            Exit For
        Next
        rm01 = reccnt3
        tb.Rows.Clear()
        qwe01 = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'FastEthernet1_shutdown' ", con)
        qwe01.Fill(tb)
        For Each qwdr2 As DataRow In tb.Rows
            For Each qwtb2 As DataColumn In tb.Columns
                clm = qwtb2.ColumnName
                If StrComp(clm, deviceused, CompareMethod.Text) = 0 Then
                    reccnt4 = qwdr2(qwtb2)
                    Exit For
                End If
            Next
            Exit For
        Next
        sd01 = reccnt4


        pce = "Building configuration..." & vbCrLf
        pce = pce & "Current configuration:" & vbCrLf
        pce = pce & "!" & vbCrLf
        pce = pce & "Version 12.1" & vbCrLf
        pce = pce & "no service pad" & vbCrLf
        pce = pce & "service timestamps debug uptime" & vbCrLf
        pce = pce & "service timestamps log uptime" & vbCrLf
        pce = pce & "no service password-encryption!" & vbCrLf
        pce = pce & "HostName" & vbCrLf
        pce = pce & hst & vbCrLf
        pce = pce & "!" & vbCrLf
        pce = pce & "!" & vbCrLf
        pce = pce & "ip subnet - zero" & vbCrLf
        pce = pce & "!" & vbCrLf
        pce = pce & "spanning-tree extend system-id" & vbCrLf
        pce = pce & "!" & vbCrLf
        pce = pce & "!" & vbCrLf
        pce = pce & "spanning-tree extend system-id" & vbCrLf
        pce = pce & "!" & vbCrLf
        pce = pce & "!" & vbCrLf

        ' Emits FastEthernet0/1 through FastEthernet0/12, each with "no ip address", whatever is
        ' stored for the device.
        For i As Integer = 1 To 12
            dev_str = "interface FastEthernet0/" & i & vbCrLf & "no ip address" & vbCrLf & "!" & vbCrLf
            pce = pce & dev_str
        Next
        ' Vlan 1 receives the looked-up address, mask and shutdown text, each on its own line. The
        ' fixed line, aux and vty sections follow, ending with "end".
        int_str = "interface Vlan 1" & vbCrLf & "ip address" & vbCrLf & rt01 & vbCrLf & "mask address" & vbCrLf & rm01 & vbCrLf & "no ip route-cache" & vbCrLf & sd01 & vbCrLf & "!" & vbCrLf & "ip classless" & vbCrLf & "no ip http server" & vbCrLf & "!" & vbCrLf & "!" & vbCrLf & "line con 0" & vbCrLf & "transport input none" & vbCrLf & "line aux 0" & vbCrLf & "line vty 0 15" & vbCrLf & "!" & vbCrLf & "no scheduler allocate" & vbCrLf & "end"
        pce = pce & int_str
        buffer1 = pce & vbCrLf
    End Sub
    ''' <summary>
    ''' Builds a "show ip interface brief"-style table in buffer1 with one row per interface of the
    ''' device. Ordinals 3, 4, 7 and 8 give the name, address, status and protocol.
    ''' </summary>
    Private Sub disp_routerip_interfacedet()
        Dim rst As OleDbDataReader
        Dim itmp As String
        Dim cmd As OleDbCommand
        Dim int_ip_add As String
        Dim Int_status As String
        Dim Int_protocol As String
        int_ip_add = ""
        itmp = "Interface                   IP-Address     OK?   Method     Status    Protocol"
        cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref " & _
"where int_device.dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))

        rst = cmd.ExecuteReader
        Do While rst.Read
            interface_type = rst(3)
            int_ip_add = rst(4)
            Int_status = rst(7)
            Int_protocol = rst(8)

            ' Only interfaces whose name contains "ETHERNET" in any case, and whose address is
            ' 'UA', get their address from fnd_dhcp_add.
            If InStr(UCase(interface_type), "ETHERNET") > 0 Or InStr(UCase(interface_type), "FASTETHERNET") > 0 Then
                If int_ip_add = "UA" Then
                    int_ip_add = fnd_dhcp_add(interface_type, deviceused)
                End If
            End If
            ' Values are padded to columns of 28, 15 and 10 characters. For example,
            ' "FastEthernet0/0" (15 characters) gets 13 spaces. Space raises an ArgumentException
            ' if a value is longer than its column.
            itmp = itmp & vbCrLf & interface_type & Space(28 - Len(interface_type)) & int_ip_add & Space(15 - Len(int_ip_add)) & "YES   Manual     " & Int_status & Space(10 - Len(Int_status)) & Int_protocol

        Loop
        rst.Close()
        buffer1 = itmp & vbCrLf
    End Sub
End Module
