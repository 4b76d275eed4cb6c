' Builds router-style text reports of access lists, ARP entries and CDP settings and neighbours by
' querying an OLE DB database through the connection con. The display subs take the current device
' name from deviceused, build a header plus one formatted line per matching row, and replace
' buffer1 with the finished text ending in a line break. The two access-list functions return
' their text to the caller instead. CDP timer values are stored in the rvblestble table with one
' row per setting, named in Config_Variable, and one column per device, so fetchcdpsend,
' fetchcdpholdtime and disp_routercdpdet find a value by matching a column name to a device name.
' disp_routerarpdet and disp_routercdpneighdet open inner readers while the outer reader is still
' open, closing each inner one before the next row.
Imports System.Data.OleDb

Partial Module Modcon


    Private Function fetchextendedacclistdet(ByVal dev_id As Integer) As String
        Dim rno As Integer
        Dim leadingrule, Inaddr, outaddr, protty, protno, ipaddr As String
        Dim ipaddr1, protcode As String
        Dim allowrule, strrule As Boolean
        Dim protport, accno As Integer
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim strresult As String = ""

        ' leadingrule is only overwritten when a row sets one of the two flags, so a row with
        ' neither flag reuses the previous row's word, or the empty string on the first row.
        leadingrule = ""

        cmd = New OleDbCommand("select * from Ext_Aclist where ref_device = " & dev_id, con)
        reader = cmd.ExecuteReader

        Do While reader.Read()

            ' Columns are read by position, so these assignments depend on the table's column
            ' order; a null column cannot convert to these String, Integer or Boolean variables
            ' and raises an exception.
            accno = reader.Item(0)
            allowrule = reader.Item(1)
            strrule = reader.Item(2)
            Inaddr = reader.Item(3)
            outaddr = reader.Item(4)
            protty = reader.Item(5)
            protno = reader.Item(6)
            rno = reader.Item(7)
            ipaddr = reader.Item(8)
            ipaddr1 = reader.Item(9)
            protcode = reader.Item(10)
            protport = reader.Item(11)

            ' When both flags are set, "permit" wins, because the deny flag is only checked when
            ' allowrule is false.
            If allowrule = True Then
                leadingrule = "permit"
            ElseIf strrule = True Then
                leadingrule = "deny"
            End If


            ' Both address pairs are "any", so only Inaddr is printed; for example, Inaddr "ip"
            ' with the permit flag set gives "permit ip any any", and protocol code and port are
            ' dropped.
            If outaddr = "0.0.0.0" And protty = "255.255.255.255" And ipaddr = "0.0.0.0" And ipaddr1 = "255.255.255.255" Then
                strresult = strresult & vbCrLf & "Extended IP access-list " & accno & vbCrLf & leadingrule & " " & Inaddr & " any any"

            ElseIf outaddr = "0.0.0.0" And protty = "255.255.255.255" And ipaddr1 = "0.0.0.0" Then

                If protcode <> "UA" Then


                    strresult = strresult & vbCrLf & "Extended IP access-list " & accno & vbCrLf & leadingrule & " " & Inaddr & " any host " & ipaddr _
& " " & protcode & " " & protport

                ElseIf protcode = "UA" Then


                    strresult = strresult & vbCrLf & "Extended IP access-list " & accno & vbCrLf & leadingrule & " " & Inaddr & " any host " & ipaddr


                End If
            ElseIf ipaddr = "0.0.0.0" And ipaddr1 = "255.255.255.255" And protty = "0.0.0.0" Then

                If protcode <> "UA" Then


                    strresult = strresult & vbCrLf & "Extended IP access-list " & accno & vbCrLf & leadingrule & " " & Inaddr & _
" host " & outaddr & " any " & protcode & " " & protport

                ElseIf protcode = "UA" Then
                    strresult = strresult & vbCrLf & "Extended IP access-list " & accno & vbCrLf & leadingrule & " " & Inaddr & _
" host " & outaddr & " any"

                End If
            ElseIf ipaddr = "0.0.0.0" And ipaddr1 = "255.255.255.255" And protty <> "0.0.0.0" Then

                ' The second pair is "any" but protty holds a mask, so outaddr and protty print as
                ' an address and mask.
                If protcode <> "UA" Then

                    strresult = strresult & vbCrLf & "Extended IP access-list " & accno & vbCrLf & leadingrule & " " & Inaddr & _
" " & outaddr & " " & protty & " any " & protcode & " " & protport
                ElseIf protcode = "UA" Then
                    strresult = strresult & vbCrLf & "Extended IP access-list " & accno & vbCrLf & leadingrule & " " & Inaddr & _
" " & outaddr & " " & protty & " any"

                End If
            Else

                ' No "any" pattern matched, so all four address fields print as they are, followed
                ' by the code and port unless protcode is "UA".
                If protcode <> "UA" Then

                    strresult = strresult & vbCrLf & "Extended IP access-list " & accno & vbCrLf & leadingrule & " " & Inaddr & " " & outaddr & " " & protty & _
                                " " & ipaddr & " " & ipaddr1 & " " & protcode & " " & protport

                ElseIf protcode = "UA" Then
                    strresult = strresult & vbCrLf & "Extended IP access-list " & accno & vbCrLf & leadingrule & " " & Inaddr & " " & outaddr & " " & protty & _
                                " " & ipaddr & " " & ipaddr1
                End If
            End If
        Loop

        reader.Close()

        ' Each block starts with vbCrLf, so a non-empty result begins with a line break; with no
        ' rows the result is "".
        Return strresult
    End Function

    ''' <summary>
    ''' Takes the list name from the first Namd_Aclist row of the device, then emits a header plus
    ''' one rule line for every Namd_Aclist_Det row of that device.
    ''' </summary>
    Private Function fetchnamedacclistdet(ByVal dev_id As Integer) As String
        Dim rno As String
        Dim leadingrule, allipaddr, allwldmask As String
        Dim strrulename As String
        Dim accno As Integer
        Dim allowrule As Boolean
        Dim deyna As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim prottyy As String
        Dim sousubmask, protop, prottop, protcodee As String
        Dim strresult As String = ""
        Dim sourp As String = ""
        strrulename = ""
        leadingrule = ""

        cmd = New OleDbCommand("select * from Namd_Aclist where ref_dev =" & dev_id, con)
        reader = cmd.ExecuteReader

        ' Only column 0 of the first row is used; with no rows strrulename stays "", and the
        ' headers print with a blank name.
        If reader.HasRows Then
            reader.Read()
            strrulename = reader.Item(0)

        End If
        reader.Close()


        cmd = New OleDbCommand("select * from Namd_Aclist_Det where ref_dev = " & dev_id, con)
        reader = cmd.ExecuteReader

        Do While reader.Read()
            ' Detail columns are read by position, so these assignments depend on the table's
            ' column order.
            allowrule = reader.Item(0)
            deyna = reader.Item(1)
            accno = reader.Item(0)
            prottyy = reader.Item(2)
            sourp = reader.Item(3)
            sousubmask = reader.Item(4)
            protop = reader.Item(5)
            prottop = reader.Item(6)
            allipaddr = reader.Item(7)
            allwldmask = reader.Item(8)
            protcodee = reader.Item(9)
            rno = reader.Item(10)

            ' Same flag rule as the extended list: permit wins when both are set, and a row with
            ' neither flag keeps the previous word.
            If allowrule = True Then
                leadingrule = "permit"
            ElseIf deyna = True Then
                leadingrule = "deny"
            End If

            ' "any any" is printed only when both address pairs are the "any" pattern.
            If sourp = "0.0.0.0" And sousubmask = "255.255.255.255" And allipaddr = "0.0.0.0" And allwldmask = _
                                   "255.255.255.255" Then
                strresult = strresult & vbCrLf & "Extended IP access list " & strrulename & vbCrLf & leadingrule & " " & prottyy & " any any"


            Else

                ' Every other row prints "host sourp" followed by allipaddr and allwldmask;
                ' sousubmask, protop, prottop and protcodee are not part of the line.
                strresult = strresult & vbCrLf & "Extended IP access list " & strrulename & vbCrLf & leadingrule & " " & prottyy & " host " & sourp & " " & allipaddr _
                                    & " " & allwldmask

            End If
        Loop

        reader.Close()

        Return strresult
    End Function

    ''' <summary>
    ''' Resolves the device number, then writes one ARP line for each interface of the device, using
    ''' the first ARP row stored for that interface.
    ''' </summary>
    Private Sub disp_routerarpdet()
        Dim strarpaddr, strhwaddr As String
        Dim iidevice As Integer
        Dim cmd As OleDbCommand
        Dim reader, arpreader As OleDbDataReader

        strarpaddr = ""
        strhwaddr = ""
        Dim buffer5 As String = ""

        buffer5 = "Protocol   Address           Age (min)  Hardware Addr     Type   Interface"


        ' A null deviceused is passed as "". If no device matches, iidevice stays 0 and the ARP
        ' queries look for ref = 0.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = cmd.ExecuteReader

        If reader.HasRows Then
            reader.Read()
            iidevice = reader.Item(0)
        End If
        reader.Close()


        ' Interfaces are selected by joining on the device name again, not by iidevice, and
        ' riptbl.ref is matched to dev_no.
        cmd = New OleDbCommand("SELECT [" & riptbl & "].[int_name],[" & riptbl & "].[ip],[" & riptbl & "].[mac_addr]" _
                               & " FROM " & rdevtble _
                               & " INNER JOIN " & riptbl _
                               & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]" _
                               & " where [" & rdevtble & "].[dev_name] = ?", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))

        reader = cmd.ExecuteReader

        While reader.Read()
            interface_type = reader.Item(0)
            cmd = New OleDbCommand("select * from ARP where int_name = ? and ref = " & iidevice, con)
            cmd.Parameters.AddWithValue("?", interface_type)
            arpreader = cmd.ExecuteReader

            ' An interface with no ARP row prints "UA" in both columns. Otherwise columns 1 and 2
            ' of the first ARP row are used.
            If arpreader.HasRows = False Then
                strarpaddr = "UA"
                strhwaddr = "UA"
            ElseIf arpreader.HasRows = True Then
                arpreader.Read()
                strarpaddr = arpreader.Item(1)
                strhwaddr = arpreader.Item(2)
            End If
            arpreader.Close()

            buffer5 = buffer5 & vbCrLf & "Internet   " & strarpaddr & Space(18 - Len(strarpaddr)) _
                                   & "120        " _
                                   & strhwaddr & Space(18 - Len(strhwaddr)) _
                                   & "ARPA   " & interface_type

        End While

        reader.Close()


        ' buffer1 is replaced rather than appended to, so it holds only this report.
        buffer1 = buffer5 & vbCrLf

    End Sub


    ''' <summary>
    ''' Lists CDP neighbours. For each interface of the current device with nw_protocol 'd' and
    ''' int_status yes, it reads the next-hop device and interface names. It prints a line only when
    ''' that neighbour exists in the device table and has an interface of that name with a nonzero
    ''' status.
    ''' </summary>
    Private Sub disp_routercdpneighdet()
        Dim intint As Integer
        Dim strtmpdevname As String
        Dim cdphtinter, cdpplatfm As String
        Dim cmd As OleDbCommand
        Dim reader, reader1, readere As OleDbDataReader
        Dim strres As String = ""

        intint = 0

        strres = "Capability Codes: R - Router, T - Trans Bridge, B - Source Route Bridge " & vbCrLf & "S -Switch, H - Host, i - IGMP, r - Repeater " & vbCrLf & "Device ID      Local Intrfce         HoldTime   Capability   Platform    Port ID"

        cmd = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip FROM " & rdevtble _
                               & " INNER JOIN " & riptbl _
                               & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]" _
                               & " where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[nw_protocol] = 'd' and [" & riptbl & "].[int_status] = yes ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))

        reader = cmd.ExecuteReader

        Do While reader.Read()

            interface_type = reader.Item(1)
            strtmpdevname = reader.Item(0)

            ' Next hops that are empty or "UA" are skipped without a lookup.
            If strtmpdevname <> "" And strtmpdevname <> "UA" Then

                ' The hold time comes from the neighbour's own column in rvblestble, and the
                ' platform from its Dev_cat in the Device table.
                cdphtinter = fetchcdpholdtime(strtmpdevname)
                cdpplatfm = fetchdevplatform(strtmpdevname)

                cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
                cmd.Parameters.AddWithValue("?", strtmpdevname)
                reader1 = cmd.ExecuteReader

                ' reader1 is closed before skipping, so an unknown neighbour name leaves no open
                ' reader behind.
                If reader1.Read() = False Then
                    reader1.Close()
                    Continue Do
                End If

                ' Column 0 of the device table is used as the device number that riptbl.ref refers
                ' to.
                intint = (reader1.Item(0))
                reader1.Close()

                ' interface_type holds the next-hop interface name, so the neighbour's interface
                ' is matched by that name. The same name is printed as both Local Intrfce and Port
                ' ID.
                cmd = New OleDbCommand("select int_status from " & riptbl & " where int_name=? and ref=" & intint, con)
                cmd.Parameters.AddWithValue("?", interface_type)

                readere = cmd.ExecuteReader

                Dim hasintrow As Boolean = readere.Read()


                ' AndAlso keeps Item(0) from being read when the query returned no row. Device
                ' names are padded to 15 characters, with Math.Max giving no padding to longer
                ' names; for example, "R2" gets 13 spaces. Capability is always "R".
                If hasintrow AndAlso readere.Item(0) <> 0 Then
                    strres = strres & vbCrLf & strtmpdevname & Space(Math.Max(0, 15 - Len(strtmpdevname))) & interface_type & Space(22 - Len(interface_type)) _
                        & cdphtinter & Space(11 - Len(cdphtinter)) & "R             " _
                        & cdpplatfm & Space(11 - Len(cdpplatfm)) & interface_type
                End If
                readere.Close()
            End If

        Loop

        reader.Close()

        buffer1 = strres & vbCrLf

    End Sub


    ''' <summary>
    ''' Returns Dev_cat from the first Device row whose Device_Name equals devname, or "" when there
    ''' is none; a null devname is passed as "".
    ''' </summary>
    Private Function fetchdevplatform(ByVal devname As String) As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim retpltfm As String
        retpltfm = ""

        cmd = New OleDbCommand("select Dev_cat from Device where Device_Name = ?", con)
        cmd.Parameters.AddWithValue("?", If(devname, ""))

        reader = cmd.ExecuteReader

        If reader.HasRows = True Then
            reader.Read()

            retpltfm = reader.Item(0)

        End If
        reader.Close()

        Return retpltfm

    End Function

    ''' <summary>
    ''' Writes one CDP status block for each joined int_device/int_det row of the current device,
    ''' taking positional columns 3 (name), 6 (state), 7 (line protocol), 11 (encapsulation) and 13
    ''' (the setting tested against "disabled").
    ''' </summary>
    Private Sub disp_routercdpinterfacedet()
        Dim strcdpsendtime, strcdpholdtime As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim straddminnimnt As String
        Dim strres As String = ""

        strcdpsendtime = ""
        strcdpholdtime = ""
        straddminnimnt = ""
        cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = cmd.ExecuteReader

        Do While reader.Read()

            ' Both timers are looked up again on every row even though they depend only on
            ' deviceused.
            strcdpsendtime = fetchcdpsend()
            strcdpholdtime = fetchcdpholdtime(deviceused)
            straddminnimnt = reader.Item(13)

            ' When column 13 is "disabled", the fixed values 180 and 60 replace the looked-up
            ' timers.
            If straddminnimnt = "disabled" Then
                strcdpholdtime = "180"
                strcdpsendtime = "60"
            End If

            strres = strres & vbCrLf & reader.Item(3) & " is " & reader.Item(6) & " , line protocol is " & reader.Item(7) & " ,Encapsulation " & reader.Item(11) & vbCrLf & _
                "Sending CDP packets every " & strcdpsendtime & vbCrLf & "Holdtime is " & strcdpholdtime & " seconds"
        Loop

        reader.Close()

        buffer1 = strres & vbCrLf
    End Sub

    ''' <summary>
    ''' Loads every cdp_send row and returns the value in the column whose name equals deviceused,
    ''' ignoring case. Exit For leaves only the column loop, so with several rows the last row's
    ''' match wins. With no matching column the result is Nothing.
    ''' </summary>
    Private Function fetchcdpsend() As String
        Dim cdpptdatasend As New DataTable
        Dim cdptableadmin1 As OleDbDataAdapter
        Dim Datarowadmin As DataRow
        Dim datacolumnadmin As DataColumn
        Dim strtmppp As String
        cdptableadmin1 = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'cdp_send' ", con)
        cdptableadmin1.Fill(cdpptdatasend)
        For Each Datarowadmin In cdpptdatasend.Rows
            For Each datacolumnadmin In cdpptdatasend.Columns
                If StrComp(datacolumnadmin.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    strtmppp = Datarowadmin(datacolumnadmin)
                    Exit For
                End If
            Next
        Next

        Return strtmppp

    End Function

    ''' <summary>
    ''' Same lookup as fetchcdpsend, but for cdp_holdtime and the device name passed in, so
    ''' neighbours can be looked up as well as the current device.
    ''' </summary>
    Private Function fetchcdpholdtime(ByVal strtmpdevname As String) As String
        Dim cdpptdatasend As New DataTable
        Dim cdpptadapterpp As OleDbDataAdapter
        Dim Datarowadmin As DataRow
        Dim datacolumnadmin As DataColumn
        Dim strtmppenddhold As String


        cdpptadapterpp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'cdp_holdtime' ", con)
        cdpptadapterpp.Fill(cdpptdatasend)
        For Each Datarowadmin In cdpptdatasend.Rows
            For Each datacolumnadmin In cdpptdatasend.Columns
                If StrComp(datacolumnadmin.ColumnName, strtmpdevname, CompareMethod.Text) = 0 Then
                    strtmppenddhold = Datarowadmin(datacolumnadmin)
                    Exit For
                End If
            Next
        Next

        Return strtmppenddhold

    End Function

    ''' <summary>
    ''' The counters are fixed text and are not read from the database.
    ''' </summary>
    Private Sub disp_routercdptrafficdet()
        Dim strcdptrafmies As String = ""

        strcdptrafmies = "Total Packets output: 445, Input: 350" & vbCrLf & _
            "Hdr syntax: 0, Chksum error: 0, Encaps failed: 3" & vbCrLf & _
            "No memory: 0, Invalid packet: 0, Fragmented: 0" & vbCrLf & _
            "CDP version 1 advertisements output:352,input:146"

        buffer1 = strcdptrafmies & vbCrLf

    End Sub


    ''' <summary>
    ''' When check_cdpenabled returns True, reads the send interval, hold time and CDPv2 advertise
    ''' setting for the current device into one summary. Otherwise it reports that CDP is not
    ''' enabled.
    ''' </summary>
    Private Sub disp_routercdpdet()
        Dim strcdpsendtime, strcdpholdtime, strcdpadvrtise As String
        Dim cdptimedent As New DataTable
        Dim cdptableadmin As OleDbDataAdapter
        Dim Datarowadmin, DatarowadminNad, Datarowadmincdp As DataRow
        Dim datacolumnadmin, datacolumnadminNad, datacolumnadmincdp As DataColumn
        Dim strres As String = ""
        strcdpsendtime = ""
        strcdpholdtime = ""
        strcdpadvrtise = ""
        If check_cdpenabled() Then

            cdptableadmin = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'cdp_send' ", con)
            cdptableadmin.Fill(cdptimedent)

            For Each Datarowadmin In cdptimedent.Rows
                For Each datacolumnadmin In cdptimedent.Columns
                    If StrComp(datacolumnadmin.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        strcdpsendtime = Datarowadmin(datacolumnadmin)
                        Exit For
                    End If
                Next
            Next

            ' Clearing the rows keeps the columns. The next Fill then holds only the next
            ' setting's rows, so its scan cannot match a value left over from the previous
            ' setting.
            cdptimedent.Rows.Clear()

            cdptableadmin = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'cdp_holdtime' ", con)
            cdptableadmin.Fill(cdptimedent)
            For Each DatarowadminNad In cdptimedent.Rows
                For Each datacolumnadminNad In cdptimedent.Columns
                    If StrComp(datacolumnadminNad.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        strcdpholdtime = DatarowadminNad(datacolumnadminNad)
                        Exit For
                    End If
                Next
            Next
            cdptimedent.Rows.Clear()

            cdptableadmin = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'cdp_advertise' ", con)
            cdptableadmin.Fill(cdptimedent)
            For Each Datarowadmincdp In cdptimedent.Rows
                For Each datacolumnadmincdp In cdptimedent.Columns
                    If StrComp(datacolumnadmincdp.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        strcdpadvrtise = Datarowadmincdp(datacolumnadmincdp)
                        Exit For
                    End If
                Next
            Next

            cdptimedent.Rows.Clear()

            ' A setting with no column for deviceused prints as an empty value here.
            strres = "Global CDP information:" & vbCrLf & "Sending CDP packets every " & strcdpsendtime & " seconds" & vbCrLf & "Sending a holdtime value of " & strcdpholdtime & " seconds" _
            & vbCrLf & "sending CDPV2 advertisements is " & strcdpadvrtise
            buffer1 = strres & vbCrLf
        Else
            strres = "% CDP is not enabled"
            buffer1 = strres & vbCrLf
        End If

    End Sub
End Module
