' Turns parsed router and switch configuration commands into inserts and updates on the database
' reached through the shared OleDb connection con. Most routines first resolve the current device,
' deviceused, to its number in rdevtble, then write rows keyed by that number.
' procto_store_protcolused has to run before the network and redistribution handlers, because they
' branch on the one-letter prot_used it sets. Network commands go from condto_endisprotocols into
' protocol_enable, which matches the network against each interface and, for OSPF, passes on to
' update_ospfnetworknum to spread area and backbone flags to neighbouring interfaces.
Imports System.Data.OleDb

Partial Module Modcon

#Region " Local Subroutines   "
    ''' <summary>
    ''' Classifies the split command by word count. A bare "redistribute static" or "redistribute
    ''' rip" of two words, or "redistribute ospf N" of three, is queued in redist_prot. Longer
    ''' forms, with at least five words (six for ospf), are stored at once as a redist_tbl row
    ''' flagged for the protocol code in prot_used.
    ''' </summary>
    Private Sub proctoupdate_eigrip_redistribution(ByVal qrec As String)
        Dim cmdx As OleDbCommand
        Dim refno As Integer
        Dim datarx As OleDbDataReader
        cmdx = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmdx.Parameters.AddWithValue("?", If(deviceused, ""))
        datarx = cmdx.ExecuteReader()
        If datarx.HasRows = True Then
            datarx.Read()
            ' The first column of the device row is taken as its number and becomes ref in
            ' redist_tbl; with no matching row refno stays 0.
            refno = datarx(0)
        End If
        datarx.Close()
        Dim words() As String
        words = Split(qrec, " ")
        If UBound(words) > 0 Then
            If words(0) = "redistribute" Then
                If words(1) = "static" And UBound(words) = 1 Then
                    ' The name is written at the last index and the array then grows by one, so
                    ' the final slot is always an empty spare for the next entry.
                    redist_prot(UBound(redist_prot)) = "static"
                    ReDim Preserve redist_prot(UBound(redist_prot) + 1)
                ElseIf words(1) = "static" And UBound(words) > 3 Then
                    ' The Boolean True is concatenated into the SQL text as the literal True,
                    ' which sets the statictoeigrp flag for this device and protocol.
                    cmdx = New OleDbCommand("insert into redist_tbl(nw_protocol,statictoeigrp,ref) values('" & prot_used & "'," & True & "," & refno & ")", con)
                    cmdx.ExecuteNonQuery()
                ElseIf words(1) = "rip" And UBound(words) = 1 Then
                    redist_prot(UBound(redist_prot)) = "rip"
                    ReDim Preserve redist_prot(UBound(redist_prot) + 1)
                ElseIf words(1) = "rip" And UBound(words) > 3 Then
                    cmdx = New OleDbCommand("insert into redist_tbl(nw_protocol,riptoeigrp,ref) values('" & prot_used & "'," & True & "," & refno & ")", con)
                    cmdx.ExecuteNonQuery()
                ElseIf words(1) = "ospf" And UBound(words) = 2 Then
                    redist_prot(UBound(redist_prot)) = "ospf"
                    ReDim Preserve redist_prot(UBound(redist_prot) + 1)
                ElseIf words(1) = "ospf" And UBound(words) > 4 Then
                    cmdx = New OleDbCommand("insert into redist_tbl(nw_protocol,ospftoeigrp,ref) values('" & prot_used & "'," & True & "," & refno & ")", con)
                    cmdx.ExecuteNonQuery()
                End If
            End If
        End If
    End Sub
    Private Sub proctoupdate_ospf_redistribution(ByVal qrec As String)
        Dim cmdx As OleDbCommand
        Dim refno As Integer
        Dim datarx As OleDbDataReader
        cmdx = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmdx.Parameters.AddWithValue("?", If(deviceused, ""))
        datarx = cmdx.ExecuteReader()
        If datarx.HasRows = True Then
            datarx.Read()
            refno = datarx(0)
        End If
        datarx.Close()
        Dim words() As String
        words = Split(qrec, " ")
        If UBound(words) > 0 Then
            ' Only commands of five or more words are recorded here; shorter redistribute lines
            ' into OSPF are not queued, unlike the EIGRP handler above.
            If words(0) = "redistribute" And UBound(words) >= 4 Then
                If words(1) = "static" Then
                    cmdx = New OleDbCommand("insert into redist_tbl(nw_protocol,statictoospf,ref) values('" & prot_used & "'," & True & "," & refno & ")", con)
                    cmdx.ExecuteNonQuery()
                ElseIf words(1) = "rip" Then
                    cmdx = New OleDbCommand("insert into redist_tbl(nw_protocol,riptoospf,ref) values('" & prot_used & "'," & True & "," & refno & ")", con)
                    cmdx.ExecuteNonQuery()
                ElseIf words(1) = "eigrp" Then
                    cmdx = New OleDbCommand("insert into redist_tbl(nw_protocol,eigrptoospf,ref) values('" & prot_used & "'," & True & "," & refno & ")", con)
                    cmdx.ExecuteNonQuery()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Maps the routing protocol in the second command word to the one-letter code kept in
    ''' prot_used; any other name leaves the previous code in place. For eigrp the AS number is
    ''' stored straight away as well.
    ''' </summary>
    Private Sub procto_store_protcolused()
        If scmds(1) = "rip" Then
            prot_used = "r"
        ElseIf scmds(1) = "ospf" Then
            prot_used = "o"
        ElseIf scmds(1) = "eigrp" Then
            prot_used = "e"
            update_eigrpasnum(query_rec)
        ElseIf scmds(1) = "bgp" Then
            prot_used = "b"
        End If
    End Sub
    ''' <summary>
    ''' Stores the third word of the command as the device's AS number, e.g. 100 from "router eigrp
    ''' 100"; the command needs at least three words for words(2) to exist. With no matching device
    ''' the row gets dev_no 0.
    ''' </summary>
    Private Sub update_eigrpasnum(ByVal qrec As String)
        Dim words() As String
        Dim cmdx As OleDbCommand
        Dim refno As Integer
        Dim datarx As OleDbDataReader

        words = Split(qrec, " ")
        cmdx = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmdx.Parameters.AddWithValue("?", If(deviceused, ""))
        datarx = cmdx.ExecuteReader()
        If datarx.HasRows = True Then
            datarx.Read()
            refno = datarx(0)

        End If
        datarx.Close()
        cmdx = New OleDbCommand("insert into eigrp_asnum(dev_no,As_Num) values (" & refno & ",?)", con)
        cmdx.Parameters.AddWithValue("?", words(2))
        cmdx.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Handles a network command under the current routing process. For rip, eigrp and bgp exactly
    ''' two words are accepted; for ospf at least five, read as network, wildcard, an unchecked
    ''' fourth word, and area. Rejected forms set cmdfnd to False so the caller can treat the
    ''' command as not recognised.
    ''' </summary>
    Private Sub condto_endisprotocols()
        Dim words() As String
        words = Split(query_rec, " ")
        network_num = words(1)
        If prot_used = "r" Or prot_used = "e" Or prot_used = "b" Then
            If UBound(words) > 1 Then
                cmdfnd = False
                Exit Sub
            Else
                ' These protocols need no wildcard or area, so zeros are passed.
                protocol_enable(network_num, 0, 0)
            End If
        ElseIf prot_used = "o" Then
            If UBound(words) <= 3 Then
                cmdfnd = False
                Exit Sub
            Else
                wild_mask = words(2)
                area_id = words(4)
                protocol_enable(network_num, wild_mask, area_id)
            End If
        End If
    End Sub
    Private Sub protocol_enable(ByVal given_net_num As String, Optional ByVal wild_mask As String = "", Optional ByVal area_id As Integer = Nothing)
        Dim j As Integer
        Dim dev_name As String
        Dim words(), add_range() As String
        Dim ipadd, dev_ip_add As String
        Dim int_ip(3), net_num(3) As String
        Dim qrec As String

        qrec = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? "
        Dim cmdx As New OleDbCommand(qrec, con)
        cmdx.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim datarx As OleDbDataReader = cmdx.ExecuteReader()
        Do While (datarx.Read())

            ' Column 1 of the join is the interface ip and column 2 its mask, so dev_name holds
            ' the IP and dev_ip_add the mask.
            dev_name = datarx(1)
            dev_ip_add = datarx(2)
            words = Split(dev_name, ".")
            add_range = Split(dev_ip_add, ".")
            ' Interfaces whose IP does not split into four parts are skipped.
            If UBound(words) = 3 Then
                For j = 0 To UBound(words)
                    int_ip(j) = (CLng(words(j)) And CLng(add_range(j)))
                Next
                ipadd = int_ip(0) & "." & int_ip(1) & "." & int_ip(2) & "." & int_ip(3)
                If prot_used = "o" Then
                    If given_net_num = ipadd Then
                        ' OSPF also needs area and neighbour bookkeeping, so the matched IP is
                        ' handed on with the area.
                        update_ospfnetworknum(dev_name, area_id)
                    End If
                ElseIf prot_used = "r" Then
                    If given_net_num = ipadd Then
                        cmdx = New OleDbCommand("UPDATE " & riptbl & " SET  nw_protocol  = 'r' where ip = ? ", con)
                        cmdx.Parameters.AddWithValue("?", dev_name)
                        cmdx.ExecuteNonQuery()
                    End If
                ElseIf prot_used = "e" Then
                    If given_net_num = ipadd Then
                        cmdx = New OleDbCommand("UPDATE " & eiiptbl & " SET  nw_protocol  = 'e' where ip = ? ", con)
                        cmdx.Parameters.AddWithValue("?", dev_name)
                        cmdx.ExecuteNonQuery()
                    End If
                ElseIf prot_used = "b" Then
                    If given_net_num = ipadd Then
                        ' BGP interfaces also receive the autonomous system number held in
                        ' aut_sysnum.
                        cmdx = New OleDbCommand("update " & bgpiptbl & " set nw_protocol = 'b' ,as_number=" & aut_sysnum & " where ip_add=?", con)
                        cmdx.Parameters.AddWithValue("?", dev_name)
                        cmdx.ExecuteNonQuery()

                    End If
                End If
            End If
        Loop
        datarx.Close()
    End Sub

    ''' <summary>
    ''' Puts the interface with this IP into OSPF area arid, copies the area onto the neighbour's
    ''' facing interface as nxt_int_area_num, and then updates backbone connectivity flags across
    ''' the OSPF interface table.
    ''' </summary>
    Private Sub update_ospfnetworknum(ByVal ospfipadd As String, ByVal arid As Integer)
        Dim cmdx, cmdx1 As OleDbCommand
        Dim datarx As OleDbDataReader
        Dim dev_neibr_name, int_neibr_name As String
        Dim neib_dev_no As Integer
        Dim temp1 As Integer
        dev_neibr_name = ""
        int_neibr_name = ""

        cmdx = New OleDbCommand("UPDATE " & osiptbl & " SET  nw_protocol  = 'o',int_area_num = '" & arid & "'  where ip = ? ", con)
        cmdx.Parameters.AddWithValue("?", If(ospfipadd, ""))
        cmdx.ExecuteNonQuery()
        cmdx = New OleDbCommand("SELECT * from " & osiptbl & " where ip = ? ", con)
        cmdx.Parameters.AddWithValue("?", If(ospfipadd, ""))
        datarx = cmdx.ExecuteReader()
        If datarx.HasRows = True Then
            datarx.Read()
            ' Columns 5 and 6 of the OSPF row hold the neighbouring device and its interface; an
            ' empty value or "UA" means no neighbour is recorded, and both must be set before the
            ' neighbour's row is updated.
            dev_neibr_name = datarx(5)
            int_neibr_name = datarx(6)
        End If
        datarx.Close()
        If dev_neibr_name <> "" And dev_neibr_name <> "UA" Then
            cmdx = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            cmdx.Parameters.AddWithValue("?", dev_neibr_name)
            datarx = cmdx.ExecuteReader()
            If datarx.HasRows = True Then
                datarx.Read()
                neib_dev_no = datarx(0)
            End If
            datarx.Close()
            If int_neibr_name <> "" And int_neibr_name <> "UA" Then
                ' The neighbour's row is found by interface name plus device number; if the
                ' neighbour device is absent from rdevtble, neib_dev_no stays 0.
                cmdx = New OleDbCommand("UPDATE " & osiptbl & " SET  nxt_int_area_num  = '" & arid & "' where int_name = ? and ref = " & neib_dev_no, con)
                cmdx.Parameters.AddWithValue("?", int_neibr_name)
                cmdx.ExecuteNonQuery()
            End If
        End If
        ' Joining area 0 links every area this device already uses to the backbone, so each such
        ' area is flagged on all interfaces, both as their own area and as a neighbour's area.
        ' Areas stored as -1 are passed over.
        If arid = 0 Then
            'this is to changes all the used OSPF area numbers int to con_to_backone true
            cmdx = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & osiptbl & "].[int_area_num] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
            cmdx.Parameters.AddWithValue("?", If(deviceused, ""))
            datarx = cmdx.ExecuteReader()

            Do While (datarx.Read())
                temp1 = datarx(1)
                If temp1 <> -1 Then
                    cmdx1 = New OleDbCommand("UPDATE " & osiptbl & " SET  con_to_backbone  = true where int_area_num = " & temp1, con)
                    cmdx1.ExecuteNonQuery()
                    cmdx1 = New OleDbCommand("UPDATE " & osiptbl & " SET  nxt_con_to_backbone  = true where nxt_int_area_num = " & temp1, con)
                    cmdx1.ExecuteNonQuery()
                End If
            Loop
            datarx.Close()
        Else
            cmdx = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & osiptbl & "].[int_area_num] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
            cmdx.Parameters.AddWithValue("?", If(deviceused, ""))
            datarx = cmdx.ExecuteReader()

            Do While (datarx.Read())
                ' For a non-backbone area, the device bridges arid to the backbone when any of its
                ' own interfaces is in area 0, so the whole of area arid is flagged.
                If datarx(1) = 0 Then
                    cmdx1 = New OleDbCommand("UPDATE " & osiptbl & " SET  con_to_backbone  = true where int_area_num = " & arid, con)
                    cmdx1.ExecuteNonQuery()
                    cmdx1 = New OleDbCommand("UPDATE " & osiptbl & " SET  nxt_con_to_backbone  = true where nxt_int_area_num = " & arid, con)
                    cmdx1.ExecuteNonQuery()
                End If
            Loop
            datarx.Close()

            'this is to changes all the used OSPF area numbers int to con_to_backone true
            cmdx = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & osiptbl & "].[int_area_num], [" & osiptbl & "].[con_to_backbone] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[int_area_num] = " & arid & " ", con)
            datarx = cmdx.ExecuteReader()

            Do While (datarx.Read())
                If datarx(2) = True Then
                    cmdx1 = New OleDbCommand("UPDATE " & osiptbl & " SET  con_to_backbone  = true where int_area_num = " & arid, con)
                    cmdx1.ExecuteNonQuery()
                    cmdx1 = New OleDbCommand("UPDATE " & osiptbl & " SET  nxt_con_to_backbone  = true where nxt_int_area_num = " & arid, con)
                    cmdx1.ExecuteNonQuery()
                End If
            Loop
            datarx.Close()
        End If
    End Sub

    ''' <summary>
    ''' rvblestble keeps one column per device and one row per setting; the loop finds the column
    ''' whose name matches the device name ignoring case, and the update writes mode into that
    ''' column's vtp_mode row.
    ''' </summary>
    Private Sub vtpmode_insert(ByVal mode As String)
        Dim cmdx As OleDbCommand
        Dim dadapt As OleDbDataAdapter
        Dim dtable As New DataTable
        Dim colname As String = ""
        dadapt = New OleDbDataAdapter("SELECT * from " & rvblestble, con)
        dadapt.Fill(dtable)
        Dim col As DataColumn
        For Each col In dtable.Columns
            colname = col.ColumnName
            If StrComp(colname, deviceused, CompareMethod.Text) = 0 Then
                Exit For
            End If
        Next
        cmdx = New OleDbCommand("UPDATE " & rvblestble & " SET " & colname & " = ? where Config_Variable = 'vtp_mode' ", con)
        cmdx.Parameters.AddWithValue("?", If(mode, ""))
        cmdx.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' VLANs are only added when vtpmode_check allows it; otherwise the refusal text is left in
    ''' response for the caller.
    ''' </summary>
    Private Sub condfor_switchvlancommand()
        If vtpmode_check() = True Then
            vlan_add(query_rec, scmds(0), scmds(1))

        Else
            response = "switch should be either in server or transparent mode to configure vlan"
        End If
    End Sub
    ''' <summary>
    ''' Returns the device number from rdevtble, falls back to the first column of the device table
    ''' matched on Device_Name, and returns 0 when neither table holds the device.
    ''' </summary>
    Private Function functoret_finddeviceid() As Integer
        Dim cmdx As OleDbCommand
        Dim ref_dev_no As Integer = 0
        Dim datarx As OleDbDataReader
        cmdx = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmdx.Parameters.AddWithValue("?", If(deviceused, ""))
        datarx = cmdx.ExecuteReader()
        If datarx.HasRows = True Then
            datarx.Read()
            ref_dev_no = datarx(0)
        Else
            datarx.Close()
            cmdx = New OleDbCommand("select * from device where Device_Name = ?", con)
            cmdx.Parameters.AddWithValue("?", If(deviceused, ""))
            datarx = cmdx.ExecuteReader()
            If datarx.HasRows = True Then
                datarx.Read()
                ref_dev_no = datarx(0)
            End If

        End If


        datarx.Close()
        Return ref_dev_no
    End Function
#End Region
End Module
