' Matches the second to fifth words of a typed command against a tree of lookup tables
' (tblsublabcmds, then tblsublabcmds1 to tblsublabcmds4, each row tied to its parent through ref)
' and records the result in module fields. Each level receives a query built by its caller, tests
' candidate rows with syntaxtblecheck or a LIKE prefix match, and stores the matched row's column
' 0 in its own tblind slot. It then either descends with the next word, looks for an "end_cmd"
' child row, or finishes the command. A finished row may have its values copied into rvbles and
' sent to add_int_details or ConfigureDevice, after which prompt is restored and the
' interface-type fields are reset. Results reach callers only through shared fields such as
' cmdfnd, cmdstatus, incompcmd, ambcmd, response, scmds and tblind, so the lower tblind slots must
' already be set before a deeper level builds its query.
Imports System.Data.OleDb

Partial Module Modcon

#Region "checkthecondwhen_iiszero_forseclevel"
    ''' <summary>
    ''' Tests the caller's second-level candidate rows against the second typed word. The first row
    ''' that passes syntaxtblecheck decides the outcome, and every branch after that ends the loop,
    ''' so later rows are never examined. Column 1 holds the command text, column 7 True sends the
    ''' search deeper, column 2 True means the row's values must be collected, and column 8 holds
    ''' the response.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forseclevel(ByVal strsql As String, ByVal prompttemp As String, ByVal strdocmd As String, ByVal docmdpmt As String) 'second level check
        Dim cmdsql As OleDbCommand
        Dim lp As Integer
        Dim reader As OleDbDataReader
        Dim endcmd As String = "end_cmd"
        Dim cmdfnd1 As String = ""
        Dim output As String
        lp = 0
        cmdsql = New OleDbCommand(strsql, con)
        reader = cmdsql.ExecuteReader
        While reader.Read
            cmd = reader(1)
            cmdval = cmdtypedsplit(1)
            If syntaxtblecheck(cmd, cmdval) = True Then
                cmdstatus = True
                ' Only two words were typed, but the row goes deeper. The command is marked
                ' incomplete, and the row's end_cmd child is handed to condtocheck_endcommand.
                If reader(7) = True And UBound(cmdtypedsplit) <= 1 Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(1) = reader(0)
                    ' This end_cmd lookup reaches the top-level row through the first typed word,
                    ' the current prompt and dev_used_ind, not through tblind(0). Doubling quotes
                    ' keeps an apostrophe in the typed word from ending the SQL literal.
                    cmdfnd1 = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" + endcmd + "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.command like '" + Replace(cmdtypedsplit(0), "'", "''") + "' and commandprompt = '" + prompt + "' and tblsublabcmds.ref = " & dev_used_ind & "))"
                    output = scmds(0) + " " + scmds(1)
                    condtocheck_endcommand(cmdfnd1, prompttemp, output)
                    Exit While
                ElseIf reader(7) = False And UBound(cmdtypedsplit) >= 2 Then
                    Exit While
                ElseIf reader(7) = False And UBound(cmdtypedsplit) = 1 And reader(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    cmdfnd = True
                    response = IIf(IsDBNull(reader(8)), "", reader(8))
                    ' ifacetype is kept only while the restored prompt is interface, line or
                    ' subinterface mode. ifacetype_range entries 1 to 12 are kept only in
                    ' interface-range mode.
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For intcount1 = 1 To 12
                            ifacetype_range(intcount1) = "nill"
                        Next
                    End If
                    Exit While
                ElseIf reader(7) = True And UBound(cmdtypedsplit) > 1 Then
                    cmdfnd = True
                End If
                ' Reached with two words only for rows whose column 7 is False, because the
                ' two-word case with column 7 True has already left the loop.
                If reader(2) = True And UBound(cmdtypedsplit) = 1 Then
                    incompcmd = False
                    cmdfnd = True
                    'command is incomplete 
                    tblind(1) = reader(0)
                    ' The called method runs the same strsql again and finds this row by the
                    ' tblind(1) set just above.
                    checkfor_incompcommand_inseclevel(strsql, prompttemp, strdocmd, docmdpmt)
                    Exit While
                ElseIf reader(7) = True Then
                    tblind(1) = reader(0)
                    ' cmdtypedsplit(2) exists here, because this point is only reached when more
                    ' than two words were typed.
                    checkthecommand_inthirdlevel(cmdtypedsplit(2), prompttemp, strdocmd, docmdpmt)
                    Exit While
                End If
            End If
        End While

        reader.Close()
    End Sub
#End Region

#Region "checkthecondwhen_iiszero_forthirdlevel"
    ''' <summary>
    ''' Third-word counterpart of the second-level check, using tblind(2) as its slot. It adds
    ''' special handling for "banner motd" and for values that span two words.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forthirdlevel(ByVal strsql As String, ByVal prompttemp As String) 'Third level check
        Dim cmdsql As OleDbCommand
        Dim lp As Integer
        Dim reader As OleDbDataReader
        Dim endcmd As String = "end_cmd"
        Dim cmdfnd1 As String = ""
        Dim output As String
        Dim ipv6pingadd, ipvacladd As Boolean
        lp = 0
        cmdsql = New OleDbCommand(strsql, con)
        reader = cmdsql.ExecuteReader
        While reader.Read
            cmd = reader(1)
            cmdval = cmdtypedsplit(2)


            ' For "ipv6 address" (or add/addr) and "ping ipv6", the third and fourth words are
            ' tested as one value. For example, tokens ipv6, addr, A, B give cmdval "A B".
            If cmdtypedsplit(0) = "ipv6" And (cmdtypedsplit(1) = "address" Or cmdtypedsplit(1) = "add" Or cmdtypedsplit(1) = "addr") And UBound(cmdtypedsplit) > 2 Then
                cmdval = cmdtypedsplit(2) + " " + cmdtypedsplit(3)
            ElseIf cmdtypedsplit(0) = "ping" And cmdtypedsplit(1) = "ipv6" And UBound(cmdtypedsplit) > 2 Then
                cmdval = cmdtypedsplit(2) + " " + cmdtypedsplit(3)
            End If



            If syntaxtblecheck(cmd, cmdval) = True Then
                cmdstatus = True
                ' "banner motd" is kept out of the first two branches so that its trailing words
                ' reach the value-collection branch below.
                If reader(7) = True And UBound(cmdtypedsplit) <= 2 And scmds(0) <> "banner" And scmds(1) <> "motd" Then

                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(2) = reader(0)

                    ' Unlike the second-level query, this one follows the stored chain tblind(0),
                    ' tblind(1), tblind(2).
                    cmdfnd1 = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" + endcmd + "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))) "
                    output = scmds(0) + " " + scmds(1) + " " + scmds(2)

                    condtocheck_endcommand(cmdfnd1, prompttemp, output)
                    Exit While

                ElseIf reader(7) = False And UBound(cmdtypedsplit) >= 3 And scmds(0) <> "banner" And scmds(1) <> "motd" Then
                    ' After "ipv6", a fourth word of "EUI-64" in any letter case counts as found.
                    ' Other extra words leave cmdfnd untouched here.
                    ipv6pingadd = (cmdtypedsplit(0) = "ipv6") And UCase(cmdtypedsplit(3)) = "EUI-64"
                    If ipv6pingadd = True Then
                        cmdfnd = True
                    End If
                    Exit While
                ElseIf reader(7) = False And UBound(cmdtypedsplit) = 2 And reader(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    cmdfnd = True
                    response = IIf(IsDBNull(reader(8)), "", reader(8))
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For intcount1 = 1 To 12
                            ifacetype_range(intcount1) = "nill"
                        Next
                    End If
                    Exit While
                ElseIf reader(7) = True And UBound(cmdtypedsplit) > 2 Then
                    cmdfnd = True
                End If
                ' VB's And binds tighter than Or, so this is True for "banner motd" and for any
                ' command whose second matched word is "login" or "exec", whatever the word count.
                If (reader(2) = True And UBound(cmdtypedsplit) = 2) Or (scmds(0) = "banner" And scmds(1) = "motd" Or scmds(1) = "login" Or scmds(1) = "exec") Then
                    incompcmd = False
                    cmdfnd = True
                    'command is incomplete 
                    tblind(2) = reader(0)
                    checkfor_incompcommand_inthirdlevel(strsql, prompttemp)
                    Exit While
                ElseIf reader(7) = True Then
                    tblind(2) = reader(0)
                    ' The fourth typed word is passed down.
                    checkthecommand_infourthlevel(cmdtypedsplit(3), prompttemp)
                    Exit While
                End If
            End If
        End While
        reader.Close()
    End Sub
#End Region

#Region "checkfor_incompcommand_inseclevel"
    ''' <summary>
    ''' Fills rvbles for the row the caller matched. The query is run again, and rows are skipped
    ''' until column 0 equals tblind(1).
    ''' </summary>
    Private Sub checkfor_incompcommand_inseclevel(ByVal strsql As String, ByVal prompttemp As String, ByVal strDocmd As String, ByVal docmdpmt As String) 'Second level incompcommand
        Dim cmdsql As OleDbCommand
        Dim lp As Integer
        Dim sndqry As String = ""
        Dim num1, inc2, linktoick2, num As Integer
        Dim cmdval As String
        Dim output As String
        Dim reader As OleDbDataReader
        num1 = 0
        sndqry = ""
        linktoick2 = 0
        inc2 = 0
        cmdsql = New OleDbCommand(strsql, con)
        reader = cmdsql.ExecuteReader
        ' The row whose tbl_index the caller kept in tblind(1) is used.
        While reader.Read() AndAlso reader(0) <> tblind(1)
        End While
        ' Column 3 gives the number of values. Columns 4 to 6 supply the first three, and column
        ' 11 the fourth, after which the loop stops. Example: num 2 gives columns 4 and 5, num 4
        ' gives 4, 5, 6 and 11, and num 5 gives the same four and leaves rvbles(4) unset.
        num = reader(3)
        ReDim rvbles(num - 1)
        num1 = 4 'first column leave out commandprompt
        lp = 0
        For intcount1 = 0 To num - 1
            If num1 > 6 Then
                rvbles(lp) = reader(11)
                Exit For
            Else
                rvbles(lp) = reader(num1)
                lp = lp + 1
                num1 = num1 + 1
            End If
        Next
        ' At this level, only the first matched word labels the output.
        output = scmds(0)
        ' Interface and subinterface modes use add_int_details unless dev_used_ind is 2.
        ' Everything else goes to ConfigureDevice.
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, output)
        Else
            ConfigureDevice(rvbles, output)
        End If
        ' Restored only after dispatch, so both routines see the prompt as it was on entry.
        prompt = prompttemp
        reader.Close()
    End Sub
#End Region

#Region "checkfor_incompcommand_inthirdlevel"
    ''' <summary>
    ''' Third-level counterpart: it finds the row by tblind(2) and labels the output with the first
    ''' two matched words.
    ''' </summary>
    Private Sub checkfor_incompcommand_inthirdlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim cmdsql As OleDbCommand
        Dim lp As Integer
        Dim sndqry As String = ""
        Dim num1, inc2, linktoick2, num As Integer
        Dim cmdval As String
        Dim output As String
        Dim reader As OleDbDataReader

        num1 = 0
        sndqry = ""
        linktoick2 = 0
        inc2 = 0
        cmdsql = New OleDbCommand(strsql, con)
        reader = cmdsql.ExecuteReader
        While reader.Read() AndAlso reader(0) <> tblind(2)
        End While
        num = reader(3)
        ReDim rvbles(num - 1)
        num1 = 4 'first column leave out commandprompt
        lp = 0
        For intcount1 = 0 To num - 1
            If num1 > 6 Then
                rvbles(lp) = reader(11)
                Exit For
            Else
                rvbles(lp) = reader(num1)
                lp = lp + 1
                num1 = num1 + 1
            End If
        Next
        output = scmds(0) + " " + scmds(1)
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, output)
        Else
            ConfigureDevice(rvbles, output)
        End If
        prompt = prompttemp
        reader.Close()
    End Sub
#End Region

#Region "checkthecommand_infourthlevel"
    ''' <summary>
    ''' Resolves the fourth word by prefix among the children of the row chain tblind(0) to
    ''' tblind(2). It counts matches first, then handles no match, several matches or exactly one.
    ''' </summary>
    Private Sub checkthecommand_infourthlevel(ByVal cmdtyped As String, prompttemp As String)
        Dim questionmark As String = "<%"
        Dim cmdfnd1, sql, alwdcmds, cmdtyp, opt As String
        Dim cmdsql1 As OleDbCommand
        Dim reader1 As OleDbDataReader
        Dim prms As Integer = 0
        Dim v, alwdchk, num, indx, lp As Integer

        cmdtyp = cmdtyped
        ' The trailing % makes the typed word a prefix, so "desc" matches "description".
        cmdtyped = cmdtyped + "%"
        cmdfnd = False
        alwdcmds = ""
        sql = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" + Replace(cmdtyped, "'", "''") + "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))) "

        cmdsql1 = New OleDbCommand(sql, con)
        reader1 = cmdsql1.ExecuteReader

        ' Matches are counted by reading through the results. The query is run again later if
        ' there is exactly one.
        While reader1.Read
            prms = prms + 1
        End While
        reader1.Close()

        ' No prefix match: child rows whose command starts with "<" (LIKE "<%") go to
        ' checkthecondwhen_iiszero_forfourthlevel, and cmdfnd stays False unless that call changes
        ' it.
        If prms = 0 Then
            cmdfnd = False
            alwdcmds = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" + questionmark + "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))" ' allowede commands from table
            checkthecondwhen_iiszero_forfourthlevel(alwdcmds, prompttemp)
        ElseIf prms >= 2 And Trim(cmdtyp) <> "vlan" Then
            incompcmd = False
            cmdfnd = True
            cmdstatus = True
            ambcmd = True
            Exit Sub
        ElseIf prms = 1 Then
            cmdsql1 = New OleDbCommand(sql, con)
            reader1 = cmdsql1.ExecuteReader
            reader1.Read()
            ' scmds(3) takes the full command text, so an abbreviated word appears expanded in
            ' later output labels.
            scmds(3) = reader1(1)
            tblind(3) = reader1(0)
            ' Deeper row and a fifth word: the fifth level decides cmdfnd.
            If reader1(7) = True And UBound(cmdtypedsplit) > 3 Then
                cmdstatus = True
                incompcmd = False
                cmdfnd = False
                checkthecommand_infifthlevel(cmdtypedsplit(4), prompttemp)

            ElseIf reader1(7) = False And UBound(cmdtypedsplit) = 3 Then
                response = IIf(IsDBNull(reader1(8)), "", reader1(8))
                If reader1(2) = True Then
                    alwdchk = reader1(3)
                    ReDim rvbles(alwdchk - 1)
                    num = 4 'first column leave out commandprompt
                    indx = 0
                    For intcount1 = 0 To alwdchk - 1
                        If num > 6 Then
                            rvbles(indx) = reader1(11)
                            Exit For
                        Else
                            rvbles(indx) = reader1(num)
                            indx = indx + 1
                            num = num + 1
                        End If
                    Next
                    ' The label joins the four matched words.
                    opt = scmds(0) + " " + scmds(1) + " " + scmds(2) + " " + scmds(3)
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, opt)
                    Else
                        ConfigureDevice(rvbles, opt)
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
                    For lp = 1 To 12
                        ifacetype_range(lp) = "nill"
                    Next
                End If
            ElseIf reader1(7) = True And UBound(cmdtypedsplit) <= 3 Then
                'command is incomplete 
                cmdfnd = True
                ' Four words end on a row that goes deeper. incompcmd stays True unless
                ' checkfor_endcmd_infifthlevel finds an end_cmd row.
                cmdstatus = True
                incompcmd = True
                tblind(3) = reader1(0)
                checkfor_endcmd_infifthlevel(prompttemp)
            End If
        End If

        reader1.Close()
    End Sub
#End Region

#Region "checkfor_endcmd_infifthlevel"
    ''' <summary>
    ''' Looks for an end_cmd row in tblsublabcmds4 under the chain tblind(0) to tblind(3). When none
    ''' exists, nothing changes, so incompcmd keeps the True set before the call.
    ''' </summary>
    Private Sub checkfor_endcmd_infifthlevel(ByVal prompttemp As String)
        Dim cmdsql2 As OleDbCommand
        Dim reader2 As OleDbDataReader
        Dim p, v, lp, num, indx, alwdchk As Integer
        Dim srcmdstr, sql2, opt As String

        srcmdstr = "end_cmd"
        sql2 = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like '" + srcmdstr + "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))) "
        cmdsql2 = New OleDbCommand(sql2, con)
        reader2 = cmdsql2.ExecuteReader
        If reader2.HasRows = True Then
            ' Only the first end_cmd row is used.
            reader2.Read()
            incompcmd = False
            If reader2(2) = True Then
                alwdchk = reader2(3)
                ReDim rvbles(alwdchk - 1)
                num = 4 'first column leave out commandprompt
                indx = 0
                For p = 0 To alwdchk - 1
                    If num > 6 Then
                        rvbles(indx) = reader2(11)
                        Exit For
                    Else
                        rvbles(indx) = reader2(num)
                        indx = indx + 1
                        num = num + 1
                    End If
                Next
                ' The label joins scmds(0) through scmds(4).
                opt = scmds(0) + " " + scmds(1) + " " + scmds(2) + " " + scmds(3) + " " + scmds(4)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, opt)
                Else
                    ConfigureDevice(rvbles, opt)
                End If
            End If

            ' prompt is restored and the interface types are reset only when an end_cmd row
            ' exists.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                For lp = 1 To 12
                    ifacetype_range(lp) = "nill"
                Next
            End If
        End If
        reader2.Close()
    End Sub
#End Region

End Module
