' Matches one word of a typed device command at the eighth and tenth levels of a chain of command
' tables (tblsublabcmds to tblsublabcmds9), where each level's rows point through ref to the
' tbl_index of the row matched one level up. The shared arrays tblind and scmds hold the row index
' and word matched at each earlier level, so earlier levels must be matched first, and the
' eighth-level routine fills slot 7 before it hands on to the ninth level or to the end_cmd check.
' A single match can descend to the next level, complete the command by building the rvbles array
' and passing it to add_int_details or ConfigureDevice, or mark the command incomplete; the module
' flags cmdfnd, incompcmd, cmdstatus and ambcmd report which happened.
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.Data.OleDb
Partial Module Modcon


    ''' <summary>
    ''' Handles the tenth word (index 9), looked up in tblsublabcmds9 below the rows already chosen
    ''' in tblind(0) to tblind(8). Because the match is by prefix, the result depends on how many
    ''' rows share the typed start: none, exactly one, or several.
    ''' </summary>
    Private Sub checkthecommand_intenthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        Dim rs As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim sqlstr As String
        Dim num_rec As Integer = 0
        Dim r_v As Integer
        Dim rvble_str As String
        Dim temp_cmd As String
        Dim cmdtyped_temp As String
        temp_cmd = "<%"
        cmdtyped_temp = cmdtyped
        ' Appending % turns LIKE into a prefix match, so "sh" becomes "sh%" and matches both
        ' "show" and "shutdown" if both exist at this level, which the count below treats as two
        ' rows.
        cmdtyped = cmdtyped + "%"
        cmdfnd = False
        Dim prescmd_str As String = ""
        ' Only the typed word is passed as a parameter; the earlier row indices and dev_used_ind
        ' are written into the text, and each nested subquery keeps a level to the children of the
        ' row chosen one level up, ending at rows whose ref is the device in use.
        sqlstr = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like ? and ref in" & _
                    "(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in" & _
                    "(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in" & _
                    "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in" & _
                    "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in" & _
                    "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in" & _
                     "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in" & _
                    "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in" & _
                    "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in" & _
                    "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) "
        cmd = New OleDbCommand(sqlstr, con)
        cmd.Parameters.AddWithValue("@cmdtyped", cmdtyped)
        rs = cmd.ExecuteReader
        ' Counts the matching rows; the reader is closed right after, before the connection is
        ' used again.
        While rs.Read 'note: need to do a read first, to see if there are records, use .hasRows to find out.
            num_rec = num_rec + 1
        End While
        rs.Close()
        Select Case num_rec
            Case 0
                cmdfnd = False
                ' With no match by name, the same chain is searched for entries whose command text
                ' begins with "<", and this query text is handed unexecuted to
                ' checkthecondwhen_iiszero_fortenthlevel.
                prescmd_str = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like '" & temp_cmd & "' and ref in" & _
                    "(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in" & _
                    "(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in" & _
                    "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in" & _
                    "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in" & _
                    "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in" & _
                     "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in" & _
                    "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in" & _
                    "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in" & _
                    "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) "

                Call checkthecondwhen_iiszero_fortenthlevel(prescmd_str, prompttemp)
            Case Is >= 2
                ' Several rows share the typed prefix, so the command is reported as found but
                ' ambiguous through ambcmd; the counting reader is already closed, so leaving
                ' before the final Close leaves nothing open.
                incompcmd = False
                cmdfnd = True
                cmdstatus = True
                ambcmd = True
                Exit Sub
            Case 1
                ' The counting reader has been closed, so the same query is run again to read the
                ' one matching row.
                cmd = New OleDbCommand(sqlstr, con)
                cmd.Parameters.AddWithValue("@cmdtyped", cmdtyped)
                rs = cmd.ExecuteReader
                rs.Read()

                ' Only a command of exactly ten words is applied here; with any other word count
                ' nothing is set and cmdfnd stays False from the start of the routine.
                If UBound(cmdtypedsplit) = 9 Then
                    scmds(9) = rs(1)
                    ' Column 8 holds the response text; a null value becomes an empty string.
                    response = IIf(IsDBNull(rs(8)), "", rs(8))
                    ' Column 2 flags that the entry takes replacement values and column 3 gives
                    ' how many; a count of 0 gives an empty array and the loop does not run.
                    If rs(2) = True Then
                        r_v = rs(3)
                        ReDim rvbles(r_v - 1)
                        Dim i As Integer = 4
                        Dim y As Integer = 0
                        For cnt = 0 To r_v - 1
                            ' Slots are filled from columns 4, 5 and 6 in turn, and once those are
                            ' used the next slot takes column 11 and the loop stops. For a count
                            ' of 4, rvbles(0) to rvbles(2) get columns 4 to 6 and rvbles(3) gets
                            ' column 11; for a count of 2 only columns 4 and 5 are read.
                            If i > 6 Then
                                rvbles(y) = rs(11)
                                Exit For
                            Else
                                rvbles(y) = rs(i)
                                y = y + 1 ' counter to load the full list of replacement variables into the replacement variables array
                            End If
                            i = i + 1
                        Next
                        ' These are the matched words of the earlier levels and this level,
                        ' joined with single spaces.
                        rvble_str = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7) & " " & scmds(8) & " " & scmds(9)

                        ' Interface and subinterface prompts send the values to add_int_details
                        ' unless dev_used_ind is 2; every other case goes to ConfigureDevice.
                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                            Call add_int_details(rvbles, rvble_str)
                        Else
                            Call ConfigureDevice(rvbles, rvble_str)
                        End If
                    End If
                    cmdfnd = True
                    incompcmd = False
                    cmdstatus = True
                    ' The prompt is switched to the caller's value only after dispatch, because
                    ' the dispatch test above must see the prompt as it was before this command.
                    prompt = prompttemp
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then 'must reset the iface type for line and interface cmds
                        ifacetype = "nill"
                    End If
                    ' Outside the interface-range prompt all twelve range slots (1 to 12) are
                    ' cleared; num_rec is reused as the counter since the row count is no longer
                    ' needed.
                    If prompt <> "(config-if-range)#" Then
                        For num_rec = 1 To 12
                            ifacetype_range(num_rec) = "nill"
                        Next
                    End If
                End If
        End Select
        rs.Close()
    End Sub

    ''' <summary>
    ''' Handles the eighth word (index 7) in tblsublabcmds7 below tblind(0) to tblind(6), with the
    ''' same prefix match and row counting as the tenth level. A single row sets scmds(7) and
    ''' tblind(7), then column 7 of that row together with the number of typed words decides whether
    ''' to descend, complete the command, or mark it incomplete.
    ''' </summary>
    Private Sub checkthecommand_ineighthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        Dim rs As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim sqlstr As String
        Dim num_rec As Integer = 0
        Dim r_v, rvble_str As String
        Dim temp_cmd As String
        Dim cmdtyped_temp As String
        temp_cmd = "<%"
        cmdtyped_temp = cmdtyped
        cmdtyped = cmdtyped + "%"
        cmdfnd = False
        Dim prescmd_str As String = ""
        sqlstr = "SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like ? and ref in" & _
                   "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in" & _
                    "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in" & _
                    "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in" & _
                     "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in" & _
                    "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in" & _
                    "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in" & _
                    "(SELECT tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) "
        cmd = New OleDbCommand(sqlstr, con)
        cmd.Parameters.AddWithValue("@cmdtyped", cmdtyped)
        rs = cmd.ExecuteReader
        While rs.Read 'note: need to do a read first, to see if there are records, use .hasRows to find out.
            num_rec = num_rec + 1
        End While
        rs.Close()
        Select Case num_rec
            Case 0
                cmdfnd = False
                prescmd_str = "SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like '" & temp_cmd & "' and ref in" & _
                   "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in" & _
                    "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in" & _
                    "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in" & _
                     "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in" & _
                    "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in" & _
                    "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in" & _
                    "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) "

                Call checkthecondwhen_iiszero_foreighthlevel(prescmd_str, prompttemp)
            Case Is >= 2
                incompcmd = False
                cmdfnd = True
                cmdstatus = True
                ambcmd = True
                Exit Sub
            Case 1
                cmd = New OleDbCommand(sqlstr, con)
                cmd.Parameters.AddWithValue("@cmdtyped", cmdtyped)
                rs = cmd.ExecuteReader 'note: need to do a read first, to see if there are records, use .hasRows to find out.
                rs.Read()

                scmds(7) = rs(1)
                ' tblind(7) has to be set here, before the ninth-level lookup or the end_cmd check
                ' builds its query from it.
                tblind(7) = rs(0)

                ' Column 7 true with more words typed: the ninth word is matched against the next
                ' table, and cmdfnd is reset so that the next level decides it.
                If rs(7) = True And UBound(cmdtypedsplit) > 7 Then
                    cmdfnd = False
                    Call checkthecommand_inninethlevel(cmdtypedsplit(8), prompttemp)
                ElseIf rs(7) = False And UBound(cmdtypedsplit) = 7 Then
                    response = IIf(IsDBNull(rs(8)), "", rs(8))
                    If rs(2) = True Then
                        r_v = rs(3)
                        ReDim rvbles(r_v - 1)
                        Dim i As Integer = 4
                        Dim y As Integer = 0
                        ' Same slot filling as at the tenth level: columns 4 to 6 first, then
                        ' column 11 for one last slot.
                        For cnt = 0 To r_v - 1

                            If i > 6 Then
                                rvbles(y) = rs(11)
                                Exit For
                            Else
                                rvbles(y) = rs(i)
                                y = y + 1 ' counter to load the full list of replacement variables into the replacement variables array             
                            End If
                            i = i + 1
                        Next
                        ' As at the tenth level, this string includes the word just matched at
                        ' this level.
                        rvble_str = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7)


                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then

                            Call add_int_details(rvbles, rvble_str)
                        Else
                            Call ConfigureDevice(rvbles, rvble_str)
                        End If
                    End If
                    cmdfnd = True
                    incompcmd = False
                    cmdstatus = True
                    prompt = prompttemp

                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then 'must reset the iface type for line and interface cmds
                        ifacetype = "nill"
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For num_rec = 1 To 12
                            ifacetype_range(num_rec) = "nill"
                        Next
                    End If
                ElseIf rs(7) = True And UBound(cmdtypedsplit) <= 7 Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(7) = rs(0)
                    Call checkfor_endcmd_inninethlevel(prompttemp) 'this will check for the keyword end_cmd in the next level of an
                    'incomplete command
                End If
        End Select
        rs.Close()
    End Sub

    ''' <summary>
    ''' Looks in tblsublabcmds8 for an entry named end_cmd under the row chain ending at tblind(7);
    ''' if one exists, the eight words typed already form a complete command. If there is none
    ''' nothing changes, so incompcmd stays True as the caller set it.
    ''' </summary>
    Private Sub checkfor_endcmd_inninethlevel(ByVal prompttemp As String)
        Dim rs As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim r_v As Integer
        Dim rvble_str As String
        Dim i, j As Integer
        Dim temp_cmd As String

        temp_cmd = "end_cmd"
        Dim sqlstr As String = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like '" & temp_cmd & "' and ref in " & _
                    "(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in " & _
                    "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in " & _
                    "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in " & _
                    "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' and ref in " & _
                     "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in " & _
                    "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in " & _
                    "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in " & _
                    "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))))) "
        cmd = New OleDbCommand(sqlstr, con)
        rs = cmd.ExecuteReader

        If rs.HasRows Then 'if it has an "end_cmd" then process the rvbls and mark the command as complete
            ' Only the first end_cmd row is read, and the command is marked complete before its
            ' values are built.
            rs.Read()
            incompcmd = False
            If rs(2) = True Then ' if the cmd has a related reponse value, then build the rvbls

                r_v = rs(3) 'retrive the number_parameters value (this is used to setup the rvbls array)
                ' The end_cmd row uses the same column layout as a matched row, with columns 4 to
                ' 6 and then 11 filling rvbles.
                ReDim rvbles(r_v - 1)
                i = 4
                j = 0
                For cnt = 0 To r_v - 1
                    If i > 6 Then
                        rvbles(j) = rs(11)
                        Exit For
                    Else
                        rvbles(j) = rs(i)
                        j = j + 1
                    End If
                    i = i + 1
                Next

                ' Joins the matched words of levels 0 to 7 with single spaces.
                rvble_str = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7)

                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then

                    Call add_int_details(rvbles, rvble_str)
                Else
                    Call ConfigureDevice(rvbles, rvble_str)
                End If
            End If
            ' The prompt change and interface resets run whether or not replacement values were
            ' built, but only when an end_cmd entry exists.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then 'must reset the iface type for line and interface cmds
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                For i = 1 To 12
                    ifacetype_range(i) = "nill"
                Next
            End If


        End If
        rs.Close()
    End Sub

End Module
