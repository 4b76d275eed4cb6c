' Resolves the seventh, eighth and ninth tokens of a typed command against the level tables
' tblsublabcmds6 to tblsublabcmds8, and each level hands off to the next. Each method
' prefix-matches its token under a nested IN chain. That chain pins every earlier level to the row
' index already stored in the shared tblind array, and pins the root table to dev_used_ind, so
' tblind must be filled up to the previous level before the call. A unique match stores its index
' and text in tblind and scmds, then either descends with the next cmdtypedsplit token or sets
' cmd_left to the completion text. Several matches set cmd_left to the ambiguity message, and no
' match falls back to placeholder rows tested by syntaxtblecheck. All queries use the shared
' connection Modcon.con, which must already be open for ExecuteReader to work.
Imports System.Data.OleDb

Partial Module Modcon

    ''' <summary>
    ''' Matches the token against tblsublabcmds6, records the chosen row in tblind(6) and scmds(6),
    ''' and may continue with check_commandin_eigthlevel using cmdtypedsplit(7).
    ''' </summary>
    Private Sub check_commandin_seventhlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        Dim formerc As String = cmdtyped
        Dim lcmdtyptag As String = "<%"
        Dim sptr As String
        ' The trailing % makes the LIKE a prefix match, so "sh" becomes "sh%" and matches every
        ' child command starting with "sh". formerc keeps the raw token for syntaxtblecheck.
        cmdtyped = cmdtyped & "%"
        Dim cmdtypeddata As Object
        Dim dr As OleDbDataReader, dr1 As OleDbDataReader
        '     set the command and parameters
        Dim defaultcount As Integer = 0
        Dim cmd6 As OleDbCommand
        ' Only the command pattern is bound, through the ? placeholder, which OleDb fills by
        ' position rather than by the "@command" name. The tblind values and dev_used_ind are
        ' spliced in as text. Reading from the innermost subquery outward, each level keeps only
        ' rows whose ref points at the row chosen one level up.
        Dim sqlstr1 As String = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like ? and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))) "
        cmd6 = New OleDbCommand(sqlstr1, Modcon.con)
        cmd6.Parameters.AddWithValue("@command", cmdtyped)
        '    open the data reader here returns the values to datareader dr
        dr = cmd6.ExecuteReader
        ' This pass only counts the matches, because the branch taken depends on whether there are
        ' zero, one, or several of them.
        While dr.Read()
            defaultcount = defaultcount + 1
        End While
        dr.Close()
        ' Zero matches means the token is not a prefix of any literal keyword at this level, so
        ' the rows whose command begins with "<" are tried instead.
        If defaultcount = 0 Then
            cmd_left = ""
            cmd6 = New OleDbCommand("SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like '" & lcmdtyptag & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))) ", Modcon.con)
            '    open the data reader here returns the values to datareader dr1
            dr1 = cmd6.ExecuteReader
            While dr1.Read()
                ' Column 1 holds the candidate's command text. It is handed to syntaxtblecheck
                ' together with the untouched typed token, and rval is cleared first so every
                ' candidate starts from the same shared value.
                sptr = dr1.Item(1)
                cmdtypeddata = formerc
                rval = 0
                ' tblind(6) is written before the check. If no candidate passes, it is left
                ' holding the last row tried, and if there are no placeholder rows it keeps its
                ' previous value.
                tblind(6) = dr1.Item(0)
                If syntaxtblecheck(sptr, cmdtypeddata) = True Then
                    ' The first candidate that passes ends the search through the jump below. It
                    ' descends only when its column 7 flag is true and cmdlvl is at least 6.
                    If dr1.Item(7) = True And cmdlvl >= 6 Then
                        check_commandin_eigthlevel((cmdtypedsplit(7)), cmdlvl)
                    End If
                    GoTo execute_command
                End If
            End While
execute_command:
            dr1.Close()
        ElseIf defaultcount >= 2 Then
            cmd_left = "Ambigiuos Command"
            Return
        ElseIf defaultcount = 1 Then
            ' The counting reader has already been consumed, so the same query and parameter are
            ' issued again to fetch the single row.
            cmd6 = New OleDbCommand(sqlstr1, Modcon.con)
            cmd6.Parameters.AddWithValue("@command", cmdtyped)
            '    open the data reader here returns the values to datareader dr
            dr = cmd6.ExecuteReader
            ' The earlier count of exactly one is what makes this Read land on a row.
            dr.Read()
            sptr = dr.Item(1)
            tblind(6) = dr.Item(0)
            scmds(6) = dr.Item(1)
            ' With column 7 true and cmdlvl at least 6, matching descends a level. With cmdlvl 5,
            ' whether column 7 is true or false, the matched text becomes cmd_left. Any other
            ' combination leaves cmd_left unchanged.
            If dr.Item(7) = True And cmdlvl >= 6 Then
                check_commandin_eigthlevel(cmdtypedsplit(7), cmdlvl)
            ElseIf dr.Item(7) = True And cmdlvl >= 5 Then

                ' The "end_cmd" marker means nothing remains to complete, so it maps to an empty
                ' cmd_left.
                If sptr = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = sptr
                End If
            ElseIf dr.Item(7) = False And cmdlvl = 5 Then
                If sptr = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = sptr
                End If
            End If
            dr.Close()
        End If
        ' Both the zero-match and one-match paths finish with rval reset to 0.
        rval = 0
    End Sub
    ''' <summary>
    ''' Same scheme one level deeper: matches against tblsublabcmds7 under the row in tblind(6),
    ''' fills tblind(7) and scmds(7), and may continue with cmdtypedsplit(8).
    ''' </summary>
    Private Sub check_commandin_eigthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        Dim formerc As String = cmdtyped
        Dim lcmdtyptag As String = "<%"
        Dim sptr As String
        cmdtyped = cmdtyped & "%"
        Dim cmdtypeddata As Object
        Dim dr As OleDbDataReader, dr1 As OleDbDataReader
        '     set the command and parameters
        Dim defaultcount As Integer = 0

        Dim cmd7 As OleDbCommand
        ' The IN chain gains a level for tblsublabcmds6, so tblind(0) through tblind(6) must all
        ' hold the indexes chosen earlier.
        Dim sqlstr1 As String = "SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like ? and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) "
        cmd7 = New OleDbCommand(sqlstr1, Modcon.con)
        cmd7.Parameters.AddWithValue("@command", cmdtyped)
        '    open the data reader here returns the values to datareader dr
        dr = cmd7.ExecuteReader
        While dr.Read()
            defaultcount = defaultcount + 1
        End While
        dr.Close()
        If defaultcount = 0 Then
            cmd_left = ""
            ' Fallback to the "<" placeholder rows of tblsublabcmds7, under the same parent chain
            ' as the prefix query.
            cmd7 = New OleDbCommand("SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like '" & lcmdtyptag & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) ", Modcon.con)
            '    open the data reader here returns the values to datareader dr1
            dr1 = cmd7.ExecuteReader
            While dr1.Read()
                sptr = dr1.Item(1)
                cmdtypeddata = formerc
                rval = 0
                ' As at level six, tblind(7) follows each candidate tried, whether or not it
                ' passes syntaxtblecheck.
                tblind(7) = dr1.Item(0)
                If syntaxtblecheck(sptr, cmdtypeddata) = True Then
                    ' Descent to the ninth level needs column 7 true and cmdlvl of at least 7.
                    If dr1.Item(7) = True And cmdlvl >= 7 Then
                        check_commandin_ninthlevel((cmdtypedsplit(8)), cmdlvl)
                    End If
                    GoTo execute_command
                End If
            End While
execute_command:
            dr1.Close()
        ElseIf defaultcount >= 2 Then
            ' The ambiguity message overwrites the blank cmd_left only in this branch, and rval is
            ' left as it was.
            cmd_left = "Ambigiuos Command"
            Return
        ElseIf defaultcount = 1 Then
            ' The query is re-run because the first reader was used up by counting.
            cmd7 = New OleDbCommand(sqlstr1, Modcon.con)
            cmd7.Parameters.AddWithValue("@command", cmdtyped)
            '    open the data reader here returns the values to datareader dr
            dr = cmd7.ExecuteReader
            dr.Read()
            sptr = dr.Item(1)
            scmds(7) = dr.Item(1)
            tblind(7) = dr.Item(0)
            ' Thresholds here are shifted by one from level six: cmdlvl 7 or more descends, and
            ' cmdlvl 6 produces a completion in cmd_left.
            If dr.Item(7) = True And cmdlvl >= 7 Then
                check_commandin_ninthlevel(cmdtypedsplit(8), cmdlvl)
            ElseIf dr.Item(7) = True And cmdlvl >= 6 Then

                If sptr = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = sptr
                End If
            ElseIf dr.Item(7) = False And cmdlvl = 6 Then
                If sptr = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = sptr
                End If
            End If
            dr.Close()
        End If
        ' rval ends at 0 on every path except the ambiguous one.
        rval = 0
    End Sub
    ''' <summary>
    ''' Deepest level in this module: matches against tblsublabcmds8 under tblind(7), fills
    ''' tblind(8) and scmds(8), and may call check_commandin_tenthlevel with cmdtypedsplit(9).
    ''' </summary>
    Private Sub check_commandin_ninthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        Dim formerc As String = cmdtyped
        Dim lcmdtyptag As String = "<%"
        Dim sptr As String
        cmdtyped = cmdtyped & "%"
        Dim cmdtypeddata As Object
        Dim dr As OleDbDataReader, dr1 As OleDbDataReader
        '     set the command and parameters
        Dim defaultcount As Integer = 0

        Dim cmd8 As OleDbCommand
        ' The chain now covers eight ancestor levels plus the root, so every tblind entry up to
        ' index 7 feeds this query.
        Dim sqlstr1 As String = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like ? and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) "
        cmd8 = New OleDbCommand(sqlstr1, Modcon.con)
        cmd8.Parameters.AddWithValue("@command", cmdtyped)
        '    open the data reader here returns the values to datareader dr
        dr = cmd8.ExecuteReader
        While dr.Read()
            defaultcount = defaultcount + 1
        End While
        dr.Close()
        If defaultcount = 0 Then
            cmd_left = ""
            ' The placeholder lookup repeats the same ancestor chain with the '<%' pattern in
            ' place of the typed prefix.
            cmd8 = New OleDbCommand("SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like '" & lcmdtyptag & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) ", Modcon.con)
            '    open the data reader here returns the values to datareader dr1
            dr1 = cmd8.ExecuteReader
            While dr1.Read()
                sptr = dr1.Item(1)
                cmdtypeddata = formerc
                rval = 0
                ' tblind(8) takes column 0, the row index that a tenth-level query would match
                ' against tblsublabcmds8.tbl_index.
                tblind(8) = dr1.Item(0)
                If syntaxtblecheck(sptr, cmdtypeddata) = True Then
                    ' Only a candidate that passes and has column 7 true, with cmdlvl at least 8,
                    ' goes on to the tenth level.
                    If dr1.Item(7) = True And cmdlvl >= 8 Then
                        check_commandin_tenthlevel((cmdtypedsplit(9)), cmdlvl)
                    End If
                    GoTo execute_command
                End If
            End While
execute_command:
            dr1.Close()
        ElseIf defaultcount >= 2 Then
            ' Several prefix matches stop resolution here, and no deeper level is examined.
            cmd_left = "Ambigiuos Command"
            Return
        ElseIf defaultcount = 1 Then
            ' The single matching row is fetched again with the same bound pattern.
            cmd8 = New OleDbCommand(sqlstr1, Modcon.con)
            cmd8.Parameters.AddWithValue("@command", cmdtyped)
            '    open the data reader here returns the values to datareader dr
            dr = cmd8.ExecuteReader
            dr.Read()
            sptr = dr.Item(1)
            scmds(8) = dr.Item(1)
            tblind(8) = dr.Item(0)
            ' cmdlvl 8 or more descends; cmdlvl 7 yields the matched text, or an empty cmd_left
            ' for "end_cmd".
            If dr.Item(7) = True And cmdlvl >= 8 Then
                check_commandin_tenthlevel(cmdtypedsplit(9), cmdlvl)
            ElseIf dr.Item(7) = True And cmdlvl >= 7 Then

                If sptr = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = sptr
                End If
            ElseIf dr.Item(7) = False And cmdlvl = 7 Then
                If sptr = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = sptr
                End If
            End If
            dr.Close()
        End If
        ' rval is reset after the zero-match and one-match paths, as at the other levels.
        rval = 0
    End Sub

End Module
