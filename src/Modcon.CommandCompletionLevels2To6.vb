' Walks a typed command down a tree of command tables, one level per method, from tblsublabcmds1
' to tblsublabcmds5. Each row links to its parent through ref, and the root is limited to the
' device in dev_used_ind. Each level matches its typed word as a prefix and counts the hits. It
' then reports an ambiguity, or records the single match in scmds and tblind and may descend, or,
' on no hit, tries the rows whose command starts with '<' through syntaxtblecheck. The shared
' tblind, scmds and cmdtypedsplit arrays carry state between levels, so every level above must
' have set tblind before a level runs; the result is left in cmd_left.
Imports System.Data.OleDb

Partial Module Modcon
    '  9.check comand in cmd level 2
    '  checks for command at level two
    ' ****************************************************************
    Private Sub check_commandin_secondlevel(ByVal cmdtyped As String, ByVal cmdindex As Integer, ByVal cmdlevels As Integer)
        ' Doubling single quotes keeps the typed word from closing the SQL string literal; sfil
        ' takes this escaped text, and that is what syntaxtblecheck later receives at this level.
        cmdtyped = Replace(cmdtyped, "'", "''")
        Dim cmdl As String
        Dim sfil As String = cmdtyped
        Dim st1 As String
        ' The trailing % makes LIKE a prefix match: typed "sh" becomes "sh%" and matches both
        ' "show" and "shutdown".
        cmdtyped = cmdtyped & "%"
        ' The pattern "<%" selects rows whose command begins with '<'; it is used only when no
        ' command matches the typed prefix.
        st1 = "<%"
        Dim sfil1 As Object
        Dim cm1 As OleDbCommand
        Dim rs1 As OleDbDataReader
        Dim rs11 As OleDbDataReader
        ' Selects the tblsublabcmds1 children of the parent row cmdindex, and only when that
        ' parent belongs to device dev_used_ind, sorted by command.
        cm1 = New OleDbCommand("select * from tblsublabcmds1 where command like '" & cmdtyped & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & cmdindex & "' and tblsublabcmds.ref = " & dev_used_ind & ") order by tblsublabcmds1.command ", con)
        rs1 = cm1.ExecuteReader
        Dim cntr As Integer = 0
        ' The reader is only counted here, because the branch needs the total before any row is
        ' used; the single matching row is fetched again by a second query further down.
        Do While rs1.Read
            cntr = cntr + 1
        Loop
        rs1.Close()
        ' No prefix hit: cmd_left is cleared first, so it stays empty unless a deeper level
        ' assigns it.
        If cntr = 0 Then
            cmd_left = ""
            ' Unlike the first query, this one filters the parent by tblind(0) rather than
            ' cmdindex, so tblind(0) must already hold the level-one row.
            cm1 = New OleDbCommand("SELECT * From tblsublabcmds1 WHERE command like '" & st1 & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ) order by tblsublabcmds1.command ", con)
            rs11 = cm1.ExecuteReader
            Do While rs11.Read
                cmdl = rs11.Item(1)
                sfil1 = sfil
                ' rval is reset before each syntaxtblecheck call. tblind(1) is set to the
                ' candidate before the test, so a deeper level sees the row being tried; if no row
                ' passes, tblind(1) keeps the last row read.
                rval = 0
                tblind(1) = rs11.Item(0)
                If syntaxtblecheck(cmdl, sfil1) = True Then
                    ' Only the first row that passes counts. If its column 7 is True and at least
                    ' one more word was typed, cmdtypedsplit(2) is checked at level three.
                    If rs11.Item(7) = True And cmdlevels >= 1 Then
                        check_commandin_thirdlevel(cmdtypedsplit(2), cmdlevels)
                    End If
                    Exit Do
                End If
            Loop
            rs11.Close()
        ElseIf cntr >= 2 Then
            ' Two or more prefix hits, such as "sh" against "show" and "shutdown", stop the walk
            ' here; rval is not reset on this path.
            cmd_left = "Ambigiuos Command"
            Exit Sub
        ElseIf cntr = 1 Then
            ' The identical query is run again to read the one row that was counted.
            cm1 = New OleDbCommand("select * from tblsublabcmds1 where command like '" & cmdtyped & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & cmdindex & "' and tblsublabcmds.ref = " & dev_used_ind & ") order by tblsublabcmds1.command ", con)
            rs1 = cm1.ExecuteReader
            rs1.Read()
            cmdl = rs1.Item(1)
            ' scmds(1) and tblind(1) record the match; the deeper levels build their parent
            ' filters from tblind.
            scmds(1) = rs1.Item(1)
            tblind(1) = rs1.Item(0)
            ' With column 7 True, cmdlevels 1 descends and cmdlevels 0 puts the full command name
            ' in cmd_left, so typed "sho" completes to "show". With column 7 False and cmdlevels
            ' 0, the name is also returned.
            If rs1.Item(7) = True And cmdlevels >= 1 Then
                check_commandin_thirdlevel(cmdtypedsplit(2), cmdlevels)
            ElseIf rs1.Item(7) = True And cmdlevels >= 0 Then
                cmd_left = cmdl
            ElseIf rs1.Item(7) = False And cmdlevels = 0 Then
                cmd_left = cmdl
            End If
            rs1.Close()
        End If
        ' rval ends at zero on every path except the ambiguous one.
        rval = 0
    End Sub


    '  10.check comand in cmd lvl 3
    '  checks for command at lvl three
    '  ****************************************************************
    Private Sub check_commandin_thirdlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        ' Same pattern as level two, on tblsublabcmds2, and every descent threshold is raised by
        ' one.
        Dim st1 As String
        st1 = "<%"
        cmdtyped = Replace(cmdtyped, "'", "''")
        Dim cmdl As String
        Dim sfil As String = cmdtyped
        cmdtyped = cmdtyped & "%"
        Dim sfil1 As Object
        Dim cm1 As OleDbCommand
        Dim rs1 As OleDbDataReader
        Dim rs11 As OleDbDataReader
        Dim ssql As String
        ' Nested IN clauses walk the chain back to the root: the row must belong to level-two row
        ' tblind(1), which must belong to tblind(0) under the current device.
        ssql = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & cmdtyped & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command "
        cm1 = New OleDbCommand(ssql, con)
        rs1 = cm1.ExecuteReader
        Dim cntr As Integer = 0
        Do While rs1.Read
            cntr = cntr + 1
        Loop
        rs1.Close()
        If cntr = 0 Then
            cmd_left = ""
            cm1 = New OleDbCommand("SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & st1 & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command ", con)
            rs11 = cm1.ExecuteReader
            Do While rs11.Read
                cmdl = rs11.Item(1)
                sfil1 = sfil
                rval = 0
                ' tblind(2) holds the candidate while syntaxtblecheck runs and keeps the last row
                ' tried if none passes.
                tblind(2) = rs11.Item(0)
                If syntaxtblecheck(cmdl, sfil1) = True Then
                    ' Descent to level four needs cmdlvl >= 2 and uses the word cmdtypedsplit(3).
                    If rs11.Item(7) = True And cmdlvl >= 2 Then
                        check_commandin_fourthlevel(cmdtypedsplit(3), cmdlvl)
                    End If
                    Exit Do
                End If
            Loop
            rs11.Close()
        ElseIf cntr >= 2 Then
            cmd_left = "Ambigiuos Command"
            Exit Sub
        ElseIf cntr = 1 Then
            ' ssql is reused, so the count and the read run exactly the same query.
            cm1 = New OleDbCommand(ssql, con)
            rs1 = cm1.ExecuteReader
            rs1.Read()
            cmdl = rs1.Item(1)
            scmds(2) = rs1.Item(1)
            tblind(2) = rs1.Item(0)
            ' With column 7 True, cmdlvl 2 descends and cmdlvl 1 completes. With column 7 False,
            ' only cmdlvl 1 completes, and cmd_left gets the command name.
            If rs1.Item(7) = True And cmdlvl >= 2 Then
                check_commandin_fourthlevel(cmdtypedsplit(3), cmdlvl)
            ElseIf rs1.Item(7) = True And cmdlvl >= 1 Then
                cmd_left = cmdl
            ElseIf rs1.Item(7) = False And cmdlvl = 1 Then
                cmd_left = cmdl
            End If
            rs1.Close()
        End If
        rval = 0
    End Sub
    ''' <summary>
    ''' Level four works on tblsublabcmds3 with the parent chain tblind(2), tblind(1) and tblind(0).
    ''' From this level down, a completed name of end_cmd yields an empty cmd_left.
    ''' </summary>
    Private Sub check_commandin_fourthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        ' sfil is taken before any escaping, so here syntaxtblecheck receives the word as typed;
        ' quotes are doubled only inside the SQL literal built in ssql.
        Dim sfil As String = cmdtyped
        Dim cmdl As String
        Dim st1 As String
        st1 = "<%"
        cmdtyped = cmdtyped & "%"
        Dim sfil1 As Object
        Dim cm1 As OleDbCommand
        Dim rs1 As OleDbDataReader
        Dim rs11 As OleDbDataReader
        ' Three nested IN clauses require the level-four row to descend from tblind(2), tblind(1)
        ' and tblind(0) in turn, under the device dev_used_ind.
        Dim ssql As String = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" & Replace(cmdtyped, "'", "''") & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "))) order by tblsublabcmds3.command"
        Dim cntr As Integer = 0
        cm1 = New OleDbCommand(ssql, con)
        rs1 = cm1.ExecuteReader
        Do While rs1.Read
            cntr = cntr + 1
        Loop
        rs1.Close()
        If cntr = 0 Then
            cmd_left = ""
            cm1 = New OleDbCommand("SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" & st1 & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))) order by tblsublabcmds3.command", con)
            rs11 = cm1.ExecuteReader
            Do While rs11.Read
                cmdl = rs11.Item(1)
                sfil1 = sfil
                rval = 0
                tblind(3) = rs11.Item(0)
                If syntaxtblecheck(cmdl, sfil1) = True Then
                    ' Descent to level five needs cmdlvl >= 3 and the word cmdtypedsplit(4).
                    If rs11.Item(7) = True And cmdlvl >= 3 Then
                        check_commandin_fifthlevel(cmdtypedsplit(4), cmdlvl)
                    End If
                    Exit Do
                End If
            Loop
            rs11.Close()
        ElseIf cntr >= 2 Then
            cmd_left = "Ambigiuos Command"
            Exit Sub
        ElseIf cntr = 1 Then
            cm1 = New OleDbCommand(ssql, con)
            rs1 = cm1.ExecuteReader
            rs1.Read()
            cmdl = rs1.Item(1)
            scmds(3) = rs1.Item(1)
            tblind(3) = rs1.Item(0)
            ' cmdlvl 3 with column 7 True descends. cmdlvl 2 completes whether column 7 is True or
            ' False.
            If rs1.Item(7) = True And cmdlvl >= 3 Then
                check_commandin_fifthlevel(cmdtypedsplit(4), cmdlvl)
            ElseIf rs1.Item(7) = True And cmdlvl >= 2 Then
                ' end_cmd is reported as no completion: cmd_left becomes empty rather than holding
                ' that literal text.
                If cmdl = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmdl
                End If
            ElseIf rs1.Item(7) = False And cmdlvl = 2 Then
                If cmdl = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmdl
                End If
            End If
            rs1.Close()
        End If
        rval = 0
    End Sub
    ''' <summary>
    ''' Level five works on tblsublabcmds4, four parents deep, and follows the same
    ''' count-then-branch steps as level four.
    ''' </summary>
    Private Sub check_commandin_fifthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        Dim sfil As String = cmdtyped
        Dim cmdl As String
        Dim st1 As String
        st1 = "<%"
        cmdtyped = cmdtyped & "%"
        Dim sfil1 As Object
        Dim cm1 As OleDbCommand
        Dim rs1 As OleDbDataReader
        Dim rs11 As OleDbDataReader
        Dim cntr As Integer = 0
        ' The filter nests one level deeper and needs tblind(0) through tblind(3) to be set before
        ' this call.
        Dim ssql As String = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like '" & Replace(cmdtyped, "'", "''") & "' and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))) order by tblsublabcmds4.command"
        cm1 = New OleDbCommand(ssql, con)
        rs1 = cm1.ExecuteReader
        Do While rs1.Read
            cntr = cntr + 1
        Loop
        rs1.Close()
        If cntr = 0 Then
            cmd_left = ""
            cm1 = New OleDbCommand("SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like '" & st1 & "' and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))) order by tblsublabcmds4.command ", con)
            rs11 = cm1.ExecuteReader
            Do While rs11.Read
                cmdl = rs11.Item(1)
                sfil1 = sfil
                rval = 0
                tblind(4) = rs11.Item(0)
                If syntaxtblecheck(cmdl, sfil1) = True Then
                    ' Descent to level six needs cmdlvl >= 4 and the word cmdtypedsplit(5).
                    If rs11.Item(7) = True And cmdlvl >= 4 Then
                        check_commandin_sixthlevel(cmdtypedsplit(5), cmdlvl)
                    End If
                    Exit Do
                End If
            Loop
            rs11.Close()
        ElseIf cntr >= 2 Then
            cmd_left = "Ambigiuos Command"
            Exit Sub
        ElseIf cntr = 1 Then

            cm1 = New OleDbCommand(ssql, con)
            rs1 = cm1.ExecuteReader
            rs1.Read()
            cmdl = rs1.Item(1)
            scmds(4) = rs1.Item(1)
            tblind(4) = rs1.Item(0)
            ' cmdlvl 4 with column 7 True descends. cmdlvl 3 completes with column 7 either True
            ' or False; any other combination leaves cmd_left as it was.
            If rs1.Item(7) = True And cmdlvl >= 4 Then
                check_commandin_sixthlevel(cmdtypedsplit(5), cmdlvl)
            ElseIf rs1.Item(7) = True And cmdlvl >= 3 Then
                If cmdl = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmdl
                End If
            ElseIf rs1.Item(7) = False And cmdlvl = 3 Then
                ' end_cmd again maps to an empty cmd_left.
                If cmdl = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmdl
                End If
            End If
            rs1.Close()
        End If
        rval = 0
    End Sub
    ''' <summary>
    ''' Level six works on tblsublabcmds5 with five parent indexes. It hands on to
    ''' check_commandin_seventhlevel with cmdtypedsplit(6) when cmdlvl &gt;= 5.
    ''' </summary>
    Private Sub check_commandin_sixthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        Dim sfil As String = cmdtyped
        Dim cmdl As String
        Dim st1 As String
        st1 = "<%"
        cmdtyped = cmdtyped & "%"
        Dim sfil1 As Object
        Dim cm1 As OleDbCommand
        Dim rs1 As OleDbDataReader
        Dim rs11 As OleDbDataReader
        Dim cntr As Integer = 0
        ' This query has no ORDER BY. The count and the single-row read don't depend on order, but
        ' the '<' rows below are tried in whatever order the provider returns.
        Dim ssql As String = "SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like '" & Replace(cmdtyped, "'", "''") & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) "
        cm1 = New OleDbCommand(ssql, con)
        rs1 = cm1.ExecuteReader
        Do While rs1.Read
            cntr = cntr + 1
        Loop
        rs1.Close()
        If cntr = 0 Then
            cmd_left = ""
            cm1 = New OleDbCommand("SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like '" & st1 & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) ", con)
            rs11 = cm1.ExecuteReader
            Do While rs11.Read
                cmdl = rs11.Item(1)
                sfil1 = sfil
                rval = 0
                ' tblind(5) tracks the candidate row, as at the other levels.
                tblind(5) = rs11.Item(0)
                If syntaxtblecheck(cmdl, sfil1) = True Then
                    If rs11.Item(7) = True And cmdlvl >= 5 Then
                        check_commandin_seventhlevel(cmdtypedsplit(6), cmdlvl)
                    End If
                    Exit Do
                End If
            Loop
            rs11.Close()
        ElseIf cntr >= 2 Then
            cmd_left = "Ambigiuos Command"
            Exit Sub
        ElseIf cntr = 1 Then
            cm1 = New OleDbCommand(ssql, con)
            rs1 = cm1.ExecuteReader
            rs1.Read()
            cmdl = rs1.Item(1)
            ' tblind(5) and scmds(5) record the single match before any descent to level seven.
            tblind(5) = rs1.Item(0)
            scmds(5) = rs1.Item(1)
            ' cmdlvl 5 descends. cmdlvl 4 with column 7 True, or with it False, completes, and
            ' end_cmd gives an empty cmd_left.
            If rs1.Item(7) = True And cmdlvl >= 5 Then
                check_commandin_seventhlevel(cmdtypedsplit(6), cmdlvl)
            ElseIf rs1.Item(7) = True And cmdlvl >= 4 Then
                If cmdl = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmdl
                End If
            ElseIf rs1.Item(7) = False And cmdlvl = 4 Then
                If cmdl = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmdl
                End If
            End If
            rs1.Close()
        End If
        ' rval is cleared before returning to the level above, except on the ambiguous path, which
        ' returns earlier.
        rval = 0
    End Sub
End Module
