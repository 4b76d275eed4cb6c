' Matches the fifth, sixth and seventh typed words of a command against rows from level tables and
' decides what each match means. Each routine runs a caller-built query and tests the word at
' index 4, 5 or 6 of cmdtypedsplit against every row with syntaxtblecheck. The first matching row
' settles the outcome from its flags in columns 2 and 7 and from the word count. The outcome is
' one of four: a finished command, an end_cmd lookup, an incomplete-command check, or a descent
' into the next level's checker. Results go back through shared state: cmdfnd, incompcmd,
' cmdstatus, prompt, response, tblind and the interface-type fields. Before a level runs,
' tblind(0) up to the previous level must already hold the matched row indexes.
Partial Module Modcon
    ''' <summary>
    ''' Shared connection; every reader in these routines opens its command on it.
    ''' </summary>
    Public con As System.Data.OleDb.OleDbConnection
    Public prompt As String
    ''' <summary>
    ''' Used as the top-level ref in each end_cmd query; in the sixth-level routine a value of 2
    ''' also routes interface prompts to ConfigureDevice.
    ''' </summary>
    Public dev_used_ind As Integer
    ''' <summary>
    ''' Set True by a matching row and never cleared in these routines, so it keeps a value left by
    ''' an earlier check.
    ''' </summary>
    Public cmdfnd As Boolean
    ''' <summary>
    ''' True only on the end_cmd path, where the matched row has column 7 set and no further word
    ''' was typed; set False on the other completing paths.
    ''' </summary>
    Public incompcmd As Boolean
    ''' <summary>
    ''' Cleared to "nill" once a command finishes at a prompt other than the interface, line or
    ''' subinterface prompts.
    ''' </summary>
    Public ifacetype As String
    ''' <summary>
    ''' Typed words by position; each routine reads its index before any bound test, so UBound must
    ''' already be at least 4, 5 or 6.
    ''' </summary>
    Private cmdtypedsplit() As String
    Private cmd As String
    Private cmdval As Object
    ''' <summary>
    ''' Sized and filled by the sixth-level routine from the matched row, then handed to
    ''' add_int_details or ConfigureDevice.
    ''' </summary>
    Private rvbles() As String
    Public cmdstatus As Boolean
    ''' <summary>
    ''' Column 8 text of the row that finished the command, or "" when that column is null.
    ''' </summary>
    Public response As String

    ''' <summary>
    ''' Fifth-level check of cmdtypedsplit(4); rows that fail syntaxtblecheck are skipped, and with
    ''' no matching row nothing shared is changed.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forfifthlevel(ByVal strsql As String, ByVal prompttemp As String)
        '###########################################################################################'
        'Function Name           : checkthecondwhen_iiszero_forfifthlevel                           '
        'Available Parameters    : Prompt,Command to be checked,Description,output message          '
        'Return value            :                                                                  '
        'Functionality           : To Check,if the typed command is right or wrong for              '
        '                          sublab commands(fifth level)                                     '
        'Calling Function        : checkthecommand_insixthlevel                                     '
        'Called Function         :                                                                  '
        '###########################################################################################'
        'Variable Declarations
        Dim endcmdcmd As String = "end_cmd"                         'Holds the end_cmd for respective sub_lab
        Dim sub_labcmdcheck As String
        Dim xcvb As Integer
        Dim sub_labcmdcheck_incomp As String
        Dim cmd_end As String = ""
        xcvb = 0
        ' strsql is built by the caller; rows are read in order and the first row that matches and
        ' reaches an Exit While decides the result.
        Dim com As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(strsql, con)
        Dim dr As System.Data.OleDb.OleDbDataReader
        dr = com.ExecuteReader
        While dr.Read
            cmd = dr.Item(1)
            cmdval = cmdtypedsplit(4)
            If syntaxtblecheck(cmd, cmdval) = True Then
                cmdstatus = True
                ' Column 7 set with no sixth word typed: the command is complete only if the next
                ' level has an end_cmd row, so that row is looked up.
                If dr.Item(7) = True And UBound(cmdtypedsplit) <= 4 Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(4) = dr.Item(0)
                    ' Each nested subquery keeps only rows whose ref is the tbl_index picked at
                    ' the level below, ending at the top table filtered by dev_used_ind, so
                    ' tblind(0) to tblind(4) must all be set.
                    cmd_end = "SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like '" & endcmdcmd & "' and ref in" & _
                              "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 " & _
                              "WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in " & _
                              "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " & _
                              "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in " & _
                              "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " & _
                              "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in " & _
                              "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " & _
                              "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in " & _
                              "(select tblsublabcmds.tbl_index from tblsublabcmds" & _
                              " where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) "
                    ' Joins the first five entries of scmds with single spaces to form the command
                    ' text passed with the end_cmd query.
                    sub_labcmdcheck = scmds(0) + " " + scmds(1) + " " + scmds(2) + " " + scmds(3) + " " + scmds(4)
                    condtocheck_endcommand(cmd_end, prompttemp, sub_labcmdcheck)
                    Exit While
                ElseIf dr.Item(7) = False And UBound(cmdtypedsplit) >= 5 Then
                    Exit While
                ElseIf dr.Item(7) = False And UBound(cmdtypedsplit) = 4 And dr.Item(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    cmdfnd = True

                    response = IIf(IsDBNull(dr.Item(8)), "", dr.Item(8))
                    ' Interface context is kept only if the new prompt is one that still uses it;
                    ' otherwise it is cleared.
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    ' All twelve range slots, from 1 to 12, are cleared unless the new prompt is
                    ' the interface-range prompt.
                    If prompt <> "(config-if-range)#" Then
                        For xcvb = 1 To 12
                            ifacetype_range(xcvb) = "nill"
                        Next xcvb
                    End If
                    Exit While
                ElseIf dr.Item(7) = True And UBound(cmdtypedsplit) > 4 Then
                    cmdfnd = True
                End If
                ' This test follows the chain above, so a row flagged in column 2 with exactly
                ' five words arrives here. strsql is passed on with this row's tbl_index in
                ' tblind(4).
                If dr.Item(2) = True And UBound(cmdtypedsplit) = 4 Then
                    incompcmd = False
                    cmdfnd = True
                    tblind(4) = dr.Item(0)
                    checkfor_incompcommand_infifthlevel(strsql, prompttemp)
                    Exit While
                ElseIf dr.Item(7) = True Then
                    tblind(4) = dr.Item(0)
                    checkthecommand_insixthlevel(cmdtypedsplit(5), prompttemp)
                    Exit While
                End If
            End If
        End While
        ' The reader closes only after the loop, so it is still open while the nested level and
        ' end_cmd calls above run.
        dr.Close()

    End Sub
    ''' <summary>
    ''' Sixth-level copy of the fifth-level check, keyed on cmdtypedsplit(5) and tblind(5), with an
    ''' extra step that applies the matched row's values to the device.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forsixthlevel(ByVal strsql As String, ByVal prompttemp As String)
        '###########################################################################################'
        'Function Name           : checkthecondwhen_iiszero_forsixthlevel                           '
        'Available Parameters    : Prompt,Command to be checked,Description,output message          '
        'Return value            :                                                                  '
        'Functionality           : To Check,if the typed command is right or wrong for              '
        '                          sublab commands(sixth level)                                     '
        'Calling Function        : checkthecommand_inseventhlevel                                   '
        'Called Function         :                                                                  '
        '###########################################################################################'
        Dim endcmdcmd As String = "end_cmd"                         'Holds the end_cmd for respective sub_lab
        Dim sub_labcmdcheck As String
        Dim xcvb As Integer
        Dim sub_labcmdcheck_incomp As String
        Dim cmd_end As String = ""
        Dim commandrowcount As Integer
        Dim commandrow As String
        Dim x, y As Integer
        xcvb = 0
        Dim com As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(strsql, con)
        Dim dr As System.Data.OleDb.OleDbDataReader
        dr = com.ExecuteReader
        While dr.Read
            cmd = dr.Item(1)
            cmdval = cmdtypedsplit(5)
            If syntaxtblecheck(cmd, cmdval) = True Then
                cmdstatus = True
                If dr.Item(7) = True And UBound(cmdtypedsplit) <= 5 Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(5) = dr.Item(0)
                    ' Same end_cmd chain as the fifth level, one table deeper, so it needs
                    ' tblind(0) to tblind(5).
                    cmd_end = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like '" & endcmdcmd & "' and ref in" & _
                              "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 " & _
                              "WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in" & _
                              "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 " & _
                              "WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in " & _
                              "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " & _
                              "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in" & _
                              "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " & _
                              "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in" & _
                              "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " & _
                              "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in" & _
                              "(select tblsublabcmds.tbl_index from tblsublabcmds" & _
                              " where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))) "
                    sub_labcmdcheck = scmds(0) + " " + scmds(1) + " " + scmds(2) + " " + scmds(3) + " " + scmds(4) + " " + scmds(5)
                    condtocheck_endcommand(cmd_end, prompttemp, sub_labcmdcheck)
                    Exit While
                ElseIf dr.Item(7) = False And UBound(cmdtypedsplit) >= 6 Then
                    Exit While
                ElseIf dr.Item(7) = False And UBound(cmdtypedsplit) = 5 And dr.Item(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    cmdfnd = True
                    response = IIf(IsDBNull(dr.Item(8)), "", dr.Item(8))
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For xcvb = 1 To 12
                            ifacetype_range(xcvb) = "nill"
                        Next xcvb
                    End If
                    Exit While
                ElseIf dr.Item(7) = True And UBound(cmdtypedsplit) > 5 Then
                    cmdfnd = True
                End If
                ' A row with column 2 set and exactly six words reaches here with column 7 clear.
                ' Column 3 gives how many values to collect into rvbles.
                If dr.Item(2) = True And UBound(cmdtypedsplit) = 5 Then
                    incompcmd = False
                    cmdfnd = True
                    commandrow = dr.Item(3)
                    ' Column 3 is read into a String, and commandrow - 1 converts it to a number;
                    ' a count of 0 gives an empty array and the loop below does not run.
                    ReDim rvbles(commandrow - 1)
                    y = 4
                    x = 0
                    ' Values come from columns 4 to 6, then column 11 for the slot after them, and
                    ' the loop then stops. For a count of 2 rvbles holds columns 4 and 5; for 4 it
                    ' holds 4, 5, 6 and 11; for 5 it holds 4, 5, 6 and 11, and slot 4 stays unset.
                    For rowno As Double = 0 To commandrow - 1
                        If y > 6 Then
                            rvbles(x) = dr.Item(11)
                            Exit For
                        Else
                            rvbles(x) = dr.Item(y)
                            x = x + 1
                            y = y + 1
                        End If
                    Next rowno
                    sub_labcmdcheck_incomp = scmds(0) + " " + scmds(1) + " " + scmds(2) + " " + scmds(3) + " " + scmds(4) + " " + scmds(5)
                    ' The prompt tested here is still the one in force before this command; it is
                    ' replaced with prompttemp only after the call.
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        Call add_int_details(rvbles, sub_labcmdcheck_incomp)
                    Else
                        Call ConfigureDevice(rvbles, sub_labcmdcheck_incomp)

                    End If
                    prompt = prompttemp
                    Exit While
                End If
                If dr.Item(2) = True And UBound(cmdtypedsplit) = 5 Then
                    incompcmd = False
                    cmdfnd = True
                    tblind(5) = dr.Item(0)
                    checkfor_incompcommand_insixthlevel(strsql, prompttemp)
                    Exit While
                ElseIf dr.Item(7) = True Then
                    tblind(5) = dr.Item(0)
                    checkthecommand_inseventhlevel(cmdtypedsplit(6), prompttemp)
                    Exit While
                End If
            End If
        End While
        ' Closed after the loop, whichever branch ended it.
        dr.Close()

    End Sub
    ''' <summary>
    ''' Seventh-level copy of the fifth-level check, keyed on cmdtypedsplit(6), storing tblind(6)
    ''' and descending with cmdtypedsplit(7).
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forseventhlevel(ByVal strsql As String, ByVal prompttemp As String)
        '###########################################################################################'
        'Function Name           : checkthecondwhen_iiszero_forseventhlevel                         '
        'Available Parameters    : Prompt,Command to be checked,Description,output message          '
        'Return value            :                                                                  '
        'Functionality           : To Check,if the typed command is right or wrong for              '
        '                          sublab commands(seventh level)                                   '
        'Calling Function        : checkthecommand_ineighthlevel                                    '
        'Called Function         :                                                                  '
        '###########################################################################################'
        Dim endcmdcmd As String = "end_cmd"                         'Holds the end_cmd for respective sub_lab
        Dim sub_labcmdcheck As String
        Dim xcvb As Integer
        Dim sub_labcmdcheck_incomp As String
        Dim cmd_end As String = ""
        xcvb = 0
        Dim com As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(strsql, con)
        Dim dr As System.Data.OleDb.OleDbDataReader
        dr = com.ExecuteReader
        While dr.Read
            cmd = dr.Item(1)
            cmdval = cmdtypedsplit(6)
            If syntaxtblecheck(cmd, cmdval) = True Then
                cmdstatus = True
                If dr.Item(7) = True And UBound(cmdtypedsplit) <= 6 Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(6) = dr.Item(0)
                    ' Deepest end_cmd chain in this module; it looks in the eighth-level table and
                    ' needs tblind(0) to tblind(6) set.
                    cmd_end = "SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like '" & endcmdcmd & "' and ref in " & _
                              "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 " & _
                              "WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in" & _
                              "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 " & _
                              "WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in" & _
                              "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 " & _
                              "WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in" & _
                              "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " & _
                              "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in" & _
                              "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " & _
                              "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in" & _
                              "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " & _
                              "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in" & _
                              "(select tblsublabcmds.tbl_index from tblsublabcmds" & _
                              " where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) "
                    sub_labcmdcheck = scmds(0) + " " + scmds(1) + " " + scmds(2) + " " + scmds(3) + " " + scmds(4) + " " + scmds(5) + " " + scmds(6)
                    condtocheck_endcommand(cmd_end, prompttemp, sub_labcmdcheck)
                    Exit While
                ElseIf dr.Item(7) = False And UBound(cmdtypedsplit) >= 7 Then
                    Exit While
                ElseIf dr.Item(7) = False And UBound(cmdtypedsplit) = 6 And dr.Item(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    cmdfnd = True
                    response = IIf(IsDBNull(dr.Item(8)), "", dr.Item(8))
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For xcvb = 1 To 12
                            ifacetype_range(xcvb) = "nill"
                        Next xcvb
                    End If
                    Exit While
                ElseIf dr.Item(7) = True And UBound(cmdtypedsplit) > 6 Then
                    cmdfnd = True
                End If
                ' Reached with column 7 clear and column 2 set; the incomplete-command check
                ' receives the same strsql with this row's index in tblind(6).
                If dr.Item(2) = True And UBound(cmdtypedsplit) = 6 Then
                    incompcmd = False
                    cmdfnd = True
                    tblind(6) = dr.Item(0)
                    checkfor_incompcommand_inseventhlevel(strsql, prompttemp)
                    Exit While
                ElseIf dr.Item(7) = True Then
                    tblind(6) = dr.Item(0)
                    checkthecommand_ineighthlevel(cmdtypedsplit(7), prompttemp)
                    Exit While
                End If
            End If
        End While
        ' The reader closes here, after any nested call has returned.
        dr.Close()

    End Sub
End Module
