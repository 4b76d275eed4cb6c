' Resolves a typed, space-split command against a tree of command tables, one table per word:
' tblsublabcmds for the first word, then tblsublabcmds1, tblsublabcmds2 and tblsublabcmds3. Each
' child row points to its parent through ref and tbl_index, and the root rows are filtered by
' dev_used_ind. At each level the code counts the prefix matches for its word, then reports not
' found or ambiguous, or descends with the single match, keeping its name in scmds and its key in
' tblind for the deeper nested subqueries. When a command is complete, the row's stored values go
' to add_int_details or ConfigureDevice and prompt moves to the row's target mode, with results
' reported only through cmdfnd, ambcmd, incompcmd, cmdstatus and response.
Imports System.Data.OleDb
Partial Module Modcon

    ''' <summary>
    ''' Resolves the first word (cmdtyped) and passes cmdtypedsplit(1) to the second level, so
    ''' cmdtypedsplit must hold at least two words whenever exactly one row matches.
    ''' </summary>
    Private Sub checkthecommand_infirstlevel(ByVal cmdtyped As String, ByVal docmdpmt As String, ByVal strdocmd As String)
        Dim cmdstofindout As String = cmdtyped
        Dim cmdnmbr As Integer = 0
        Dim cmdsqlindex As Integer = 0

        Dim prompttemp As String
        Dim str1 As String = ""
        ' Quotes are doubled for the SQL literal and "%" is appended so the word works as a
        ' prefix; for example "conf" becomes "conf%" and matches "configure".
        cmdtyped = Replace(cmdtyped, "'", "''") & "%"

        ' A "do" command typed outside the "#" and ">" prompts is looked up under the docmdpmt
        ' prompt instead of the current one. str1 keeps the same text so the single-match branch
        ' can run the query again.
        If strdocmd = "do" And (prompt <> "#" And prompt <> ">") Then
            str1 = "SELECT * From tblsublabcmds WHERE command like '" & cmdtyped & "' and commandprompt = '" & docmdpmt & "' And ref = " & dev_used_ind
            Dim cmd As New OleDb.OleDbCommand("SELECT * From tblsublabcmds WHERE command like '" & cmdtyped & "' and commandprompt = '" & docmdpmt & "' And ref = " & dev_used_ind, con)
            ' The forward-only reader is used only to count matches. The count decides between not
            ' found, ambiguous and unique.
            Dim cmdread As OleDb.OleDbDataReader = cmd.ExecuteReader
            While cmdread.Read
                cmdnmbr = cmdnmbr + 1

            End While
            cmdread.Close()
        Else
            str1 = "SELECT * From tblsublabcmds WHERE command like '" & cmdtyped & "' and commandprompt = '" & prompt & "' And ref = " & dev_used_ind
            Dim cmd As New OleDb.OleDbCommand("SELECT * From tblsublabcmds WHERE command like '" & cmdtyped & "' and commandprompt = '" & prompt & "' And ref = " & dev_used_ind, con)
            Dim cmdread As OleDb.OleDbDataReader = cmd.ExecuteReader
            While cmdread.Read
                cmdnmbr = cmdnmbr + 1
            End While
            cmdread.Close()
        End If

        If cmdnmbr = 0 Then
            cmdfnd = False
        ElseIf cmdnmbr >= 2 Then
            ' These three words can match several rows by prefix, so an exact-name query is tried
            ' instead. If it returns no row, no flag is changed here.
            If cmdstofindout = "ip" Or cmdstofindout = "dial" Or cmdstofindout = "dialer" Then
                Dim cmd_new As New OleDb.OleDbCommand("SELECT * From tblsublabcmds WHERE command = '" & cmdstofindout & "' and commandprompt = '" & IIf(strdocmd = "do" And (prompt <> "#" And prompt <> ">"), docmdpmt, Trim(prompt)) & "' And ref = " & dev_used_ind, con)
                Dim cmdread As OleDb.OleDbDataReader = cmd_new.ExecuteReader
                If cmdread.HasRows Then
                    cmdread.Read()
                    ' Column 0 is the row key that later levels use as their parent filter, column
                    ' 3 is the command name and column 4 is the prompt to enter once the command
                    ' completes.
                    tblind(0) = cmdread(0)

                    prompttemp = cmdread(4)
                    scmds(0) = CStr(cmdread(3))

                    cmdread.Close()

                    checkthecommand_inseclevel(cmdtypedsplit(1), tblind(0), prompttemp, strdocmd, docmdpmt)
                Else
                    cmdread.Close()
                End If
            Else
                incompcmd = False
                cmdfnd = True
                ambcmd = True
                cmdstatus = True
            End If

        ElseIf cmdnmbr = 1 Then
            ' Counting consumed the reader, so the same query runs again to read the one matching
            ' row.
            Dim cmd_temp As New OleDb.OleDbCommand(str1, con)
            Dim cmdread_temp As OleDb.OleDbDataReader = cmd_temp.ExecuteReader
            cmdread_temp.Read()
            prompttemp = cmdread_temp(4)

            scmds(0) = cmdread_temp(3)
            tblind(0) = cmdread_temp(0)
            cmdread_temp.Close()
            checkthecommand_inseclevel(cmdtypedsplit(1), tblind(0), prompttemp, strdocmd, docmdpmt)
        End If
    End Sub

    ''' <summary>
    ''' cmdind is the first-level key, and the search is limited to tblsublabcmds1 children of that
    ''' row for the current device.
    ''' </summary>
    Private Sub checkthecommand_inseclevel(ByVal cmdtyped As String, ByVal cmdind As Integer, ByVal prompttemp As String, ByVal strdocmd As String, ByVal docmdpmt As String)
        Dim mystr_any As String = "<%"
        Dim cmdsyped_strcnt As String
        Dim cmdnmbr As Integer = 0
        Dim i As Integer
        cmdsyped_strcnt = cmdtyped
        cmdtyped = Replace(cmdtyped, "'", "''") & "%"
        Dim str123 As String = ""
        ' Rows come back sorted by command. The count below is the only thing this query decides,
        ' except in the single-match branch.
        Dim str3 As String = "select * from tblsublabcmds1 where command like '" & cmdtyped & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & cmdind & "' and tblsublabcmds.ref = " & dev_used_ind & ") order by tblsublabcmds1.command "

        Dim cmd As New OleDb.OleDbCommand(str3, con)
        Dim cmdread As OleDb.OleDbDataReader = cmd.ExecuteReader
        While cmdread.Read
            cmdnmbr += 1
        End While
        cmdread.Close()

        ' No command name matched, so the word may be an argument. The "<%" query picks the child
        ' rows whose command text starts with "<" and hands them to
        ' checkthecondwhen_iiszero_forseclevel.
        If cmdnmbr = 0 Then
            cmdfnd = False

            str123 = "SELECT * From tblsublabcmds1 WHERE command like '" & mystr_any & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & cmdind & "' and tblsublabcmds.ref = " & dev_used_ind & ")"

            checkthecondwhen_iiszero_forseclevel(str123, prompttemp, strdocmd, docmdpmt)
        ElseIf cmdnmbr >= 2 And Trim(cmdsyped_strcnt) = "vlan" Then
            incompcmd = False

            scmds(1) = "vlan"
            cmdfnd = True
            cmdstatus = True
        ElseIf cmdnmbr >= 2 And Trim(cmdsyped_strcnt) <> "vlan" Then
            incompcmd = False
            cmdfnd = True
            cmdstatus = True
            ambcmd = True
        ElseIf cmdnmbr = 1 Then
            cmdfnd = False
            ' The query runs again because the counting pass consumed the reader, and the single
            ' row is read here.
            cmd = New OleDb.OleDbCommand(str3, con)
            cmdread = cmd.ExecuteReader

            cmdread.Read()
            scmds(1) = cmdread(1)
            tblind(1) = cmdread(0)
            ' Column 7 being True means the command expects deeper words. With more than two typed
            ' words, resolution continues at the third level.
            If cmdread(7) = True And UBound(cmdtypedsplit) > 1 Then
                checkthecommand_inthirdlevel(cmdtypedsplit(2), prompttemp, strdocmd, docmdpmt)
            ElseIf cmdread(7) = False And UBound(cmdtypedsplit) = 1 Then
                response = IIf(IsDBNull(cmdread(8)), "", cmdread(8))
                ' Column 2 being True means the command changes the device configuration. The same
                ' query is passed on so ConfigureDevice_inseclevel can read the row's values.
                If cmdread(2) = True Then
                    ConfigureDevice_inseclevel(str3, prompttemp)
                End If

                cmdfnd = True
                incompcmd = False
                cmdstatus = True
                ' Configuration above routes on the old prompt, so the switch to the new mode must
                ' come after it.
                prompt = prompttemp
                ' Leaving interface, line or subinterface mode clears ifacetype. Leaving range
                ' mode resets all twelve range slots, so stale interface context does not carry
                ' into another mode.
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then

                    ifacetype = "nill"
                End If
                If prompt <> "(config-if-range)#" Then
                    For i = 1 To 12
                        ifacetype_range(i) = "nill"
                    Next
                End If
            ElseIf cmdread(7) = True And UBound(cmdtypedsplit) <= 1 Then
                ' The command expects more words but none were typed. It is marked incomplete
                ' unless an "end_cmd" child shows it may stand alone.
                cmdfnd = True
                cmdstatus = True
                incompcmd = True
                tblind(1) = cmdread(0)
                checkfor_endcmd_inthirdlevel(prompttemp)
            End If
        End If
        cmdread.Close()
    End Sub

    ''' <summary>
    ''' Checks whether the second-level command tblind(1) has an "end_cmd" child in tblsublabcmds2,
    ''' which marks it as complete without further words.
    ''' </summary>
    Private Sub checkfor_endcmd_inthirdlevel(ByVal prompttemp As String)
        Dim endcmd As String = "end_cmd"
        ' The nested subqueries tie the child to tblind(1), and that row to tblind(0) and the
        ' current device.
        Dim str3 As String = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & endcmd & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) "
        Dim cmd As New OleDb.OleDbCommand(str3, con)
        Dim cmdread As OleDb.OleDbDataReader = cmd.ExecuteReader
        ' With no row the caller's incompcmd = True stands and prompt stays unchanged.
        If cmdread.HasRows Then
            cmdread.Read()
            incompcmd = False
            If cmdread(2) = True Then

                Dim totalvariables As Integer = cmdread(3)

                ' Column 3 gives the value count. A count of 0 gives an empty array and the loop
                ' never runs.
                ReDim rvbles(totalvariables - 1)
                Dim variable_whichalreadyused As Integer = 4
                Dim mycount As Integer = 0
                ' Values come from columns 4, 5 and 6, then column 11, which ends the loop. For a
                ' count of 2, rvbles gets columns 4 and 5. For a count of 4, it gets 4, 5, 6 and
                ' 11. Any count above 4 leaves the later slots unset.
                For conditionvariable As Integer = 0 To totalvariables - 1
                    If variable_whichalreadyused > 6 Then
                        rvbles(mycount) = cmdread(11)
                        Exit For
                    End If
                    rvbles(mycount) = cmdread(variable_whichalreadyused)
                    mycount = mycount + 1
                    variable_whichalreadyused = variable_whichalreadyused + 1
                Next

                Dim totalcmd As String = scmds(0) & " " & scmds(1) & "" & scmds(2)
                ' In interface or subinterface mode the values are stored as interface details,
                ' except on device 2. Every other case goes to ConfigureDevice.
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, totalcmd)
                Else
                    ConfigureDevice(rvbles, totalcmd)
                End If
            End If

            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                For i As Integer = 1 To 12

                    ifacetype_range(i) = "nill"
                Next
            End If
        End If
        cmdread.Close()
    End Sub

    ''' <summary>
    ''' Runs strtmpsql again and uses its first row, which is the single second-level match, to
    ''' collect that row's values and apply the two-word command.
    ''' </summary>
    Private Sub ConfigureDevice_inseclevel(ByVal strtmpsql As String, ByVal prompttemp As String)
        Dim cmd As New OleDb.OleDbCommand(strtmpsql, con)
        Dim cmdread As OleDb.OleDbDataReader = cmd.ExecuteReader
        cmdread.Read()
        ' The values are gathered in the same way as in checkfor_endcmd_inthirdlevel: columns 4 to
        ' 6, then column 11.
        Dim totalvariables As Integer = cmdread(3)

        ReDim rvbles(totalvariables - 1)
        Dim variable_whichalreadyused As Integer = 4
        Dim mycount As Integer = 0
        For conditionvariable As Integer = 0 To totalvariables - 1
            If variable_whichalreadyused > 6 Then
                rvbles(mycount) = cmdread(11)
                Exit For
            End If
            rvbles(mycount) = cmdread(variable_whichalreadyused)
            mycount = mycount + 1
            variable_whichalreadyused = variable_whichalreadyused + 1
        Next

        ' Only two words are joined here, because this path is reached only when the command ends
        ' at the second level.
        Dim totalcmd As String = scmds(0) & " " & scmds(1)
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, totalcmd)
        Else
            ConfigureDevice(rvbles, totalcmd)
        End If

        cmdread.Close()
    End Sub
    ''' <summary>
    ''' Resolves the third word against tblsublabcmds2 rows under the selected first- and
    ''' second-level rows, using tblind(0) and tblind(1).
    ''' </summary>
    Private Sub checkthecommand_inthirdlevel(ByVal cmdtyped As String, ByVal prompttemp As String, ByVal strdocmd As String, ByVal docmdpmt As String)
        Dim mystr_any As String = "<%"
        Dim cmdtypd_strcnt As String
        Dim i As Integer
        Dim str_option_sel As String
        Dim cmdnmbr As Integer = 0
        cmdtypd_strcnt = cmdtyped
        ' cmdfnd starts False, so any path that sets no flag reports not found. This includes
        ' several matches for "vlan", which no branch handles at this level.
        cmdfnd = False
        cmdtyped = Replace(cmdtyped, "'", "''") & "%"
        cmdfnd = False
        Dim str As String = ""
        Dim str1 As String = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & cmdtyped & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))"
        Dim cmd As New OleDb.OleDbCommand(str1, con)
        Dim cmdread As OleDb.OleDbDataReader = cmd.ExecuteReader
        While cmdread.Read
            cmdnmbr += 1
        End While
        cmdread.Close()
        ' As at the second level, a word that matches no command name is tried against the "<"
        ' argument rows, here sorted by command.
        If cmdnmbr = 0 Then
            cmdfnd = False
            str_option_sel = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & mystr_any & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command "

            checkthecondwhen_iiszero_forthirdlevel(str_option_sel, prompttemp)

        ElseIf cmdnmbr >= 2 And Trim(cmdtypd_strcnt) <> "vlan" Then


            incompcmd = False

            cmdfnd = True
            cmdstatus = True
            ambcmd = True
        ElseIf cmdnmbr = 1 Then
            ' The query runs again to read the one matching row after counting.
            cmd = New OleDb.OleDbCommand(str1, con)
            cmdread = cmd.ExecuteReader

            cmdread.Read()

            scmds(2) = cmdread(1)
            tblind(2) = cmdread(0)
            ' When more words follow, the success flags are set but cmdfnd is cleared. The fourth
            ' level then decides whether the whole command is found.
            If cmdread(7) = True And UBound(cmdtypedsplit) > 2 Then
                cmdstatus = True
                incompcmd = False
                cmdfnd = False
                checkthecommand_infourthlevel(cmdtypedsplit(3), prompttemp)
            ElseIf cmdread(7) = False And UBound(cmdtypedsplit) = 2 Then 'if no more command and string to be typed after typing a command
                response = IIf(IsDBNull(cmdread(8)), "", cmdread(8))
                If cmdread(2) = True Then
                    Dim totalvariables As String = cmdread(3)
                    ReDim rvbles(totalvariables - 1)
                    Dim variable_whichalreadyused As Integer = 4
                    Dim mycount As Integer = 0
                    Dim cnt_invcount As Double
                    For cnt_invcount = 0 To totalvariables - 1
                        If variable_whichalreadyused > 6 Then
                            rvbles(mycount) = cmdread(11)
                            Exit For
                        End If
                        rvbles(mycount) = cmdread(variable_whichalreadyused)
                        mycount = mycount + 1
                        variable_whichalreadyused = variable_whichalreadyused + 1

                    Next
                    ' The three resolved words are joined with single spaces to form the command
                    ' text passed to the handler.
                    Dim totalcmd As String = scmds(0) & " " & scmds(1) & " " & scmds(2)
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, totalcmd)
                    Else
                        ConfigureDevice(rvbles, totalcmd)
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
                    For i = 1 To 12

                        ifacetype_range(i) = "nill"
                    Next
                End If

            ElseIf cmdread(7) = True And UBound(cmdtypedsplit) <= 2 Then
                ' The command wants more words but has none. It stays incomplete unless its
                ' fourth-level "end_cmd" row is found.
                cmdfnd = True
                cmdstatus = True
                incompcmd = True
                tblind(2) = cmdread(0)
                checkfor_endcmd_infourthlevel(prompttemp)
            End If

        End If
        cmdread.Close()
    End Sub
    ''' <summary>
    ''' Checks whether the third-level command tblind(2) has an "end_cmd" child in tblsublabcmds3.
    ''' If one is found, the command is finished and may be applied.
    ''' </summary>
    Private Sub checkfor_endcmd_infourthlevel(ByVal prompttemp As String)
        Dim endcmd As String = "end_cmd"
        ' The three nested subqueries limit the search to the path tblind(2), tblind(1) and
        ' tblind(0) under the current device.
        Dim str3 As String = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" & endcmd & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))) "
        Dim cmd As New OleDb.OleDbCommand(str3, con)
        Dim cmdread As OleDb.OleDbDataReader = cmd.ExecuteReader
        If cmdread.HasRows Then
            cmdread.Read()
            incompcmd = False
            If cmdread(2) = True Then

                Dim totalvariables As Integer = cmdread(3)

                ReDim rvbles(totalvariables - 1)
                Dim variable_whichalreadyused As Integer = 4
                Dim mycount As Integer = 0
                For conditionvariable As Integer = 0 To totalvariables - 1
                    If variable_whichalreadyused > 6 Then
                        rvbles(mycount) = cmdread(11)
                        Exit For
                    End If
                    rvbles(mycount) = cmdread(variable_whichalreadyused)
                    mycount = mycount + 1
                    variable_whichalreadyused = variable_whichalreadyused + 1
                Next
                ' Four words are joined, including scmds(3), which holds whatever value that slot
                ' had when this runs.
                Dim totalcmd As String = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, totalcmd)
                Else
                    ConfigureDevice(rvbles, totalcmd)
                End If
            End If

            ' The prompt change and interface reset happen only when an "end_cmd" row exists.
            ' Without one the mode stays as it was.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then

                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                For i As Integer = 1 To 12

                    ifacetype_range(i) = "nill"
                Next
            End If
        End If
        cmdread.Close()
    End Sub

End Module
