' Records router-style access-list commands in an OleDb database for the device named by
' deviceused, and binds a list to that device's current interface. condfor_acclistcommand reads
' the command held in query_rec and sends lists 1–99 to access_list_populate (table access_list)
' and lists 100–199 to extacclist_populate (table Ext_Aclist). apply_acc_grp writes a list number
' into the in or out slot of interface_type in three interface tables, but only when that slot is
' empty. Each routine first looks up the device number by name. All SQL goes through AddParams,
' which fills the positional ? markers in order, while the shared state (con, deviceused,
' interface_type, query_rec, wild_mask, response) is read from module level.
Imports System.Data.OleDb
Partial Module Modcon
    Public Sub apply_acc_grp(ByVal access_query As String, ByVal comp_cmd_typed As String)
        Dim arr(), cmdarr() As String
        Dim acc_grp, devno As Integer
        Dim cmd1 As OleDbCommand
        Dim bv As Boolean
        arr = Split(access_query, " ")
        cmdarr = Split(comp_cmd_typed, " ")
        ' The third word of access_query is the list number, converted implicitly to Integer. For
        ' example, "ip access-group 10 in" gives 10.
        acc_grp = arr(2)

        cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        AddParams(cmd1, deviceused)
        Dim drx As OleDbDataReader = cmd1.ExecuteReader()
        ' If the device name is not found, devno stays 0 and every later query filters on ref = 0.
        bv = drx.HasRows

        If bv = True Then
            drx.Read()
            devno = drx.Item(0)
        End If
        drx.Close()
        ' The fourth word of comp_cmd_typed picks the direction: "in" selects in_acl_num, and any
        ' other word selects out_acl_num.
        If cmdarr(3) = "in" Then

            cmd1 = New OleDbCommand("SELECT in_acl_num FROM " & riptbl & " where ref = " & devno & " and int_name = ? ", con)
            AddParams(cmd1, interface_type)
            drx = cmd1.ExecuteReader
            drx.Read()

        Else
            cmd1 = New OleDbCommand("SELECT out_acl_num FROM " & riptbl & " where ref = " & devno & " and int_name = ? ", con)
            AddParams(cmd1, interface_type)
            drx = cmd1.ExecuteReader
            drx.Read()
        End If

        ' A value of -1 marks an empty slot. Any other number means a list is already bound, so
        ' the method sets response and returns before writing anything.
        If drx.Item(0) <> -1 Then
            '' only one access list can be applied at a time
            '' cisco limitation as well 
            response = "Another access list is applied on this interface" & vbNewLine & "Please remove that list"
            drx.Close()
            Exit Sub
        Else
            drx.Close()
        End If

        ' The same number goes into riptbl, osiptbl and eiiptbl for this device and interface, so
        ' that all three tables hold the same binding.
        If cmdarr(3) = "in" Then
            '' command following access group
            cmd1 = New OleDbCommand("UPDATE " & riptbl & " SET in_acl_num  = '" & acc_grp & "' where ref = " & devno & " and int_name = ? ", con)
            AddParams(cmd1, interface_type)
            cmd1.ExecuteNonQuery()
            cmd1 = New OleDbCommand("UPDATE " & osiptbl & " SET in_acl_num  = " & acc_grp & " where ref = " & devno & " and int_name = ? ", con)
            AddParams(cmd1, interface_type)
            cmd1.ExecuteNonQuery()
            cmd1 = New OleDbCommand("UPDATE " & eiiptbl & " SET in_acl_num  = " & acc_grp & " where ref = " & devno & " and int_name = ? ", con)
            AddParams(cmd1, interface_type)
            cmd1.ExecuteNonQuery()
        Else
            cmd1 = New OleDbCommand("UPDATE " & riptbl & " SET out_acl_num  = " & acc_grp & " where ref = " & devno & " and int_name = ? ", con)
            AddParams(cmd1, interface_type)
            cmd1.ExecuteNonQuery()
            cmd1 = New OleDbCommand("UPDATE " & osiptbl & " SET out_acl_num  = " & acc_grp & " where ref = " & devno & " and int_name = ? ", con)
            AddParams(cmd1, interface_type)
            cmd1.ExecuteNonQuery()
            cmd1 = New OleDbCommand("UPDATE " & eiiptbl & " SET out_acl_num  = " & acc_grp & " where ref = " & devno & " and int_name = ? ", con)
            AddParams(cmd1, interface_type)
            cmd1.ExecuteNonQuery()
        End If


    End Sub
    ''' <summary>
    ''' The list number comes from the second word of the module-level query_rec, not from
    ''' comp_cmd_typed. For example, "access-list 10 ..." is standard and "access-list 150 ..." is
    ''' extended. A number outside both ranges writes nothing.
    ''' </summary>
    Private Sub condfor_acclistcommand(ByVal comp_cmd_typed As String)

        Dim accnum As Integer
        Dim arra() As String
        arra = Split(query_rec, " ")
        accnum = arra(1)

        If ((Val(accnum) >= 1) And (Val(accnum) <= 99)) Then
            access_list_populate(query_rec, comp_cmd_typed)
        ElseIf (Val(accnum) >= 100) And (Val(accnum) <= 199) Then
            extacclist_populate(query_rec)
        End If


    End Sub
    Private Sub access_list_populate(ByVal access_query As String, ByVal comp_cmd_typed As String)
        Dim str As String
        Dim arr() As String
        Dim cmd1 As OleDbCommand
        Dim cmdarr() As String
        Dim devno As Integer
        Dim bv As Boolean
        Dim dr1 As OleDbDataReader
        Dim accnum As Integer
        ' Expected words: arr(1) is the number, arr(2) is permit or deny, arr(3) is the address,
        ' and arr(4) is an optional wildcard or the address after "host".
        arr = Split(access_query, " ")
        accnum = arr(1)
        wild_mask = "0.0.0.0"
        cmdarr = Split(comp_cmd_typed, " ")
        cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        AddParams(cmd1, deviceused)
        dr1 = cmd1.ExecuteReader()
        bv = dr1.HasRows()
        If bv = True Then
            dr1.Read()
            devno = dr1.Item(0)
        End If
        dr1.Close()
        '''''wildcard mask input
        If (UBound(arr, 1) = 4) And (arr(3) <> "host") Then
            wild_mask = arr(4)
        ElseIf (UBound(arr, 1) = 4) And (arr(3) = "host") Then
            wild_mask = "0.0.0.0"
            arr(3) = arr(4)
        End If
        Dim dnd As Boolean
        ' Only "deny" sets dnd. Any other word is stored as deny = False, and the Boolean is
        ' concatenated into the SQL as its text form.
        If arr(2) = "deny" Then dnd = True

        If (cmdarr(3) = "any") Then
            wild_mask = "255.255.255.255"
            str = "0.0.0.0"
            cmd1 = New OleDbCommand("INSERT INTO access_list (accesslist_num,ip,wildcard_mask,deny,ref_devce) VALUES (" & accnum & ",?,?," & dnd & "," & devno & ")", con)
            AddParams(cmd1, str, wild_mask)
            cmd1.ExecuteNonQuery()

        Else
            cmd1 = New OleDbCommand("INSERT INTO access_list (accesslist_num,ip,wildcard_mask,deny,ref_devce) VALUES (" & accnum & ",?,?," & dnd & "," & devno & ")", con)
            AddParams(cmd1, arr(3), wild_mask)
            cmd1.ExecuteNonQuery()

        End If

    End Sub

    Public Sub extacclist_populate(ByVal acc_query As String)

        Dim str As String()
        Dim dnd, pmt As Boolean
        Dim accnum As Integer
        Dim cmd1 As OleDbCommand
        Dim ipsrc, speq As String
        Dim prot_num As Integer
        Dim dpeq As String
        Dim temp_arr As String = ""
        Dim devno, i_src, p_src, p_dsy, i_dsy As Integer
        Dim bv As Boolean
        Dim dr1 As OleDbDataReader
        Dim dp_grt, dp_lwt As String
        Dim sp_grt, sp_lwt As String
        Dim Lstr As String
        pmt = False
        dnd = False
        ' "UA" is the stored operator when no eq, lt, gt or neq word is found, and port 0 is
        ' stored when none is given.
        speq = "UA"
        dpeq = "UA"
        prot_num = 0
        Dim temp_pro As String
        cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        AddParams(cmd1, deviceused)
        dr1 = cmd1.ExecuteReader()
        bv = dr1.HasRows
        If bv = True Then
            dr1.Read()
            devno = dr1.Item(0)
        End If
        dr1.Close()
        ' Word layout: str(1) is the number, str(2) is permit or deny, str(3) is the protocol
        ' word, and str(4) onward are the source, then the destination, then an optional operator
        ' and port.
        str = Split(acc_query, " ")

        sp_grt = str(4)
        ' i_src > 0 when str(4) contains a dot, meaning an explicit source address rather than
        ' "any" or "host".
        i_src = InStr(sp_grt, ".")

        accnum = str(1)
        If str(2) = "deny" Then
            dnd = True
        ElseIf str(2) = "permit" Then
            pmt = True
        End If
        ' ipsrc is bound to the prot_type column. The next five parameters go to saddr, swcmask,
        ' daddr, dwcmask and doptr in that order, and prot_num goes to dportno.
        ipsrc = str(3)
        ' The branches are tested in order and the first match wins; if none matches, nothing is
        ' inserted. Example for this one: "access-list 101 permit tcp any any eq www" sets dpeq
        ' "eq" and the port from str(7).
        If str(4) = "any" And str(5) = "any" Then
            '' nosource port ,any dest ip, no dest port

            sp_grt = "0.0.0.0"

            sp_lwt = "255.255.255.255"
            dp_grt = "0.0.0.0"
            dp_lwt = "255.255.255.255"


            If UBound(str) > 6 Then
                If str(6) = "eq" Or str(6) = "lt" Or str(6) = "gt" Or str(6) = "neq" Then
                    dpeq = str(6)
                End If
                prot_num = acl_portnumber(str(7))
            End If
            cmd1 = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,doptr,dportno,ref_device) values(" & accnum & "," & pmt & "," & dnd & ",?,?,?,?,?,?," & prot_num & "," & devno & ")", con)
            AddParams(cmd1, ipsrc, sp_grt, sp_lwt, dp_grt, dp_lwt, dpeq)
            cmd1.ExecuteNonQuery()
        ElseIf ((i_src > 0) And (str(5) = "any")) Then
            sp_grt = sp_grt

            sp_lwt = "0.0.0.0"
            dp_grt = "0.0.0.0"

            dp_lwt = "255.255.255.255"
            If UBound(str) > 5 Then
                If Not Trim(str(6)) = "" Then
                    If str(6) = "eq" Or str(6) = "lt" Or str(6) = "gt" Or str(6) = "neq" Then
                        dpeq = str(6)
                    End If

                End If
            End If
            If UBound(str) > 6 Then
                prot_num = acl_portnumber(str(7))
            End If
            cmd1 = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,doptr,dportno,ref_device) values(" & accnum & "," & pmt & "," & dnd & ",?,?,?,?,?,?," & prot_num & "," & devno & ")", con)
            AddParams(cmd1, ipsrc, sp_grt, sp_lwt, dp_grt, dp_lwt, dpeq)
            cmd1.ExecuteNonQuery()
        ElseIf Not (str(4) = "host") And (str(6) = "any") Then
            sp_grt = str(4)

            sp_lwt = str(5)
            dp_grt = "0.0.0.0"
            dp_lwt = "255.255.255.255"

            If UBound(str) > 7 Then
                If Not Trim(str(7)) = "" Then
                    If str(7) = "eq" Or str(7) = "lt" Or str(7) = "gt" Or str(7) = "neq" Then
                        dpeq = str(7)
                    End If
                End If
                prot_num = acl_portnumber(str(8))
            End If
            cmd1 = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,doptr,dportno,ref_device) values (" & accnum & "," & pmt & "," & dnd & ",?,?,?,?,?,?," & prot_num & "," & devno & ")", con)
            AddParams(cmd1, ipsrc, sp_grt, sp_lwt, dp_grt, dp_lwt, dpeq)
            cmd1.ExecuteNonQuery()
        ElseIf (str(4) = "host") And Not (str(6) = "any") Then
            sp_grt = str(5)
            dp_grt = If(str(6) = "host", str(7), str(6))
            sp_lwt = "0.0.0.0"
            dp_lwt = "0.0.0.0"
            If UBound(str) > 6 And Not str(6) = "host" Then
                ' A "log" word in the mask position leaves the destination mask at 0.0.0.0.
                If Not str(7) = "log" Then
                    dp_lwt = str(7)
                End If
            End If
            If UBound(str) > 7 Then
                If Not Trim(str(8)) = "" Then
                    If str(8) = "eq" Or str(8) = "lt" Or str(8) = "gt" Or str(8) = "neq" Then
                        dpeq = str(8)
                    End If

                End If
            End If
            If UBound(str) > 8 Then
                If Not Trim(str(9)) = "" Then
                    prot_num = acl_portnumber(str(9))
                End If

            End If
            cmd1 = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,doptr,dportno,ref_device) values(" & accnum & "," & pmt & "," & dnd & ",?,?,?,?,?,?," & prot_num & "," & devno & ")", con)
            AddParams(cmd1, ipsrc, sp_grt, sp_lwt, dp_grt, dp_lwt, dpeq)
            cmd1.ExecuteNonQuery()

        ElseIf (str(4) = "any") And (str(5) = "host") Then
            sp_grt = "0.0.0.0"
            sp_lwt = "255.255.255.255"
            dp_grt = str(6)
            dp_lwt = "0.0.0.0"
            If UBound(str) > 7 Then
                dpeq = str(7)
                prot_num = acl_portnumber(str(8))
            End If

            cmd1 = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,doptr,dportno,ref_device)values(" & accnum & "," & pmt & "," & dnd & ",?,?,?,?,?,?," & prot_num & "," & devno & ")", con)
            AddParams(cmd1, ipsrc, sp_grt, sp_lwt, dp_grt, dp_lwt, dpeq)

            cmd1.ExecuteNonQuery()

        ElseIf ((UBound(str) >= 7) And (i_src > 0) And Not (str(6) = "host")) Then


            Lstr = str(5)
            p_src = InStr(Lstr, ".")


            temp_arr = str(6)

            i_dsy = InStr(temp_arr, ".")

            temp_pro = str(7)
            p_dsy = InStr(temp_pro, ".")


            sp_grt = sp_grt


            sp_lwt = Lstr

            dp_grt = temp_arr


            dp_lwt = temp_pro

            cmd1 = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,ref_device)values(" & accnum & "," & pmt & "," & dnd & ",?,?,?,?,?," & devno & ")", con)
            AddParams(cmd1, ipsrc, sp_grt, sp_lwt, dp_grt, dp_lwt)
            cmd1.ExecuteNonQuery()


        ElseIf str(4) = "host" And str(6) = "any" Then
            sp_grt = str(5)

            sp_lwt = "0.0.0.0"
            dp_grt = "0.0.0.0"
            dp_lwt = "255.255.255.255"
            If UBound(str) > 7 Then
                dpeq = str(7)
                prot_num = acl_portnumber(str(8))
            End If

            cmd1 = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,doptr,dportno,ref_device) values(" & accnum & "," & pmt & "," & dnd & ",?,?,?,?,?,?," & prot_num & "," & devno & ")", con)
            AddParams(cmd1, ipsrc, sp_grt, sp_lwt, dp_grt, dp_lwt, dpeq)

            cmd1.ExecuteNonQuery()
        ElseIf (str(6) = "host") Then
            sp_grt = str(4)
            sp_lwt = str(5)
            dp_grt = str(7)
            dp_lwt = "0.0.0.0"
            cmd1 = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,ref_device)values(" & accnum & "," & pmt & "," & dnd & ",?,?,?,?,?," & devno & ")", con)
            AddParams(cmd1, ipsrc, sp_grt, sp_lwt, dp_grt, dp_lwt)
            cmd1.ExecuteNonQuery()

        ElseIf (str(4) = "any") And (InStr(str(5), ".") > 0) Then
            sp_grt = "0.0.0.0"
            sp_lwt = "255.255.255.255"
            dp_grt = str(5)
            dp_lwt = str(6)
            cmd1 = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,ref_device)values(" & accnum & "," & pmt & "," & dnd & ",?,?,?,?,?," & devno & ")", con)
            AddParams(cmd1, ipsrc, sp_grt, sp_lwt, dp_grt, dp_lwt)
            cmd1.ExecuteNonQuery()

        End If
    End Sub

    ''' <summary>
    ''' A port name found in Protocols gives its number; any other word must itself convert to
    ''' Integer.
    ''' </summary>
    Private Function acl_portnumber(ByVal portword As String) As Integer
        Dim cmd1 As New OleDbCommand("select Prot_num from Protocols where Prot_name = ?", con)
        AddParams(cmd1, UCase(portword))
        Dim dr1 As OleDbDataReader = cmd1.ExecuteReader()
        ' The name is looked up upper-cased. A word with no row, such as "80", falls through to
        ' implicit conversion, and a word that is neither a known name nor a number throws.
        If dr1.HasRows Then
            dr1.Read()
            acl_portnumber = dr1.Item(0)
        Else
            acl_portnumber = portword
        End If
        dr1.Close()
    End Function

    ''' <summary>
    ''' OleDb binds parameters by position, not by name, so values must be passed in the same order
    ''' as the ? markers. A Nothing value is sent as an empty string.
    ''' </summary>
    Private Sub AddParams(ByVal cmd As OleDbCommand, ByVal ParamArray values() As String)
        For Each value As String In values
            cmd.Parameters.AddWithValue("?", If(value, ""))
        Next
    End Sub

End Module
