' Builds the text of router show commands (sessions, users, protocols and access lists) from OleDb
' tables and leaves it in the module-level buffer1. Each method reads the shared connection con,
' the current device name deviceused and the table-name variables rvblestble, rdevtble and riptbl.
' Values are found by column name in a variables table, then a device row gives the index used to
' filter the route and access-list tables. Columns are aligned by padding each value with
' Space(width - Len(value)), so a value must not be longer than its width, because Space raises an
' ArgumentException for a negative count.
Imports System.Data.OleDb
Imports System.Data.DataRow
Imports System.Data.DataTable
Imports System.Data.DataColumn
Partial Module Modcon
    ''' <summary>
    ''' Writes a session table for deviceused with up to three rows, one for each stored telnet
    ''' host, and each row shows that host's session id, name and route address.
    ''' </summary>
    Private Sub disp_routersessiondet()
        Dim ComLine, ComData, ComOutput As String
        Dim NatHostreplyinside, NatHostreplyoutside As String
        Dim NatHostinside, NatHostoutside As String
        Dim TelnetHostList1, Telnetdata As String
        Dim TelnetHostList2 As String
        Dim TelnetHostList3 As String
        Dim tablename As DataTable
        Dim data As String
        Dim insideconvtbl, outsideconvtbl As String
        Dim routerindex As Integer
        Dim reader As OleDbDataReader
        Dim command As OleDbCommand
        Dim dataadapt As OleDbDataAdapter
        Dim row As DataRow
        Dim col As DataColumn
        Dim row1 As DataRow
        Dim col1 As DataColumn
        Dim row2 As DataRow
        Dim col2 As DataColumn
        Dim row3 As DataRow
        Dim col3 As DataColumn
        Dim row4 As DataRow
        Dim col4 As DataColumn
        Dim row5 As DataRow
        Dim col5 As DataColumn
        Dim ComSplit As String() = Nothing
        NatHostinside = ""
        NatHostoutside = ""
        NatHostreplyinside = ""
        NatHostreplyoutside = ""
        TelnetHostList1 = ""
        TelnetHostList2 = ""
        TelnetHostList3 = ""
        Telnetdata = ""
        tablename = New DataTable()
        routerindex = 0
        data = ""
        ' The header's column starts (0, 7, 17 and 32) match the padding widths 7, 10 and 15 used
        ' for each row below.
        ComData = "Conn   Host      Address        Byte  Idle  Conn Name "
        ''telnethost1
        dataadapt = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telneted_host1' ", con)
        ' The variables table keeps one column per device name, so the value is read from the
        ' column whose name matches deviceused, ignoring case. Only the first returned row is
        ' examined, and if no column matches, the host stays "".
        dataadapt.Fill(tablename)
        For Each row In tablename.Rows
            For Each col In tablename.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    TelnetHostList1 = CStr(row(col))
                    Exit For
                End If
            Next col
            Exit For
        Next row
        ' Only the rows are cleared, so the next Fill adds its rows under the same columns and
        ' each loop sees one query's data.
        tablename.Rows.Clear()
        ''telnethost2
        dataadapt = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telneted_host2' ", con)
        dataadapt.Fill(tablename)
        For Each row1 In tablename.Rows
            For Each col1 In tablename.Columns
                If StrComp(col1.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    TelnetHostList2 = CStr(row1(col1))
                    Exit For
                End If
            Next col1
            Exit For
        Next row1
        tablename.Rows.Clear()
        ''telnethost3
        dataadapt = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telneted_host3' ", con)
        dataadapt.Fill(tablename)
        For Each row2 In tablename.Rows
            For Each col2 In tablename.Columns
                If StrComp(col2.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    TelnetHostList3 = CStr(row2(col2))
                    Exit For
                End If
            Next col2
            Exit For
        Next row2
        tablename.Rows.Clear()
        ''telnetsession_id
        dataadapt = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' ", con)
        ' Session ids are stored in columns named after the telnet hosts, so each host name found
        ' above selects its own id. An empty host matches no column and leaves the id "".
        dataadapt.Fill(tablename)
        For Each row3 In tablename.Rows
            For Each col3 In tablename.Columns
                If StrComp(col3.ColumnName, TelnetHostList1, CompareMethod.Text) = 0 Then
                    NatHostinside = CStr(row3(col3))
                    Exit For
                End If
            Next col3
            Exit For
        Next row3
        tablename.Rows.Clear()
        dataadapt = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' ", con)
        dataadapt.Fill(tablename)
        For Each row4 In tablename.Rows
            For Each col4 In tablename.Columns
                If StrComp(col4.ColumnName, TelnetHostList2, CompareMethod.Text) = 0 Then
                    NatHostreplyinside = CStr(row4(col4))
                    Exit For
                End If
            Next col4
            Exit For
        Next row4
        tablename.Rows.Clear()
        dataadapt = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' ", con)
        dataadapt.Fill(tablename)
        For Each row5 In tablename.Rows
            For Each col5 In tablename.Columns
                If StrComp(col5.ColumnName, TelnetHostList3, CompareMethod.Text) = 0 Then
                    NatHostreplyoutside = CStr(row5(col5))
                    Exit For
                End If
            Next col5
            Exit For
        Next row5
        tablename.Rows.Clear()
        ' The first row is always printed, either with looked-up values or, in the Else branch,
        ' with "nill" placeholders.
        If (TelnetHostList1 <> "nill") And (TelnetHostList1 <> "") _
        And ((NatHostinside <> "") And (NatHostinside <> "nill")) Then
            ''find the outside global address
            command = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            command.Parameters.AddWithValue("@dev_name", TelnetHostList1)
            reader = command.ExecuteReader()
            ' The host must exist in the device table, because Read is not checked and reader(0)
            ' fails when no row is returned.
            reader.Read()
            routerindex = CInt(reader(0))
            reader.Close()
            ' The device index is joined into the SQL text as a number, and only the next-hop name
            ' is passed as a parameter.
            command = New OleDbCommand("SELECT * from " & riptbl & " where next_hop_devname = ? and ref = " & routerindex & "   ", con)
            command.Parameters.AddWithValue("@next_hop_devname", If(deviceused, ""))
            reader = command.ExecuteReader()
            If reader.HasRows Then
                reader.Read()
                ' Column 3 of the route whose next hop is deviceused is shown as the address. With
                ' no matching route, the address is left blank.
                outsideconvtbl = CStr(reader(3))
            End If
            reader.Close()
        Else
            outsideconvtbl = "nill"
            TelnetHostList1 = "nill"
        End If
        ' For example, a session id "5", a host "R1" and an 11-character address are padded by 6,
        ' 8 and 4 spaces, so they start at columns 0, 7 and 17 and "0     0     " starts at column
        ' 32, under the header.
        ComData = ComData & vbCrLf & NatHostinside _
        & Space(7 - Len(NatHostinside)) & TelnetHostList1 _
        & Space(10 - Len(TelnetHostList1)) & outsideconvtbl & Space(15 - Len(outsideconvtbl)) & "0     0     " & TelnetHostList1
        ' The second and third rows are added only when the host and its session id are both set.
        ' They are left out entirely rather than shown as "nill".
        If (TelnetHostList2 <> "") And (TelnetHostList2 <> "nill") _
        And ((NatHostreplyinside <> "") And (NatHostreplyinside <> "nill")) Then
            ''find the outside global address
            command = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            command.Parameters.AddWithValue("@dev_name", TelnetHostList2)
            ' The value is reset here so that an address from the previous row is not printed when
            ' this host has no matching route.
            outsideconvtbl = ""
            reader = command.ExecuteReader()
            reader.Read()
            routerindex = CInt(reader(0))
            reader.Close()
            command = New OleDbCommand("SELECT * from " & riptbl & " where next_hop_devname = ? and ref = " & routerindex & "   ", con)
            command.Parameters.AddWithValue("@next_hop_devname", If(deviceused, ""))
            reader = command.ExecuteReader()
            If reader.HasRows Then
                reader.Read()
                outsideconvtbl = CStr(reader(3))
            End If
            reader.Close()
            ComData = ComData _
            & vbCrLf & NatHostreplyinside & Space(7 - Len(NatHostreplyinside)) & TelnetHostList2 _
            & Space(10 - Len(TelnetHostList2)) & outsideconvtbl & Space(15 - Len(outsideconvtbl)) & "0     0     " & TelnetHostList2
        End If
        If (TelnetHostList3 <> "") And (TelnetHostList3 <> "nill") _
        And ((NatHostreplyoutside <> "") And (NatHostreplyoutside <> "nill")) Then
            command = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            command.Parameters.AddWithValue("@dev_name", TelnetHostList3)
            outsideconvtbl = ""
            reader = command.ExecuteReader()
            reader.Read()
            routerindex = CInt(reader(0))
            reader.Close()
            command = New OleDbCommand("SELECT * from " & riptbl & " where next_hop_devname = ? and ref = " & routerindex & "   ", con)
            command.Parameters.AddWithValue("@next_hop_devname", If(deviceused, ""))
            reader = command.ExecuteReader()
            If reader.HasRows Then
                reader.Read()
                outsideconvtbl = CStr(reader(3))
            End If
            reader.Close()
            ComData = ComData _
            & vbCrLf & NatHostreplyoutside & Space(7 - Len(NatHostreplyoutside)) & TelnetHostList3 _
            & Space(10 - Len(TelnetHostList3)) & outsideconvtbl & Space(15 - Len(outsideconvtbl)) & "0     0     " & TelnetHostList3
        End If
        ' buffer1 is replaced, not appended to, so earlier output in it is discarded.
        buffer1 = ComData & vbCrLf
    End Sub
    ''' <summary>
    ''' Writes one user line for the session stored under deviceused. The address comes from the
    ''' first NAT entry when one exists and otherwise from the route toward deviceused.
    ''' </summary>
    Private Sub disp_routerusersdet()
        Dim ComLine As String
        Dim ComData As String = ""
        Dim tablename As New DataTable()
        Dim command As OleDbCommand
        Dim dataadapt As OleDbDataAdapter
        Dim data, DevName, replyinside As String
        Dim routerindex As Integer
        Dim reader As OleDbDataReader
        Dim row As DataRow
        Dim col As DataColumn
        data = ""
        routerindex = 0
        replyinside = ""
        ComData = "Line         User      Host(s)    Idle        Location"
        ''telnetsession_id
        dataadapt = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' ", con)
        dataadapt.Fill(tablename)
        For Each row In tablename.Rows
            For Each col In tablename.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    DevName = col.ColumnName
                    data = CStr(row(col))
                    Exit For
                End If
            Next col
            Exit For
        Next row
        tablename.Rows.Clear()
        ''find the dev_index
        command = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        ' The index is taken from prevdevused, not deviceused. If that device is not found,
        ' routerindex stays 0 and the route query then looks for ref = 0.
        command.Parameters.AddWithValue("@dev_name", If(prevdevused, ""))
        reader = command.ExecuteReader()
        If reader.Read() Then
            routerindex = CInt(reader(0))
        End If
        reader.Close()
        ' If there is no session value, or it is "nill", buffer1 is not changed at all.
        If (data <> "") And (data <> "nill") Then
            command = New OleDbCommand("SELECT * from " & riptbl & " where ref = " & routerindex & " and next_hop_devname =?", con)
            command.Parameters.AddWithValue("@next_hop_devname", If(deviceused, ""))
            reader = command.ExecuteReader()
            If reader.HasRows Then
                reader.Read()
                replyinside = CStr(reader(3))
            End If
            reader.Close()
            ' The sources are tried in a fixed order. The first inside_global row wins, then the
            ' first beg_in_global row of nat_pool, and the route address read above is kept only
            ' when both queries are empty.
            command = New OleDbCommand("select inside_global from " & tbl_nat_inout, con)
            reader = command.ExecuteReader()
            If reader.HasRows Then
                reader.Read()
                replyinside = CStr(reader(0))
                reader.Close()
            Else
                reader.Close()
                command = New OleDbCommand("select beg_in_global from nat_pool", con)
                reader = command.ExecuteReader()
                If reader.HasRows Then
                    reader.Read()
                    replyinside = CStr(reader(0))
                Else
                    replyinside = replyinside
                End If
                reader.Close()
            End If
            ' "*2 vty 0" plus five spaces is 13 characters, matching where "User" starts in the
            ' header. prevdevused padded to 10 then puts "idle" at column 23, under "Host(s)".
            ' This assignment replaces the header string, so only this line reaches buffer1.
            ComData = "*2 vty 0" & Space(5) & prevdevused & Space(10 - Len(prevdevused)) & "idle       00:00:00    " & replyinside
            buffer1 = ComData & vbCrLf
        End If
    End Sub

    ''' <summary>
    ''' Writes one status line for each interface of deviceused, below two fixed global lines.
    ''' </summary>
    Private Sub procto_showrouter_protocols()
        Dim ComLine, ComData As String
        Dim reader As OleDbDataReader
        Dim command As OleDbCommand
        Dim intname, int_protochanging_state, inteface_state, address, tcpsackenable As String
        Dim replyinside As String
        Dim replyoutside As String
        Dim dataadapt As OleDbDataAdapter
        Dim routerindex As Integer
        ComLine = ""
        ComData = ""
        ComData = "Global values:" & vbCrLf & "Internet Protocol routing is enabled"
        ' Each interface row is joined to its detail rows through int_index = ref. Every matching
        ' pair produces a line, in the order the reader returns them.
        command = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref" _
            & " where int_device.dev_name = ? ", con)
        command.Parameters.AddWithValue("@dev_name", If(deviceused, ""))

        reader = command.ExecuteReader()
        While reader.Read()
            ' interface_type is module-level, so after the loop it holds the last row's type, or
            ' its earlier value when no rows match.
            interface_type = CStr(reader(3))
            int_protochanging_state = CStr(reader(7))
            inteface_state = CStr(reader(8))
            ComData = ComData & vbCrLf & interface_type & " is " & int_protochanging_state _
            & " , line protocol is " & inteface_state
        End While
        reader.Close()

        buffer1 = ComData & vbCrLf
    End Sub
    ''' <summary>
    ''' Lists the standard access-list entries stored for deviceused, then adds the extended and
    ''' named list text produced for the same device index.
    ''' </summary>
    Private Sub disp_routeracclistdet()
        Dim reader As OleDbDataReader
        Dim command As OleDbCommand
        Dim isdeny As Boolean
        Dim ipaddr, permdeny As String
        Dim accno As Integer
        Dim aceno As Integer
        Dim tableobj4 As DataTable
        Dim aclproto As String
        Dim relaccno, deviceindex As Integer
        Dim col, col1 As DataColumn
        Dim row, row1 As DataRow
        Dim comdata, extendedacclistdata As String
        Dim devname As String
        Dim namedacclistdata As String
        comdata = ""
        extendedacclistdata = ""
        namedacclistdata = ""

        command = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no] " _
                                    & " FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        command.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        reader = command.ExecuteReader()
        ' If the device is not found, deviceindex keeps its default of 0 and the following query
        ' selects entries with ref_devce = 0.
        If reader.HasRows Then
            reader.Read()
            deviceindex = CInt(reader(0))
        End If
        reader.Close()

        command = New OleDbCommand("SELECT * FROM access_list where ref_devce = " & deviceindex, con)
        reader = command.ExecuteReader()
        ' Each entry prints its own "Standard IP access-list" heading, so several entries with one
        ' number repeat that heading.
        While reader.Read()
            accno = CInt(reader(0))
            ipaddr = CStr(reader(1))
            ' wild_mask is a module-level variable and keeps the last entry's mask after the loop.
            wild_mask = CStr(reader(2))
            isdeny = CBool(reader(3))
            If isdeny Then
                permdeny = "deny"
            Else
                permdeny = "permit"
            End If
            If ((ipaddr = "0.0.0.0") And (wild_mask = "255.255.255.255")) Then
                comdata = comdata & vbCrLf & "Standard IP access-list " & accno & "(compiled)" & vbCrLf
                comdata = comdata & vbCrLf & permdeny & " any"
            Else
                comdata = comdata & vbCrLf & "Standard IP access-list " & accno & "(compiled)" & vbCrLf
                comdata = comdata & vbCrLf & permdeny & " " & ipaddr & "  wildcard bits " & wild_mask
            End If
        End While
        reader.Close()
        ' Both helpers get the same device index, and their text is added only when it is
        ' non-empty, which avoids blank lines.
        extendedacclistdata = fetchextendedacclistdet(deviceindex)
        namedacclistdata = fetchnamedacclistdet(deviceindex)
        If extendedacclistdata <> "" Then
            comdata = comdata & vbCrLf & extendedacclistdata
        End If
        If namedacclistdata <> "" Then
            comdata = comdata & vbCrLf & namedacclistdata
        End If
        ' When no list of any kind has text, buffer1 keeps whatever it held before.
        If Trim(comdata) <> "" Then
            buffer1 = comdata & vbCrLf
        End If
    End Sub
End Module
