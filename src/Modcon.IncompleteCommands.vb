' Walks a command tree stored in tables tblsublabcmds to tblsublabcmds4, matching the typed words
' in cmdtypedsplit one level at a time against rows whose ref points at the tbl_index of the row
' matched one level up. tblind holds the tbl_index picked at each level and scmds the matched
' words, so a level's query can be built only after the levels above have filled them. Each step
' either descends to the next level's checker, hands an unfinished command to an end-command
' check, or gathers a complete command's values into rvbles and applies them with the joined
' words. Results reach callers through module state such as cmdfnd, cmdstatus, incompcmd, ambcmd,
' response and prompt, since none of these Subs returns a value.
Imports System.Data.OleDb

Partial Module Modcon
    ''' <summary>
    ''' Scans the level-four candidate rows in strsql for one whose column 1 command passes
    ''' syntaxtblecheck against the fourth typed word. It then decides from the column 7 flag, the
    ''' column 2 flag and how many words were typed whether the command is unfinished, complete,
    ''' complete with values, or continues at level five.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forfourthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim olecmd As OleDbCommand
        Dim a As Integer
        Dim strsql2, strsql5, cmdfinal As String
        Dim dtrd As OleDbDataReader
        Dim ci As Integer
        ' Literal command text of the level-four row looked up beneath an unfinished command.
        strsql5 = "end_cmd"
        strsql2 = ""
        a = 0
        olecmd = New OleDbCommand(strsql, con)
        dtrd = olecmd.ExecuteReader
        ' The loop stops at the first row that passes syntaxtblecheck. With at least four typed
        ' words, every combination of the column 7 and column 2 flags reaches an Exit While, so no
        ' later row is examined after a match.
        While dtrd.Read
            cmd = dtrd(1)
            ' Reading cmdtypedsplit(3) requires at least four typed words, so UBound is 3 or more
            ' in every branch below.
            cmdval = cmdtypedsplit(3)
            If syntaxtblecheck(cmd, cmdval) = True Then
                cmdstatus = True
                ' Example: typing "a b c d" gives UBound 3. If column 7 is True the words stop
                ' short of a further level, so the command is marked incomplete and the end_cmd
                ' row under this match is checked.
                If dtrd(7) = True And UBound(cmdtypedsplit) <= 3 Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(3) = dtrd(0)
                    ' The nested IN clauses tie the end_cmd row to this exact path: level four
                    ' under tblind(3), level three under tblind(2), and so on up to a root row
                    ' whose ref equals dev_used_ind.
                    strsql2 = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like '" & strsql5 & "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))) "
                    cmdfinal = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3)
                    condtocheck_endcommand(strsql2, prompttemp, cmdfinal)
                    Exit While
                ElseIf dtrd(7) = False And UBound(cmdtypedsplit) >= 4 Then
                    Exit While
                ElseIf dtrd(7) = False And UBound(cmdtypedsplit) = 3 And dtrd(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    cmdfnd = True
                    response = IIf(IsDBNull(dtrd(8)), "", dtrd(8))
                    ' ifacetype is reset unless the restored prompt is an interface, line or
                    ' subinterface mode; the range slots 1 to 12 are reset unless it is the
                    ' interface-range mode.
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If

                    If prompt <> "(config-if-range)#" Then
                        For ci = 1 To 12
                            ifacetype_range(ci) = "nill"
                        Next
                    End If
                    Exit While
                ElseIf dtrd(7) = True And UBound(cmdtypedsplit) > 3 Then
                    cmdfnd = True
                End If

                ' Reached when column 7 is False, exactly four words were typed and column 2 is
                ' True, because the third branch above excludes that combination. The same strsql
                ' is passed so the helper can find this row again by tblind(3).
                If dtrd(2) = True And UBound(cmdtypedsplit) = 3 Then
                    incompcmd = False
                    cmdfnd = True
                    tblind(3) = dtrd(0)
                    checkfor_incompcommand_infourthlevel(strsql, prompttemp)
                    Exit While
                End If

                ' Only column 7 True with a fifth word gets here, because the fewer-words case
                ' already exited, so cmdtypedsplit(4) exists.
                If dtrd(7) = True Then
                    tblind(3) = dtrd(0)
                    checkthecommand_infifthlevel(cmdtypedsplit(4), prompttemp)
                    Exit While
                End If
            End If
        End While

        ' The reader stays open while any nested level check started inside the loop runs, and is
        ' closed only after it returns.
        dtrd.Close()
    End Sub
    ''' <summary>
    ''' Collects the value columns of the strsql row kept in tblind(3) into rvbles and applies the joined
    ''' command text. The fifth- to tenth-level versions repeat these steps and differ at most in
    ''' the words joined.
    ''' </summary>
    Private Sub checkfor_incompcommand_infourthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim cmd As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim a As Integer
        Dim count_inc_cmd As Integer
        Dim strcnt As String
        a = 0
        strcnt = ""
        count_inc_cmd = 0
        Dim cnt As Integer
        cnt = 0
        a = 0
        cmd = New OleDbCommand(strsql, con)
        ' The query runs again from the start because the caller's reader cannot be rewound to the
        ' chosen row.
        dtrd = cmd.ExecuteReader
        ' The row whose tbl_index the caller kept in tblind(3) is used.
        While dtrd.Read() AndAlso dtrd(0) <> tblind(3)
        End While
        ' Column 3 holds the value count. A row whose column 0 equals tblind(3) must be in the
        ' result set, because otherwise this read happens with no current row.
        cnt = dtrd(3)

        ' A count of 0 gives an empty array and the loop below does not run.
        ReDim rvbles(cnt - 1)
        a = 4
        count_inc_cmd = 0
        ' Values come from columns 4, 5 and 6, and a fourth value comes from column 11. Example:
        ' cnt 2 gives {col4, col5}. Cnt 5 fills indexes 0 to 2 from columns 4 to 6 and index 3
        ' from column 11, then the loop stops and index 4 stays Nothing.
        For i = 0 To cnt - 1
            If a > 6 Then
                rvbles(count_inc_cmd) = dtrd(11)
                Exit For
            Else
                rvbles(count_inc_cmd) = dtrd(a)
                count_inc_cmd = count_inc_cmd + 1
                a = a + 1
            End If
        Next
        strcnt = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3)
        ' Interface and subinterface prompts go to add_int_details unless dev_used_ind is 2; every
        ' other case goes to ConfigureDevice.
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And ((dev_used_ind <> 2)) Then
            add_int_details(rvbles, strcnt)
        Else
            ConfigureDevice(rvbles, strcnt)
        End If
        ' prompt is set back to the value the caller saved, whichever handler ran.
        prompt = prompttemp
        dtrd.Close()

    End Sub
    ''' <summary>
    ''' Same steps keyed on tblind(4), joining the first five matched words.
    ''' </summary>
    Private Sub checkfor_incompcommand_infifthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim cmd As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim a As Integer
        Dim count_inc_cmd As Integer
        Dim strcnt As String
        a = 0
        strcnt = ""
        count_inc_cmd = 0
        Dim cnt As Integer
        cnt = 0
        a = 0
        cmd = New OleDbCommand(strsql, con)
        dtrd = cmd.ExecuteReader
        While dtrd.Read() AndAlso dtrd(0) <> tblind(4)
        End While
        cnt = dtrd(3)

        ReDim rvbles(cnt - 1)
        a = 4
        count_inc_cmd = 0
        For i = 0 To cnt - 1
            If a > 6 Then
                rvbles(count_inc_cmd) = dtrd(11)
                Exit For
            Else
                rvbles(count_inc_cmd) = dtrd(a)
                count_inc_cmd = count_inc_cmd + 1
                a = a + 1
            End If
        Next
        strcnt = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4)
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then
            add_int_details(rvbles, strcnt)
        Else
            ConfigureDevice(rvbles, strcnt)
        End If
        prompt = prompttemp
        dtrd.Close()

    End Sub
    ''' <summary>
    ''' Same steps keyed on tblind(5), joining six words.
    ''' </summary>
    Private Sub checkfor_incompcommand_insixthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim cmd As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim a As Integer
        Dim count_inc_cmd As Integer
        Dim strcnt As String
        a = 0
        strcnt = ""
        count_inc_cmd = 0
        Dim cnt As Integer
        cnt = 0
        a = 0
        cmd = New OleDbCommand(strsql, con)
        dtrd = cmd.ExecuteReader
        While dtrd.Read() AndAlso dtrd(0) <> tblind(5)
        End While
        cnt = dtrd(3)

        ReDim rvbles(cnt - 1)
        a = 4
        count_inc_cmd = 0
        For i = 0 To cnt - 1
            If a > 6 Then
                rvbles(count_inc_cmd) = dtrd(11)
                Exit For
            Else
                rvbles(count_inc_cmd) = dtrd(a)
                count_inc_cmd = count_inc_cmd + 1
                a = a + 1
            End If
        Next
        strcnt = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5)
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then
            add_int_details(rvbles, strcnt)
        Else
            ConfigureDevice(rvbles, strcnt)
        End If
        prompt = prompttemp
        dtrd.Close()

    End Sub
    ''' <summary>
    ''' Same steps keyed on tblind(6), joining seven words.
    ''' </summary>
    Private Sub checkfor_incompcommand_inseventhlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim cmd As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim a As Integer
        Dim count_inc_cmd As Integer
        Dim strcnt As String
        a = 0
        strcnt = ""
        count_inc_cmd = 0
        Dim cnt As Integer
        cnt = 0
        a = 0
        cmd = New OleDbCommand(strsql, con)
        dtrd = cmd.ExecuteReader
        While dtrd.Read() AndAlso dtrd(0) <> tblind(6)
        End While
        cnt = dtrd(3)

        ReDim rvbles(cnt - 1)
        a = 4
        count_inc_cmd = 0
        For i = 0 To cnt - 1
            If a > 6 Then
                rvbles(count_inc_cmd) = dtrd(11)
                Exit For
            Else
                rvbles(count_inc_cmd) = dtrd(a)
                count_inc_cmd = count_inc_cmd + 1
                a = a + 1
            End If
        Next
        strcnt = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6)
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then
            add_int_details(rvbles, strcnt)
        Else
            ConfigureDevice(rvbles, strcnt)
        End If
        prompt = prompttemp
        dtrd.Close()

    End Sub
    ''' <summary>
    ''' Same steps keyed on tblind(7), joining eight words.
    ''' </summary>
    Private Sub checkfor_incompcommand_ineigththlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim cmd As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim a As Integer
        Dim count_inc_cmd As Integer
        Dim strcnt As String
        a = 0
        strcnt = ""
        count_inc_cmd = 0
        Dim cnt As Integer
        cnt = 0
        a = 0
        cmd = New OleDbCommand(strsql, con)
        dtrd = cmd.ExecuteReader
        While dtrd.Read() AndAlso dtrd(0) <> tblind(7)
        End While
        cnt = dtrd(3)

        ReDim rvbles(cnt - 1)
        a = 4
        count_inc_cmd = 0
        For i = 0 To cnt - 1
            If a > 6 Then
                rvbles(count_inc_cmd) = dtrd(11)
                Exit For
            Else
                rvbles(count_inc_cmd) = dtrd(a)
                count_inc_cmd = count_inc_cmd + 1
                a = a + 1
            End If
        Next
        strcnt = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7)
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then
            add_int_details(rvbles, strcnt)
        Else
            ConfigureDevice(rvbles, strcnt)
        End If
        prompt = prompttemp
        dtrd.Close()

    End Sub
    ''' <summary>
    ''' Same steps keyed on tblind(8), joining nine words.
    ''' </summary>
    Private Sub checkfor_incompcommand_inninethlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim cmd As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim a As Integer
        Dim count_inc_cmd As Integer
        Dim strcnt As String
        a = 0
        strcnt = ""
        count_inc_cmd = 0
        Dim cnt As Integer
        cnt = 0
        a = 0
        cmd = New OleDbCommand(strsql, con)
        dtrd = cmd.ExecuteReader
        While dtrd.Read() AndAlso dtrd(0) <> tblind(8)
        End While
        cnt = dtrd(3)

        ReDim rvbles(cnt - 1)
        a = 4
        count_inc_cmd = 0
        For i = 0 To cnt - 1
            If a > 6 Then
                rvbles(count_inc_cmd) = dtrd(11)
                Exit For
            Else
                rvbles(count_inc_cmd) = dtrd(a)
                count_inc_cmd = count_inc_cmd + 1
                a = a + 1
            End If
        Next
        strcnt = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7) & " " & scmds(8)
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then
            add_int_details(rvbles, strcnt)
        Else
            ConfigureDevice(rvbles, strcnt)
        End If
        prompt = prompttemp
        dtrd.Close()

    End Sub


    ''' <summary>
    ''' Same steps keyed on tblind(9), joining ten words.
    ''' </summary>
    Private Sub checkfor_incompcommand_intenthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim cmd As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim a As Integer
        Dim count_inc_cmd As Integer
        Dim strcnt As String
        a = 0
        strcnt = ""
        count_inc_cmd = 0
        Dim cnt As Integer
        cnt = 0
        a = 0
        cmd = New OleDbCommand(strsql, con)
        dtrd = cmd.ExecuteReader
        While dtrd.Read() AndAlso dtrd(0) <> tblind(9)
        End While
        cnt = dtrd(3)

        ReDim rvbles(cnt - 1)
        a = 4
        count_inc_cmd = 0
        For i = 0 To cnt - 1
            If a > 6 Then
                rvbles(count_inc_cmd) = dtrd(11)
                Exit For
            Else
                rvbles(count_inc_cmd) = dtrd(a)
                count_inc_cmd = count_inc_cmd + 1
                a = a + 1
            End If
        Next
        strcnt = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7) & " " & scmds(8) & " " & scmds(9)
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then
            add_int_details(rvbles, strcnt)
        Else
            ConfigureDevice(rvbles, strcnt)
        End If
        prompt = prompttemp
        dtrd.Close()

    End Sub
    ''' <summary>
    ''' Matches the fifth typed word against level-four rows under the path already stored in
    ''' tblind(0) to tblind(3). The number of prefix matches decides whether to try the '&lt;%'
    ''' rows, flag the command as ambiguous, or take the single match and go on.
    ''' </summary>
    Private Sub checkthecommand_infifthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        Dim ci As String
        Dim ty As Integer
        Dim strsql2, cmdfinal As String
        Dim cmd6 As OleDbCommand
        Dim dtrd6 As OleDbDataReader
        Dim pcount As Integer
        ci = "<%"
        Dim p6 As String = cmdtyped
        ' The appended % makes the LIKE a prefix match, so "sh" matches every command starting
        ' with "sh".
        cmdtyped = cmdtyped & "%"
        cmdfnd = False
        Dim a As Integer = 0
        Dim temp2 As String
        strsql2 = ""
        Dim strsql1 As String
        ' The typed word is bound through the ? parameter, while the parent indexes and
        ' dev_used_ind are written into the text.
        Dim strsql6 As String = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like ? and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))"
        cmd6 = New OleDbCommand(strsql6, con)
        cmd6.Parameters.AddWithValue("@command", cmdtyped)
        dtrd6 = cmd6.ExecuteReader
        ' Only the number of matching rows is needed here; the matching row itself is read by a
        ' second query.
        While dtrd6.Read
            a = a + 1
        End While
        dtrd6.Close()
        ' No prefix match: rows whose command starts with "<" under the same parent are handed to
        ' the fifth-level condition check instead.
        If a = 0 Then
            cmdfnd = False
            strsql1 = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like '" & ci & "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))) "
            checkthecondwhen_iiszero_forfifthlevel(strsql1, prompttemp)
        ElseIf (a >= 2) Then
            incompcmd = False
            cmdfnd = True
            cmdstatus = True
            ambcmd = True
            Exit Sub
        ElseIf (a = 1) Then
            ' The query is run again because the counting pass consumed the first reader.
            cmd6 = New OleDbCommand(strsql6, con)
            cmd6.Parameters.AddWithValue("@command", cmdtyped)
            dtrd6 = cmd6.ExecuteReader
            dtrd6.Read()
            scmds(4) = dtrd6(1)
            tblind(4) = dtrd6(0)
            ' Column 7 True with a sixth word: cmdfnd is cleared and matching continues at level
            ' six with cmdtypedsplit(5).
            If dtrd6(7) = True And UBound(cmdtypedsplit) > 4 Then
                cmdfnd = False
                checkthecommand_insixthlevel(cmdtypedsplit(5), prompttemp)
            ElseIf dtrd6(7) = False And UBound(cmdtypedsplit) = 4 Then
                response = IIf(IsDBNull(dtrd6(8)), "", dtrd6(8))
                If dtrd6(2) = True Then
                    temp2 = dtrd6(3)
                    ReDim rvbles(temp2 - 1)
                    pcount = 4
                    ty = 0
                    For p = 0 To temp2 - 1
                        If pcount > 6 Then
                            rvbles(ty) = dtrd6(11)
                            Exit For
                        Else
                            rvbles(ty) = dtrd6(pcount)
                            ty = ty + 1
                            pcount = pcount + 1
                        End If
                    Next
                    cmdfinal = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4)
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then
                        add_int_details(rvbles, cmdfinal)
                    Else
                        ConfigureDevice(rvbles, cmdfinal)
                    End If
                End If
                ' These flags and the prompt restore are set whether or not values were applied.
                cmdfnd = True
                incompcmd = False
                cmdstatus = True
                prompt = prompttemp
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"

                End If
                If prompt <> "(config-if-range)#" Then
                    For a = 1 To 12
                        ifacetype_range(a) = "nill"
                    Next
                End If
            ElseIf dtrd6(7) = True And UBound(cmdtypedsplit) <= 4 Then
                cmdfnd = True
                cmdstatus = True
                incompcmd = True
                tblind(4) = dtrd6(0)
                checkfor_endcmd_insixthlevel(prompttemp)
            End If
        End If
        ' Closes the reader opened for the single-match pass.
        dtrd6.Close()

    End Sub

End Module
