' Builds plain-text reports laid out like switch show commands (VLAN brief listing, MAC address
' table, switchport detail, trunk interfaces, DHCP bindings) by querying the shared OLE DB
' connection con. Per-port settings come from the table named by rvblestble: each row is a config
' variable such as "FastEthernet0/3_vlan", and the value for the current device sits in the column
' whose name matches deviceused, compared case-insensitively. The VLAN functions return their
' text, while the display subs leave their result in the module-level buffer1. functoret_trunkmode
' returns a 12-slot array indexed by port number minus one, the same layout disp_defvlandet
' expects in trmode.
Imports System.Data.OleDb
Imports System.Drawing.Color
Partial Module Modcon

    ''' <summary>
    ''' Lists each VLAN owned by device dev_ind. For each VLAN it checks ports 1 to 12 and collects
    ''' every port whose _vlan setting equals that VLAN number. When vtpdomainpassmodecheck is true,
    ''' it also adds the VLANs of other devices with an empty port column.
    ''' </summary>
    Private Function functoret_vlanservmode(ByVal dev_ind As Integer) As String
        Dim cmd As OleDbCommand
        Dim DataReader, DataReader1 As OleDbDataReader
        Dim wstr, rstr As String
        Dim varlue As Integer
        Dim iter1, no_of_port As Integer
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim vlan_no As Integer
        Dim vlan_name As String
        Dim varnm As String
        Dim rtnval As String = ""
        iter1 = 0
        no_of_port = 0
        ' One DataTable is reused for every port query, so its rows are cleared after each Fill to
        ' stop earlier variables' rows from piling up.
        dt = New DataTable
        wstr = ""
        cmd = New OleDbCommand("select * from vlan_info where ref_dev = " & dev_ind, con)
        DataReader = cmd.ExecuteReader()
        Do While DataReader.Read()
            vlan_no = CType(DataReader(0), Integer)
            vlan_name = CType(DataReader(1), String)
            iter1 = 1
            no_of_port = 0

            Do While iter1 <= 12
                varnm = "FastEthernet0/" & iter1 & "_vlan"
                da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & varnm & "' ", con)

                da.Fill(dt)
                For Each dtrow As DataRow In dt.Rows
                    For Each dtcol As DataColumn In dt.Columns
                        ' Only the column named after the current device is read, and Exit For
                        ' ends the column scan once that column has been handled.
                        If StrComp(dtcol.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            varlue = CType(dtrow(dtcol), Integer)
                            If varlue = vlan_no Then
                                ' no_of_port counts ports already added to this VLAN. At counts 5,
                                ' 9, 13 and so on, the next port starts a new line indented 50
                                ' spaces to stay under the Ports heading. The first line therefore
                                ' holds five ports and each later line holds four; for example,
                                ' the sixth match wraps.
                                If (no_of_port Mod 4 = 1) And (no_of_port > 4) Then
                                    rtnval = rtnval & "," & vbNewLine & Space(50) & "fa0/" & iter1
                                Else
                                    rtnval = rtnval & "," & "fa0/" & iter1
                                End If
                                no_of_port = no_of_port + 1
                            End If
                            Exit For
                        End If
                    Next
                Next
                dt.Rows.Clear()
                iter1 = iter1 + 1

            Loop
            ' Every port is appended with a leading comma, so the first character is dropped:
            ' ",fa0/1,fa0/3" becomes "fa0/1,fa0/3".
            If rtnval <> "" Then
                rtnval = Microsoft.VisualBasic.Right(rtnval, Len(rtnval) - 1)
            End If
            ' Pads the VLAN number to 6 characters and the name to 36. For example, VLAN 10 named
            ' "sales" gives "10", four spaces, "sales" and 31 spaces before "active  ". Numbers
            ' longer than 6 characters or names longer than 36 make Space receive a negative
            ' count, which raises an error.
            wstr = wstr & vbNewLine & vlan_no & Space(6 - Len(CType(vlan_no, String))) & vlan_name & Space(36 - Len(vlan_name)) & "active  " & rtnval & vbNewLine
            ' Resets the port list so the next VLAN, and any foreign VLAN rows added later, start
            ' with an empty Ports column.
            rtnval = ""
        Loop
        DataReader.Close()
        If vtpdomainpassmodecheck() = True Then
            cmd = New OleDbCommand("select * from vlan_info where ref_dev<>" & dev_ind, con)
            DataReader = cmd.ExecuteReader()
            Do While DataReader.Read()

                vlan_no = CType(DataReader(0), Integer)
                vlan_name = CType(DataReader(1), String)
                wstr = wstr & vbNewLine & vlan_no & Space(6 - Len(CType(vlan_no, String))) & vlan_name & Space(36 - Len(vlan_name)) & "active  " & rtnval & vbNewLine
                rtnval = ""
            Loop
        End If
        DataReader.Close()


        wstr = wstr & vbNewLine
        Return wstr
    End Function
    ''' <summary>
    ''' Lists every row of vlan_info with a blank port column, and only when vtpdomainpassmodecheck
    ''' is true; otherwise the result is just a newline. The column layout matches
    ''' functoret_vlanservmode.
    ''' </summary>
    Private Function functoret_vlanclientmode(ByVal dev_ind As Integer) As String
        Dim wstr As String = ""
        Dim cmd As OleDbCommand
        Dim DataReader As OleDbDataReader
        Dim varlue As String = ""
        Dim vlan_no As Integer
        Dim vlan_name As String
        If vtpdomainpassmodecheck() = True Then
            cmd = New OleDbCommand("select * from vlan_info", con)
            DataReader = cmd.ExecuteReader()
            Do While DataReader.Read()
                vlan_no = CType(DataReader(0), Integer)
                vlan_name = CType(DataReader(1), String)
                wstr = wstr & vbNewLine & vlan_no & Space(6 - Len(CType(vlan_no, String))) & vlan_name & Space(36 - Len(vlan_name)) & "active  " & varlue & vbNewLine
                varlue = ""
            Loop
            DataReader.Close()


        End If
        wstr = wstr & vbNewLine
        Return wstr
    End Function

    ''' <summary>
    ''' Builds the table header and the single row for default VLAN 1, listing ports whose _vlan
    ''' value is 1 and whose operational mode in trmode is not "trunk". trmode must have at least 12
    ''' entries, with index 0 for port 1.
    ''' </summary>
    Private Function disp_defvlandet(ByVal trmode() As String) As String
        Dim varnm, rstr, wstr As String
        Dim varlue As Object
        Dim iter1, no_of_port, i As Integer

        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim rtnval As String = ""
        i = 0
        dt = New DataTable
        wstr = "VLAN  NAME    " & Space(28) & "Status  Ports"
        wstr = wstr & vbNewLine & "----------------------------------------------------------------------------------------------"
        iter1 = 1
        Do While iter1 <= 12
            ' Writes the module-level int_port variable, so its value after this loop is the last
            ' port variable queried.
            int_port = "FastEthernet0/" & iter1 & "_vlan"
            da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & int_port & "' ", con)
            da.Fill(dt)
            For Each dtrow As DataRow In dt.Rows
                For Each dtcol As DataColumn In dt.Columns
                    If StrComp(dtcol.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        varlue = dtrow(dtcol)
                        ' varlue is an Object, so the comparison with 1 is resolved at run time
                        ' against whatever type the device column holds.
                        If (varlue = 1) And (trmode(i) <> "trunk") Then
                            ' Unlike the per-VLAN listing, wrapping here depends on the port
                            ' number rather than a count of matches, so ports 5 and 9 start new
                            ' lines whenever they are listed.
                            If (iter1 Mod 4 = 1) And (iter1 > 4) Then
                                rtnval = rtnval & "," & vbNewLine & Space(50) & "fa0/" & iter1
                            Else
                                rtnval = rtnval & "," & "fa0/" & iter1
                            End If

                        End If

                        Exit For
                    End If

                Next
            Next
            ' i advances once per port whether or not a row matched, keeping it equal to iter1
            ' minus 1.
            i = i + 1


            dt.Rows.Clear()
            iter1 = iter1 + 1
        Loop

        If rtnval <> "" Then
            rtnval = Microsoft.VisualBasic.Right(rtnval, Len(rtnval) - 1)
        End If

        wstr = wstr & vbNewLine & "1" & "     default " & Space(28) & "active  " & rtnval & vbNewLine

        wstr = wstr & vbNewLine
        disp_defvlandet = wstr

    End Function

    ''' <summary>
    ''' Reads the _trunk_opmode setting of ports 1 to 12 for the current device into varray, which
    ''' has 12 slots (0 to 11). A port with no matching row keeps Nothing in its slot.
    ''' </summary>
    Private Function functoret_trunkmode() As String()
        Dim varlue As String
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim varnm As String
        Dim no_of_port As Integer = 0
        varlue = ""
        dt = New DataTable
        Dim varray(11) As String
        Dim ind As Integer = 0
        no_of_port = 1
        Do While no_of_port <= 12
            varnm = "FastEthernet0/" & no_of_port & "_trunk_opmode"
            da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & varnm & "' ", con)
            da.Fill(dt)
            For Each dtrow As DataRow In dt.Rows
                For Each dtcol As DataColumn In dt.Columns
                    If StrComp(dtcol.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        varray(ind) = dtrow(dtcol)
                        Exit For
                    End If
                Next
            Next
            ' ind moves on for every port, so slot positions stay tied to port numbers even when a
            ' query returns no row.
            ind = ind + 1

            dt.Rows.Clear()
            no_of_port = no_of_port + 1
        Loop
        Return varray
    End Function

    ''' <summary>
    ''' Finds the device number for deviceused by dev_name in the rdevtble table. If no row is
    ''' found, it falls back to the device table by Device_Name, and it returns 0 when neither
    ''' lookup finds a row. A Nothing deviceused is sent as an empty string.
    ''' </summary>
    Private Function functoret_switchdevind() As Integer
        Dim cmd As OleDbCommand
        Dim dev_ind As Integer
        Dim DataReader As OleDbDataReader
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        DataReader = cmd.ExecuteReader()
        If DataReader.HasRows Then
            DataReader.Read()
            dev_ind = CType(DataReader(0), Integer)
        Else
            ' The first reader is closed before a second reader is opened on the same connection.
            DataReader.Close()
            cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
            cmd.Parameters.AddWithValue("@Device_Name", If(deviceused, ""))

            DataReader = cmd.ExecuteReader()
            If DataReader.HasRows Then
                DataReader.Read()
                dev_ind = CType(DataReader(0), Integer)
            End If
        End If
        DataReader.Close()
        functoret_switchdevind = dev_ind
    End Function
    ''' <summary>
    ''' Formats every mac_addr row into columns 8, 18 and 8 characters wide, then a total line, and
    ''' stores the text in buffer1. Values longer than those widths make Space raise an error.
    ''' </summary>
    Private Sub disp_switch_macaddtbldet()
        Dim wstr, rstr, varlue1, varlue2, varlue3 As String
        Dim varlue As Integer
        Dim cmd As OleDbCommand
        Dim DataReader As OleDbDataReader
        Dim fh As Integer
        Dim noofmac As Integer
        fh = FreeFile()
        wstr = "MAC Address Table"
        rstr = wstr
        wstr = "-----------------------------------------"
        rstr = rstr & vbNewLine & wstr
        wstr = "Vlan    Mac Address       Type    Ports"
        rstr = rstr & vbNewLine & wstr
        wstr = "-----------------------------------------"
        rstr = rstr & vbNewLine & wstr
        cmd = New OleDbCommand("select * from mac_addr", con)
        DataReader = cmd.ExecuteReader()
        Do While DataReader.Read()
            varlue = CType(DataReader(0), Integer)
            varlue1 = CType(DataReader(1), String)
            varlue2 = CType(DataReader(2), String)
            varlue3 = CType(DataReader(3), String)
            wstr = CType(varlue, String) & Space(8 - Len(CType(varlue, String))) & varlue1 & Space(18 - Len(varlue1)) & varlue2 & Space(8 - Len(varlue2)) & varlue3
            rstr = rstr & vbNewLine & wstr
        Loop
        DataReader.Close()

        ' The total comes from a separate query. SQL count(mac_addr) counts only rows whose
        ' mac_addr is not null, so it can differ from the number of rows listed above.
        cmd = New OleDbCommand("select count(mac_addr) from mac_addr", con)
        DataReader = cmd.ExecuteReader()
        DataReader.Read()
        noofmac = CType(DataReader(0), Integer)
        DataReader.Close()
        wstr = "Total Mac Addresses for this criterion:" & CType(noofmac, String)
        rstr = rstr & vbNewLine & wstr
        buffer1 = rstr & vbNewLine

    End Sub

    ''' <summary>
    ''' Shows switchport details for one port. pnum is spliced into the variable name, so "0/3"
    ''' reads "FastEthernet0/3_trunk_opmode" and "FastEthernet0/3_trunk_admode". Either mode stays
    ''' empty when no row matches; every other line of the report is fixed text.
    ''' </summary>
    Private Sub disp_switch_portdet(ByVal pnum As Object)
        Dim varnm, varlue, varlue1 As String
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        dt = New DataTable
        Dim wstr As String
        varlue = ""
        varlue1 = ""
        varnm = "FastEthernet" & pnum & "_trunk_opmode"

        ' OLE DB binds ? parameters by position, so the "@Config_Variable" name is only a label.
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ? ", con)
        da.SelectCommand.Parameters.AddWithValue("@Config_Variable", varnm)
        da.Fill(dt)
        For Each dtrow As DataRow In dt.Rows
            For Each dtcol As DataColumn In dt.Columns
                If StrComp(dtcol.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    varlue = CType(dtrow(dtcol), String)
                    Exit For
                End If
            Next
        Next
        ' Clears the operational-mode row so the administrative-mode Fill below starts from an
        ' empty table.
        dt.Rows.Clear()
        varnm = "FastEthernet" & pnum & "_trunk_admode"
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ? ", con)
        da.SelectCommand.Parameters.AddWithValue("@Config_Variable", varnm)
        da.Fill(dt)
        For Each dtrow As DataRow In dt.Rows
            For Each dtcol As DataColumn In dt.Columns
                If StrComp(dtcol.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    varlue1 = CType(dtrow(dtcol), String)
                    Exit For
                End If
            Next
        Next
        wstr = "Name: Fa" & pnum & vbNewLine & _
        "Switchport: Enabled" & vbNewLine & _
        "Administrative mode: " & varlue1 & vbNewLine & _
        "Operational mode: " & varlue & vbNewLine & _
        "Administrative Trunking Encapsulation: dot1q" & vbNewLine & _
        "Negotiation of Trunking: On" & vbNewLine & _
        "Access Mode VLAN: 1 (default)" & vbNewLine & _
        "Trunking Native Mode VLAN: 1 (default)" & vbNewLine & _
        "Trunking VLANs Enabled: ALL" & vbNewLine & _
        "Pruning VLANs Enabled: 2-1001" & vbNewLine & _
        "Protected: false" & vbNewLine & _
        "Voice vlan: none (Inactive)" & vbNewLine & _
        "Appliance trust: none"
        buffer1 = wstr & vbNewLine
    End Sub
    ''' <summary>
    ''' Builds four trunk sections at the same time, adding a line to each only for ports 1 to 12
    ''' whose _trunk_opmode is "trunk". The first section goes straight into buffer1, and the other
    ''' three are appended at the end, each separated by blank lines.
    ''' </summary>
    Private Sub disp_switcginterfacetrunkdet()
        Dim varlue As String
        Dim varlue1 As Integer
        Dim cntr As Integer
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim wstr, wstr1, wstr2, wstr3, wstr4 As String
        dt = New DataTable
        wstr1 = ""
        wstr2 = ""
        wstr3 = ""
        wstr4 = ""
        buffer1 = "Port    Mode    Enacpsulation    Status    Native vlan"
        wstr1 = "Port    vlans allowed on trunk"
        wstr2 = "Port    vlans allowed and active in management domain "
        wstr3 = "Port    vlans in spanning tree forwarding state and not pruned"
        cntr = 1
        Do While cntr <= 12
            int_port = "FastEthernet0/" & cntr & "_trunk_opmode"
            da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & int_port & "' ", con)
            da.Fill(dt)
            varlue1 = 0
            For Each dtrow As DataRow In dt.Rows
                For Each dtcol As DataColumn In dt.Columns
                    If StrComp(dtcol.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        varlue = dtrow(dtcol)
                        If varlue = "trunk" Then
                            wstr = "fa0/" & cntr
                            ' Every trunk port reports fixed values: mode on, 802.1q padded to 17
                            ' characters, trunking, and native VLAN 1.
                            buffer1 = buffer1 & vbNewLine & wstr & Space(8 - Len(wstr)) & "on      " & "802.1q" & Space(17 - Len("802.1q")) & "trunking      " & "1"
                            wstr1 = wstr1 & vbNewLine & wstr & Space(8 - Len(wstr)) & "1-4094"
                            wstr2 = wstr2 & vbNewLine & wstr & Space(8 - Len(wstr)) & "1"
                            wstr3 = wstr3 & vbNewLine & wstr & Space(8 - Len(wstr)) & "1"
                        End If
                        Exit For
                    End If
                Next

            Next
            dt.Rows.Clear()
            cntr = cntr + 1
        Loop
        buffer1 = buffer1 & vbNewLine & vbNewLine & wstr1 & vbNewLine & vbNewLine & wstr2 & vbNewLine & vbNewLine & wstr3 & vbNewLine

    End Sub
    ''' <summary>
    ''' Looks up the device number for deviceused in rdevtble, leaving 0 when none is found. It
    ''' reads the first dhcp_info_tbl row for that device whose dhcp_type is not 'UA'. Only when
    ''' that type is "server" does it list bindings whose next_hop_dev is deviceused; otherwise
    ''' buffer1 holds just a newline.
    ''' </summary>
    Private Sub disp_dhcp_info()
        Dim varlue As String
        Dim dev_ind As Integer
        Dim cmd As OleDbCommand
        Dim DataReader, DataReader1 As OleDbDataReader
        Dim wstr As String = ""
        Dim lease_int As Integer
        Dim timestr As String
        Dim lease_type As String
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        DataReader = cmd.ExecuteReader()
        If DataReader.HasRows Then
            DataReader.Read()
            dev_ind = CType(DataReader(0), Integer)

        End If
        DataReader.Close()
        cmd = New OleDbCommand("select dhcp_type,lease from dhcp_info_tbl where ref=" & dev_ind & " and dhcp_type<>'UA'", con)
        DataReader = cmd.ExecuteReader()
        If DataReader.HasRows Then
            DataReader.Read()
            varlue = CType(DataReader(0), String)
            lease_int = CType(DataReader(1), Integer)
            ' A zero lease is shown as 1 day(s). Both branches label the binding Automatic, so
            ' only the day count differs.
            If lease_int = 0 Then
                lease_int = 1
                timestr = CType(lease_int, String) & " day(s)"
                lease_type = "Automatic"
            Else
                timestr = CType(lease_int, String) & " day(s)"
                lease_type = "Automatic"
            End If
            If varlue = "server" Then
                wstr = "IP Address        Hardware Address  Lease expiration  Type"
                ' Rows whose ip_add is 'UA' are left out, so only bindings with an address are
                ' listed.
                cmd = New OleDbCommand("select ip_add,mac_addr from dhcp_info_tbl where ip_add<>'UA'and next_hop_dev=?", con)
                cmd.Parameters.AddWithValue("@next_hop_dev", If(deviceused, ""))
                DataReader1 = cmd.ExecuteReader()

                Do While DataReader1.Read()


                    ' IP, hardware address and lease text are each padded to 18 characters; values
                    ' longer than that make Space raise an error.
                    wstr = wstr & vbNewLine & DataReader1(0) & Space(18 - Len(DataReader1(0))) & DataReader1(1) & Space(18 - Len(DataReader1(1))) & timestr & Space(18 - Len(timestr)) & lease_type


                Loop
                DataReader1.Close()


            End If

        End If


        DataReader.Close()


        buffer1 = wstr & vbNewLine

    End Sub
 
End Module
