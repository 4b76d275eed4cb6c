' Partial module Modcon reads interface and command data through the shared OleDb connection
' `con`, using module-level state such as deviceused, interface_type, prompt, subint_num and
' dev_used_ind. L2frame_check finds the device id, then runs the encapsulation, frame-type and map
' checks that fit the current prompt. It writes 1 or 0 into the l2_frame column of three routing
' tables. commandcomplete strips a leading "do", then sends one-word input to the first-level
' lookup and multi-word input to the next-level lookup in tblsublabcmds. Results are left in
' module fields such as cmd_left, rval, scmds and tblind. `con` must be open before any call, and
' each reader is closed before the next command runs.
Imports System.Data.OleDb

Partial Module Modcon

    ''' <summary>
    ''' Returns column 0 of the first rdevtble row whose dev_name equals deviceused, or 0 when no
    ''' row matches, because npkid keeps its default. Column 0 must convert to Integer.
    ''' </summary>
    Private Function functo_retdevidfrom_routdevtable() As Integer

        Dim DBpath As String
        Dim cmd6 As OleDbCommand
        Dim res6 As OleDbDataReader
        Dim npkid As Integer

        DBpath = "SELECT * from " & rdevtble & " where dev_name = ?  "
        cmd6 = New OleDbCommand(DBpath, con)
        ' A Nothing device name is bound as an empty string, so the positional parameter always
        ' has a value.
        cmd6.Parameters.AddWithValue("?", If(deviceused, ""))
        res6 = cmd6.ExecuteReader
        If res6.HasRows = True Then
            res6.Read()
            ' Only the first matching row is read, so duplicate device names after it are ignored.
            npkid = res6(0)
        End If
        res6.Close()

        Return npkid

    End Function
    ''' <summary>
    ''' Writes the same l2_isdn value into riptbl, osiptbl and eiiptbl for rows matching
    ''' interface_type and the device ref. The number and ref are placed directly in the SQL text,
    ''' while the interface name is bound as the single positional parameter.
    ''' </summary>
    Private Sub update_ripospfandeigrp_tableforl2isdn(ByVal l2isdn As Integer, ByVal dev_num As Integer)

        Dim cmd6, cmd7, cmd8 As OleDbCommand
        Dim DBpath As String

        DBpath = "UPDATE " & riptbl & " SET  l2_isdn  = " & l2isdn & " where int_name = ? and ref = " & dev_num
        cmd6 = New OleDbCommand(DBpath, con)
        cmd6.Parameters.AddWithValue("?", If(interface_type, ""))
        cmd6.ExecuteNonQuery()
        DBpath = "UPDATE " & osiptbl & " SET  l2_isdn  = " & l2isdn & " where int_name = ? and ref = " & dev_num
        cmd7 = New OleDbCommand(DBpath, con)
        cmd7.Parameters.AddWithValue("?", If(interface_type, ""))
        cmd7.ExecuteNonQuery()
        DBpath = "UPDATE " & eiiptbl & " SET  l2_isdn  = " & l2isdn & " where int_name = ? and ref = " & dev_num
        cmd8 = New OleDbCommand(DBpath, con)
        cmd8.Parameters.AddWithValue("?", If(interface_type, ""))
        cmd8.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Joins int_device to int_det on int_index = ref and reads d_group_num for the current device
    ''' and interface. Returns True only when the first row exists and its value is anything but
    ''' "Not Set". No row gives False.
    ''' </summary>
    Private Function checkfordialergroupexists() As Boolean

        checkfordialergroupexists = False
        Dim DBpath As String
        Dim cmd10 As OleDbCommand
        Dim res2 As OleDbDataReader
        DBpath = "SELECT int_det.d_group_num FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref " & _
        "where int_device.dev_name = ? and int_det.int_name = ? "
        cmd10 = New OleDbCommand(DBpath, con)
        cmd10.Parameters.AddWithValue("?", If(deviceused, ""))
        cmd10.Parameters.AddWithValue("?", If(interface_type, ""))
        res2 = cmd10.ExecuteReader
        If res2.HasRows = True Then
            res2.Read()
            ' A Text comparison ignores case, so "not set" also counts as unset.
            If StrComp(res2(0), "Not Set", CompareMethod.Text) <> 0 Then
                checkfordialergroupexists = True
            End If
        End If
        res2.Close()

    End Function
    ''' <summary>
    ''' Same lookup as the dialer-group check, but tests d_string against "Not Set".
    ''' </summary>
    Private Function checkfordialerstringexists() As Boolean

        checkfordialerstringexists = False
        Dim DBpath As String
        Dim cmd10 As OleDbCommand
        Dim res2 As OleDbDataReader
        DBpath = "SELECT int_det.d_string FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref " & _
        "where int_device.dev_name = ? and int_det.int_name = ? "
        cmd10 = New OleDbCommand(DBpath, con)
        cmd10.Parameters.AddWithValue("?", If(deviceused, ""))
        cmd10.Parameters.AddWithValue("?", If(interface_type, ""))
        res2 = cmd10.ExecuteReader
        If res2.HasRows = True Then
            res2.Read()
            If StrComp(res2(0), "Not Set", CompareMethod.Text) <> 0 Then
                checkfordialerstringexists = True
            End If
        End If
        res2.Close()

    End Function
    ''' <summary>
    ''' rvblestble stores one column per device, and the dlist_type row holds each device's value.
    ''' The loop finds the column whose name matches deviceused, ignoring case, and returns True if
    ''' it holds "permit". For example, deviceused "r1" with column R1 = "Permit" gives True.
    ''' </summary>
    Private Function checkfordialerlistexists() As Boolean

        Dim dr As DataRow 'for holding the rows 
        Dim dc As DataColumn 'for holding the column names coorrecponding to rows
        Dim dataset1 As New DataTable 'for holding the table which will be created to facilitate seraching into the databases 
        Dim dataadp As OleDbDataAdapter 'for connecting to the database

        checkfordialerlistexists = False

        dataadp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'dlist_type' ", con)
        dataadp.Fill(dataset1) 'filling the created temp table

        For Each dr In dataset1.Rows
            For Each dc In dataset1.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    If StrComp(dr(dc), "permit", CompareMethod.Text) = 0 Then
                        checkfordialerlistexists = True
                        Exit Function
                    End If
                End If
            Next dc
            ' Leaving after the first row means only that row is examined. An empty result or no
            ' matching column leaves the result False.
            Exit For
        Next dr

    End Function
    ''' <summary>
    ''' Same per-device-column lookup as the dialer-list check, on the isdn_switch_type row. It
    ''' returns True for any value other than "Not Set".
    ''' </summary>
    Private Function checkswitchtypeexists() As Boolean

        Dim dr1 As DataRow 'for holding the rows to the temp table 
        Dim dc1 As DataColumn 'for holding the column names coorrecponding to rows
        Dim dataset2 As New DataTable 'for holding the table which will be created to facilitate seraching into the databases 
        Dim dataadp1 As OleDbDataAdapter 'for connecting to the database

        checkswitchtypeexists = False

        dataadp1 = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'isdn_switch_type'  ", con)
        dataadp1.Fill(dataset2) 'filling the created temp table

        For Each dr1 In dataset2.Rows
            For Each dc1 In dataset2.Columns
                If StrComp(dc1.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    If StrComp(dr1(dc1), "Not Set", CompareMethod.Text) <> 0 Then
                        checkswitchtypeexists = True
                        Exit Function
                    End If
                End If
            Next dc1
            Exit For
        Next dr1

    End Function
    ''' <summary>
    ''' Reads encap_short for the current device and interface.
    ''' </summary>
    Private Function checkencapexists() As Boolean


        checkencapexists = False
        Dim DBpath As String
        Dim cmd10 As OleDbCommand
        Dim res2 As OleDbDataReader
        DBpath = "SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref " & _
        "where int_device.dev_name = ? and int_det.int_name = ? "
        cmd10 = New OleDbCommand(DBpath, con)
        cmd10.Parameters.AddWithValue("?", If(deviceused, ""))
        cmd10.Parameters.AddWithValue("?", If(interface_type, ""))
        res2 = cmd10.ExecuteReader
        If res2.HasRows = True Then
            res2.Read()
            ' Uses = rather than StrComp with Text, so case handling follows the project's Option
            ' Compare setting instead of always ignoring case.
            If res2(0) = "ppp" Then
                checkencapexists = True
            End If

        End If
        res2.Close()

    End Function
    ''' <summary>
    ''' Reads dailer_dest_ip with the same join. Any value other than "Not Set" in the first row
    ''' means a dialer map is configured.
    ''' </summary>
    Private Function checkfordialermapexists() As Boolean

        Dim DBpath As String
        Dim cmd10 As OleDbCommand
        Dim res2 As OleDbDataReader

        checkfordialermapexists = False

        DBpath = "SELECT int_det.dailer_dest_ip FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref " & _
        "where int_device.dev_name = ? and int_det.int_name = ? "
        cmd10 = New OleDbCommand(DBpath, con)
        cmd10.Parameters.AddWithValue("?", If(deviceused, ""))
        cmd10.Parameters.AddWithValue("?", If(interface_type, ""))
        res2 = cmd10.ExecuteReader
        If res2.HasRows = True Then
            res2.Read()
            If StrComp(res2(0), "Not Set", CompareMethod.Text) <> 0 Then
                checkfordialermapexists = True
            End If
        End If
        res2.Close()

    End Function
    ''' <summary>
    ''' The encapsulation source depends on the prompt. At interface level it is int_det. At
    ''' subinterface level it is the frame-relay map row for subint_num. Any other prompt returns
    ''' False without querying.
    ''' </summary>
    Private Function checkfor_encapframe() As Boolean

        Dim DBpath As String
        Dim cmd10 As OleDbCommand
        Dim res2 As OleDbDataReader

        checkfor_encapframe = False

        If prompt = "(config-if)#" Then
            DBpath = "SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref " & _
            "where int_device.dev_name = ? and int_det.int_name = ? "
            cmd10 = New OleDbCommand(DBpath, con)
            cmd10.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd10.Parameters.AddWithValue("?", If(interface_type, ""))
            res2 = cmd10.ExecuteReader
            If res2.HasRows = True Then
                res2.Read()
                If res2(0) = "framerelay" Then
                    checkfor_encapframe = True
                End If
            End If
            res2.Close()
        ElseIf prompt = "(config-subif)#" Then
            ' Joins frdevtble to friptble (dev_no = ref) and then to frmaptble (int_index = ref).
            ' subint_num is written into the SQL text, so only two ? parameters are bound, device
            ' first and interface second, matching their order in the WHERE clause.
            DBpath = "SELECT [" & frmaptble & "].[encap_short] FROM (" & frdevtble & " INNER JOIN " & friptble & " " & _
        "ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " " & _
        "ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " _
        & friptble & ".int_name = ? and " & frmaptble & ".subint_num = " & subint_num
            cmd10 = New OleDbCommand(DBpath, con)
            cmd10.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd10.Parameters.AddWithValue("?", If(interface_type, ""))
            res2 = cmd10.ExecuteReader
            If res2.HasRows = True Then
                res2.Read()
                If res2(0) = "framerelay" Then
                    checkfor_encapframe = True
                End If
            End If
            res2.Close()
        End If

    End Function
    ''' <summary>
    ''' Mirrors checkfor_encapframe but reads frame_type. Any value other than "Not Set" counts as
    ''' set, for the interface row or the subinterface's map row.
    ''' </summary>
    Private Function checkfor_frametypeexist() As Boolean

        Dim DBpath As String
        Dim cmd10 As OleDbCommand
        Dim res2 As OleDbDataReader

        checkfor_frametypeexist = False

        If prompt = "(config-if)#" Then
            DBpath = "SELECT int_det.frame_type FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref " & _
            "where int_device.dev_name = ? and int_det.int_name = ? "
            cmd10 = New OleDbCommand(DBpath, con)
            cmd10.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd10.Parameters.AddWithValue("?", If(interface_type, ""))
            res2 = cmd10.ExecuteReader
            If res2.HasRows = True Then
                res2.Read()
                If StrComp(res2(0), "Not Set", CompareMethod.Text) <> 0 Then
                    checkfor_frametypeexist = True
                End If
            End If
            res2.Close()
        ElseIf prompt = "(config-subif)#" Then

            DBpath = "SELECT [" & frmaptble & "].[frame_type] FROM (" & frdevtble & " INNER JOIN " & friptble & " " & _
       "ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " " & _
       "ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " _
       & friptble & ".int_name = ? and " & frmaptble & ".subint_num = " & subint_num
            cmd10 = New OleDbCommand(DBpath, con)
            cmd10.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd10.Parameters.AddWithValue("?", If(interface_type, ""))
            res2 = cmd10.ExecuteReader
            If res2.HasRows = True Then
                res2.Read()
                If StrComp(res2(0), "Not Set", CompareMethod.Text) <> 0 Then
                    checkfor_frametypeexist = True
                End If
            End If
            res2.Close()

        End If

    End Function
    ''' <summary>
    ''' True when at least one frame-relay map row exists for the device and interface, whatever
    ''' dest_ipadd holds. There is no subinterface filter, so a row for any subinterface counts.
    ''' </summary>
    Private Function checkfor_framemapexist() As Boolean

        Dim DBpath As String
        Dim cmd10 As OleDbCommand
        Dim res2 As OleDbDataReader

        checkfor_framemapexist = False

        DBpath = "SELECT " & frmaptble & ".dest_ipadd FROM (" & frdevtble & " INNER JOIN " & friptble & " " & _
            "ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & frmaptble & " " & _
            "ON " & friptble & ".int_index = " & frmaptble & ".ref where " & frdevtble & ".dev_name = ? and " & _
            friptble & ".int_name = ? "
        cmd10 = New OleDbCommand(DBpath, con)
        cmd10.Parameters.AddWithValue("?", If(deviceused, ""))
        cmd10.Parameters.AddWithValue("?", If(interface_type, ""))
        res2 = cmd10.ExecuteReader
        If res2.HasRows = True Then
            checkfor_framemapexist = True
        End If
        res2.Close()
    End Function
    Public Sub L2frame_check()
        '====================================== function to check whether some changes are to be made to the routing table
        '====================================== if fine the related tables should be updated by this info inserted into 
        '====================================== the l2_frame field
        '====================================== i. e., when the encapsulation is framerelay and no frame-relay map commands 
        '====================================== immediately follow in the config and the frame-relay type is set as per requirement
        '====================================== then, the l2_frame field is set false in the routing table
        '====================================== the search has to be conducted interface specific and the change come into effect
        '====================================== to all dlci's associated with the interface

        Dim interface_no As String
        ' Accumulates the three frame-relay conditions; each starts False so an unrecognised
        ' prompt yields 0.
        Dim l2frame As Integer = 0
        Dim encapok, typeok, mapok As Boolean
        Dim devid As Integer

        encapok = False
        typeok = False
        mapok = False

        ' When the device is missing from rdevtble this is 0, and the later updates then match
        ' rows with ref = 0.
        devid = functo_retdevidfrom_routdevtable()

        If prompt = "(config-if)#" Then
            interface_no = interface_type
            encapok = checkfor_encapframe()
            typeok = checkfor_frametypeexist()
            mapok = checkfor_framemapexist()
        ElseIf prompt = "(config-subif)#" Then
            interface_no = interface_type & "." & subint_num
            encapok = checkfor_encapframe()
            typeok = checkfor_frametypeexist()
            mapok = True
        End If

        ' Example at "(config-if)#": encap_short "framerelay", frame_type "ietf" and one map row
        ' make all three flags True, so 1 is written. If frame_type is "Not Set", 0 is written.
        ' Both branches write, so a stale 1 is always overwritten.
        If encapok And typeok And mapok Then

            l2frame = 1
            ' The update matches on interface_type, the name without the ".subint" suffix, so at
            ' subinterface level the parent interface's rows are changed.
            update_ripospfandeigrp_tableforl2frame(l2frame, devid)
        Else
            l2frame = 0
            update_ripospfandeigrp_tableforl2frame(l2frame, devid)

        End If

    End Sub

    ''' <summary>
    ''' Writes l2_frame into riptbl, osiptbl and eiiptbl, so all three routing tables agree for the
    ''' interface and device ref. There is no transaction, so a failure partway leaves the earlier
    ''' tables updated.
    ''' </summary>
    Private Sub update_ripospfandeigrp_tableforl2frame(ByVal l2frame As Integer, ByVal dev_num As Integer)

        Dim cmd6, cmd7, cmd8 As OleDbCommand
        Dim DBpath As String

        DBpath = "UPDATE " & riptbl & " SET  l2_frame  = " & l2frame & " where int_name = ? and ref = " & dev_num
        cmd6 = New OleDbCommand(DBpath, con)
        cmd6.Parameters.AddWithValue("?", If(interface_type, ""))
        cmd6.ExecuteNonQuery()
        DBpath = "UPDATE " & osiptbl & " SET  l2_frame  = " & l2frame & " where int_name = ? and ref = " & dev_num
        cmd7 = New OleDbCommand(DBpath, con)
        cmd7.Parameters.AddWithValue("?", If(interface_type, ""))
        cmd7.ExecuteNonQuery()
        DBpath = "UPDATE " & eiiptbl & " SET  l2_frame  = " & l2frame & " where int_name = ? and ref = " & dev_num
        cmd8 = New OleDbCommand(DBpath, con)
        cmd8.Parameters.AddWithValue("?", If(interface_type, ""))
        cmd8.ExecuteNonQuery()
    End Sub

    Public Sub commandcomplete(ByVal qrec As String)
        '=================================== function that calculates next level of help commands
        '=================================== Input paramter= qrec, complete background command
        '=================================== Output parametrs = a message reporting completion of command or next level of help command
        Dim mbedoprompt, strTmp As String
        Dim qmsg, spcecomd, doprompt As String
        Dim msglen, ind, prmptlen, lastind, indcommand, commandlen, commandleft As Integer
        Dim commandspace() As String

        strTmp = ""
        ' Splitting on a single space means repeated spaces produce empty elements.
        commandspace = Split(qrec, " ")
        doprompt = prompt
        If UBound(commandspace) > 0 Then
            ' In a config mode, "do" runs the rest as a privileged command. For example, "do show
            ' run" at "(config)#" becomes qrec "show run" with doprompt "#". A lone "do" has no
            ' second element and is passed on unchanged.
            If commandspace(0) = "do" And prompt <> "#" And prompt <> ">" Then
                doprompt = "#"
                For i = 1 To UBound(commandspace)
                    strTmp = strTmp & commandspace(i) & " "
                Next
                strTmp = Trim(strTmp)
                strTmp = Trim_spaces(strTmp)
                qrec = strTmp
            End If
        End If
        qmsg = "end_cmd"
        ' Input that still contains a space after the "do" handling goes to the multi-level
        ' lookup; otherwise the first-level lookup is used.
        ind = InStr(qrec, " ")
        If ind = 0 Then
            check_commandinfirstlevel(qrec, doprompt)
        Else
            check_commandin_nextlevels(qrec, doprompt)
        End If
    End Sub

    ''' <summary>
    ''' Matches the typed word as a prefix against commands for the given prompt and device index,
    ''' then sets cmd_left. Zero matches give "Command not found". Two or more give "Ambigiuos
    ''' Command", except for a few exact words. Exactly one match gives column 3 of that row.
    ''' </summary>
    Private Sub check_commandinfirstlevel(ByVal qrec As String, ByVal doprompt As String)

        Dim cmd11 As OleDbCommand
        Dim res3 As OleDbDataReader
        Dim DBpath As String
        Dim indcommand As Integer
        Dim strSym As String

        ' The text is embedded in a quoted LIKE pattern, so single quotes are doubled and "[" is
        ' replaced so it cannot open a character class.
        qrec = Replace(qrec, "'", "''")
        qrec = Replace(qrec, "[", "''")
        strSym = qrec
        ' The trailing % makes it a prefix match: "sh" matches every command beginning with "sh".
        qrec = qrec & "%"
        indcommand = 0
        DBpath = "SELECT * From tblsublabcmds WHERE command like '" & qrec & "' and commandprompt = ? And ref = " & dev_used_ind & " "
        cmd11 = New OleDbCommand(DBpath, con)
        cmd11.Parameters.AddWithValue("?", If(doprompt, ""))
        res3 = cmd11.ExecuteReader
        ' Only counts matches; the row data is fetched again below once the count is known.
        Do While res3.Read()

            indcommand = indcommand + 1
        Loop

        res3.Close()
        If indcommand = 0 Then

            cmd_left = "Command not found"
            rval = 0

        ElseIf indcommand >= 2 Then
            ' These words are prefixes of other commands ("dial" of "dialer"), so typing one
            ' exactly is accepted even though several rows match.
            If strSym = "ip" Or strSym = "dial" Or strSym = "dialer" Then

                cmd_left = strSym

            Else
                cmd_left = "Ambigiuos Command"
            End If

        ElseIf indcommand = 1 Then
            ' Re-runs the same query because the counting reader has been closed; the single
            ' matching row is then read.
            DBpath = "SELECT * From tblsublabcmds WHERE command like '" & qrec & "' and commandprompt = ? And ref = " & dev_used_ind & " "
            cmd11 = New OleDbCommand(DBpath, con)
            cmd11.Parameters.AddWithValue("?", If(doprompt, ""))
            res3 = cmd11.ExecuteReader

            res3.Read()
            cmd_left = res3(3)
            res3.Close()
        Else
            rval = 0

        End If
    End Sub

    ''' <summary>
    ''' Resolves the first word like the first-level lookup, keeping the match's column 3 in
    ''' scmds(0) and its column 0 in tblind(0). The next word then goes to
    ''' check_commandin_secondlevel with checkind, which is the word count minus 2.
    ''' </summary>
    Private Sub check_commandin_nextlevels(ByVal qrec As String, ByVal doprompt As String)

        Dim qmsg, spcecomd, commandname, strSym, DBpath As String
        Dim cmd11 As OleDbCommand
        Dim res3, res5 As OleDbDataReader
        Dim myind, checkind, subint, ld_msg As Integer
        Dim interface_type As String
        Dim int_name As String

        qmsg = "<%"
        spcecomd = "end_cmd"
        checkind = 0
        ' Clears the per-level results, so tblind needs at least ten slots and scmds is emptied up
        ' to its current bound.
        For myind = 0 To 9
            tblind(myind) = 0
        Next

        For myind = 0 To UBound(scmds)

            scmds(myind) = ""

        Next

        qrec = Replace(qrec, "'", "''")
        qrec = Replace(qrec, "[", "''")
        ' cmdtypedsplit is module-level, so the split words, including the "%" added to element 0
        ' below, stay visible after this call.
        cmdtypedsplit = Split(qrec, " ")

        If UBound(cmdtypedsplit) > 0 Then
            checkind = UBound(cmdtypedsplit) - 1
        End If
        strSym = cmdtypedsplit(0)


        cmdtypedsplit(0) = cmdtypedsplit(0) & "%"

        DBpath = "select * from tblsublabcmds where command like '" & cmdtypedsplit(0) & _
        "' and commandprompt=? and ref=" & dev_used_ind

        cmd11 = New OleDbCommand(DBpath, con)
        cmd11.Parameters.AddWithValue("?", If(doprompt, ""))

        res3 = cmd11.ExecuteReader

        myind = 0

        Do While res3.Read()
            myind = myind + 1
        Loop

        res3.Close()

        If myind = 0 Then

            ' Unlike the first level, an unknown first word here leaves cmd_left empty rather than
            ' "Command not found".
            cmd_left = ""

        ElseIf myind >= 2 Then

            If strSym = "ip" Or strSym = "dial" Or strSym = "dialer" Then
                ' Uses exact equality so the row for the typed word itself is chosen, not a longer
                ' command sharing the prefix.
                DBpath = "SELECT * From tblsublabcmds WHERE command = '" & strSym & "' and commandprompt = ? And ref = " & dev_used_ind & " "
                cmd11 = New OleDbCommand(DBpath, con)
                cmd11.Parameters.AddWithValue("?", If(doprompt, ""))
                res5 = cmd11.ExecuteReader
                res5.Read()
                ' The code expects that row to exist; Read is called without checking its result
                ' before columns are taken.
                scmds(0) = res5(3)
                tblind(0) = res5(0)
                res5.Close()
                If checkind >= 0 Then

                    check_commandin_secondlevel(cmdtypedsplit(1), tblind(0), checkind)

                End If
            Else
                cmd_left = "Ambigiuos Command"
            End If
        ElseIf myind = 1 Then

            DBpath = "select * from tblsublabcmds where command like '" & cmdtypedsplit(0) & _
            "' and commandprompt=? and ref=" & dev_used_ind

            cmd11 = New OleDbCommand(DBpath, con)
            cmd11.Parameters.AddWithValue("?", If(doprompt, ""))
            res3 = cmd11.ExecuteReader
            res3.Read()
            scmds(0) = res3(3)
            tblind(0) = res3(0)

            ' Column 13 of the matched row decides whether deeper levels are examined. A False
            ' value stops after the first word.
            Dim checknext As Boolean = res3(13)
            res3.Close()
            If checknext = True And checkind >= 0 Then

                check_commandin_secondlevel(cmdtypedsplit(1), tblind(0), checkind)

            End If
            rval = 0

        Else
            rval = 0
        End If


    End Sub

End Module
