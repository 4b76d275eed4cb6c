Imports System.Data.OleDb


Partial Module Modcon


#Region " COMMON ROUTINES & CODES"

    ''' <summary>
    ''' do a insertion of various nat mapping commands.
    ''' </summary>
    Public Sub nat_map_insert(ByVal nat_query As String, ByVal cmd_type As String, Optional ByVal int_type As String = "UA")

        Dim cmd As OleDbCommand

        Dim reader As OleDbDataReader

        Dim accessnum As Integer

        Dim refnum As Integer

        Dim beg_outside, end_outside, beg_inside, end_inside, int_no As String

        ' The four address strings hold whatever the parsed command supplies. Their names do not
        ' decide the table columns; at each insert, cmd_type alone picks the inside or the outside
        ' column pair.
        Dim head() As String = Split(nat_query, " ")


        ' In global config the mapping itself is recorded. From any other prompt the current
        ' interface is only flagged as inside or outside.
        If prompt = "(config)#" Then

            ' In global config, refnum is the dev_no from tbl_nat_dev. That number is written as
            ' ref in tbl_nat_inout, used as ref_devce for access_list and targeted by the
            ' nat_status update at the end.
            cmd = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[dev_no]  FROM " & tbl_nat_dev & " where [" & tbl_nat_dev & "].[dev_name] = ? ", con)
            cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))

            reader = cmd.ExecuteReader

            ' If the device is not found, refnum stays 0 and rows are written with ref 0.
            If reader.HasRows = True Then
                reader.Read()
                refnum = CInt(reader(0))
            End If

            reader.Close()

            If head(4) = "static" Then

                ' The static form stores both addresses exactly as typed, with no lookup. The list
                ' form below instead resolves each side from other tables.
                beg_outside = head(5)

                end_outside = head(6)

                ' A cmd_type other than "inside" or "outside" inserts nothing here.
                If cmd_type = "inside" Then

                    cmd = New OleDbCommand("INSERT INTO " & tbl_nat_inout & " (inside_local,inside_global,ref) VALUES (?,?," & refnum & ")", con)
                    cmd.Parameters.AddWithValue("@local", beg_outside)
                    cmd.Parameters.AddWithValue("@global", end_outside)

                    cmd.ExecuteNonQuery()

                ElseIf cmd_type = "outside" Then

                    cmd = New OleDbCommand("INSERT INTO " & tbl_nat_inout & " (outside_local,outside_global,ref) VALUES (?,?," & refnum & ")", con)
                    cmd.Parameters.AddWithValue("@local", beg_outside)
                    cmd.Parameters.AddWithValue("@global", end_outside)

                    cmd.ExecuteNonQuery()

                End If

            ElseIf head(4) = "list" And head(9) = "overload" Then

                ' "ip nat inside source list 1 interface Serial 0 overload" splits into ten words:
                ' head(5) is the list number 1 and head(8) is "0". CInt throws when head(5) is not
                ' numeric. VB And evaluates both operands, so any non-static query reaching that
                ' test needs at least ten words, or head(9) throws.
                accessnum = CInt(head(5))

                ' int_no must equal an int_name in riptbl exactly. With no match, the global side
                ' is stored as "UA".
                int_no = scmds(7) & head(8)

                ' accessnum and refnum are both Integers, so they are joined into the SQL as bare
                ' numbers.
                cmd = New OleDbCommand("select * from access_list where accesslist_num = " & accessnum & " and ref_devce = " & refnum, con)

                reader = cmd.ExecuteReader()

                If reader.HasRows = True Then

                    reader.Read()

                    ' Column 1 of the first access_list row found becomes the local side. "UA" is
                    ' stored when the list number has no row.
                    beg_inside = reader(1)

                Else

                    beg_inside = "UA"

                End If

                reader.Close()


                ' The global side is the ip of interface int_no on the current device, found by
                ' joining rdevtble to riptbl by device name. Only the first row is read. This
                ' lookup goes by rdevtble's dev_no, not by refnum.
                cmd = New OleDbCommand("SELECT [" & riptbl & "].[ip]  FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[int_name] = ?", con)
                cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
                cmd.Parameters.AddWithValue("@int_name", int_no)

                reader = cmd.ExecuteReader()

                If reader.HasRows = True Then

                    reader.Read()

                    end_inside = reader(0)

                Else

                    end_inside = "UA"

                End If

                reader.Close()

                ' The same cmd_type test as in the static form picks the column pair, so here too
                ' an unknown type inserts nothing.
                If cmd_type = "inside" Then

                    cmd = New OleDbCommand("INSERT INTO " & tbl_nat_inout & " (inside_local,inside_global,ref) VALUES (?,?," & refnum & ")", con)
                    cmd.Parameters.AddWithValue("@local", beg_inside)
                    cmd.Parameters.AddWithValue("@global", end_inside)

                    cmd.ExecuteNonQuery()

                ElseIf cmd_type = "outside" Then

                    cmd = New OleDbCommand("INSERT INTO " & tbl_nat_inout & " (outside_local,outside_global,ref) VALUES (?,?," & refnum & ")", con)
                    cmd.Parameters.AddWithValue("@local", beg_inside)
                    cmd.Parameters.AddWithValue("@global", end_inside)

                    cmd.ExecuteNonQuery()

                End If

                reader.Close()

            End If

            ' Runs for every global-config call, even when cmd_type or the word pattern matched
            ' nothing and no row was inserted.
            cmd = New OleDbCommand("UPDATE " & tbl_nat_dev & " SET  nat_status  = 1 where dev_no = " & refnum, con)

            ' check_dest_nat reads this nat_status by device name. When the device was not found,
            ' refnum is 0 and only a row with dev_no 0 could change.
            cmd.ExecuteNonQuery()


        Else

            ' Outside global config, refnum is the dev_no from rdevtble instead. The same number
            ' is used as ref in all three interface tables below.
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
            cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))

            reader = cmd.ExecuteReader

            If reader.HasRows = True Then
                reader.Read()
                refnum = CInt(reader(0))
            End If

            reader.Close()

            ' Setting one side clears the other, so an interface is never flagged both inside and
            ' outside. The three tables are updated with the same ref and name. With the default
            ' int_type "UA", only an interface named "UA" matches.
            If cmd_type = "outside" Then

                cmd = New OleDbCommand("UPDATE " & riptbl & " SET  nat_outside_int  = 1,nat_inside_int  = 0 where ref = " & refnum & " and int_name = ? ", con)
                ' int_type is the interface name to flag. Nothing checks that such a row exists,
                ' so an unknown name updates no row in any of the three tables.
                cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))

                cmd.ExecuteNonQuery()

                cmd = New OleDbCommand("UPDATE " & osiptbl & " SET  nat_outside_int  = 1,nat_inside_int  = 0 where ref = " & refnum & " and int_name = ? ", con)
                cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))

                cmd.ExecuteNonQuery()


                cmd = New OleDbCommand("UPDATE " & eiiptbl & " SET  nat_outside_int  = 1,nat_inside_int  = 0 where ref = " & refnum & " and int_name = ? ", con)
                cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))

                cmd.ExecuteNonQuery()


            ElseIf cmd_type = "inside" Then


                cmd = New OleDbCommand("UPDATE " & riptbl & " SET  nat_inside_int  = 1,nat_outside_int  = 0 where ref = " & refnum & " and int_name = ? ", con)
                cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))

                cmd.ExecuteNonQuery()

                cmd = New OleDbCommand("UPDATE " & osiptbl & " SET  nat_inside_int  = 1,nat_outside_int  = 0 where ref = " & refnum & " and int_name = ? ", con)
                cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))

                cmd.ExecuteNonQuery()


                cmd = New OleDbCommand("UPDATE " & eiiptbl & " SET  nat_inside_int  = 1,nat_outside_int  = 0 where ref = " & refnum & " and int_name = ? ", con)
                cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))

                cmd.ExecuteNonQuery()

            End If

        End If

    End Sub


    ''' <summary>
    ''' Keeps one nat_pool row per pool name and device, filled from two commands: the list form
    ''' sets accesslist_num, and the pool form sets the address range and mask. The caller passes
    ''' the words that select the form. When both are "pool", only the list form runs.
    ''' </summary>
    Public Sub nat_pool_insert(ByVal nat_query As String, ByVal cmd_2ndlevel As String, ByVal cmd_6thlevel As String)

        Dim cmd As OleDbCommand

        Dim reader As OleDbDataReader

        Dim refnum As Integer

        Dim head() As String = Split(nat_query, " ")

        Dim pool_name As String

        ' refnum is the dev_no from tbl_nat_dev and becomes dev_ref. It stays 0 when the device
        ' has no row, so pools then gather under dev_ref 0.
        cmd = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[dev_no]  FROM " & tbl_nat_dev & " where [" & tbl_nat_dev & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))

        reader = cmd.ExecuteReader

        If reader.HasRows = True Then

            reader.Read()
            refnum = CInt(reader(0))

        End If

        reader.Close()


        ' The list form is checked first. In "ip nat inside source list 1 pool P", head(5) is the
        ' list number and head(7) the pool name.
        If cmd_6thlevel = "pool" Then

            pool_name = head(7)

            cmd = New OleDbCommand("SELECT * FROM nat_pool where pool_name = ? and dev_ref = " & refnum & " ", con)
            cmd.Parameters.AddWithValue("@pool_name", pool_name)

            reader = cmd.ExecuteReader

            ' Pools are keyed by name and device. Repeating a command overwrites only that form's
            ' columns, so the two forms can arrive in either order.
            If reader.HasRows = False Then

                reader.Read()

                reader.Close()

                ' head(5) is passed as text, and the provider converts it for accesslist_num. A
                ' row created here has no range or mask until the pool form's UPDATE fills them.
                cmd = New OleDbCommand("INSERT INTO nat_pool(pool_name,accesslist_num,dev_ref) VALUES (?,?," & refnum & ")", con)
                cmd.Parameters.AddWithValue("@pool_name", pool_name)
                cmd.Parameters.AddWithValue("@accesslist_num", head(5))

                cmd.ExecuteNonQuery()

            Else

                reader.Close()

                cmd = New OleDbCommand("UPDATE nat_pool SET accesslist_num  = ? where pool_name = ? and dev_ref = " & refnum, con)
                cmd.Parameters.AddWithValue("@accesslist_num", head(5))
                cmd.Parameters.AddWithValue("@pool_name", pool_name)

                cmd.ExecuteNonQuery()

            End If

            reader.Close()

        ElseIf cmd_2ndlevel = "pool" Then

            pool_name = head(3)

            cmd = New OleDbCommand("SELECT * FROM nat_pool where pool_name = ? and dev_ref = " & refnum & " ", con)
            cmd.Parameters.AddWithValue("@pool_name", pool_name)

            reader = cmd.ExecuteReader

            If reader.HasRows = False Then

                reader.Read()

                reader.Close()

                cmd = New OleDbCommand("INSERT INTO nat_pool(pool_name,beg_in_global,end_in_global,subnet_mask,dev_ref) VALUES (?,?,?,?," & refnum & ")", con)
                cmd.Parameters.AddWithValue("@pool_name", pool_name)
                cmd.Parameters.AddWithValue("@beg_in_global", head(4))
                cmd.Parameters.AddWithValue("@end_in_global", head(5))
                cmd.Parameters.AddWithValue("@subnet_mask", head(7))

                cmd.ExecuteNonQuery()

            Else

                reader.Close()

                cmd = New OleDbCommand("UPDATE nat_pool SET beg_in_global = ?, end_in_global = ? ,subnet_mask = ? where pool_name = ? and dev_ref = " & refnum, con)
                cmd.Parameters.AddWithValue("@beg_in_global", head(4))
                cmd.Parameters.AddWithValue("@end_in_global", head(5))
                cmd.Parameters.AddWithValue("@subnet_mask", head(7))
                cmd.Parameters.AddWithValue("@pool_name", pool_name)

                cmd.ExecuteNonQuery()

            End If

        End If


        ' Set even when neither form matched.
        cmd = New OleDbCommand("UPDATE " & tbl_nat_dev & " SET  nat_status  = 1 where dev_no = " & refnum, con)

        cmd.ExecuteNonQuery()

    End Sub


    ''' <summary>
    ''' Adds one Namd_Aclist_Det row for an extended-list entry of the current device, parsed by
    ''' word position. Only the "host" form and the "any any" form are stored; any other third word
    ''' inserts nothing.
    ''' </summary>
    Public Sub Namedaclistdet_populate(ByVal acc_query As String)

        Dim cmd As OleDbCommand

        Dim reader As OleDbDataReader

        Dim refnum As Integer

        Dim ref_query, head(), prot_type, source, source_mask, dest, dest_mask As String

        Dim apmt, adeny As Boolean

        ref_query = "SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? "

        cmd = New OleDbCommand(ref_query, con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))

        reader = cmd.ExecuteReader

        If reader.HasRows = True Then

            reader.Read()
            ' refnum is the dev_no from rdevtble. It stays 0 when the device is missing, and the
            ' row is then stored with ref_dev 0.
            refnum = reader(0)

        End If

        reader.Close()

        ' A first word other than "permit" or "deny" leaves both flags False, and the row is still
        ' inserted. The flags are joined into the SQL text as the words True or False.
        apmt = False
        adeny = False

        head = Split(acc_query, " ")

        If head(0) = "deny" Then adeny = True
        If head(0) = "permit" Then apmt = True

        prot_type = head(1)

        If head(2) = "host" Then

            dest = head(3)
            source_mask = head(4)
            source = "0.0.0.0"
            dest_mask = head(5)

            cmd = New OleDbCommand("insert into Namd_Aclist_Det(acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,ref_dev) values(" & apmt & "," & adeny & ",?,?,?,?,?," & refnum & ")", con)
            cmd.Parameters.AddWithValue("@prot_type", prot_type)
            cmd.Parameters.AddWithValue("@saddr", dest)
            cmd.Parameters.AddWithValue("@swcmask", source)
            cmd.Parameters.AddWithValue("@daddr", source_mask)
            cmd.Parameters.AddWithValue("@dwcmask", dest_mask)

            cmd.ExecuteNonQuery()

        ElseIf head(2) = "any" And head(3) = "any" Then

            dest = "0.0.0.0"
            dest_mask = "255.255.255.255"
            source_mask = "0.0.0.0"
            source = "255.255.255.255"

            cmd = New OleDbCommand("insert into Namd_Aclist_Det(acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,ref_dev) values(" & apmt & "," & adeny & ",?,?,?,?,?," & refnum & ")", con)
            cmd.Parameters.AddWithValue("@prot_type", prot_type)
            cmd.Parameters.AddWithValue("@saddr", dest)
            cmd.Parameters.AddWithValue("@swcmask", source)
            cmd.Parameters.AddWithValue("@daddr", source_mask)
            cmd.Parameters.AddWithValue("@dwcmask", dest_mask)

            cmd.ExecuteNonQuery()


        End If


    End Sub

    ''' <summary>
    ''' Unbinds a numbered access list from interface_type in one direction. The number comes from
    ''' access_query, as in "no ip access-group 101 in" where head(3) is 101. The direction comes
    ''' from scmds through cmd_words.
    ''' </summary>
    Public Sub remove_acc_grp(ByVal access_query As String)

        Dim cmd As OleDbCommand

        Dim reader As OleDbDataReader

        Dim ref_query, head(), cmd_words() As String

        Dim typed_cmd As String = ""

        Dim acc_num As Integer

        Dim refnum As Integer

        ' The loop starts at index 1 with a leading space, so cmd_words(0) is empty and
        ' cmd_words(4) equals scmds(4). For example, if scmds(4) is "in", the inbound binding is
        ' read.
        For i As Integer = 1 To UBound(scmds)

            typed_cmd = typed_cmd & " " & scmds(i)

        Next

        head = Split(access_query, " ")

        cmd_words = Split(typed_cmd, " ")

        ' The fourth word must be numeric, or CInt throws.
        acc_num = CInt(head(3))

        ref_query = "SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? "

        cmd = New OleDbCommand(ref_query, con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))

        reader = cmd.ExecuteReader

        If reader.HasRows = True Then

            reader.Read()
            ' refnum stays 0 when the device is missing, and the interface lookup below then
            ' matches only rows with ref 0.
            refnum = reader(0)

        End If

        reader.Close()

        ' Any word other than "in", such as "out", selects out_acl_num here and again in the
        ' update branch below.
        If cmd_words(4) = "in" Then

            cmd = New OleDbCommand("SELECT in_acl_num FROM " & riptbl & " where ref = " & refnum & " and int_name = ? ", con)
            cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))

            reader = cmd.ExecuteReader

        Else

            cmd = New OleDbCommand("SELECT out_acl_num FROM " & riptbl & " where ref = " & refnum & " and int_name = ? ", con)
            cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))

            reader = cmd.ExecuteReader

        End If

        ' A row for this interface must exist in riptbl. With none, reading reader(0) throws.
        reader.Read()

        ' The binding is cleared only when the stored number equals the one typed. All three
        ' interface tables then get -1, although only riptbl was checked.
        Dim acl_match As Boolean = (reader(0) = acc_num)

        reader.Close()

        If acl_match Then

            If cmd_words(4) = "in" Then

                ' -1 is the value this removal writes for an unbound direction. The same ref and
                ' interface name are used in riptbl, osiptbl and eiiptbl.
                cmd = New OleDbCommand("UPDATE " & riptbl & " SET in_acl_num  = -1 where ref = " & refnum & "  and int_name = ? ", con)
                cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))

                cmd.ExecuteNonQuery()

                cmd = New OleDbCommand("UPDATE " & osiptbl & " SET in_acl_num  = -1 where ref = " & refnum & " and int_name = ? ", con)
                cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))

                cmd.ExecuteNonQuery()

                cmd = New OleDbCommand("UPDATE " & eiiptbl & " SET in_acl_num  = -1 where ref = " & refnum & " and int_name = ? ", con)
                cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))

                cmd.ExecuteNonQuery()

            Else

                cmd = New OleDbCommand("UPDATE " & riptbl & " SET out_acl_num  = -1 where ref = " & refnum & "  and int_name = ? ", con)
                cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))

                cmd.ExecuteNonQuery()

                cmd = New OleDbCommand("UPDATE " & osiptbl & " SET out_acl_num  = -1 where ref = " & refnum & " and int_name = ? ", con)
                cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))

                cmd.ExecuteNonQuery()

                cmd = New OleDbCommand("UPDATE " & eiiptbl & " SET out_acl_num  = -1 where ref = " & refnum & " and int_name = ? ", con)
                cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))

                cmd.ExecuteNonQuery()

            End If

        End If

    End Sub

#End Region

#Region " QUERIES FOR STATUS ENQUIRY "

    ''' <summary>
    ''' query_rec needs at least three words. comp_cmd_typed is forwarded only to apply_acc_grp. Val
    ''' reads leading digits, so a list named "12abc" gives 12 and is handled as a numbered list.
    ''' </summary>
    Private Sub condfor_ipaccgroup(ByVal comp_cmd_typed As String)

        Dim head() As String

        Dim flg As String

        ' Reads the module field query_rec, not comp_cmd_typed.
        head = Split(query_rec, " ")

        flg = head(2)

        ' Val of a name that does not start with a digit is 0, so named lists go to
        ' Namedaclist_populate and numbered ones to apply_acc_grp. A list named "0" also goes the
        ' named way.
        If Val(flg) = 0 Then

            Namedaclist_populate(query_rec)


        Else

            apply_acc_grp(query_rec, comp_cmd_typed)

        End If

    End Sub


    ''' <summary>
    ''' Records named extended lists in Namd_Aclist for the current device and binds them to an
    ''' interface. "ip access-list extended NAME" inserts a row, and "ip access-group NAME in" or
    ''' "out" updates rows. condfor_ipaccgroup sends the second form here when Val of the list name
    ''' is 0.
    ''' </summary>
    Private Sub Namedaclist_populate(ByVal acc_query As String)

        Dim cmd As OleDbCommand

        Dim reader As OleDbDataReader

        Dim refnum As Integer

        Dim ref_query, head(), accgrp As String

        ref_query = "SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? "

        cmd = New OleDbCommand(ref_query, con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))

        reader = cmd.ExecuteReader

        If reader.HasRows = True Then

            reader.Read()
            ' refnum is the dev_no from rdevtble, or 0 when the device is missing, so rows are
            ' then written and updated under ref_dev 0.
            refnum = reader(0)

        End If

        reader.Close()


        head = Split(acc_query, " ")

        ' All three comparisons run whatever the first word is, so acc_query needs at least three
        ' words, and a fourth when this form matches.
        If head(0) = "ip" And head(1) = "access-list" And head(2) = "extended" Then

            accgrp = head(3)

            ' Each "ip access-list extended" adds a new row. The same name typed twice gives two
            ' rows.
            cmd = New OleDbCommand("insert into Namd_Aclist(acl_name,ref_dev)values(?," & refnum & ")", con)
            cmd.Parameters.AddWithValue("@acl_name", accgrp)

            cmd.ExecuteNonQuery()


        ElseIf head(0) = "ip" And head(1) = "access-group" Then

            ' head(2) is the list name and head(3) the direction. A direction other than "in" or
            ' "out" changes nothing.
            accgrp = head(2)

            If head(3) = "in" Then

                ' There is no name filter, so every list row of the device gets the same binding
                ' and interface name.
                cmd = New OleDbCommand("update Namd_Aclist set in_acl_name = ?,intname = ? where ref_dev = " & refnum, con)
                cmd.Parameters.AddWithValue("@in_acl_name", accgrp)
                cmd.Parameters.AddWithValue("@intname", If(interface_type, ""))

                cmd.ExecuteNonQuery()

            ElseIf head(3) = "out" Then

                ' Like the inbound case, this overwrites out_acl_name and intname on every row of
                ' the device. intname therefore ends up as the interface of the last binding in
                ' either direction.
                cmd = New OleDbCommand("update Namd_Aclist set out_acl_name = ?,intname = ? where ref_dev = " & refnum, con)
                cmd.Parameters.AddWithValue("@out_acl_name", accgrp)
                cmd.Parameters.AddWithValue("@intname", If(interface_type, ""))

                cmd.ExecuteNonQuery()

            End If

        End If


    End Sub


#End Region

End Module
