' Resolves the ninth word of a typed device command against a chain of nested command tables, then
' either goes one level deeper, runs the command, or flags it. Each tblsublabcmdsN row points
' through ref to the tbl_index of the matched row one table up, and the root table's ref is the
' device index dev_used_ind, so every query walks the path already stored in tblind.
' checkthecommand_inninethlevel counts prefix matches in tblsublabcmds8 and records a single match
' in scmds(8) and tblind(8). It then calls the tenth-level check, runs the command, or asks
' checkfor_endcmd_intenthlevel whether the path may stop there. The end_cmd routines and the
' complete-command branch share one pattern: they load argument values into rvbles, send the
' joined command text on, and switch prompt.
Imports System.Data.OleDb
Partial Module Modcon

#Region "Subroutines for checking the commands at 8th Level and their execution"

#Region "Check for end_cmd at 8th level"
    ''' <summary>
    ''' Looks for an end_cmd row among the tblsublabcmds7 entries under the tblind(6) path. Such a
    ''' row means the words typed so far form a complete command even though longer forms exist.
    ''' With no such row nothing changes, so incompcmd keeps the value the caller gave it.
    ''' </summary>
    Private Sub checkfor_endcmd_ineighthlevel(ByVal prompttemp As String)
        Dim cmdtoexe As String
        Dim myCmd10 As OleDbCommand
        Dim prmtrsTable10 As OleDbDataReader
        Dim prmtrscnt, colcnt, cnt10 As Integer
        Dim cmdlength As Integer
        Dim cmdtocheck As String = "end_cmd"
        Dim stringtoSend10 As String
        Dim k As Integer
        ' The end_cmd text has no wildcard, so LIKE works as an exact match here, and so do the
        ' spliced-in tblind values.
        stringtoSend10 = "SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like '" & cmdtocheck & "' and ref in " & _
                   "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & _
                   "' and ref in (SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & _
                   "' and ref in (SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & _
                   "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & _
                   "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & _
                   "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & _
                   tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & _
                   "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))))) "
        myCmd10 = New OleDbCommand(stringtoSend10, con)
        prmtrsTable10 = myCmd10.ExecuteReader()
        If prmtrsTable10.HasRows Then
            prmtrsTable10.Read()
            incompcmd = False
            ' Column 2 decides whether argument values are copied, and column 3 gives how many
            ' there are.
            If prmtrsTable10(2) = True Then
                cmdlength = prmtrsTable10(3)
                ReDim rvbles(cmdlength - 1)
                colcnt = 4
                prmtrscnt = 0
                ' Columns 4 to 6 fill rvbles in order, and a fourth value comes from column 11.
                ' For example, a count of 2 copies columns 4 and 5. A count of 4 copies 4, 5 and
                ' 6, then puts column 11 into rvbles(3) and leaves the loop.
                For cnt10 = 0 To cmdlength - 1
                    If colcnt > 6 Then
                        rvbles(prmtrscnt) = prmtrsTable10(11)
                        Exit For
                    End If
                    rvbles(prmtrscnt) = prmtrsTable10(colcnt)
                    prmtrscnt = prmtrscnt + 1
                    colcnt = colcnt + 1
                Next
                ' Joins scmds(0) to scmds(7) with single spaces. These are the words already
                ' resolved at the upper levels.
                cmdtoexe = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7)
                ' This check reads prompt before it is replaced by prompttemp, so it sees the mode
                ' the command was typed in. Interface and subinterface commands go to
                ' add_int_details unless the device index is 2.
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, cmdtoexe)
                Else
                    ConfigureDevice(rvbles, cmdtoexe)
                End If
            End If
            ' Switches to the prompt the command leads to. It then clears the single-interface
            ' selection outside interface, line and subinterface modes, and clears all 12 range
            ' slots outside range mode.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                For k = 1 To 12
                    ifacetype_range(k) = "nill"
                Next
            End If
        End If
        prmtrsTable10.Close()
    End Sub
#End Region

#Region "checks that command is available or Ambigious at 9th level or not"
    ''' <summary>
    ''' cmdtyped is the ninth typed word (index 8 of cmdtypedsplit), and prompttemp is the prompt to
    ''' switch to once a command completes. The result is reported through cmdfnd, cmdstatus,
    ''' incompcmd and ambcmd.
    ''' </summary>
    Private Sub checkthecommand_inninethlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        Dim numofcmdfnd As Integer = 0
        Dim myCmd9 As OleDbCommand
        Dim prmtrsTable9 As OleDbDataReader
        Dim stringtoSend9 As String
        Dim stringtoSend91 As String = ""
        Dim cmdtoexe As String
        Dim prmtrscnt, colcnt As Integer
        Dim cnt8 As Double
        Dim cmdlength As String
        Dim cmdtyped2 As String
        ' Pattern for entries whose command text begins with '<'. It is used only when the typed
        ' word matches nothing.
        cmdtyped2 = "<%"
        Dim cmdtyped3 As String = cmdtyped
        ' Appending % turns the lookup into a prefix match. For example, typed "sh" matches both
        ' "show" and "shutdown", which counts as ambiguous.
        cmdtyped = cmdtyped & "%"
        'checks that if any of the devices command is available
        cmdfnd = False

        ' Only the typed word is bound as a parameter. OleDb binds ? placeholders by position, so
        ' the name @command plays no part in matching.
        stringtoSend9 = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like ? and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & _
        tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From " & _
        "tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & _
        tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & _
        tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & _
        "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & _
        "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) "

        myCmd9 = New OleDbCommand(stringtoSend9, con)
        myCmd9.Parameters.AddWithValue("@command", cmdtyped)
        prmtrsTable9 = myCmd9.ExecuteReader()
        ' Rows are only counted here. The single-match case runs the query again to read its row.
        While prmtrsTable9.Read()
            numofcmdfnd = numofcmdfnd + 1
        End While
        prmtrsTable9.Close()
        If numofcmdfnd = 0 Then
            cmdfnd = False
            stringtoSend91 = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like '" & cmdtyped2 & _
            "' and ref in(SELECT tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & _
        tblind(7) & "' and ref in( SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From " & _
        "tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & _
        tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & _
        tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & _
        "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & _
        "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) "

            ' Handling of the '<' lookup is left entirely to
            ' checkthecondwhen_iiszero_forninethlevel.
            checkthecondwhen_iiszero_forninethlevel(stringtoSend91, prompttemp)
        ElseIf numofcmdfnd >= 2 Then
            ' Two or more prefix matches make the word ambiguous. The flags are set and the sub
            ' returns without reading any row.
            incompcmd = False
            cmdfnd = True
            cmdstatus = True
            ambcmd = True
            Exit Sub
        ElseIf numofcmdfnd = 1 Then
            myCmd9 = New OleDbCommand(stringtoSend9, con)
            myCmd9.Parameters.AddWithValue("@command", cmdtyped)
            prmtrsTable9 = myCmd9.ExecuteReader()
            prmtrsTable9.Read()
            ' Column 1 holds the full command text, so an abbreviated word is stored in its
            ' complete form. Column 0 is the index that the next level's queries filter on.
            scmds(8) = prmtrsTable9(1)
            tblind(8) = prmtrsTable9(0)
            ' Column 7 True means the entry has deeper words. When more than nine words were
            ' typed, the tenth goes to the next level, and cmdfnd is reset so that check decides
            ' it.
            If prmtrsTable9(7) = True And UBound(cmdtypedsplit) > 8 Then
                cmdfnd = False
                checkthecommand_intenthlevel(cmdtypedsplit(9), prompttemp)
            ElseIf prmtrsTable9(7) = False And UBound(cmdtypedsplit) = 8 Then

                'storing the default values of the variables in values array
                response = IIf(IsDBNull(prmtrsTable9(8)), "", prmtrsTable9(8))

                ' Reached only when the entry has no deeper words and exactly nine words were
                ' typed. A null column 8 gives an empty response.
                If prmtrsTable9(2) = True Then
                    ' cmdlength is declared as a String here and is converted to a number by the
                    ' arithmetic in the next lines.
                    cmdlength = prmtrsTable9(3)
                    ReDim rvbles(cmdlength - 1)
                    colcnt = 4
                    prmtrscnt = 0
                    'storing the command variables in rvbles array
                    For cnt8 = 0 To cmdlength - 1
                        If colcnt > 6 Then
                            rvbles(prmtrscnt) = prmtrsTable9(11)
                            Exit For
                        End If
                        rvbles(prmtrscnt) = prmtrsTable9(colcnt)
                        prmtrscnt = prmtrscnt + 1
                        colcnt = colcnt + 1
                    Next
                    ' Nine words, scmds(0) to scmds(8), make up the command that is run.
                    cmdtoexe = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7) & " " & scmds(8)
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, cmdtoexe)
                    Else
                        ConfigureDevice(rvbles, cmdtoexe)
                    End If
                End If
                cmdfnd = True
                incompcmd = False
                cmdstatus = True
                ' Same prompt switch and interface reset as in the end_cmd routines.
                prompt = prompttemp
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If
                If prompt <> "(config-if-range)#" Then
                    ' numofcmdfnd is reused as the loop counter because the match count is no
                    ' longer needed.
                    For numofcmdfnd = 1 To 12
                        ifacetype_range(numofcmdfnd) = "nill"
                    Next
                End If
            ElseIf prmtrsTable9(7) = True And UBound(cmdtypedsplit) <= 8 Then
                ' The entry needs more words but none were typed. The command stays marked
                ' incomplete unless checkfor_endcmd_intenthlevel finds an end_cmd row under
                ' tblind(8).
                cmdfnd = True
                cmdstatus = True
                incompcmd = True
                tblind(8) = prmtrsTable9(0)
                checkfor_endcmd_intenthlevel(prompttemp)
            End If
        End If
        ' When column 7 is False and more than nine words were typed, none of the branches above
        ' runs, so cmdfnd keeps the False set at the start. In the zero-match case this reader was
        ' already closed.
        prmtrsTable9.Close()
    End Sub
#End Region

#Region "Check for end_cmd at 10th level"
    ''' <summary>
    ''' Same check as checkfor_endcmd_ineighthlevel, one table deeper. It looks for end_cmd among
    ''' the tblsublabcmds9 entries under tblind(8) and, if it finds one, runs the nine words in
    ''' scmds(0) to scmds(8).
    ''' </summary>
    Private Sub checkfor_endcmd_intenthlevel(ByVal prompttemp As String)
        Dim cmdtoexe As String
        Dim myCmd10 As OleDbCommand
        Dim prmtrsTable10 As OleDbDataReader
        Dim prmtrscnt, colcnt, cnt10 As Integer
        Dim cmdlength As Integer
        Dim cmdtocheck As String = "end_cmd"
        Dim stringtoSend10 As String
        Dim k As Integer
        stringtoSend10 = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like '" & cmdtocheck & "' and ref in " & _
                   "(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & _
                   "' and ref in (SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & _
                   "' and ref in (SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & _
                   "' and ref in (SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & _
                   "' and ref in (SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & _
                   "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & _
                   "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & _
                   "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & _
                   tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & _
                   "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))))))) "
        myCmd10 = New OleDbCommand(stringtoSend10, con)
        prmtrsTable10 = myCmd10.ExecuteReader()
        ' Without an end_cmd row, incompcmd stays True as set by checkthecommand_inninethlevel
        ' just before this call.
        If prmtrsTable10.HasRows Then
            prmtrsTable10.Read()
            incompcmd = False
            If prmtrsTable10(2) = True Then
                cmdlength = prmtrsTable10(3)
                ReDim rvbles(cmdlength - 1)
                colcnt = 4
                prmtrscnt = 0
                For cnt10 = 0 To cmdlength - 1
                    If colcnt > 6 Then
                        rvbles(prmtrscnt) = prmtrsTable10(11)
                        Exit For
                    End If
                    rvbles(prmtrscnt) = prmtrsTable10(colcnt)
                    prmtrscnt = prmtrscnt + 1
                    colcnt = colcnt + 1
                Next
                ' Unlike the eighth-level routine, this includes scmds(8), the word resolved by
                ' checkthecommand_inninethlevel.
                cmdtoexe = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7) & " " & scmds(8)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, cmdtoexe)
                Else
                    ConfigureDevice(rvbles, cmdtoexe)
                End If
            End If
            ' Switches to the target prompt and resets the interface selections the same way as
            ' the routines above.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                For k = 1 To 12
                    ifacetype_range(k) = "nill"
                Next
            End If
        End If
        prmtrsTable10.Close()
    End Sub
#End Region

#End Region

End Module
