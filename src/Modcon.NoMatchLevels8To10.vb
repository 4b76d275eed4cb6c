Imports System.Data.OleDb

Partial Module Modcon

    'Added for Controlling (Config If):

    ' Added for Controlling [Config If Range]


    Private Sub checkthecondwhen_iiszero_foreighthlevel(ByVal strsql As String, ByVal prompttemp As String)
        ' Pattern matched against the command column of the next-level table to find the row that
        ' closes a completed command path.
        Dim localstring As String = "end_cmd"
        Dim query As String = ""
        Dim con_query As String
        Dim cmda As New OleDbCommand(strsql, con)
        Dim dra As OleDbDataReader
        ' Candidate rows for the eighth word are read on the shared connection con. Each branch
        ' that leaves the loop uses Exit While, so it still reaches dra.Close.
        dra = cmda.ExecuteReader()
        ' Rows are tried in reader order. A row whose command does not fit the word is skipped,
        ' and if no row fits, the loop ends with cmdstatus, cmdfnd and incompcmd unchanged.
        While dra.Read = True
            cmd = dra(1)
            cmdval = cmdtypedsplit(7)
            ' The row's command (column 1) and the eighth typed word (index 7) are put in the
            ' shared fields cmd and cmdval before syntaxtblecheck compares them.
            If syntaxtblecheck(cmd, cmdval) = True Then
                cmdstatus = True
                ' UBound(cmdtypedsplit) is the index of the last typed word, so an eight-word line
                ' gives 7 and this branch fires only when the eighth word is the last one and the
                ' row has column 7 true.
                If dra(7) = True And UBound(cmdtypedsplit) <= 7 Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(7) = dra(0)
                    ' The query walks the parent chain from the root. The root row must have
                    ' tbl_index tblind(0) and ref equal to dev_used_ind, and each deeper table's
                    ' ref must lie in the previous level's matched tbl_index. The end_cmd row is
                    ' then sought in tblsublabcmds8 under the tblsublabcmds7 row tblind(7), so
                    ' tblind(0) to tblind(6) must already hold the indices matched at earlier
                    ' levels.
                    query = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like '" & localstring & "' " & _
                    "and ref in(SELECT tbl_index From tblsublabcmds7 " & _
                    "WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "'" & _
                    " and ref in( SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 " & _
                    "WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "'" & _
                    " and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 " & _
                    "WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "'" & _
                    " and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 " & _
                    "WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & _
                    " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " & _
                    "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "'" & _
                    " and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " & _
                    "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "'" & _
                    " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1" & _
                    " WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "'" & _
                    " and ref in(select tblsublabcmds.tbl_index from tblsublabcmds " & _
                    "where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) "

                    ' Joins scmds(0) through scmds(7) with single spaces, giving eight
                    ' space-separated parts as the command text handed on for configuration.
                    con_query = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7)
                    ' condtocheck_endcommand takes over setting incompcmd, prompt and interface
                    ' state, and the loop stops once it returns.
                    condtocheck_endcommand(query, prompttemp, con_query)
                    Exit While
                ElseIf dra(7) = False And UBound(cmdtypedsplit) >= 8 Then ' what about when the incmplt cmd is not n not complte cmd la why we keeping in loop 
                    ' With column 7 false and words still left, the search stops with cmdstatus
                    ' set and cmdfnd left as it was.
                    Exit While
                ElseIf dra(7) = False And UBound(cmdtypedsplit) = 7 And dra(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    cmdfnd = True
                    response = IIf(IsDBNull(dra(8)), "", dra(8))
                    ' Interface state survives only in the interface, line and subinterface modes;
                    ' any other restored prompt clears ifacetype to "nill".
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill" '[New:]
                    End If
                    ' Likewise, the twelve range slots are kept only when the restored prompt is
                    ' the interface-range mode.
                    If prompt <> "(config-if-range)#" Then
                        For i As Integer = 1 To 12
                            ifacetype_range(i) = "nill" '[New:]
                        Next
                    End If
                    Exit While
                ElseIf dra(7) = True And UBound(cmdtypedsplit) > 7 Then
                    cmdfnd = True
                End If
                ' Also reached when column 7 is false, the word is last and column 2 is true,
                ' because the branch above required column 2 false.
                If dra(2) = True And UBound(cmdtypedsplit) = 7 Then
                    incompcmd = False
                    cmdfnd = True
                    tblind(7) = dra(0)
                    ' This row's index is recorded in tblind(7) first, and the same row query
                    ' strsql is handed to the incomplete-command check.
                    checkfor_incompcommand_ineigththlevel(strsql, prompttemp)
                    Exit While
                End If

                ' Only reached when more words follow, because the case with no further word exits
                ' above, so cmdtypedsplit(8) exists. The loop ends after the deeper call
                ' returns.
                If dra(7) = True Then 'executes for the completed command ""
                    tblind(7) = dra(0)
                    checkthecommand_inninethlevel(cmdtypedsplit(8), prompttemp)
                    Exit While
                End If
            End If
        End While
        dra.Close()
    End Sub

    ''' <summary>
    ''' Same steps as the eighth-level routine shifted one word on: it matches cmdtypedsplit(8),
    ''' records tblind(8), searches tblsublabcmds9 for end_cmd with one more nesting, and descends
    ''' to the tenth level with cmdtypedsplit(9).
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forninethlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim con_query As String
        Dim localstring As String = "end_cmd"
        Dim query As String = ""
        Dim cmda As New OleDbCommand(strsql, con)
        Dim dra As OleDbDataReader
        dra = cmda.ExecuteReader()
        While dra.Read = True
            cmd = dra(1)
            cmdval = cmdtypedsplit(8)
            If syntaxtblecheck(cmd, cmdval) = True Then
                cmdstatus = True
                ' For a nine-word line UBound is 8, so this branch fires when the ninth word is
                ' the last.
                If dra(7) = True And UBound(cmdtypedsplit) <= 8 Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(8) = dra(0)
                    query = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like '" & localstring & "' " & _
                    "and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 " & _
                    "WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "'" & _
                    " and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 " & _
                    "WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "'" & _
                    " and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 " & _
                    "WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "'" & _
                    " and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 " & _
                    "WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "'" & _
                    " and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 " & _
                    "WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & _
                    " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " & _
                    "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "'" & _
                    " and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " & _
                    "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "'" & _
                    " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1" & _
                    " WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "'" & _
                    " and ref in(select tblsublabcmds.tbl_index from tblsublabcmds " & _
                    "where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) "
                    ' Nine scmds entries, 0 to 8, joined by single spaces.
                    con_query = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7) & " " & scmds(8)
                    condtocheck_endcommand(query, prompttemp, con_query)
                    Exit While
                ElseIf dra(7) = False And UBound(cmdtypedsplit) >= 9 Then  ' what about when the incmplt cmd is not n not complte cmd la why we keeping in loop 
                    Exit While
                ElseIf dra(7) = False And UBound(cmdtypedsplit) = 8 And dra(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    cmdfnd = True
                    response = IIf(IsDBNull(dra(8)), "", dra(8))
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill" '[New:]
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For i As Integer = 1 To 12
                            ifacetype_range(i) = "nill" '[New:]
                        Next
                    End If
                    Exit While
                ElseIf dra(7) = True And UBound(cmdtypedsplit) > 8 Then
                    cmdfnd = True
                End If
                If dra(2) = True And UBound(cmdtypedsplit) = 8 Then
                    incompcmd = False
                    cmdfnd = True
                    tblind(8) = dra(0)
                    ' Uses tblind(8), which was set just above, so the check sees this row's
                    ' index.
                    checkfor_incompcommand_inninethlevel(strsql, prompttemp)
                    Exit While
                End If
                If dra(7) = True Then 'executes for the completed command ""
                    tblind(8) = dra(0)
                    ' Reached only when more words follow, so cmdtypedsplit(9) exists.
                    checkthecommand_intenthlevel(cmdtypedsplit(9), prompttemp)
                    Exit While
                End If
            End If
        End While
        dra.Close()
    End Sub

    ''' <summary>
    ''' The last level handled here: it neither looks up end_cmd nor calls a deeper level.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_fortenthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim localstring As String = "end_cmd"
        Dim query As String = ""
        Dim cmda As New OleDbCommand(strsql, con)
        Dim dra As OleDbDataReader
        dra = cmda.ExecuteReader()
        While dra.Read = True
            cmd = dra(1)
            cmdval = cmdtypedsplit(9)
            If syntaxtblecheck(cmd, cmdval) = True Then
                cmdstatus = True
                ' A column-7 row whose tenth word is last only sets cmdstatus and incompcmd and
                ' stops; tblind(9) and cmdfnd are not touched.
                If dra(7) = True And UBound(cmdtypedsplit) <= 9 Then
                    cmdstatus = True
                    incompcmd = True
                    Exit While
                ElseIf dra(7) = False And UBound(cmdtypedsplit) >= 10 Then  ' what about when the incmplt cmd is not n not complte cmd la why we keeping in loop 
                    Exit While
                ElseIf dra(7) = False And UBound(cmdtypedsplit) = 9 And dra(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    cmdfnd = True
                    response = IIf(IsDBNull(dra(8)), "", dra(8))
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill" '[New:]
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For i As Integer = 1 To 12
                            ifacetype_range(i) = "nill" '[New:]
                        Next
                    End If
                    Exit While
                ElseIf dra(7) = True And UBound(cmdtypedsplit) > 9 Then
                    cmdfnd = True
                End If
                ' tblind(9) is recorded before the incomplete-command check, which receives the
                ' same row query.
                If dra(2) = True And UBound(cmdtypedsplit) = 9 Then
                    incompcmd = False
                    cmdfnd = True
                    tblind(9) = dra(0)
                    checkfor_incompcommand_intenthlevel(strsql, prompttemp)
                    Exit While
                End If
            End If
        End While
        dra.Close()
    End Sub
    ''' <summary>
    ''' Runs the end_cmd query built by the eighth- or ninth-level routine and uses only its first
    ''' row.
    ''' </summary>
    Private Sub condtocheck_endcommand(ByVal strsql As String, ByVal prompttemp As String, ByVal con_query As String)
        Dim i As Integer = 0
        Dim j As Integer
        Dim k As Integer
        Dim ab As Integer
        Dim cmda As New OleDbCommand(strsql, con)
        Dim dra As OleDbDataReader
        dra = cmda.ExecuteReader()
        ' Read moves to the first row if there is one. When HasRows is false, incompcmd, prompt
        ' and interface state stay as the caller left them.
        dra.Read()
        If dra.HasRows() Then
            incompcmd = False
            ' When column 2 of the end_cmd row is true, the command is sent on; otherwise only the
            ' prompt and interface state below are updated.
            If dra(2) = True Then
                ReDim rvbles(((i - 1) - (0)))
                j = 4
                k = 0
                For ab = 0 To (i - 1)
                    If j > 6 Then
                        rvbles(k) = dra(11)
                        Exit For
                    End If
                    rvbles(k) = dra(j)
                    k += 1
                    j += 1
                Next
                ' The handler is chosen from prompt before it is restored a few lines later. In
                ' interface or subinterface mode with dev_used_ind other than 2, add_int_details
                ' gets rvbles and con_query; with dev_used_ind 2 in "(config-if)#",
                ' ConfigureDevice gets them instead.
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, con_query)
                Else
                    ConfigureDevice(rvbles, con_query)
                End If
            End If
            ' Restored whenever the end_cmd row exists, whether column 2 was true or not.
            prompt = prompttemp
            'Added for Controlling (Config If): 
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill" '[New:]
            End If
            If prompt <> "(config-if-range)#" Then
                For l As Integer = 1 To 12
                    ifacetype_range(l) = "nill" '[New:]
                Next
            End If
        End If
        dra.Close()
    End Sub

End Module
