' Each level method lists the command words that can follow what the user has typed so far,
' walking a chain of tables from tblsublabcmds3 up to tblsublabcmds9, one table per word position.
' Each method matches its word in cmds as a prefix. It keeps only rows whose parent chain leads
' back through the indexes already stored in tblind and to the device row selected by
' dev_used_ind. It stores its own row index in tblind for the next level. If the last row found
' allows deeper help and cmdlevel shows more words were typed, control passes to the next level;
' otherwise that level's list is published through outputdisp, cmd_help and cont_help1. openfile
' runs four loaders in a fixed order to fill tables from a file.
Imports Microsoft.VisualBasic.Strings


Partial Module Modcon

    ''' <summary>
    ''' Handles the fourth word (cmds(3)) against tblsublabcmds3. It expects tblind(0) to tblind(2)
    ''' and dev_used_ind to have been set by the earlier levels for the same input.
    ''' </summary>
    Private Sub checkinlevel4()
        Dim cmd As String = cmds(3)
        ' The trailing % makes the LIKE a prefix match, so "sh" finds both "show" and "shutdown".
        ' An empty word becomes "%" and lists every child of the parent row.
        Dim kk As String = cmd & "%"
        ' The nested IN subqueries walk back up the chain: level 3 rows whose ref is the chosen
        ' level 2 index, whose ref is the chosen level 1 index, whose ref is a level 0 row owned
        ' by dev_used_ind. The ORDER BY sorts the help list alphabetically.
        Dim cmm As New OleDb.OleDbCommand("SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like ? and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))) order by tblsublabcmds3.command ", con)
        ' OleDb binds "?" placeholders by position, not by name, so this value fills the single
        ' "?" in the command text.
        cmm.Parameters.AddWithValue("@command", kk)
        Dim rdr As OleDb.OleDbDataReader
        Dim tmp1 As String
        Dim tmp2 As String
        Dim cont_help As Boolean
        Dim all_val As String = "Possible completions"
        Dim ttmp As String
        rdr = cmm.ExecuteReader
        Do While rdr.Read
            tmp1 = rdr(1)
            ' A NULL description column becomes an empty string, so the row still gets a line in
            ' the list.
            tmp2 = IIf((IsDBNull(rdr(9))), "", rdr(9))
            ' Both cont_help and tblind(3) are overwritten on every row. After the loop they hold
            ' the values of the last row in command order, and with a single prefix match that row
            ' is the matched command. With no rows, cont_help stays False and tblind(3) keeps its
            ' old value.
            cont_help = rdr(7)
            tblind(3) = rdr(0)
            ' "end_cmd" marks a point where the command may end here, and it is shown to the user
            ' as "carriage return".
            If tmp1 = "end_cmd" Then
                tmp1 = "carriage return"
            End If
            ttmp = Len(tmp1)
            ' Pads each name to a 40-character column: "show" has length 4, so 36 spaces follow it
            ' and its description starts at column 41. Space raises an ArgumentException for a
            ' negative count, so names are expected to be at most 40 characters.
            Dim mm As Integer = 40 - ttmp
            all_val = all_val & vbCrLf & tmp1 & Space(mm) & tmp2
        Loop
        rdr.Close()
        ' Goes one level deeper only if the last row allows further help and the user typed more
        ' words than this level covers. Otherwise this level's list is the answer.
        If cont_help = True And cmdlevel >= 3 Then
            checkinlevel5()
        Else
            ' These three shared fields are the only output of the chain; the caller reads
            ' cmd_help once the chain returns.
            outputdisp = True
            cmd_help = all_val
            cont_help1 = True
        End If

    End Sub
    ''' <summary>
    ''' Fifth word (cmds(4)) against tblsublabcmds4. It has the same shape as checkinlevel4, with
    ''' one more parent filter on tblind(3).
    ''' </summary>
    Private Sub checkinlevel5()
        Dim cmd As String = cmds(4)
        Dim kk As String = cmd & "%"
        ' Each deeper level repeats every earlier filter, so all of tblind(0) to tblind(3) must
        ' still describe the path the user typed.
        Dim cmm As New OleDb.OleDbCommand("SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like ? and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))) order by tblsublabcmds4.command ", con)
        cmm.Parameters.AddWithValue("@command", kk)
        Dim rdr As OleDb.OleDbDataReader
        Dim tmp1 As String
        Dim tmp2 As String
        Dim cont_help As Boolean
        Dim all_val As String = "Possible completions"
        Dim ttmp As String
        rdr = cmm.ExecuteReader
        Do While rdr.Read
            tmp1 = rdr(1)
            tmp2 = IIf((IsDBNull(rdr(9))), "", rdr(9))
            cont_help = rdr(7)
            ' Stores this level's index for checkinlevel6, with the same last-row rule as the
            ' earlier levels.
            tblind(4) = rdr(0)
            If tmp1 = "end_cmd" Then
                tmp1 = "carriage return"
            End If
            ttmp = Len(tmp1)
            Dim mm As Integer = 40 - ttmp
            all_val = all_val & vbCrLf & tmp1 & Space(mm) & tmp2
        Loop
        rdr.Close()
        ' The cmdlevel threshold grows by one at each level, so the chain stops at the depth the
        ' user actually typed.
        If cont_help = True And cmdlevel >= 4 Then
            checkinlevel6()
        Else
            outputdisp = True
            cmd_help = all_val
            cont_help1 = True
        End If

    End Sub
    ''' <summary>
    ''' Sixth word (cmds(5)) against tblsublabcmds5, filtered through tblind(0) to tblind(4).
    ''' </summary>
    Private Sub checkinlevel6()
        Dim cmd As String = cmds(5)
        Dim kk As String = cmd & "%"
        Dim cmm As New OleDb.OleDbCommand("SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like ? and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))) order by tblsublabcmds5.command ", con)
        cmm.Parameters.AddWithValue("@command", kk)
        Dim rdr As OleDb.OleDbDataReader
        Dim tmp1 As String
        Dim tmp2 As String
        Dim cont_help As Boolean
        Dim all_val As String = "Possible completions"
        Dim ttmp As String
        rdr = cmm.ExecuteReader
        Do While rdr.Read
            tmp1 = rdr(1)
            tmp2 = IIf((IsDBNull(rdr(9))), "", rdr(9))
            cont_help = rdr(7)
            tblind(5) = rdr(0)
            If tmp1 = "end_cmd" Then
                tmp1 = "carriage return"
            End If
            ttmp = Len(tmp1)
            Dim mm As Integer = 40 - ttmp
            all_val = all_val & vbCrLf & tmp1 & Space(mm) & tmp2
        Loop
        rdr.Close()
        ' Hands over to checkinlevel7 only when the last row allows it and cmdlevel is at least 5.
        If cont_help = True And cmdlevel >= 5 Then
            checkinlevel7()
        Else
            outputdisp = True
            cmd_help = all_val
            cont_help1 = True
        End If
    End Sub
    ''' <summary>
    ''' Seventh word (cmds(6)) against tblsublabcmds6, filtered through tblind(0) to tblind(5).
    ''' </summary>
    Private Sub checkinlevel7()
        Dim cmd As String = cmds(6)
        Dim kk As String = cmd & "%"
        Dim cmm As New OleDb.OleDbCommand("SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like ? and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))) order by tblsublabcmds6.command ", con)
        cmm.Parameters.AddWithValue("@command", kk)
        Dim rdr As OleDb.OleDbDataReader
        Dim tmp1 As String
        Dim tmp2 As String
        Dim cont_help As Boolean
        Dim all_val As String = "Possible completions"
        Dim ttmp As String
        rdr = cmm.ExecuteReader
        Do While rdr.Read
            tmp1 = rdr(1)
            tmp2 = IIf((IsDBNull(rdr(9))), "", rdr(9))
            cont_help = rdr(7)
            tblind(6) = rdr(0)
            If tmp1 = "end_cmd" Then
                tmp1 = "carriage return"
            End If
            ttmp = Len(tmp1)
            Dim mm As Integer = 40 - ttmp
            all_val = all_val & vbCrLf & tmp1 & Space(mm) & tmp2
        Loop
        rdr.Close()
        If cont_help = True And cmdlevel >= 6 Then
            checkinlevel8()
        Else
            outputdisp = True
            cmd_help = all_val
            cont_help1 = True
        End If
    End Sub
    ''' <summary>
    ''' Eighth word (cmds(7)) against tblsublabcmds7, filtered through tblind(0) to tblind(6).
    ''' </summary>
    Private Sub checkinlevel8()
        Dim cmd As String = cmds(7)
        Dim kk As String = cmd & "%"
        Dim cmm As New OleDb.OleDbCommand("SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like ? and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) order by tblsublabcmds7.command ", con)
        cmm.Parameters.AddWithValue("@command", kk)
        Dim rdr As OleDb.OleDbDataReader
        Dim tmp1 As String
        Dim tmp2 As String
        Dim cont_help As Boolean
        Dim all_val As String = "Possible completions"
        Dim ttmp As String
        rdr = cmm.ExecuteReader
        Do While rdr.Read
            tmp1 = rdr(1)
            tmp2 = IIf((IsDBNull(rdr(9))), "", rdr(9))
            cont_help = rdr(7)
            tblind(7) = rdr(0)
            If tmp1 = "end_cmd" Then
                tmp1 = "carriage return"
            End If
            ttmp = Len(tmp1)
            Dim mm As Integer = 40 - ttmp
            all_val = all_val & vbCrLf & tmp1 & Space(mm) & tmp2
        Loop
        rdr.Close()
        If cont_help = True And cmdlevel >= 7 Then
            checkinlevel9()
        Else
            outputdisp = True
            cmd_help = all_val
            cont_help1 = True
        End If
    End Sub
    ''' <summary>
    ''' Ninth word (cmds(8)) against tblsublabcmds8, filtered through tblind(0) to tblind(7).
    ''' </summary>
    Private Sub checkinlevel9()
        Dim cmd As String = cmds(8)
        Dim kk As String = cmd & "%"
        Dim cmm As New OleDb.OleDbCommand("SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like ? and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) order by tblsublabcmds8.command ", con)
        cmm.Parameters.AddWithValue("@command", kk)
        Dim rdr As OleDb.OleDbDataReader
        Dim tmp1 As String
        Dim tmp2 As String
        Dim cont_help As Boolean
        Dim all_val As String = "Possible completions"
        Dim ttmp As String
        rdr = cmm.ExecuteReader
        Do While rdr.Read
            tmp1 = rdr(1)
            tmp2 = IIf((IsDBNull(rdr(9))), "", rdr(9))
            cont_help = rdr(7)
            tblind(8) = rdr(0)
            If tmp1 = "end_cmd" Then
                tmp1 = "carriage return"
            End If
            ttmp = Len(tmp1)
            Dim mm As Integer = 40 - ttmp
            all_val = all_val & vbCrLf & tmp1 & Space(mm) & tmp2
        Loop
        rdr.Close()
        If cont_help = True And cmdlevel >= 8 Then
            checkinlevel10()
        Else
            outputdisp = True
            cmd_help = all_val
            cont_help1 = True
        End If
    End Sub
    ''' <summary>
    ''' Tenth word (cmds(9)) against tblsublabcmds9, the last table in the chain. It filters through
    ''' tblind(0) to tblind(8) and never descends further.
    ''' </summary>
    Private Sub checkinlevel10()
        Dim cmd As String = cmds(9)
        Dim kk As String = cmd & "%"
        Dim cmm As New OleDb.OleDbCommand("SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like ? and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) order by tblsublabcmds9.command ", con)
        cmm.Parameters.AddWithValue("@command", kk)
        Dim rdr As OleDb.OleDbDataReader
        Dim tmp1 As String
        Dim tmp2 As String
        Dim cont_help As Boolean
        Dim all_val As String = "Possible completions"
        Dim ttmp As String
        rdr = cmm.ExecuteReader
        Do While rdr.Read
            tmp1 = rdr(1)
            tmp2 = IIf((IsDBNull(rdr(9))), "", rdr(9))
            cont_help = rdr(7)
            ' tblind(9) is written here but no later level in this chain reads it.
            tblind(9) = rdr(0)
            If tmp1 = "end_cmd" Then
                tmp1 = "carriage return"
            End If
            ttmp = Len(tmp1)
            Dim mm As Integer = 40 - ttmp
            all_val = all_val & vbCrLf & tmp1 & Space(mm) & tmp2
        Loop
        rdr.Close()
        ' There is no deeper level, so the list is published unconditionally, whatever cont_help
        ' holds.
        outputdisp = True
        cmd_help = all_val
        cont_help1 = True
    End Sub
    ''' <summary>
    ''' Loads a saved file by calling four routines in sequence. The device table is filled from
    ''' fname first, and the IPv6, DHCP and STP steps take no file name.
    ''' </summary>
    Public Sub openfile(ByVal fname As String)
        ' Runs first because the later steps receive no file name and work from what is already
        ' loaded.
        Call insertdatato_devtblfromfile(fname)
        Call addinterfaceinfoto_ipv6table()
        Call add_dhcpinfo_totable()
        Call adddeviceinfo_tostptable()
    End Sub
End Module
