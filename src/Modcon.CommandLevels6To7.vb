' Resolves the sixth and seventh words of a typed command against a chain of command tables,
' tblsublabcmds5 and tblsublabcmds6. Each row in the chain is tied to its parent level by ref, and
' the root row is tied to the device by dev_used_ind. A checker for one level counts prefix
' matches of the typed word and stores a unique match in scmds and tblind at that level's index.
' It then either hands the next word to the following level, applies the finished command, or
' looks for an end_cmd row one level down. All state is kept in shared module fields, so tblind
' must already hold every earlier level's entry before a level is queried.
Partial Module Modcon



    ''' <summary>
    ''' Runs when the typed words stop at a level whose entry can take more words. If tblsublabcmds5
    ''' has an end_cmd row under the current chain, the shorter command counts as complete:
    ''' incompcmd is cleared and the command is applied. With no such row, the flags the caller set
    ''' stay unchanged.
    ''' </summary>
    Private Sub checkfor_endcmd_insixthlevel(ByVal prompttemp As String)
        Dim cmd As OleDb.OleDbCommand
        Dim sql As String
        Dim reader As OleDb.OleDbDataReader
        Dim r, jp As Integer
        Dim cmdend As String = "end_cmd"
        Dim tbl_index As Integer
        Dim str As String
        Dim x, y As Integer
        ' Each nested subquery keeps only rows whose ref is the tbl_index chosen one level up. The
        ' result is the end_cmd child of the exact path tblind(0) to tblind(4) for this device.
        sql = "SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like '" & cmdend & "' and ref in (SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))"
        cmd = New OleDb.OleDbCommand(sql, con)
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            ' Only the first end_cmd row is used.
            reader.Read()
            incompcmd = False
            ' Column 2 says whether the row carries variables, and column 3 says how many.
            If reader(2) = True Then
                tbl_index = reader(3)
                ReDim rvbles(tbl_index - 1)
                y = 4
                r = 0
                ' Columns 4 to 6 fill the first three slots, then column 11 fills the fourth and
                ' the loop stops. For example, a count of 2 takes columns 4 and 5, and a count of
                ' 4 takes columns 4, 5, 6 and 11. With a count above 4, the later slots stay
                ' empty.
                For x = 0 To (tbl_index - 1)
                    If y > 6 Then
                        rvbles(r) = reader(11)
                        Exit For
                    Else
                        rvbles(r) = reader(y)
                        r = r + 1
                        y = y + 1
                    End If
                Next
                ' The full command text built from the matched words goes along with the
                ' variables.
                str = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5)
                ' The test uses the current prompt, before it is moved to prompttemp below.
                ' Interface modes on a device other than index 2 store interface details; every
                ' other case goes to the general device configuration.
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, str)
                Else
                    ConfigureDevice(rvbles, str)
                End If
            End If
            ' The command's result mode becomes current. Leaving interface or line modes clears
            ' the single interface type, and leaving range mode clears all twelve range slots
            ' (indexes 1 to 12).
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                For jp = 1 To 12
                    ifacetype_range(jp) = "nill"
                Next
            End If
        End If
        reader.Close()
    End Sub

    ''' <summary>
    ''' Matches the sixth typed word against entries in tblsublabcmds5 under the chain tblind(0) to
    ''' tblind(4). cmdfnd starts False and is raised only when a command is recognised, whether
    ''' complete, incomplete or ambiguous.
    ''' </summary>
    Private Sub checkthecommand_insixthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        Dim j As Integer = 0
        Dim cmdtmp As String = "<%"
        Dim cmdtmp1 As String = cmdtyped
        ' The trailing % turns the word into a prefix pattern so abbreviations match; for example,
        ' "sh" matches every entry starting with sh.
        cmdtyped += "%"
        cmdfnd = False
        Dim cmd As OleDb.OleDbCommand
        Dim sql, str As String
        Dim reader As OleDb.OleDbDataReader
        Dim scmds1 As String = ""
        Dim x As Double
        Dim tbl_index As String
        Dim r, y As Integer
        ' Only the typed word is passed as a parameter; the tblind values and the device index are
        ' joined into the query text.
        sql = "SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like ? and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) "
        cmd = New OleDb.OleDbCommand(sql, con)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        reader = cmd.ExecuteReader()
        ' This first pass only counts matches, to choose the branch below.
        While reader.Read()
            j += 1
        End While
        reader.Close()
        If j = 0 Then
            cmdfnd = False
            ' With no prefix match, the same chain is searched for entries whose command starts
            ' with "<". The follow-up check decides what to do with them.
            scmds1 = "SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like '" & cmdtmp & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) "
            checkthecondwhen_iiszero_forsixthlevel(scmds1, prompttemp)
        ElseIf j >= 2 Then
            incompcmd = False
            cmdfnd = True
            cmdstatus = True
            ambcmd = True
            Exit Sub
        ElseIf j = 1 Then
            ' With exactly one match, the query runs again so that row can be read.
            cmd = New OleDb.OleDbCommand(sql, con)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            reader = cmd.ExecuteReader()
            reader.Read()
            ' The matched name and index become this level's entries. The next level's queries and
            ' the joined command text depend on them.
            scmds(5) = reader(1)
            tblind(5) = reader(0)
            ' Column 7 marks an entry that takes more words, and UBound 5 means six words were
            ' typed. An entry that continues, with more words typed, goes down a level. A final
            ' entry with exactly six words is applied. An entry that continues, with no more words
            ' typed, is incomplete. A final entry with extra words matches no case and leaves
            ' cmdfnd False.
            If reader(7) = True And (UBound(cmdtypedsplit) > 5) Then
                cmdfnd = False
                ' cmdfnd is reset so that only the deeper level can report the command as found.
                checkthecommand_inseventhlevel(cmdtypedsplit(6), prompttemp)
            ElseIf reader(7) = False And UBound(cmdtypedsplit) = 5 Then
                ' Column 8 holds the text to show; a null becomes an empty string.
                response = IIf(IsDBNull(reader(8)), "", reader(8))
                ' Variables are read the same way as in the end_cmd check: columns 4 to 6, then
                ' column 11.
                If reader(2) = True Then
                    tbl_index = reader(3)
                    ReDim rvbles(tbl_index - 1)
                    y = 4
                    r = 0
                    For x = 0 To tbl_index - 1
                        If y > 6 Then
                            rvbles(r) = reader(11)
                            Exit For
                        Else
                            rvbles(r) = reader(y)
                            r = r + 1
                            y = y + 1
                        End If
                    Next
                    str = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5)
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, str)
                    Else
                        ConfigureDevice(rvbles, str)
                    End If
                End If
                cmdfnd = True
                incompcmd = False
                cmdstatus = True
                prompt = prompttemp
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If
                If prompt <> "(config-if-range)#" Then
                    ' j is reused as the loop counter because its match count is no longer needed.
                    For j = 1 To 12
                        ifacetype_range(j) = "nill"
                    Next
                End If
            ElseIf reader(7) = True And UBound(cmdtypedsplit) <= 5 Then
                cmdfnd = True
                cmdstatus = True
                ' The command stays marked incomplete unless the seventh-level end_cmd check finds
                ' a row that clears it. That check's query starts from tblind(5), so tblind(5)
                ' must be set before the call.
                incompcmd = True
                tblind(5) = reader(0)
                checkfor_endcmd_inseventhlevel(prompttemp)
            End If
        End If
        ' Closes the reader from the single-match pass; the counting reader was already closed.
        reader.Close()
    End Sub

    ''' <summary>
    ''' Works like the sixth-level end_cmd check, one level deeper. It looks in tblsublabcmds6 under
    ''' tblind(0) to tblind(5) and applies the command with seven joined words.
    ''' </summary>
    Private Sub checkfor_endcmd_inseventhlevel(ByVal prompttemp As String)
        Dim cmd As OleDb.OleDbCommand
        Dim sql As String
        Dim reader As OleDb.OleDbDataReader
        Dim r, jp As Integer
        Dim cmdend As String = "end_cmd"
        Dim tbl_index As Integer
        Dim str As String
        Dim x, y As Integer
        ' tblsublabcmds5 is added to the chain, so tblind(5) must hold the entry matched for the
        ' sixth word.
        sql = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like '" & cmdend & "' and ref in (SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in (SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))))"
        cmd = New OleDb.OleDbCommand(sql, con)
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            incompcmd = False
            If reader(2) = True Then
                tbl_index = reader(3)
                ReDim rvbles(tbl_index - 1)
                y = 4
                r = 0
                ' For the variable counts, the same column layout applies: columns 4 to 6, then
                ' column 11.
                For x = 0 To (tbl_index - 1)
                    If y > 6 Then
                        rvbles(r) = reader(11)
                        Exit For
                    Else
                        rvbles(r) = reader(y)
                        r = r + 1
                        y = y + 1
                    End If
                Next
                ' The text joins seven words here, against six at the sixth level.
                str = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, str)
                Else
                    ConfigureDevice(rvbles, str)
                End If
            End If
            ' The prompt and interface state are reset exactly as they are after a sixth-level
            ' completion.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                For jp = 1 To 12
                    ifacetype_range(jp) = "nill"
                Next
            End If
        End If
        reader.Close()
    End Sub

    ''' <summary>
    ''' Mirrors the sixth-level matcher using tblsublabcmds6, scmds(6), tblind(6) and
    ''' cmdtypedsplit(7). Here UBound 6 means seven words were typed.
    ''' </summary>
    Private Sub checkthecommand_inseventhlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        Dim j As Integer = 0
        Dim cmdtmp As String = "<%"
        Dim cmdtmp1 As String = cmdtyped
        cmdtyped += "%"
        cmdfnd = False
        Dim cmd As OleDb.OleDbCommand
        Dim sql, str As String
        Dim reader As OleDb.OleDbDataReader
        Dim scmds1 As String = ""
        Dim x As Double
        Dim tbl_index As String
        Dim r, y As Integer
        ' The chain now runs from tblind(0) to tblind(5), and the typed word is again the only
        ' parameter.
        sql = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like ? and ref in (SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))) "
        cmd = New OleDb.OleDbCommand(sql, con)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        reader = cmd.ExecuteReader()
        While reader.Read()
            j += 1
        End While
        reader.Close()
        If j = 0 Then
            cmdfnd = False
            ' With no prefix match, entries starting with "<" under this chain go to the
            ' seventh-level follow-up check.
            scmds1 = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like '" & cmdtmp & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))) "
            checkthecondwhen_iiszero_forseventhlevel(scmds1, prompttemp)
        ElseIf j >= 2 Then
            incompcmd = False
            cmdfnd = True
            cmdstatus = True
            ambcmd = True
            Exit Sub
        ElseIf j = 1 Then
            cmd = New OleDb.OleDbCommand(sql, con)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            reader = cmd.ExecuteReader()
            reader.Read()
            ' The matched name and index fill slot 6, which the joined text and the eighth-level
            ' queries use.
            scmds(6) = reader(1)
            tblind(6) = reader(0)
            ' An entry that continues, with an eighth word typed, passes cmdtypedsplit(7) down a
            ' level.
            If reader(7) = True And (UBound(cmdtypedsplit) > 6) Then
                cmdfnd = False
                checkthecommand_ineighthlevel(cmdtypedsplit(7), prompttemp)
            ElseIf reader(7) = False And UBound(cmdtypedsplit) = 6 Then
                ' The command is complete at exactly seven words, and column 8 supplies the
                ' response.
                response = IIf(IsDBNull(reader(8)), "", reader(8))
                If reader(2) = True Then
                    tbl_index = reader(3)
                    ReDim rvbles(tbl_index - 1)
                    y = 4
                    r = 0
                    For x = 0 To tbl_index - 1
                        If y > 6 Then
                            rvbles(r) = reader(11)
                            Exit For
                        Else
                            rvbles(r) = reader(y)
                            r = r + 1
                            y = y + 1
                        End If
                    Next
                    str = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6)
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, str)
                    Else
                        ConfigureDevice(rvbles, str)
                    End If
                End If
                cmdfnd = True
                incompcmd = False
                cmdstatus = True
                ' The prompt moves to prompttemp only after the variables were routed using the
                ' old prompt.
                prompt = prompttemp
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If
                If prompt <> "(config-if-range)#" Then
                    For j = 1 To 12
                        ifacetype_range(j) = "nill"
                    Next
                End If
            ElseIf reader(7) = True And UBound(cmdtypedsplit) <= 6 Then
                cmdfnd = True
                cmdstatus = True
                ' The command is incomplete at seven words until the eighth-level end_cmd check,
                ' which starts from tblind(6), clears it.
                incompcmd = True
                tblind(6) = reader(0)
                checkfor_endcmd_ineighthlevel(prompttemp)
            End If
        End If
        reader.Close()
    End Sub

End Module
