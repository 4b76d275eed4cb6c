' Maintains the frame-relay part of the simulated device database through OleDb commands on the
' shared connection con: map entries, subinterfaces and subinterface IP addresses. Each routine
' works from module-level state (deviceused, interface_type, subint_num, prompt, routvalues,
' scmds). Most routines first resolve the current device and interface to an interface row index
' through the join of frdevtble and friptble. condfor_ipaddresscommand checks an address with
' check_subint_iprepeat before frame_ip_insert passes it to rout_ipadd under the name
' interface.subinterface, while frame_subint_remove deletes a subinterface's map and address rows
' and resets its peer's next-hop fields. Messages for the user are left in response rather than
' returned.
Imports System.Data.OleDb
Partial Module Modcon
    '***ENDSFRAME CON STRUE CHANGES BLOW *************************************************''***************BROADCAST ******************
    Private Sub frame_dlci_insert()
        Dim dccom As OleDbCommand
        Dim dlci As Integer = routvalues(0)
        Dim dr As OleDbDataReader
        Dim ref As Integer
        Dim ckipint As Integer
        ' An empty subint_num means no subinterface is selected, so the lookup is skipped and only
        ' the message in response is set.
        If subint_num = "" Then
            response = "Please create the subinterface fiirst"
        Else
            ' Joins each device to its interfaces on dev_no = ref and filters by device and
            ' interface name; OleDb binds the ? placeholders by position, so the AddWithValue
            ' calls must follow the order of the placeholders.
            dccom = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", con)
            ' A Nothing device or interface is sent as an empty string, so the query still runs
            ' and matches only rows whose name is empty.
            dccom.Parameters.AddWithValue("?", If(deviceused, ""))
            dccom.Parameters.AddWithValue("?", If(interface_type, ""))
            dr = dccom.ExecuteReader()

            If dr.HasRows() Then
                dr.Read()
                ' Column 1 is int_index, the interface key that frame map rows carry as their ref;
                ' it stays 0 when no row matched.
                ckipint = dr(1)

            End If
            dr.Close()

        End If

    End Sub
    ''' <summary>
    ''' Applies a frame-relay map command given as one space-separated string: on a subinterface
    ''' prompt it rewrites the map row of the current subinterface, on an interface prompt it
    ''' deletes the matching interface-level map row.
    ''' </summary>
    Sub frame_map_remove(ByVal frame_query As String)
        Dim dccom As OleDbCommand
        Dim dlci As Integer
        Dim ref As Integer
        Dim ckipint As Integer
        Dim dr As OleDbDataReader
        dccom = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", con)
        dccom.Parameters.AddWithValue("?", If(deviceused, ""))
        dccom.Parameters.AddWithValue("?", If(interface_type, ""))
        dr = dccom.ExecuteReader()

        If dr.HasRows() Then
            dr.Read()
            ' ref stays 0 when the device and interface pair is not found, and the statements
            ' below then target ref = 0.
            ref = dr(1)

        End If
        dr.Close()
        Dim token() As String
        Dim argcount As Integer
        token = Split(frame_query, " ")
        ' UBound gives the last index, one less than the token count, so six words give argcount
        ' 5.
        argcount = UBound(token)
        ' The sixth token is converted to Integer implicitly as the DLCI, so a non-numeric or
        ' missing sixth token raises an exception before any branch runs.
        dlci = token(5)
        ' The prompt decides the token layout: on a subinterface prompt protocol and destination
        ' are tokens 2 and 3, on an interface prompt tokens 3 and 4.
        If prompt = "(config-subif)#" Then
            'checking cases at CLI : Options Are 1)frame-relay map protocol destination-string\want broadcast\ietf 
            '2)frame-relay map protocol destination-string\ietf 
            '3 )frame-relay map appletalk \want broadcast\ietf 
            '4)frame-relay map appletalk \want broadcast 
            If argcount = 4 Then
                ' Here broadcast is cleared and frame_type set to 'NA'; the DLCI goes in as a
                ' quoted text literal and ref by concatenation, while the three ? take protocol,
                ' destination and subinterface in that order.
                dccom = New OleDbCommand("UPDATE " & frmaptble & " SET protocol_name = ?, dest_ipadd = ?,dlci_num = '" & CStr(dlci) & "',broadcast = 0 ,frame_type = 'NA' where ref = " & ref & " and subint_num = ? ", con)
                dccom.Parameters.AddWithValue("?", token(2))
                dccom.Parameters.AddWithValue("?", token(3))
                dccom.Parameters.AddWithValue("?", If(subint_num, ""))
                dccom.ExecuteNonQuery()
            ElseIf argcount = 5 Then
                ' With one extra word, the sixth scmds entry decides: the word broadcast sets the
                ' flag, any other word is stored as frame_type with broadcast 0.
                If scmds(5) = "broadcast" Then
                    dccom = New OleDbCommand("UPDATE " & frmaptble & " SET protocol_name = ?, dest_ipadd = ?,dlci_num = '" & CStr(dlci) & "',broadcast = 1 ,frame_type = 'NA' where ref = " & ref & " and subint_num = ? ", con)
                    dccom.Parameters.AddWithValue("?", token(2))
                    dccom.Parameters.AddWithValue("?", token(3))
                    dccom.Parameters.AddWithValue("?", If(subint_num, ""))
                    dccom.ExecuteNonQuery()
                Else
                    ' frame_type is a parameter here, so it is bound third, before subint_num,
                    ' matching the order of the placeholders across the SET and WHERE clauses.
                    dccom = New OleDbCommand("UPDATE " & frmaptble & " SET protocol_name = ?, dest_ipadd = ?,dlci_num = '" & CStr(dlci) & "',broadcast = 0 ,frame_type = ? where ref = " & ref & " and subint_num = ? ", con)
                    dccom.Parameters.AddWithValue("?", token(2))
                    dccom.Parameters.AddWithValue("?", token(3))
                    dccom.Parameters.AddWithValue("?", If(scmds(5), ""))
                    dccom.Parameters.AddWithValue("?", If(subint_num, ""))
                    dccom.ExecuteNonQuery()
                End If
            ElseIf argcount = 6 Then
                ' The longest subinterface form sets broadcast to 1 and takes frame_type from the
                ' seventh scmds entry.
                dccom = New OleDbCommand("UPDATE " & frmaptble & " SET protocol_name = ?, dest_ipadd = ?,dlci_num = '" & CStr(dlci) & "',broadcast = 1 ,frame_type = ? where ref = " & ref & " and subint_num = ? ", con)
                dccom.Parameters.AddWithValue("?", token(2))
                dccom.Parameters.AddWithValue("?", token(3))
                dccom.Parameters.AddWithValue("?", If(scmds(6), ""))
                dccom.Parameters.AddWithValue("?", If(subint_num, ""))
                dccom.ExecuteNonQuery()
            End If
        ElseIf prompt = "(config-if)#" Then

            If argcount = 5 Then
                ' Interface-level map rows carry 'NA' in all three subinterface columns; the
                ' delete must match every stored field, including broadcast 0 and frame_type 'NA',
                ' so a row saved with other flags stays. The DLCI is compared here as a bare
                ' number.
                dccom = New OleDbCommand("delete * from " & frmaptble & " where subint_num = 'NA'and subint_ip = 'NA' and subint_mask = 'NA' and protocol_name = ? and dest_ipadd = ? and dlci_num = " & dlci & " and broadcast = 0 and frame_type = 'NA' and ref = " & ref & "", con)
                dccom.Parameters.AddWithValue("?", token(3))
                dccom.Parameters.AddWithValue("?", token(4))
                dccom.ExecuteNonQuery()
            ElseIf argcount = 6 Then

                ' As in the subinterface case, the seventh scmds entry separates the broadcast
                ' keyword from a frame type word.
                If scmds(6) = "broadcast" Then
                    dccom = New OleDbCommand("delete * from " & frmaptble & " where subint_num = 'NA'and subint_ip = 'NA' and subint_mask = 'NA' and protocol_name = ? and dest_ipadd = ? and dlci_num = " & dlci & " and broadcast = 1 and frame_type = 'NA' and ref = " & ref & "", con)
                    dccom.Parameters.AddWithValue("?", token(3))
                    dccom.Parameters.AddWithValue("?", token(4))
                    dccom.ExecuteNonQuery()
                Else
                    dccom = New OleDbCommand("delete * from " & frmaptble & " where subint_num = 'NA'and subint_ip = 'NA' and subint_mask = 'NA' and protocol_name = ? and dest_ipadd = ? and dlci_num = " & dlci & " and broadcast = 0 and frame_type = ? and ref = " & ref & "", con)
                    dccom.Parameters.AddWithValue("?", token(3))
                    dccom.Parameters.AddWithValue("?", token(4))
                    dccom.Parameters.AddWithValue("?", If(scmds(6), ""))
                    dccom.ExecuteNonQuery()
                End If
            ElseIf argcount = 7 Then
                ' The eight-token form removes the row stored with broadcast 1 and the given
                ' frame_type.
                dccom = New OleDbCommand("delete * from " & frmaptble & " where subint_num = 'NA'and subint_ip = 'NA' and subint_mask = 'NA' and protocol_name = ? and dest_ipadd = ? and dlci_num = " & dlci & " and broadcast = 1 and frame_type = ? and ref = " & ref & "", con)
                dccom.Parameters.AddWithValue("?", token(3))
                dccom.Parameters.AddWithValue("?", token(4))
                dccom.Parameters.AddWithValue("?", If(scmds(7), ""))
                dccom.ExecuteNonQuery()

            End If

        End If

        
    End Sub
    ''' <summary>
    ''' Removes the current subinterface: its map rows, its rows in the three IP tables, and the
    ''' next-hop data of the peer recorded for it. It needs subint_num to still name the
    ''' subinterface on entry, since it clears that value partway through.
    ''' </summary>
    Sub frame_subint_remove()
        Dim rdevref, rdevref1 As Integer
        Dim dccom As OleDbCommand
        Dim dr As OleDbDataReader
        Dim ckreference As String
        Dim rdevname As String = ""
        Dim rintname As String = ""
        Dim derefnum As Integer
        dccom = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        dccom.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = dccom.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            ' Column 0 of the routing device table is the device number used as ref in riptbl,
            ' osiptbl and eiiptbl; it stays 0 if the device is not found.
            rdevref1 = dr(0)
        End If
        dr.Close()
        dccom = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", con)
        dccom.Parameters.AddWithValue("?", If(deviceused, ""))
        dccom.Parameters.AddWithValue("?", If(interface_type, ""))
        dr = dccom.ExecuteReader()
        If dr.HasRows() Then
            dr.Read()
            derefnum = dr(1)
        End If
        dr.Close()
        ' The full name, e.g. Serial0/0 and 1 giving Serial0/0.1, has to be built here, before
        ' subint_num is cleared, because the later lookups and deletes use it.
        ckreference = interface_type & "." & subint_num
        ' Deletes every map row of this subinterface under the interface's int_index.
        dccom = New OleDbCommand("DELETE * from " & frmaptble & " where subint_num = ? and ref = " & derefnum, con)
        dccom.Parameters.AddWithValue("?", If(subint_num, ""))
        dccom.ExecuteNonQuery()
        ' Clearing the String makes later calls see an empty string, as if no subinterface is selected.
        subint_num = ""
        dccom = New OleDbCommand("SELECT * from " & riptbl & " where int_name = ? and ref = " & rdevref1, con)
        dccom.Parameters.AddWithValue("?", ckreference)
        dr = dccom.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            ' Columns 5 and 6 of the address row hold a device name and an interface name whose
            ' next-hop fields are reset at the end; they must be read before the row is deleted
            ' below, and stay empty if no row exists.
            rdevname = dr(5)
            rintname = dr(6)
        End If
        dr.Close()
        ' The same name and device number remove the subinterface's rows from each of the three IP
        ' tables.
        dccom = New OleDbCommand("DELETE * from " & riptbl & " where int_name = ? and ref = " & rdevref1, con)
        dccom.Parameters.AddWithValue("?", ckreference)
        dccom.ExecuteNonQuery()
        dccom = New OleDbCommand("DELETE * from " & osiptbl & " where int_name = ? and ref = " & rdevref1, con)
        dccom.Parameters.AddWithValue("?", ckreference)
        dccom.ExecuteNonQuery()
        dccom = New OleDbCommand("DELETE * from " & eiiptbl & " where int_name = ? and ref = " & rdevref1, con)
        dccom.Parameters.AddWithValue("?", ckreference)
        dccom.ExecuteNonQuery()
        ' An empty name or 'UA' means no peer is recorded, and then nothing further changes.
        If Not rdevname = "" And Not rdevname = "UA" Then
            dccom = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            dccom.Parameters.AddWithValue("?", rdevname)
            dr = dccom.ExecuteReader
            ' If the peer device is not found, rdevref keeps 0 and the updates below target ref =
            ' 0.
            If dr.Read() Then rdevref = dr(0)
            dr.Close()
            If Not rintname = "" And Not rintname = "UA" Then
                ' Sets all four next-hop fields of the peer interface to 'UA', and the next two
                ' statements do the same in osiptbl and eiiptbl.
                dccom = New OleDbCommand("UPDATE " & riptbl & " SET  next_hop_devname = 'UA',next_hop_intname = 'UA', next_hopip  = 'UA' ,next_hopmask  = 'UA' where int_name = ? and ref = " & rdevref & "", con)
                dccom.Parameters.AddWithValue("?", rintname)
                dccom.ExecuteNonQuery()

                dccom = New OleDbCommand("UPDATE " & osiptbl & " SET  next_hop_devname = 'UA',next_hop_intname = 'UA', next_hopip  = 'UA' ,next_hopmask  = 'UA' where int_name = ? and ref = " & rdevref & "", con)
                dccom.Parameters.AddWithValue("?", rintname)
                dccom.ExecuteNonQuery()
                dccom = New OleDbCommand("UPDATE " & eiiptbl & " SET  next_hop_devname = 'UA',next_hop_intname = 'UA', next_hopip  = 'UA' ,next_hopmask  = 'UA' where int_name = ? and ref = " & rdevref & "", con)
                dccom.Parameters.AddWithValue("?", rintname)
                dccom.ExecuteNonQuery()

            End If
            dr.Close()

        
        End If

    End Sub

    ''' <summary>
    ''' routvalues holds the address at index 0 and the mask at index 1; the address is stored only
    ''' when check_subint_iprepeat reports no other holder.
    ''' </summary>
    Private Sub condfor_ipaddresscommand()

        Dim ip_address, subnet_mask As String
        ip_address = routvalues(0)
        subnet_mask = routvalues(1)

        If check_subint_iprepeat(ip_address) = False Then
            frame_ip_insert(ip_address, subnet_mask)
        Else
            response = "This address is already assigned.Please choose another Address"
        End If

    End Sub
    'subroutine to check repeat in all tables
    Function check_subint_iprepeat(ByVal ip_address As String) As Boolean
        Dim finalmatchcount, refdev_int, matchcount As Integer
        Dim derouterfastint1 As String
        Dim checkequaldev, ckrepeat, ckdevrepeat As Boolean
        Dim dccom As OleDbCommand
        Dim dr As OleDbDataReader
        dccom = New OleDbCommand("SELECT ip FROM " & riptbl & " where ip = ? ", con)
        dccom.Parameters.AddWithValue("?", If(ip_address, ""))
        'Check if ip address present in ip address table
        dr = dccom.ExecuteReader()
        ' Any row in riptbl with this exact address counts, whatever device or interface owns it.
        checkequaldev = False
        If dr.HasRows Then
            dr.Read()
            checkequaldev = True
        End If
        dr.Close()
        'Read the fastethernet int1 address
        dccom = New OleDbCommand("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        dr = dccom.ExecuteReader()
        ckdevrepeat = False
        While dr.Read
            ' Column 0 holds the variable name and each further column one device's value.
            For k As Integer = 1 To dr.FieldCount - 1
                derouterfastint1 = dr(k).ToString()
                ' ckdevrepeat only ever changes from False to True, so a match in any one device
                ' column is enough.
                If derouterfastint1 = ip_address Then ckdevrepeat = True
            Next
        End While
        dr.Close()
        dccom = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_name, " & frmaptble & ".subint_num," & frmaptble & ".subint_ip FROM (" & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & frmaptble & " ON " & friptble & ".int_index = " & frmaptble & ".ref where " & frmaptble & ".subint_ip = ? ", con)
        dccom.Parameters.AddWithValue("?", If(ip_address, ""))
        dr = dccom.ExecuteReader()
        While dr.Read
            If dr(0) <> deviceused Or (StrComp(dr(1), interface_type, CompareMethod.Text) <> 0) Or (StrComp(dr(2), subint_num, CompareMethod.Text) <> 0) Then
                matchcount = matchcount + 1
            End If

        End While
        dr.Close()
        'if any repeat with respect to the current device return true
        If matchcount >= 1 Or checkequaldev = True Or ckdevrepeat = True Then
            Return True
        Else
            Return False
        End If


    End Function
    'subroutine to insert ip address insert in riptbl and osiptbl and eiiptbl for frame relay
    Sub frame_ip_insert(ByVal ip_add As String, ByVal mask_add As String)
        Dim refdev, refdevint, int_index As Integer
        Dim intname As String
        refdevint = 0
        Dim dccom As OleDbCommand
        Dim dr As OleDbDataReader
        ' Without a selected subinterface only the message is set and nothing is stored.
        If subint_num = "" Then
            response = "Please create the suninterface fiirst"
        Else
            'select the referece for the device that has been selected (the one at the prompt)
            dccom = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & friptble & _
         " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", con)
            dccom.Parameters.AddWithValue("?", If(deviceused, ""))
            dccom.Parameters.AddWithValue("?", If(interface_type, ""))
            dr = dccom.ExecuteReader()

            If dr.HasRows() Then
                dr.Read()
                refdevint = dr(1)

            End If
            dr.Close()
            ' The address is filed under the combined name, e.g. Serial0/0 and 1 give Serial0/0.1,
            ' the same form by which frame_subint_remove later deletes it.
            intname = interface_type & "." & subint_num
            rout_ipadd(ip_add, mask_add, deviceused, intname)

        End If
    End Sub
    '****************************************************************************************************************************
    '**************FUNCTORETURN***************************************************************************************
    Private Function functoret_devnumfrom_routdevtable(ByVal rout_dev As String) As Integer

        Dim dccom As OleDbCommand
        Dim devnum As Integer
        Dim dr As OleDbDataReader
        ' Reads only the first row whose name matches and returns its column 0, the device number.
        dccom = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        dccom.Parameters.AddWithValue("?", If(rout_dev, ""))
        dr = dccom.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            devnum = dr(0)
        End If
        dr.Close()
        ' devnum keeps the Integer default 0 when no row matched, so callers get 0 for an unknown
        ' device.
        functoret_devnumfrom_routdevtable = devnum
    End Function

End Module
