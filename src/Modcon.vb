Imports System.Data.OleDb
Imports System.IO
Partial Module Modcon
    'File path name details
    'parent node
    Public strparentnode As String = ""
    Public gstrpath As String
    'all the common declaration required through out the project     
    Public scmds(10) As String  'command stored in this array

    Public strcmddeldet As String
    Public net_des As String
    Public lab_name As String
    'To store the tables name

    Public eidevtble As String
    Public eiiptbl As String

    Public bgpdevtbl As String
    Public bgpiptbl As String

    Public tbl_nat_dev As String
    Public tbl_nat_inout As String

    Public frdevtble As String
    Public friptble As String
    Public frmaptble As String

    'Two major path to save and restor NDG file and exporting the file(Store the device files at this palce)
    'Backup file is saved at the place where ever the user specified it to be

    Public ndgmpath As String
    Public expfilepath As String

    Public device As String
    ''' <summary>
    ''' tbl_index of the row matched at each level, with slot 0 for the top table. Every end_cmd
    ''' query chains through all slots up to the current level, so a slot must be set before the
    ''' next level is checked.
    ''' </summary>
    Dim tblind(10) As Integer
    Public prompt1 As String
    Public startpmt As Boolean
    Public query_rec1 As String

    'Other Common var
    Public ambcmd As Boolean
    Public rcommand As String


    ''' <summary>
    ''' The resets in these checks cover slots 1 to 12 only.
    ''' </summary>
    Public ifacetype_range(15) As String    'choose the type of interfce to be configured
    Public ping_success As Boolean
    Public conf_Rev As Integer

    'Added for Interfacestyle1 and interface style 2

    Public int_port As String
    Public int_num As String
    Public subint_num As String


    Dim ts2, ts3 As Integer


    'combination of interface and interface number selected by the user
    Public int_prot_range(15) As String

    'Testing at the moment to check the whether both the interface configuration has verif by earliar command

    'Common command protocol used
    Public prot_used As String

    'Eigrp 
    Dim network_num As String
    Dim wild_mask As String
    Dim area_id As Integer

    'BGP single protocol
    Dim aut_sysnum As Long


    ' to check the versno of ios since there would be some problm wid the format
    Public versno As Integer

    Public ipaddarr() As String
    Dim stripvaddr As String

    'Added for ospf_redistribute
    'implicit declaration of protocolused array in modconfig
    Public redist_prot() As String
    Public virt_link_pair() As String

    ' To check and configure applications and services
    Public loopback_int_num As Integer

    'For eigrp explicit route command

    Dim prflen
    Dim strentaddr As String
    Dim routmapname As String

    Dim cmndvalue1 As String 'To store the command values to check the interface state telnet

    'Multi command level command execution and filtering     

    Public cmdhis() As String     'cmd history

    Public prevdevused As String 'prev device used

    Public outputdisp As Boolean   'check whether the output is desplayed

    ''checkng the number of passdw execution of line command in the device

    Public pass As String

    'to check wether the configuration terminal command is executed smultiple times and cuase infinate loop

    Public cmds() As String   'To store the commands that have limited ate max 10

    Public telnetpass As Boolean  'to check whether the pass is provided through password command or not

    Public passdisplay As Boolean  'to check whether the output is displayed and make saure at a time one message is displayed

    '' to check password length is valid and other conditions after line command

    Public linepass As Boolean

    Public passwdlen As Integer

    Public passchr() As String

    Public linepasscheck As Boolean

    'To check with less command

    Public pas As Integer

    Public userpasscheck As Boolean 'checks if the user password is null

    'To add the MORE command option

    Public moredisp As Boolean

    Public screens As Integer

    Public showdisp() As String

    'to check if the help info is disp

    Public helpdisp As Boolean

    'Configuration of the routes varibles

    Public ctrlz As Boolean

    Public dev_select As Boolean

    Public showcmd As Boolean

    Public current_configfile As String

    'To disp the current dev name

    Public prevdev As String

    ''''to add ! and status and show running committsd

    Public cmd_left As String

    '''''To store the help info of the command that is typed

    Public cmd_help As String

    Public cont_help1 As Boolean    'to continue the help along with the command and also use to display the continuation of the command

    Public cmdlevel As Integer

    Public tel_id As Integer
    Public gblnopenexp As Boolean

    Dim deviceinfoarr() As String
    Dim objread As StreamReader
    Dim ip_next As String
    Dim ip_prev As String
    Dim ip_current As String
    Dim currentip_index As Integer
    Dim path_intiindex As Integer
    Dim temp_path() As String
    Dim path_exists As Boolean
    Dim rout_tabl As String
    Dim ping_same As Boolean
    Dim src_prot As String
    Dim nexthop_ip As String
    Dim nexthop_mask As String
    Dim source_ip As String
    Dim pvt_net_dev As String
    Dim des_ip1 As String
    Public out_glob_des As Boolean
    Public dest_nat As Boolean
    Public src_nat As Boolean
    Dim in_check As Boolean
    Dim in_check1 As Boolean
    Dim incheckforname As Boolean
    Dim out_check As Boolean
    Dim out_check1 As Boolean
    Dim outcheckforname As Boolean
    Dim nxt_int_area_num As Integer
    Dim int_area_type As String
    Dim con_to_backbone As Boolean
    Dim nxt_int_area_type As String
    Dim nxt_con_to_backbone As Boolean
    Dim def_dev As String
    Dim defgateip_add As String
    Dim sta_dev As String
    Dim stnxthopip As String
    Dim current_dev As String
    Dim def_called_from As String

    Public interfacetype_wizard As String   'To store the interface type required to configure

    'For adding interface style 1 and 2

    Dim current_dev_int() As String
    Dim stripaddarr() As String

    Public strmanageip() As String

    Public blnlabmanual As Boolean
    Public blnisfrunning As Boolean
    Public blnbutendis As Boolean

    Public gblnaddnetclose As Boolean
    Public gblnnetdgmclose As Boolean
    Public gblnconsole As Boolean
    Public gcurqid As Integer
    Public gblnuserres As Boolean

    Public blnflashcardopen As Boolean
    Public gstrflashcard As String
    Public gstrpath1 As String

    Public blnrevcoransopen As Boolean

    Public gintwindstate As Integer
    Public gintfontsize As Integer

    Public gblnusercorans As Boolean

    Dim routvalues(10) As String   'Added for routing
    Dim rval As Integer = 0

    Public Sub procto_accdatabase()
        Try
            ' The database is expected in the gstrpath folder. Errors are ignored here, and every
            ' lookup in this module assumes con is open.
            con =
                 New OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & gstrpath & "\ccnasecurity-quatetro.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_DB_PASSWORD")
            con.Open()
        Catch ex As Exception

        End Try
    End Sub

    Public Function CheckValidate(ByVal strFindin As String) As Boolean
        Dim expres As New System.Text.RegularExpressions.Regex("^(([01]?\d\d?|2[0-4]\d|25[0-5])\.){3}([01]?\d\d?|25[0-5]|2[0-4]\d)$")

        CheckValidate = True
        If expres.IsMatch(strFindin) Then
        Else
            CheckValidate = False
        End If
    End Function
    Public Sub commandcheck1()
        Dim temp5, tempo, i As Integer
        Dim dname As String
        Dim cmd7 As OleDbCommand
        Dim rstemp As OleDbDataReader
        i = 0
        tempo = 0
        temp5 = 0
        dname = ""
        cmdfnd = False
        ambcmd = False
        cmdstatus = False
        incompcmd = False
        ' A typed line with no space is one word and is resolved here. Anything with a space goes
        ' to multicmdlevelcheck2.
        tempo = InStr(query_rec, " ")
        If tempo = 0 Then
            'This check the command with parameter 
            query_rec = Replace(query_rec, "[", "[[]")
            ' The trailing % makes the LIKE a prefix match, so an abbreviation such as "conf"
            ' finds every command that starts with it. The bracket replacement runs
            ' first, so the wildcard is not altered.
            query_rec = query_rec & "%"
            'to check the multiple possibilities of a command
            temp5 = 0
            cmd7 = createquerycommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = ?", query_rec, prompt, dev_used_ind)
            rstemp = cmd7.ExecuteReader
            If rstemp.HasRows Then
                While rstemp.Read()
                    ' The row count decides the outcome: none means not found, two or more means
                    ' ambiguous, and exactly one goes on to be executed.
                    temp5 = temp5 + 1    'tO check if there are multiple options for the command
                End While
                If temp5 = 0 Then
                    cmdfnd = False       'If the record returns nothing
                    Exit Sub
                ElseIf temp5 >= 2 Then
                    cmdfnd = True
                    ambcmd = True
                Else
                    cmdfnd = True
                End If
            Else
                rstemp.Close()
                cmdfnd = False
                Exit Sub
            End If
            rstemp.Close()
            'To check if the type of record selected is sucha way that it can be configured too
            If cmdfnd = True And ambcmd = False Then
                condforwhencommandfndtrue()
            End If
        Else
            multicmdlevelcheck2()
        End If
    End Sub

    Private Function createquerycommand(ByVal sqltext As String, ByVal ParamArray values() As Object) As OleDbCommand
        Dim querycmd As New OleDbCommand(sqltext, con)
        For Each value As Object In values
            ' OLE DB ignores the parameter names, so values bind by position and must be passed in
            ' the order of the ? marks. A Nothing value is sent as an empty string rather than as
            ' null.
            querycmd.Parameters.AddWithValue("?", If(value, CObj(String.Empty)))
        Next
        Return querycmd
    End Function

    'for all the fnd true conditions takes care of the entire command onfig and multi command config
    Private Sub condforwhencommandfndtrue()
        Dim tempind As Integer = 0
        Dim temp2 As OleDbCommand
        Dim temp3, last_cmd As String
        Dim rs2 As OleDbDataReader
        Dim temp1, i As Integer
        Dim cmdvals() As String
        last_cmd = "end_cmd"
        Dim str As Integer = 0
        Dim count As Integer
        i = 0
        temp1 = 0
        temp3 = ""
        ' Re-runs the lookup from commandcheck1 with query_rec already escaped and ending in %, so
        ' query_rec must not change in between. Only the first row is used.
        temp2 = createquerycommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = ?", query_rec, prompt, dev_used_ind)
        rs2 = temp2.ExecuteReader
        If rs2.HasRows Then
            rs2.Read()
            scmds(0) = rs2(3)
            ' Column 13 marks an incomplete command. It is finished from the sub-command table,
            ' and the rest of this row is not applied.
            If rs2(13) = True Then
                incompcmd = True
                tempind = rs2(0)
                cmdstatus = True
                rs2.Close()
                checkcondfor_incompcommand(last_cmd, tempind)
                Exit Sub
            End If
            ' Column 5 decides whether the command is accepted. The prompt switches to column 4
            ' before any values are applied, so the interface-mode test below sees the new mode.
            If rs2(5) = True Then
                cmdstatus = True
                prompt = rs2(4)
                response = rs2(14)
                rcommand = rs2(3)
                ' Leaving interface or line mode clears ifacetype to the "nill" marker.
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then
                    ifacetype = "nill"
                End If
                If rs2(6) Then
                    temp3 = rs2(3)
                    str = rs2(9)
                    ReDim cmdvals(str - 1)
                    i = 10
                    count = 0
                    ' Values come from columns 10 to 12. A fourth value, if any, comes from column
                    ' 7 and ends the loop. With a count of 4 the array is {col10, col11, col12,
                    ' col7}. With a count of 0 the array is empty and nothing is read.
                    For j = 0 To str - 1
                        If i > 12 Then
                            cmdvals(count) = rs2(7)
                            Exit For
                        Else
                            cmdvals(count) = rs2(i)
                            count = count + 1
                            i = i + 1
                        End If

                    Next
                    ' Interface settings go through add_int_details, except on device index 2,
                    ' which always uses ConfigureDevice.
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(cmdvals, temp3)
                    Else
                        ConfigureDevice(cmdvals, temp3)
                    End If
                End If
            End If
        End If
        rs2.Close()
    End Sub

    Private Sub checkcondfor_incompcommand(ByVal last_cmd As String, ByVal cmdind As Integer)
        ' This cover the conditions for incompcmd as well as the incollim command
        Dim com6 As OleDbCommand
        Dim str1 As String
        Dim rs2 As OleDbDataReader
        Dim count1, j, temp As Integer
        Dim cmdvals() As String
        Dim i As Integer
        ' Check wether the command is added in the pharse and if the hit is true
        com6 = createquerycommand("SELECT * From tblsublabcmds1 WHERE tblsublabcmds1.command like ? and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like ? and tblsublabcmds.ref = ?) ", last_cmd, CStr(cmdind), dev_used_ind)
        rs2 = com6.ExecuteReader
        If rs2.HasRows Then
            rs2.Read()
            incompcmd = False
            If rs2(2) = True Then
                count1 = rs2(3)
                ReDim cmdvals(count1 - 1)
                j = 4
                i = 0
                ' Same pattern on the sub-command table: columns 4 to 6, then column 11 for a
                ' fourth value.
                For temp = 0 To count1 - 1
                    If j > 6 Then
                        cmdvals(i) = rs2(11)
                        Exit For
                    Else
                        cmdvals(i) = rs2(j)
                        i = i + 1
                        j = j + 1
                    End If
                Next
                ' scmds(0) holds the command text that the caller stored from the parent row.
                str1 = scmds(0)
                str1 = scmds(0)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(cmdvals, str1)
                Else
                    ConfigureDevice(cmdvals, str1)
                End If
            End If
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then
                ifacetype = "nill"
            End If
        End If
        rs2.Close()
    End Sub

    Private Function condtocheck_docommand(ByVal qrec As String) As String
        Dim str11() As String
        Dim com10 As OleDbCommand
        Dim rs10 As OleDbDataReader
        Dim check1, cximat3 As Integer
        Dim cmd1 As String = ""
        Dim st123 As String = ""
        str11 = Split(qrec, " ")
        If UBound(str11) >= 1 Then
            cmd1 = str11(1) & "%"
        End If
        ' cmd1 stays empty when qrec has a single word.
        com10 = createquerycommand("select * from prevmodecmds where command like ? and devindex = ?", cmd1, dev_used_ind)
        rs10 = com10.ExecuteReader
        While rs10.Read()
            check1 += 1
        End While
        rs10.Close()
        If check1 = 1 Then
            For cximat3 = 1 To UBound(str11)
                st123 = st123 & str11(cximat3) & " "
            Next
        ElseIf check1 = 0 Then
            If UBound(str11) > 0 Then
                For cximat3 = 1 To UBound(str11)
                    st123 = st123 & str11(cximat3) & " "
                Next
            End If
        End If
        st123 = Trim(st123)     'to remove unwanted spaces at the beginning and end of the string
        st123 = Trim_spaces(st123)
        ' When two or more previous-mode commands match the second word, st123 stays empty and
        ' only that word is kept. For "do sh run" the result is "sh run" on zero or one match, and
        ' "sh" on several.
        If st123 = "" Then
            st123 = str11(1)
        End If
        condtocheck_docommand = st123
    End Function

    'Make sure all the commands taken here contains one word to identify itself.
    Private Sub condtocheck_docommandinfirstlevel()
        Dim temp3, last_cmd, str As String
        Dim com6, com7 As OleDbCommand
        Dim rs2, rs9 As OleDbDataReader
        Dim temp1, tempind, i, count, temp4 As Integer
        Dim cmdvals() As String
        rval = 0
        cmdfnd = False
        ambcmd = False
        cmdstatus = False
        incompcmd = False
        temp4 = InStr(query_rec, " ")
        last_cmd = "end_cmd"
        str = "#"
        query_rec = query_rec & "%"
        temp1 = 0
        ' The lookup always uses the "#" prompt, whatever the current prompt is, so commands
        ' reached here are matched as privileged exec commands.
        com6 = createquerycommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = ? ", query_rec, str, dev_used_ind)
        rs2 = com6.ExecuteReader
        While rs2.Read()
            temp1 += 1
        End While
        rs2.Close()

        If temp1 = 0 Then
            cmdfnd = False
        ElseIf temp1 >= 2 Then
            cmdfnd = True
            ambcmd = True
        Else
            ' The query is run again to read the single match, since the counting reader is
            ' already closed.
            com7 = createquerycommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = ? ", query_rec, str, dev_used_ind)
            rs9 = com7.ExecuteReader
            rs9.Read()
            cmdfnd = True
            scmds(0) = rs9(3)
            rs9.Close()
        End If
        If cmdfnd = True And ambcmd = False Then
            com7 = createquerycommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = ? ", query_rec, str, dev_used_ind)
            rs9 = com7.ExecuteReader
            rs9.Read()
            If rs9(13) Then
                incompcmd = True
                tblind(0) = rs9(0)
                com7 = createquerycommand("SELECT * From tblsublabcmds1 WHERE tblsublabcmds1.command like ? and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like ? and tblsublabcmds.ref = ?) ", last_cmd, CStr(tblind(0)), dev_used_ind)
                rs2 = com7.ExecuteReader
                If rs2.HasRows Then
                    rs2.Read()
                    incompcmd = False
                    If rs2(2) = True Then
                        temp1 = rs2(3)
                        ReDim cmdvals(temp1 - 1)
                        i = 4
                        count = 0
                        For tempind = 0 To temp1 - 1
                            If i > 6 Then
                                cmdvals(count) = rs2(11)
                                Exit For
                            Else
                                cmdvals(count) = rs2(i)
                                count = count + 1
                                i = i + 1
                            End If
                        Next

                        temp3 = scmds(0)
                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                            add_int_details(cmdvals, temp3)
                        Else
                            ConfigureDevice(cmdvals, temp3)
                        End If
                    End If
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then
                        ifacetype = "nill"
                    End If
                End If
                rs2.Close()
                rs9.Close()
                Exit Sub
            End If
            If rs9(5) Then
                cmdstatus = True
                prompt = rs9(4)
                response = rs9(14)
                rcommand = rs9(3)
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then
                    ifacetype = "nill"
                End If

                If rs9(6) Then
                    temp3 = rs9(3)
                    temp1 = rs9(9)
                    ReDim cmdvals(temp1 - 1)
                    i = 10
                    count = 0
                    ' Here the fourth value is read from column 17, not column 7 as in
                    ' condforwhencommandfndtrue.
                    For tempind = 0 To temp1 - 1
                        If i > 12 Then
                            cmdvals(count) = rs9(17)
                            Exit For
                        Else
                            cmdvals(count) = rs9(i)
                            count = count + 1
                            i = i + 1
                        End If
                    Next

                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then
                        add_int_details(cmdvals, temp3)
                    Else
                        ConfigureDevice(cmdvals, temp3)
                    End If
                End If
                rs9.Close()
            Else
                'Don't find
                rs9.Close()
            End If
        Else
        End If
    End Sub

    'Handels multi command configuration and filtering and command execution
    Sub multicmdlevelcheck2()
        Dim tempi, count As Integer
        Dim temp5, temp6 As String
        Dim command As String
        Dim site As String = ""
        Dim vars() As String

        Dim docmd As String = ""
        Dim prevp As String = ""
        Dim t_if_name As String = "" 'for checking the if name
        count = 0
        rval = 0
        For i = 0 To UBound(scmds)
            scmds(i) = ""
        Next
        For count = 0 To 9
            tblind(count) = 0
        Next
        ambcmd = False
        query_rec = Replace(query_rec, "[", "[[]")
        ' Saved so the prompt can be put back after a "do" command, since the lookup may change
        ' it.
        prevp = prompt
        cmdtypedsplit = Split(query_rec, " ")
        temp5 = cmdtypedsplit(0)
        ' "do" is only stripped outside the exec prompts. At "#" or ">" it is checked as an
        ' ordinary word.
        If cmdtypedsplit(0) = "do" And prompt <> "#" And prompt <> ">" Then
            docmd = cmdtypedsplit(0)
            query_rec = condtocheck_docommand(query_rec)
            'If at all the command is configure terminal or vlan database then show the error  message which have come ealier
            If query_rec = "configure terminal" Or InStr(query_rec, "configure t") > 0 Then
                response = "This particular command is disabled at this level"
                cmdfnd = True
                cmdstatus = True
                Exit Sub
            ElseIf query_rec = "vlan database" Or InStr(query_rec, "vlan d") > 0 Then
                response = "This particular command is disabled at this level"
                cmdfnd = True
                cmdstatus = True
                Exit Sub
            End If
            ' Passed on so the first word is checked at the "#" level.
            site = "#"
        End If
        'When the user response is NOT be created
        query_rec = functoret_interfacecombination(query_rec) 'For combining the space with the interface type to 
        'condition added for handling do properly
        cmdtypedsplit = Split(query_rec, " ")
        tempi = UBound(cmdtypedsplit)
        ' After interface names are joined, a single remaining word is looked up at the first
        ' level.
        If tempi = 0 Then
            condtocheck_docommandinfirstlevel()
            If docmd = "do" Then
                prompt = prevp
            End If
        Else
            command = cmdtypedsplit(0)
            checkthecommand_infirstlevel(command, site, docmd)
            If cmdfnd = True And incompcmd = False And ambcmd = False Then
                temp6 = ""
                ' All 11 slots are joined, so unfilled slots leave trailing spaces: {"show",
                ' "run", rest empty} gives "show run" followed by nine spaces.
                temp6 = scmds(0)
                For tempi = 1 To UBound(scmds)
                    temp6 = temp6 & " " & scmds(tempi)
                Next

                ' Without a "/", the name is interface_type minus its last character ("abc" gives
                ' "ab"). With one, it is the part after the first "/" minus its last character
                ' ("ab/cd" gives "c"). An empty interface_type leaves the name empty.
                tempi = InStr(interface_type, "/")
                If tempi = 0 And interface_type <> "" Then
                    t_if_name = Left(interface_type, Len(interface_type) - 1)
                Else
                    If interface_type <> "" Then
                        vars = Split(interface_type, "/")
                        t_if_name = Left(vars(1), Len(vars(1)) - 1)
                    End If
                End If
                procto_checkthecomandtyped(t_if_name, temp6)
            End If
            If docmd = "do" Then
                prompt = prevp
            End If
        End If

    End Sub


End Module
