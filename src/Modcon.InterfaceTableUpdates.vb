' Applies interface-configuration commands from the command-line simulator to the OleDb database
' on the shared connection `con`, and resolves the tenth word of a command against a ten-level
' chain of command tables. `add_int_details` is the entry point for interface changes: it fixes
' the interface name, picks the sub-interface or the main-interface path, and then calls each
' `update_*` helper in turn. Each helper checks the parsed words in `scmds` itself and writes only
' when they match. The helpers share module state: `interface_type`, `routvalues` (values to
' write), `cmdfnd` (cleared when a command is rejected) and `response`/`cmd_left` (text returned
' to the caller).
Imports System.Data.OleDb

Partial Module Modcon


    ''' <summary>
    ''' Finds which level-9 command row matches the typed word, under the exact path already chosen
    ''' at levels 0–8 (`tblind(0..8)`) for the current device. Results are left in `cmd_left`,
    ''' `tblind(9)` and `scmds(9)`.
    ''' </summary>
    Private Sub check_commandin_tenthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        Dim l, C As Integer
        Dim leftcommand, intcmd, inputcmd As String
        Dim dbcom As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        Dim t As Object
        ' The raw typed text is kept for the placeholder check below, because `cmdtyped` gets a
        ' trailing wildcard.
        inputcmd = cmdtyped
        intcmd = "<%"
        ' Appending `%` turns the LIKE into a prefix match, so an abbreviation such as "sh"
        ' becomes "sh%" and matches "shutdown".
        cmdtyped = cmdtyped & "%"
        l = 0
        ' Each nested subquery allows only the row whose `tbl_index` matches the index chosen at
        ' that level and whose `ref` points into the level above. The outermost level is tied to
        ' the device through `tblsublabcmds.ref = dev_used_ind`, so candidates come only from the
        ' current command path.
        Dim st As String = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like ? and ref in" & _
        "(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in" & _
        "(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in" & _
        "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in" & _
        "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in" & _
        "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & _
        " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and " & _
        "ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and " & _
        "ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and " & _
        "ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and " & _
        "tblsublabcmds.ref = " & dev_used_ind & " ))))))))) "
        dbcom = New OleDb.OleDbCommand(st, con)
        ' OleDb binds `?` by position, so this single parameter fills the `command like ?` slot.
        dbcom.Parameters.AddWithValue("?", cmdtyped)
        rs = dbcom.ExecuteReader
        Dim reccnt As Integer = 0
        Dim cntcmd As String
        ' Counts only the matching rows, because the reader cannot report a row count up front.
        ' The count decides between no match, a unique match and an ambiguous match.
        While rs.Read
            reccnt = reccnt + 1
        End While
        rs.Close()
        If reccnt = 0 Then
            ' With no keyword match, the typed text may be a value rather than a keyword. The next
            ' query reads the level-9 rows whose command starts with "<", the placeholder entries,
            ' and checks the input against each one.
            cmd_left = ""
            'check whether <%> is a command in the database

            dbcom = New OleDb.OleDbCommand("SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like '" & intcmd & "' and ref in" & _
 "(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in" & _
 "(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in" & _
 "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in" & _
 "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in" & _
 "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & _
 " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and " & _
 "ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and " & _
 "ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and " & _
 "ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and " & _
 "tblsublabcmds.ref = " & dev_used_ind & " ))))))))) ", con)
            rs = dbcom.ExecuteReader
            While rs.Read
                ' Column 1 holds the command text. The first placeholder for which
                ' `syntaxtblecheck` accepts the input ends the scan, and `rval` is reset before
                ' each try so that no earlier result carries over.
                cntcmd = rs.Item(1)
                t = inputcmd
                rval = 0
                If syntaxtblecheck(cntcmd, t) = True Then
                    Exit While
                End If
            End While
            rs.Close()

        ElseIf reccnt >= 2 Then
            ' More than one prefix match means the abbreviation is not unique, e.g. "s%" matching
            ' both "shutdown" and "speed". The method returns here without resetting `rval`.
            cmd_left = "Ambigiuos Command"
            Exit Sub
        ElseIf reccnt = 1 Then
            ' Runs the same query again, because the first reader was consumed by counting. With
            ' `reccnt = 1` exactly one row comes back.
            dbcom = New OleDb.OleDbCommand("SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like ? and ref in" & _
               "(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in" & _
               "(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in" & _
               "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in" & _
               "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in" & _
               "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & _
               " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and " & _
               "ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and " & _
               "ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and " & _
               "ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and " & _
               "tblsublabcmds.ref = " & dev_used_ind & " ))))))))) ", con)
            dbcom.Parameters.AddWithValue("?", cmdtyped)
            rs = dbcom.ExecuteReader
            rs.Read()

            cntcmd = rs.Item(1)
            ' Column 0 is the row's index and becomes the chosen index for level 9, just as
            ' `tblind(0..8)` hold the earlier levels. Column 1 is stored as the resolved word.
            tblind(9) = rs.Item(0)
            scmds(9) = rs.Item(1)
            ' The "end_cmd" entry marks that nothing more is expected, so nothing is reported as
            ' remaining.
            If cntcmd = "end_cmd" Then
                cmd_left = ""
            Else
                cmd_left = cntcmd
            End If
            rs.Close()
        End If
        rval = 0
    End Sub

    ''' <summary>
    ''' `routvbles` holds the `int_det` column names to update, and `routvalues` holds the matching
    ''' values at the same positions. Every branch uses `interface_type` as the row key, together
    ''' with the device index.
    ''' </summary>
    Private Sub add_int_details(ByVal routvbles() As String, ByVal con_query As String)
        Dim mdlval As Integer
        Dim fr_ind, dev_ind, i, routvblen As Integer
        Dim lrid As Boolean
        Dim strnamei As Boolean
        Dim dbcom As OleDb.OleDbCommand
        Dim addrs, sbmsk As String
        Dim inpstr() As String
        ' `dev_ind` keys every `int_det` update below through `ref = dev_ind`.
        dev_ind = find_devind_from_intdevicetable()
        routvblen = UBound(routvbles)
        inpstr = Split(query_rec, " ")
        ' A bare "loopback" name gets its number appended, e.g. "loopback" with number 0 becomes
        ' "loopback0". This changes the shared `interface_type`, so every later update and the
        ' loopback0 checks see the numbered name.
        If interface_type = "loopback" Then
            interface_type = "loopback" & loopback_int_num
        End If
        ' In sub-interface mode, the frame/IP row index is looked up once and handed to the
        ' handler chosen by the first words. Any other command goes to the frame map update. This
        ' branch does not clear `routvalues`.
        If prompt = "(config-subif)#" Then
            fr_ind = fetch_indexfrom_frameiptable()
            If scmds(0) = "shutdown" Then
                update_tablefor_shutdowncommand_insubif(fr_ind, dev_ind)
            ElseIf scmds(0) = "no" And scmds(1) = "shutdown" Then
                update_tablefor_noshutdowncommand_insubif(fr_ind, dev_ind)
            ElseIf scmds(0) = "encapsulation" And scmds(1) = "frame-relay" Then
                update_tablefor_encapis_framerelay(fr_ind, dev_ind, routvbles)
            ElseIf scmds(0) = "encapsulation" And scmds(1) = "dot1q" Then
                update_tablefor_encapis_dotlq(fr_ind, dev_ind, routvbles)
            Else
                update_frame_map_table(fr_ind, routvbles, routvblen)
            End If

        Else

            ' LMI type is accepted only on interfaces whose name contains "SERIAL" in any case.
            ' Otherwise the command is marked not found and nothing is written.
            If scmds(0) = "frame-relay" And scmds(1) = "lmi-type" Then
                mdlval = InStr(UCase(interface_type), "SERIAL")
                If mdlval = 0 Then
                    cmdfnd = False
                    Exit Sub
                End If
            End If
            If scmds(0) = "ip" And scmds(1) = "address" Then
                addrs = inpstr(2)
                sbmsk = inpstr(3)
                ' A duplicate address, found either on this device's interfaces or in a DHCP pool,
                ' ends the method with a message before anything is written. In that case
                ' `routvalues` is also left uncleared.
                lrid = check_iprepeat(addrs, deviceused, interface_type)
                If lrid = True Then
                    response = "This address is already assigned.Please choose another Address"
                    Exit Sub
                End If
                strnamei = checkiprepeatfun_fordhcp(addrs)
                If strnamei = True Then
                    response = "This address is already assigned to some other device or interface through DHCP pool, choose another address"
                    Exit Sub
                End If
                '********From here on we should add the entries into the routing table******************

                adding_ipmaskto_routingtable(addrs, sbmsk, routvbles, routvblen, dev_ind)
            End If
            ' The helpers run in this order, and each one acts only when `scmds` matches its own
            ' command. The clock-rate/ISDN helper can clear `routvalues` before
            ' `update_tablefor_otherconfcommands` runs, and then that helper writes nothing.
            update_interface_tablefor_encapframe_relay(dev_ind, routvbles)
            update_interface_tablefor_shtdown_command(dev_ind, routvbles, routvblen)
            update_tablefor_cdpenablecommand(dev_ind, routvbles, routvblen)
            update_tablefor_clockrateandisdn(dev_ind, routvbles, routvblen)
            update_tablefor_otherconfcommands(dev_ind, routvbles, routvblen)
            ' Clears the pending values so that the next command starts empty.
            For i = 0 To UBound(routvalues)
                routvalues(i) = ""
            Next

        End If

    End Sub

    ''' <summary>
    ''' Writes the pending `routvalues` into the `int_det` columns named by `routvbles`, for the
    ''' current interface and device.
    ''' </summary>
    Private Sub update_tablefor_otherconfcommands(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim dbcom As OleDbCommand
        Dim rint, i, j, rct As Integer
        Dim rule, scmd As String
        Dim addru() As String
        ' `And` binds tighter than `Or`, so this reads keepalive, bandwidth, (clock and rate) or
        ' description. The three `If` blocks test different first words and never overlap, so
        ' `rct` is not reset between them.
        If scmds(0) = "keepalive" Or scmds(0) = "bandwidth" Or scmds(0) = "clock" And scmds(1) = "rate" Or scmds(0) = "description" Then
            For rint = 0 To routlen
                ' `rct` moves forward only when a value is written, so values pair with columns by
                ' position and writing stops at the first empty value. If `routvalues(0)` is
                ' empty, no column is updated. With `routvbles` {"bandwidth"} and `routvalues`
                ' {"64"}, the row's bandwidth becomes "64".
                If routvalues(rct) <> "" Then
                    rule = routvbles(rint)
                    ' The column name is concatenated into the SQL text, and `dev_index` is
                    ' converted to text there too. The value and the interface name are passed as
                    ' parameters.
                    addru = {"UPDATE int_det SET ", rule, "  = ? where (int_name= ? and ref = ", dev_index, ") "}
                    scmd = String.Concat(addru)
                    dbcom = New OleDb.OleDbCommand(scmd, con)
                    ' The parameters are added in the same order as the `?` marks: the value
                    ' first, then `int_name`.
                    dbcom.Parameters.AddWithValue("?", routvalues(rct))
                    dbcom.Parameters.AddWithValue("?", interface_type)
                    dbcom.ExecuteNonQuery()
                    rct = rct + 1
                End If
            Next
        End If
        If scmds(0) = "encapsulation" And scmds(1) <> "frame-relay" Then
            For rint = 0 To routlen
                If routvalues(rct) <> "" Then
                    rule = routvbles(rint)
                    addru = {"UPDATE int_det SET ", rule, "  = ? where (int_name= ? and ref = ", dev_index, ") "}
                    scmd = String.Concat(addru)
                    dbcom = New OleDb.OleDbCommand(scmd, con)
                    dbcom.Parameters.AddWithValue("?", routvalues(rct))
                    dbcom.Parameters.AddWithValue("?", interface_type)
                    dbcom.ExecuteNonQuery()
                    rct = rct + 1
                End If
            Next
        End If

        If scmds(0) = "frame-relay" And (scmds(1) = "interface-dlci" Or scmds(1) = "lmi-type") Then
            For rint = 0 To routlen
                If routvalues(rct) <> "" Then
                    rule = routvbles(rint)
                    addru = {"UPDATE int_det SET ", rule, "  = ? where (int_name= ? and ref = ", dev_index, ") "}
                    scmd = String.Concat(addru)
                    dbcom = New OleDb.OleDbCommand(scmd, con)
                    dbcom.Parameters.AddWithValue("?", routvalues(rct))
                    dbcom.Parameters.AddWithValue("?", interface_type)
                    dbcom.ExecuteNonQuery()
                    rct = rct + 1
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Handles "no clock rate" and "no bandwidth" by resetting the listed columns. It also rejects
    ''' ISDN commands on interfaces that do not allow them.
    ''' </summary>
    Private Sub update_tablefor_clockrateandisdn(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim rule, scmd, cmd As String
        Dim dbcom As OleDb.OleDbCommand
        Dim addru() As String
        Dim rint, i, j, rct As Integer
        ' By precedence this reads (no clock rate) or (no bandwidth). Each column in `routvbles`
        ' gets the literal text "Not Set".
        If scmds(0) = "no" And scmds(1) = "clock" And scmds(2) = "rate" Or scmds(0) = "no" And scmds(1) = "bandwidth" Then
            For rint = routlen To 0 Step -1
                rule = routvbles(rint)
                addru = {"UPDATE int_det SET ", rule, "  = '", "Not Set", "' where (int_name= ? and ref = ", dev_index, ") "}
                scmd = String.Concat(addru)
                dbcom = New OleDb.OleDbCommand(scmd, con)
                dbcom.Parameters.AddWithValue("?", interface_type)
                dbcom.ExecuteNonQuery()
            Next

        End If
        ' The command is rejected when it starts with "isdn" or the name contains "dail", unless
        ' the name contains "IsdnBri". The match is case-sensitive. Clearing `routvalues` here
        ' stops the later other-commands helper from writing anything.
        If (scmds(0) = "isdn" Or InStr(interface_type, "dail") <> 0) And InStr(interface_type, "IsdnBri") = 0 Then
            cmdfnd = False
            For i = 0 To UBound(routvalues)
                routvalues(i) = ""
            Next
            Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Sets every listed column to "enabled" for "cdp enable" or "disabled" for "no cdp enable".
    ''' The two patterns cannot both match.
    ''' </summary>
    Private Sub update_tablefor_cdpenablecommand(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim rule, scmd As String
        Dim dbcom As OleDb.OleDbCommand
        Dim addru() As String
        Dim rint As Integer
        If scmds(0) = "cdp" And scmds(1) = "enable" Then
            For rint = routlen To 0 Step -1
                rule = routvbles(rint)
                addru = {"UPDATE int_det SET ", rule, "  = '", "enabled", "' where (int_name= ? and ref = ", dev_index, ") "}
                scmd = String.Concat(addru)
                dbcom = New OleDb.OleDbCommand(scmd, con)
                dbcom.Parameters.AddWithValue("?", interface_type)
                dbcom.ExecuteNonQuery()
            Next

        End If
        If scmds(0) = "no" And scmds(1) = "cdp" And scmds(2) = "enable" Then
            For rint = routlen To 0 Step -1
                rule = routvbles(rint)
                addru = {"UPDATE int_det SET ", rule, "  = '", "disabled", "' where (int_name= ? and ref = ", dev_index, ") "}
                scmd = String.Concat(addru)
                dbcom = New OleDb.OleDbCommand(scmd, con)
                dbcom.Parameters.AddWithValue("?", interface_type)
                dbcom.ExecuteNonQuery()
            Next

        End If
    End Sub

    ''' <summary>
    ''' "shutdown" marks the interface "down" in `int_det` and sets `int_status` to 0 in the four
    ''' tables named by `riptbl`, `osiptbl`, `eiiptbl` and `bgpiptbl`. "no shutdown" sets "up" and
    ''' 1.
    ''' </summary>
    Private Sub update_interface_tablefor_shtdown_command(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim rule, scmd As String
        Dim dbcom As OleDb.OleDbCommand
        Dim addru() As String
        Dim rint As Integer
        If scmds(0) = "shutdown" Then
            For rint = routlen To 0 Step -1
                rule = routvbles(rint)
                ' Only the exact name "loopback0" is left unchanged by "shutdown". A name such as
                ' "loopback1" is still marked down.
                If interface_type <> "loopback0" Then
                    addru = {"UPDATE int_det SET ", rule, "  = '", "down", "' where (int_name= ? and ref = ", dev_index, ") "}
                    scmd = String.Concat(addru)
                    dbcom = New OleDb.OleDbCommand(scmd, con)
                    dbcom.Parameters.AddWithValue("?", interface_type)
                    dbcom.ExecuteNonQuery()
                End If
            Next

            If interface_type <> "loopback0" Then
                ' The table name comes from a variable, so it is concatenated into the SQL text.
                ' The interface name is bound as the single parameter.
                addru = {"UPDATE ", riptbl, " SET int_status = 0  where int_name = ? and ref = ", dev_index, " "}
                scmd = String.Concat(addru)
                dbcom = New OleDb.OleDbCommand(scmd, con)
                dbcom.Parameters.AddWithValue("?", interface_type)
                dbcom.ExecuteNonQuery()
                addru = {"UPDATE ", osiptbl, " SET int_status = 0  where int_name = ? and ref = ", dev_index, " "}
                scmd = String.Concat(addru)
                dbcom = New OleDb.OleDbCommand(scmd, con)
                dbcom.Parameters.AddWithValue("?", interface_type)
                dbcom.ExecuteNonQuery()
                addru = {"UPDATE ", eiiptbl, " SET int_status = 0  where int_name = ? and ref = ", dev_index, " "}
                scmd = String.Concat(addru)
                dbcom = New OleDb.OleDbCommand(scmd, con)
                dbcom.Parameters.AddWithValue("?", interface_type)
                dbcom.ExecuteNonQuery()
                addru = {"UPDATE ", bgpiptbl, " SET int_status = 0  where int_name = ? and ref = ", dev_index, " "}
                scmd = String.Concat(addru)
                dbcom = New OleDb.OleDbCommand(scmd, con)
                dbcom.Parameters.AddWithValue("?", interface_type)
                dbcom.ExecuteNonQuery()
            End If
        End If

        ' "no shutdown" has no loopback0 exception, so it always writes "up" and status 1 to all
        ' four tables.
        If scmds(0) = "no" And scmds(1) = "shutdown" Then
            For rint = routlen To 0 Step -1
                rule = routvbles(rint)
                addru = {"UPDATE int_det SET ", rule, "  = '", "up", "' where (int_name= ? and ref = ", dev_index, ") "}
                scmd = String.Concat(addru)
                dbcom = New OleDb.OleDbCommand(scmd, con)
                dbcom.Parameters.AddWithValue("?", interface_type)
                dbcom.ExecuteNonQuery()
            Next
            addru = {"UPDATE ", riptbl, " SET int_status = 1  where int_name = ? and ref = ", dev_index}
            scmd = String.Concat(addru)
            dbcom = New OleDb.OleDbCommand(scmd, con)
            dbcom.Parameters.AddWithValue("?", interface_type)
            dbcom.ExecuteNonQuery()
            addru = {"UPDATE ", osiptbl, " SET int_status = 1  where int_name = ? and ref = ", dev_index}
            scmd = String.Concat(addru)
            dbcom = New OleDb.OleDbCommand(scmd, con)
            dbcom.Parameters.AddWithValue("?", interface_type)
            dbcom.ExecuteNonQuery()
            addru = {"UPDATE ", eiiptbl, " SET int_status = 1  where int_name = ? and ref = ", dev_index}
            scmd = String.Concat(addru)
            dbcom = New OleDb.OleDbCommand(scmd, con)
            dbcom.Parameters.AddWithValue("?", interface_type)
            dbcom.ExecuteNonQuery()
            addru = {"UPDATE ", bgpiptbl, " SET int_status = 1  where int_name = ? and ref = ", dev_index}
            scmd = String.Concat(addru)
            dbcom = New OleDb.OleDbCommand(scmd, con)
            dbcom.Parameters.AddWithValue("?", interface_type)
            dbcom.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Handles "encapsulation frame-relay" on serial interfaces and "no ip address". `routvbles`
    ''' must hold at least two column names: the first for the encapsulation and the second for its
    ''' type.
    ''' </summary>
    Private Sub update_interface_tablefor_encapframe_relay(ByVal dev_ind As Integer, ByVal routvbles() As String)
        Dim addru() As String
        Dim rint As Integer
        Dim rule, scmd As String
        Dim dbcom As OleDb.OleDbCommand
        If scmds(0) = "encapsulation" And scmds(1) = "frame-relay" And InStr(UCase(interface_type), "SERIAL") <> 0 Then
            ' `rint` is never assigned, so it stays 0 and the first listed column receives
            ' "framerelay".
            rule = routvbles(rint)
            addru = {"UPDATE int_det SET ", rule, "  = '", "framerelay", "' where (int_name= ? and ref = ", dev_ind, ") "}
            scmd = String.Concat(addru)
            dbcom = New OleDb.OleDbCommand(scmd, con)
            dbcom.Parameters.AddWithValue("?", interface_type)
            dbcom.ExecuteNonQuery()
            ' Without a third word, the type column gets "cisco". Otherwise it gets that word,
            ' e.g. "encapsulation frame-relay ietf" stores "ietf". Both paths return right away.
            If scmds(2) = "" Then
                rule = routvbles(rint + 1)
                addru = {"UPDATE int_det SET ", rule, "  = '", "cisco", "' where (int_name= ? and ref = ", dev_ind, ") "}
                scmd = String.Concat(addru)
                dbcom = New OleDb.OleDbCommand(scmd, con)
                dbcom.Parameters.AddWithValue("?", interface_type)
                dbcom.ExecuteNonQuery()
                Exit Sub
            ElseIf scmds(2) <> "" Then
                rule = routvbles(rint + 1)
                addru = {"UPDATE int_det SET ", rule, "  = ? where (int_name= ? and ref = ", dev_ind, ") "}
                scmd = String.Concat(addru)
                dbcom = New OleDb.OleDbCommand(scmd, con)
                dbcom.Parameters.AddWithValue("?", scmds(2))
                dbcom.Parameters.AddWithValue("?", interface_type)
                dbcom.ExecuteNonQuery()
                Exit Sub
            End If
        ElseIf scmds(0) = "encapsulation" And scmds(1) = "frame-relay" And InStr(UCase(interface_type), "SERIAL") = 0 Then
            ' On a non-serial interface the command is marked not found and nothing is written.
            ' Control then falls through to the "no ip address" test, which cannot match here.
            cmdfnd = False
        End If
        If scmds(0) = "no" And scmds(1) = "ip" And scmds(2) = "address" Then
            ' When `dev_used_ind` is 2, the address is not removed and `sw_riplist` is not
            ' updated.
            If dev_used_ind <> 2 Then

                rout_ipremove(deviceused, interface_type)

                ' Entries in `sw_riplist` for this device and interface get `mast_ip` set to 'UA',
                ' after `rout_ipremove` has handled the address removal.
                addru = {"UPDATE sw_riplist SET mast_ip = 'UA' where mast_dev = ? and mast_int = ? "}
                scmd = String.Concat(addru)
                dbcom = New OleDb.OleDbCommand(scmd, con)
                dbcom.Parameters.AddWithValue("?", deviceused)
                dbcom.Parameters.AddWithValue("?", interface_type)
                dbcom.ExecuteNonQuery()

            End If
        End If
    End Sub
End Module
