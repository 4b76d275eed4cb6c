' Renders simulated switch command output for the current device and answers DHCP address lookups
' for a named device and interface. Most values come from the table named by rvblestble. In that
' table each Config_Variable row holds one setting, and the device's value is the cell in the
' column whose name matches deviceused, ignoring case. display_switchipintdet and
' disp_switchintdet each assemble a multi-line report and leave it in buffer1. disp_switchintdet
' takes its per-port values from the five array helpers, which each return twelve entries, slot 0
' for port 1 through slot 11 for port 12. The two fnd_dhcp functions read through OleDbDataReader,
' so con must already be open, because ExecuteReader does not open it.
Imports System.Data.OleDb
Imports System.Threading

Partial Module Modcon

    ''' <summary>
    ''' Builds an interface-brief table and stores it in buffer1 with a trailing line break. The
    ''' table has a header, one vlan 1 row from the FastEthernet1_ip_address, _line and _prot
    ''' settings, then twelve port rows from the FastEthernet0/N_line and _prot settings.
    ''' </summary>
    Private Sub display_switchipintdet()
        Dim output, intname, sql_text, devplatform As String
        Dim da As OleDbDataAdapter
        Dim dt As New DataTable
        Dim i As Integer
        Dim fastethip, fastethopstat, fastethprtstat As String
        fastethopstat = ""
        fastethip = ""
        fastethprtstat = ""
        Dim fethprtstatarr() As String
        ' Indexed by port number 1 to 12, so slots 0 and 13 to 15 stay Nothing. It receives each
        ' port's _line value, which is printed in the Status column.
        Dim fastintip(15) As String

        ' The platform only decides how the port rows are named further down.
        devplatform = fetchdevplatform(deviceused)

        output = "Interface             IP-Address            OK?     Method      Status    Protocol"
        intname = output

        ' Each lookup copies the cell from the column whose name equals deviceused. If no such row
        ' or column exists, the variable keeps its empty default. If several rows match, the last
        ' one wins.
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        da.Fill(dt)
        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    fastethip = dr(dc)

                    Exit For
                End If
            Next
        Next
        ' Only rows are cleared, so dt keeps the columns from its first Fill, and later fills of
        ' the same table add rows into that schema.
        dt.Rows.Clear()

        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable= 'FastEthernet1_line' ", con)
        da.Fill(dt)
        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    fastethopstat = dr(dc)
                    Exit For
                End If
            Next
        Next
        dt.Rows.Clear()

        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable= 'FastEthernet1_prot' ", con)
        da.Fill(dt)
        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    fastethprtstat = dr(dc)
                    Exit For
                End If
            Next
        Next
        dt.Rows.Clear()

        ' Padding keeps the columns aligned: a 13-character fastethip gets Space(9), which makes
        ' the address field 22 characters wide. A value longer than 22 characters, or a status
        ' longer than 11, gives Space a negative count, which raises ArgumentException.
        output = "vlan 1                " & fastethip & Space(22 - Len(fastethip)) & "YES     Manual       " & fastethopstat & Space(11 - Len(fastethopstat)) & fastethprtstat

        intname = intname & vbCrLf & output

        ' Writes each key into the module-level int_port, so once this method finishes it holds
        ' the last key built, FastEthernet0/12_prot.
        For i = 1 To 12
            int_port = "FastEthernet0/" & i & "_line"
            sql_text = "select * from " & rvblestble & " where Config_Variable = '" & int_port & "' "
            da = New OleDbDataAdapter(sql_text, con)
            da.Fill(dt)
            For Each dr As DataRow In dt.Rows
                For Each dc As DataColumn In dt.Columns
                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        fastintip(i) = dr(dc)

                        Exit For
                    End If
                Next
            Next
            ' Clearing the rows before the next port's fill means the inner loops only see that
            ' port's row and cannot pick up the previous port's value.
            dt.Rows.Clear()
        Next

        ReDim fethprtstatarr(15)
        dt.Rows.Clear()
        For i = 1 To 12
            int_port = "FastEthernet0/" & i & "_prot"
            sql_text = "select * from " & rvblestble & " where Config_Variable = '" & int_port & "' "
            da = New OleDbDataAdapter(sql_text, con)
            da.Fill(dt)
            For Each dr As DataRow In dt.Rows
                For Each dc As DataColumn In dt.Columns
                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        fethprtstatarr(i) = dr(dc)

                        Exit For
                    End If
                Next
            Next
            dt.Rows.Clear()
        Next

        ' Only this exact platform string switches the names to GigabitEthernet. Any other value,
        ' including an empty one, falls through to FastEthernet naming.
        If devplatform = "2970G-24T" Then

            ' Ports 1 to 9 get one extra space to make up for their single-digit number.
            ' "GigabitEthernet0/5" is 18 characters, plus 1, plus Space(22 - 19) = 3, gives 22.
            ' "GigabitEthernet0/10" plus 3 also gives 22, the width of the header's Interface
            ' column.
            For i = 1 To 9
                ' A port whose _line value was never found has fastintip(i) = Nothing. Len returns
                ' 0 for it, so the Status field is padded with 11 spaces, and concatenation treats
                ' Nothing as an empty string.
                output = "GigabitEthernet0/" & i & " " & Space(22 - Len("GigabitEthernet0/12")) & "Unassigned" & Space(12) & "YES     Manual       " & fastintip(i) & Space(11 - Len(fastintip(i))) & fethprtstatarr(i)

                intname = intname & vbCrLf & output
            Next

            For i = 10 To 12
                output = "GigabitEthernet0/" & i & Space(22 - Len("GigabitEthernet0/12")) & "Unassigned" & Space(12) & "YES     Manual       " & fastintip(i) & Space(11 - Len(fastintip(i))) & fethprtstatarr(i)

                intname = intname & vbCrLf & output
            Next
        Else
            ' The same alignment works with the shorter name: "FastEthernet0/5" (15 characters)
            ' plus 1 plus Space(22 - 16) = 6 reaches 22.
            For i = 1 To 9
                output = "FastEthernet0/" & i & " " & Space(22 - Len("FastEthernet0/12")) & "Unassigned" & Space(12) & "YES     Manual       " & fastintip(i) & Space(11 - Len(fastintip(i))) & fethprtstatarr(i)

                intname = intname & vbCrLf & output
            Next

            For i = 10 To 12
                output = "FastEthernet0/" & i & Space(22 - Len("FastEthernet0/12")) & "Unassigned" & Space(12) & "YES     Manual       " & fastintip(i) & Space(11 - Len(fastintip(i))) & fethprtstatarr(i)

                intname = intname & vbCrLf & output
            Next
        End If

        buffer1 = intname & vbCrLf
    End Sub

    ''' <summary>
    ''' Returns the ip_add stored in dhcp_info_tbl for the given interface of the named device, or
    ''' "UA" when no row matches. The device's reference number is the first column of its row in
    ''' rdevtble. A null name or interface is searched as an empty string.
    ''' </summary>
    Public Function fnd_dhcp_add(inttype As String, devname As String) As String
        Dim ipadd As String
        Dim cmd As OleDbCommand
        Dim refno As Integer
        Dim dtrr As OleDbDataReader

        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("dev_name", If(devname, ""))
        dtrr = cmd.ExecuteReader()
        If dtrr.HasRows Then
            dtrr.Read()
            ' Only the first matching device row is read. If none matches, refno stays 0 and the
            ' second query searches for ref=0.
            refno = dtrr(0)
        End If
        dtrr.Close()

        ' OleDb binds parameters by position, so the single ? is filled from the one added
        ' parameter whatever name it is given.
        cmd = New OleDbCommand("select ip_add from dhcp_info_tbl where ref=" & refno & " and int_name = ?", con)
        cmd.Parameters.AddWithValue("int_name", If(inttype, ""))
        dtrr = cmd.ExecuteReader()
        If dtrr.HasRows Then
            dtrr.Read()
            ipadd = dtrr(0)
        Else
            ipadd = "UA"
        End If
        dtrr.Close()
        Return ipadd
    End Function

    ''' <summary>
    ''' Returns the server mask only when the named device's interface has an assigned address. It
    ''' repeats the fnd_dhcp_add lookup, and if that ip_add is neither empty nor "UA" it returns
    ''' mask_add from a dhcp_type='server' row. Otherwise it returns "UA".
    ''' </summary>
    Public Function fnd_dhcp_maskadd(inttype As String, devname As String) As String
        Dim maskadd As String = ""
        Dim cmd As OleDbCommand
        Dim refno As Integer
        Dim dtrr As OleDbDataReader

        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("dev_name", If(devname, ""))
        dtrr = cmd.ExecuteReader()
        If dtrr.HasRows Then
            dtrr.Read()
            refno = dtrr(0)
        End If
        dtrr.Close()

        cmd = New OleDbCommand("select ip_add from dhcp_info_tbl where ref=" & refno & " and int_name = ?", con)
        cmd.Parameters.AddWithValue("int_name", If(inttype, ""))
        dtrr = cmd.ExecuteReader()
        If dtrr.HasRows Then
            dtrr.Read()
            maskadd = dtrr(0)
        End If
        dtrr.Close()

        ' maskadd starts as "", so an interface with no dhcp_info_tbl row also ends in the "UA"
        ' branch.
        If maskadd <> "UA" And maskadd <> "" Then
            ' This query is not limited by device or interface, so every device with an address
            ' gets the mask of the first server row read. If there is no server row, the function
            ' result is never assigned and Nothing is returned.
            cmd = New OleDbCommand("select mask_add from dhcp_info_tbl where dhcp_type='server'", con)
            dtrr = cmd.ExecuteReader()
            If dtrr.HasRows Then
                dtrr.Read()
                fnd_dhcp_maskadd = dtrr(0)
            End If
        Else
            fnd_dhcp_maskadd = "UA"
        End If

        ' Closes the reader opened last. In the "UA" branch that reader is the ip_add reader,
        ' which is already closed, and closing it again has no effect.
        dtrr.Close()
    End Function
    ''' <summary>
    ''' Builds a per-interface detail report and stores it in buffer1. It contains a Vlan 1 block
    ''' built from the FastEthernet1_line and _prot settings, followed by twelve FastEthernet0/N
    ''' blocks.
    ''' </summary>
    Private Sub disp_switchintdet()
        Dim buffer, buf, intbuf As String
        Dim sql_text As String
        Dim daconfig As OleDbDataAdapter
        Dim dtconfig As New DataTable
        Dim vlanadmstate, vlanprotstate As String
        intbuf = ""
        vlanadmstate = ""
        vlanprotstate = ""

        sql_text = "select * from " & rvblestble & " where Config_Variable = 'FastEthernet1_line' "
        daconfig = New OleDbDataAdapter(sql_text, con)
        daconfig.Fill(dtconfig)
        For Each dr As DataRow In dtconfig.Rows
            For Each dc As DataColumn In dtconfig.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    vlanadmstate = dr(dc)

                    Exit For
                End If
            Next
        Next

        dtconfig.Rows.Clear()
        sql_text = "select * from " & rvblestble & " where Config_Variable = 'FastEthernet1_prot' "

        daconfig = New OleDbDataAdapter(sql_text, con)
        daconfig.Fill(dtconfig)
        For Each dr As DataRow In dtconfig.Rows
            For Each dc As DataColumn In dtconfig.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    vlanprotstate = dr(dc)

                    Exit For
                End If
            Next
        Next

        Dim clkadd, fastethoperstate(), fastethprtstate(), dplextype(), speed() As String, i, j As Integer, portadd() As String
        ' The same fixed counters block is appended under Vlan 1 and under every port.
        clkadd = tmpintcont()

        fastethoperstate = fnd_fastethlinestate()                       'always has 12 nos of value
        fastethprtstate = fnd_fastethprotstate()
        dplextype = fnd_fasteth_duplextype()
        speed = fnd_fasteth_speed()
        ' All five arrays are read with the same index i, so each helper must return at least as
        ' many entries as fastethoperstate. Every shown helper returns twelve.
        portadd = fetchportaddr()
        j = 1

        buf = "Vlan 1 is " & vlanadmstate & " , line protocol is " & vlanprotstate & vbCrLf & " Hardware is CPU Interface, address is 0005.7428.6123 (bia  0005.7428.6123)" & vbCrLf & " MTU 1500 bytes, BW 1000000 Kbit, DLY 10 usec," & vbCrLf & _
            "    reliability 255/255, txload 1/255, rxload 1/255" & vbCrLf & " Auto-duplex, Auto-speed" & vbCrLf & clkadd & vbCrLf

        buffer = buf
        ' i runs from 0 to 11 over the array slots while j runs from 1 to 12 as the port number,
        ' so slot 0 is printed as FastEthernet0/1.
        For i = 0 To UBound(fastethoperstate)
            buf = "FastEthernet0/" & j & " is " & fastethoperstate(i) & " , line protocol is " & fastethprtstate(i) & vbCrLf & " Hardware is Fast Ethernet, address is  " & portadd(i) & " (bia " & portadd(i) & ")" & vbCrLf & " MTU 1500 bytes, BW 10000 Kbit, DLY 1000 usec," & vbCrLf & _
            "    reliability 255/255, txload 1/255, rxload 1/255" & vbCrLf & dplextype(i) & " -duplex ," & speed(i) & " -speed" & vbCrLf & clkadd

            intbuf = intbuf + buf
            j = j + 1
        Next

        buffer = buffer + intbuf
        buffer1 = buffer & vbCrLf
    End Sub

    ''' <summary>
    ''' Returns constant counter text. Nothing in it depends on the device or the database.
    ''' </summary>
    Private Function tmpintcont() As String
        Dim buf As String
        buf = " Encapsulation ARPA, loopback not set" & vbCrLf & " ARP type: ARPA, ARP Timeout 04:00:00" & vbCrLf & " Last input 02:29:44, output never, output hang never" & vbCrLf & " Last clearing of ""show interface""" & "counters never" & vbCrLf & " Input queue: 0/75/0/0 (size/max/drops/flushes); Total output drops: 0" & vbCrLf & " Queueing strategy: fifo" & vbCrLf & " Output queue :0/40 (size/max)" & vbCrLf & " 5 minute input rate 0 bits/sec, 0 packets/sec" & vbCrLf & " 5 minute output rate 0 bits/sec, 0 packets/sec" & vbCrLf & "     269 packets input, 71059 bytes, 0 no buffer" & vbCrLf & "     Received 6 broadcasts, 0 runts, 0 giants, 0 throttles" & vbCrLf & "     0 input errors, 0 CRC, 0 frame, 0 overrun, 0 ignored" & vbCrLf & "     7290 packets output, 429075 bytes, 0 underruns" & vbCrLf & "     0 output errors, 3 interface resets" & vbCrLf & "     0 output buffer failures, 0 output buffers swapped out" & vbCrLf
        tmpintcont = buf
    End Function

    ''' <summary>
    ''' Reads FastEthernet0/1_speed through FastEthernet0/12_speed into slots 0 to 11, using i as
    ''' the port number and j as the slot. A port with no matching row or column leaves Nothing in
    ''' its slot, and disp_switchintdet prints that as an empty string.
    ''' </summary>
    Private Function fnd_fasteth_speed() As String()
        Dim speed(11) As String
        Dim i, j As Integer
        Dim sql_text As String
        Dim da As OleDbDataAdapter
        Dim dt As New DataTable

        i = 1
        j = 0
        Dim int_speed As String
        Do While j <= 11
            int_speed = "FastEthernet0/" & i & "_speed"
            sql_text = "select * from " & rvblestble & " where Config_Variable = '" & int_speed & "' "
            da = New OleDbDataAdapter(sql_text, con)
            da.Fill(dt)
            For Each dr As DataRow In dt.Rows
                For Each dc As DataColumn In dt.Columns
                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        speed(j) = dr(dc)

                        Exit For
                    End If
                Next
            Next
            i = i + 1
            dt.Rows.Clear()
            j = j + 1
        Loop

        Return speed
    End Function
    ''' <summary>
    ''' Returns twelve fixed address strings, slot 0 for port 1. The values are the same for every
    ''' device.
    ''' </summary>
    Private Function fetchportaddr() As String()
        Dim portaddr(11) As String

        portaddr(0) = "0005.6231.2512"
        portaddr(1) = "0005.3287.1045"
        portaddr(2) = "0005.6213.5612"
        portaddr(3) = "0005.8123.4578"
        portaddr(4) = "0005.7946.4876"
        portaddr(5) = "0005.8475.2548"
        portaddr(6) = "0005.2987.9871"
        portaddr(7) = "0005.4894.2187"
        portaddr(8) = "0005.8974.3014"
        portaddr(9) = "0005.6710.9127"
        portaddr(10) = "0005.7732.8847"
        portaddr(11) = "0005.6698.4475"
        Return portaddr
    End Function

    ''' <summary>
    ''' Follows the same scheme as fnd_fasteth_speed, but with the roles of i and j swapped: j is
    ''' the port number in the key and i is the slot.
    ''' </summary>
    Private Function fnd_fastethlinestate() As String()
        Dim linestate(11) As String
        Dim i, j As Integer
        Dim sql_text As String
        Dim da As OleDbDataAdapter
        Dim dt As New DataTable

        j = 1
        i = 0
        Dim fastint As String
        Do While i <= 11
            fastint = "FastEthernet0/" & j & "_line"
            sql_text = "select * from " & rvblestble & " where Config_Variable = '" & fastint & "' "
            da = New OleDbDataAdapter(sql_text, con)
            da.Fill(dt)
            For Each dr As DataRow In dt.Rows
                For Each dc As DataColumn In dt.Columns
                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        linestate(i) = dr(dc)

                        Exit For
                    End If
                Next
            Next
            j = j + 1
            dt.Rows.Clear()
            i = i + 1
        Loop

        Return linestate
    End Function

    ''' <summary>
    ''' Collects the FastEthernet0/N_prot values, port N into slot N-1, for the line-protocol text
    ''' in disp_switchintdet.
    ''' </summary>
    Private Function fnd_fastethprotstate() As String()
        Dim prtstate(11) As String
        Dim i, j As Integer
        Dim sql_text As String
        Dim da As OleDbDataAdapter
        Dim dt As New DataTable

        j = 1
        i = 0
        Dim fnthprt As String
        Do While i <= 11
            fnthprt = "FastEthernet0/" & j & "_prot"
            sql_text = "select * from " & rvblestble & " where Config_Variable = '" & fnthprt & "' "
            da = New OleDbDataAdapter(sql_text, con)
            da.Fill(dt)
            For Each dr As DataRow In dt.Rows
                For Each dc As DataColumn In dt.Columns
                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        prtstate(i) = dr(dc)

                        Exit For
                    End If
                Next
            Next
            j = j + 1
            dt.Rows.Clear()
            i = i + 1
        Loop

        Return prtstate
    End Function
    ''' <summary>
    ''' Collects the FastEthernet0/N_dtype values into slots 0 to 11. disp_switchintdet prints each
    ''' one followed by " -duplex ,".
    ''' </summary>
    Private Function fnd_fasteth_duplextype() As String()
        Dim dptype(11) As String
        Dim sql_text, fethdp As String
        Dim da As OleDbDataAdapter
        Dim dt As New DataTable
        Dim i, j As Integer

        i = 1
        j = 0
        Do While j <= 11
            fethdp = "FastEthernet0/" & i & "_dtype"
            sql_text = "select * from " & rvblestble & " where Config_Variable = '" & fethdp & "' "
            da = New OleDbDataAdapter(sql_text, con)
            da.Fill(dt)
            For Each dr As DataRow In dt.Rows
                For Each dc As DataColumn In dt.Columns
                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        dptype(j) = dr(dc)

                        Exit For
                    End If
                Next
            Next
            i = i + 1
            dt.Rows.Clear()
            j = j + 1
        Loop

        Return dptype
    End Function

End Module
