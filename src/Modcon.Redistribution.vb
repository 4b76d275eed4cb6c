Imports System.Data.OleDb
Imports System.Math


Partial Module Modcon


    ''' <summary>
    ''' The only value ever returned is the stub-area message, and otherwise Nothing. The real
    ''' results are the changes to virt_link_pair and the table updates.
    ''' </summary>
    Private Function virtual_link_check(ByVal area_id As Integer, ByVal device_id As String) As String
        'purpose of this function is to determine the existence of virtual link.if the area p is transit and the device is acting as 
        'a router for area p and device has at least one connection outside area p then the device must be configured to support at 
        'least one virtual link
        'this function also determines if the device_id is also having a connection to the deviceused through the given area_id
        'the whole purpose of this function is to check if device_id is adjacent to deviceused through area_id and the area_id 
        'is transit

        Dim x() As String
        Dim y() As String
        Dim tr As String
        Dim g As Long, d As Integer
        Dim h As Long
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim tr1 As String
        Dim dev_id As Integer
        Dim nxt_hop_dev_name As String
        Dim nxt_hop_int_name As String
        ' This local shadows the module field of the same name, so the field is left unchanged.
        Dim int_area_type As String
        tr = ""
        tr1 = ""
        Dim brk As Boolean = False

        cmd = New OleDbCommand("SELECT [int_area_type], [int_area_num] FROM " & osiptbl & " where int_area_num = " & area_id, con)
        rd = cmd.ExecuteReader
        Do While rd.Read = True
            If rd(0) = "T" Or rd(0) = "S" Then
                brk = False

                'this part of code does not check for CAM bug
                'restricted:all the areas with transit_area = true have no internal area or are transit areas
                virtual_link_check = "Stub areas cannot act as transit areas"
                ' The reader is closed and this message is returned at once.
                rd.Close()
                Exit Function
            End If

        Loop

p1:
        rd.Close()
        brk = False

        'From here
        'restricted:here it is checked if the given area_id(of device_id ) is present in a neighbour device and the device id is in backbone 
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & osiptbl & "].[int_area_num] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        rd = cmd.ExecuteReader
        Do While rd.Read
            If rd(1) = area_id Then     'checks if the given area_id is present on the device_id
                brk = True
                Exit Do
            End If
        Loop
        rd.Close()
        If brk = True Then
            brk = False
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & osiptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] <> ? ", con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            rd = cmd.ExecuteReader
            Do While rd.Read
                If rd(1) = device_id Then     'checks if the given device id is present on the deviceused (neighbour )
                    tr = rd(0)
                    brk = True
                    Exit Do
                End If
            Loop
            rd.Close()
        End If
        If brk = True Then  'when device id encountered in a neighbour that is name saved as tr
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & osiptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
            cmd.Parameters.AddWithValue("?", If(tr, ""))
            rd = cmd.ExecuteReader
            Do While rd.Read
                x = Split(device_id, ".")
                y = Split(rd(1), ".")
                If UBound(x, 1) = 3 And UBound(y, 1) = 3 Then
                    g = CLng(x(0))
                    h = CLng(y(0))
                    For c1 = 1 To 3
                        g = g * 256 + CLng(x(c1)) ' repeated 4 times to check the bigger ip and then breaks from for loop
                        h = h * 256 + CLng(y(c1))
                    Next
                    ' The pairing goes on only if device_id is not lower than any address on tr.
                    ' The first address of tr that compares higher stops the check.
                    If g < h Then    'from which the lower ip is elimated by storing the higher ip in tr
                        brk = False
                        Exit Do  'when exit the loop there is two entries arrived in osiptbl because the same thing is encountered when 
                        '               executing the
                        'next do loop
                    End If
                End If

            Loop

            rd.Close()
        End If

        If brk = True Then
            brk = False
            'checks if the neighbour found in the netconf devices is adjacent to deviceused
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & osiptbl & "].[int_area_num] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
            cmd.Parameters.AddWithValue("?", If(tr, ""))
            rd = cmd.ExecuteReader
            Do While rd.Read
                If rd(1) = area_id Then     'checks if the given area_id is present on the device_id
                    brk = True
                    Exit Do
                End If
            Loop
            rd.Close()
        End If
        'here brk is true when the neighbour with the given area_id is also adjacent to deviceused
        'this loop stores all the devices at the end of the array in a ragged way and must be a one dimensional array
        If brk = True Then
            brk = False
            'here tr is the neighbour and deviceused 
            'tring to find if there is a invalid connection(connection to name of devuceused and ip of tr but it will not be exact 
            'since it can at most traverse only one router.this part is under check
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & osiptbl & "].[int_area_num] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? or [" & rdevtble & "].[dev_name] = ? ", con)
            cmd.Parameters.AddWithValue("?", If(tr, ""))
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            rd = cmd.ExecuteReader
            Do While rd.Read
                ' The query has no ORDER BY. If tr and deviceused both have backbone interfaces,
                ' which of them becomes tr1 is not fixed.
                If rd(1) = 0 Then     'checks if the device has an interface in the backbone area
                    tr1 = rd(0)
                    brk = True
                    Exit Do
                End If
            Loop
            rd.Close()
        End If
        If brk = True Then
            Dim k As Integer
            k = 0
            ' virt_link_pair must be allocated before this is called, or UBound throws.
            For k = 0 To UBound(virt_link_pair, 1)
                ' A pair is stored below as deviceused & tr, so this lookup of tr & deviceused
                ' matches only when the check later runs from the other router's side. The link is
                ' therefore written only after both routers have been checked.
                If virt_link_pair(k) = tr & deviceused Then
                    brk = False
                    cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & osiptbl & "].[int_area_num],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[nxt_int_area_num] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] ", con)
                    rd = cmd.ExecuteReader
                    Do While rd.Read = True
                        ' This is true only for rows of deviceused, and only when deviceused was
                        ' not the name picked as tr1.
                        If rd(0) <> tr1 And (rd(0) = deviceused Or rd(0) = tr1) Then
                            dev_id = rd(1)
                            nxt_hop_dev_name = rd(2)
                            nxt_hop_int_name = rd(3)
                            int_area_type = rd(4)
                            ' Area 0 and area -1 are skipped. Every interface in any other area of
                            ' deviceused is marked as connected to the backbone.
                            If dev_id <> 0 And dev_id <> -1 Then
                                cmd = New OleDbCommand("UPDATE " & osiptbl & " SET  con_to_backbone  = true where int_area_num = " & dev_id, con)
                                cmd.ExecuteNonQuery()
                                cmd = New OleDbCommand("UPDATE " & osiptbl & " SET  nxt_con_to_backbone  = true where nxt_int_area_num = " & CStr(dev_id) & "", con)
                                cmd.ExecuteNonQuery()
                            End If
                        End If
                    Loop
                    rd.Close()
                    'this part of code is problematic since the table proc_table created in dict_mgmt.vb will be having 
                    'attribute  virtual link which will be set to true during the process of created by configure virtual link
                    'earlier part of code may not work
                    cmd = New OleDbCommand("UPDATE " & osdevtble & " SET  virtual_link  = true, transit_area = " & area_id & ", vlink_to_router = ? where dev_name = ? ", con)
                    cmd.Parameters.AddWithValue("?", If(device_id, ""))
                    cmd.Parameters.AddWithValue("?", If(deviceused, ""))
                    cmd.ExecuteNonQuery()

                    ' The router number of deviceused is stored on tr, so each router points at
                    ' the other. If deviceused has no row, d stays 0.
                    cmd = New OleDbCommand("SELECT [" & osdevtble & "].[device_id] FROM " & osdevtble & " where dev_name = ?  ", con)
                    cmd.Parameters.AddWithValue("?", If(deviceused, ""))
                    rd = cmd.ExecuteReader
                    If rd.HasRows Then
                        rd.Read()
                        d = rd(0)
                    End If
                    rd.Close()

                    cmd = New OleDbCommand("UPDATE " & osdevtble & " SET  virtual_link  = true, transit_area = " & area_id & ", vlink_to_router = ? where dev_name = ? ", con)
                    cmd.Parameters.AddWithValue("?", CStr(d))
                    cmd.Parameters.AddWithValue("?", If(tr, ""))
                    cmd.ExecuteNonQuery()

                    ' The matched entry is removed by shifting the later entries left. The array
                    ' is never shrunk below one element, which the UBound read at lb1 needs.
                    For r = k To UBound(virt_link_pair, 1) - 1
                        virt_link_pair(r) = virt_link_pair(r + 1)
                    Next
                    If UBound(virt_link_pair, 1) > 0 Then
                        ReDim Preserve virt_link_pair(UBound(virt_link_pair, 1) - 1)
                    End If
                    ' The array has just been resized, but the For bound was fixed when the loop
                    ' started. Leaving here stops k from reaching past the new end. brk is False,
                    ' so nothing is added at lb1.
                    GoTo lb1
                End If
            Next
        End If
lb1:
        If brk = True Then
            ' The last slot is reused when it is empty. Otherwise the array grows by one.
            If virt_link_pair(UBound(virt_link_pair, 1)) <> "" Then
                ReDim Preserve virt_link_pair(UBound(virt_link_pair, 1) + 1)
                virt_link_pair(UBound(virt_link_pair, 1)) = deviceused & tr
            Else
                virt_link_pair(UBound(virt_link_pair, 1)) = deviceused & tr
            End If
        End If
    End Function

    ''' <summary>
    ''' Only "r" and "e" are handled here. Any other prot_used does nothing.
    ''' </summary>
    Private Sub proctoupdateredist()
        'purpose of this sub is to update redist_protocol table from protocol table and redist_prot array so as the inverse 
        'is true
        If prot_used = "r" Then
            proctoupdateripredist()
        ElseIf prot_used = "e" Then
            proctoupdateeigrpredist()
        End If
    End Sub

    Private Sub proctoupdateripredist()
        'purpose of this sub is to update rip entry in the redist_prot_table from redist_prot from protocol table
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim dev_id As Integer
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            ' The first column of the device row is used as ref. If the device is not found,
            ' dev_id stays 0 and rows are still inserted with ref 0.
            dev_id = rd(0)
        End If
        rd.Close()
        ' One row is inserted per matching entry, so a protocol listed twice is inserted twice.
        ' The trailing empty slot matches nothing.
        For i = 0 To UBound(redist_prot, 1)
            If redist_prot(i) = "static" Then
                ' True is joined into the SQL as the literal True.
                cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,statictorip,ref) values(?," & True & "," & dev_id & ")", con)
                cmd.Parameters.AddWithValue("?", If(prot_used, ""))
                cmd.ExecuteNonQuery()
            ElseIf redist_prot(i) = "eigrp" Then
                cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,eigrptorip,ref) values(?," & True & "," & dev_id & ")", con)
                cmd.Parameters.AddWithValue("?", If(prot_used, ""))
                cmd.ExecuteNonQuery()
            ElseIf redist_prot(i) = "ospf" Then
                cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,ospftorip,ref) values(?," & True & "," & dev_id & ")", con)
                cmd.Parameters.AddWithValue("?", If(prot_used, ""))
                cmd.ExecuteNonQuery()
            End If
        Next
    End Sub

    Private Sub proctoupdateeigrpredist()
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim dev_id As Integer
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            dev_id = rd(0)
        End If
        rd.Close()
        For i = 0 To UBound(redist_prot, 1)
            If redist_prot(i) = "static" Then
                cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,statictoeigrp,ref) values(?," & True & "," & dev_id & ")", con)
                cmd.Parameters.AddWithValue("?", If(prot_used, ""))
                cmd.ExecuteNonQuery()
            ElseIf redist_prot(i) = "rip" Then
                cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,riptoeigrp,ref) values(?," & True & "," & dev_id & ")", con)
                cmd.Parameters.AddWithValue("?", If(prot_used, ""))
                cmd.ExecuteNonQuery()
            ElseIf redist_prot(i) = "ospf" Then
                cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,ospftoeigrp,ref) values(?," & True & "," & dev_id & ")", con)
                cmd.Parameters.AddWithValue("?", If(prot_used, ""))
                cmd.ExecuteNonQuery()

            End If

        Next
    End Sub

    Private Sub condfor_redistributecommand()
        'purpose of this sub is to determine whether the record obtained from config table has redistribute command or a any other and if 
        'it is redistribute command then determine the protocol it is set to redistribution and built up with when only that protocol
        'is referred and update redist_prot array 
        'query_rec=command stored in config table
        'prot_used=protocol which has redistribute command stored in the database
        If prot_used = "r" Then 'rip
            proctoupdate_rip_redistribution(query_rec)
        ElseIf prot_used = "e" Then
            proctoupdate_eigrip_redistribution(query_rec)
        ElseIf prot_used = "o" Then
            proctoupdate_ospf_redistribution(query_rec)
        End If

    End Sub

    Private Sub proctoupdate_rip_redistribution(ByVal qrec As String)
        'purpose of this sub routine is to updatwe the redist_prot array from the records that has redistribute values of protocol rip of 
        'config_table
        'qrec=the config table record
        'prot_used=the protocol used
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim dev_id As Integer
        Dim x() As String
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            dev_id = rd(0)
        End If
        rd.Close()
        ' Splitting on a single space means repeated spaces give empty tokens, and that changes
        ' the token counts tested below.
        x = Split(qrec, " ")
        If UBound(x, 1) > 0 Then
            If x(0) = "redistribute" Then
                ' A bare "redistribute static" (two tokens) is queued for proctoupdateredist. Any
                ' longer form is written to redist_tbl at once.
                If x(1) = "static" And UBound(x, 1) = 1 Then
                    ' The slot is written first and the array is grown afterwards. This needs
                    ' redist_prot to hold at least one element beforehand.
                    redist_prot(UBound(redist_prot, 1)) = "static"
                    ReDim Preserve redist_prot(UBound(redist_prot, 1) + 1)
                ElseIf x(1) = "static" And UBound(x, 1) > 1 Then
                    cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,statictorip,ref) values(?," & True & "," & dev_id & ")", con)
                    cmd.Parameters.AddWithValue("?", If(prot_used, ""))
                    cmd.ExecuteNonQuery()
                ElseIf x(1) = "eigrp" And UBound(x, 1) = 2 Then
                    redist_prot(UBound(redist_prot, 1)) = "eigrp"
                    ReDim Preserve redist_prot(UBound(redist_prot, 1) + 1)
                ElseIf x(1) = "eigrp" And UBound(x, 1) > 2 Then
                    cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,eigrptorip,ref) values(?," & True & "," & dev_id & ")", con)
                    cmd.Parameters.AddWithValue("?", If(prot_used, ""))
                    cmd.ExecuteNonQuery()
                ElseIf x(1) = "ospf" And UBound(x, 1) = 2 Then
                    redist_prot(UBound(redist_prot, 1)) = "ospf"
                    ReDim Preserve redist_prot(UBound(redist_prot, 1) + 1)
                ElseIf x(1) = "ospf" And UBound(x, 1) > 2 Then
                    cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,ospftorip,ref) values(?," & True & "," & dev_id & ")", con)
                    cmd.Parameters.AddWithValue("?", If(prot_used, ""))
                    cmd.ExecuteNonQuery()

                End If
            End If
        End If
    End Sub

End Module
