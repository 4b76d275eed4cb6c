' Builds the text that a simulated switch shows for its VTP status, its VLAN port membership and
' its VLAN details, reading everything through the shared OleDb connection con. Settings are
' stored in the table named by rvblestble, where each row is keyed by Config_Variable and has one
' column per device, so a device's value is the cell in the column whose name matches that device.
' The display routines work for the device in deviceused and put their finished text into buffer1
' instead of returning it. vtpdomainpassmodecheck follows the neighbour links from deviceused, and
' through a transparent neighbour one hop further, to decide whether VTP data may be shared.
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Partial Module Modcon
    'show vtp sumary command function
    'this function validate the vtp domain ams and pass on all the device
    Private Function vtpdomainpassmodecheck() As Boolean
        Dim dev_conmmand As OleDbCommand
        Dim dev_id As Integer
        Dim rdev_read As OleDbDataReader
        Dim rpreviousdevname, rnexthopdevname, rnexthopintname As String
        Dim trunkin1strdev, trunkinsecdev As String
        Dim thirddev As String
        Dim thirddevname As String
        Dim thirdprevdevname, thirdintname As String

        Dim vtpmode As String = ""
        Dim nxtvtpmode As String = ""
        Dim forvtpmode As String = ""
        Dim vtppass As String = ""
        Dim nxtvtppass As String = ""
        Dim forvtppass As String = ""
        Dim vtpdom As String = ""
        Dim nxtvtpdom As String = ""
        Dim forvtpdom As String = ""
        Dim sectrunkmode As String = ""
        Dim firsttrunkmode As String = ""
        Dim thirdtrunkmode As String = ""


        firsttrunkmode = ""
        rnexthopdevname = ""
        trunkin1strdev = ""
        trunkinsecdev = ""
        vtpdom = ""
        forvtpdom = ""
        forvtppass = ""
        vtppass = ""
        thirddev = ""
        thirddevname = ""

        vtpmode = fetch_vtpmode(deviceused)
        vtpdom = fetch_vtpdomainname(deviceused)
        vtppass = fetch_vtppass(deviceused)
        ' Lists each link of deviceused whose neighbour is known (next_hop_devname is not 'UA'),
        ' giving the local interface, neighbour name and neighbour interface.
        dev_conmmand = New OleDbCommand("SELECT int_name,next_hop_devname,next_hop_intname,next_hopip FROM " & rdevtble & _
                    " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & _
                    rdevtble & "].[dev_name] = ? and next_hop_devname <>'UA'", con)
        dev_conmmand.Parameters.AddWithValue("@dev_name", If(deviceused, ""))

        rdev_read = dev_conmmand.ExecuteReader

        While rdev_read.Read

            rpreviousdevname = rdev_read(0)

            rnexthopdevname = rdev_read(1)
            rnexthopintname = rdev_read(2)
            ' Trunk state is stored as a variable named after the interface plus "_trunk_opmode":
            ' the local interface name is used for deviceused and the remote interface name for
            ' the neighbour.
            trunkin1strdev = rpreviousdevname & "_trunk_opmode"
            trunkinsecdev = rnexthopintname & "_trunk_opmode"

            dev_id = fetch_deviceid(rnexthopdevname)

            ' Only neighbours whose device id is 2 are compared. Each such neighbour overwrites
            ' the previous values, so the last qualifying row in the reader decides the result.
            If dev_id = 2 Then
                nxtvtpmode = fetch_vtpmode(rnexthopdevname)
                nxtvtpdom = fetch_vtpdomainname(rnexthopdevname)
                nxtvtppass = fetch_vtppass(rnexthopdevname)
                ' firsttrunkmode holds the neighbour's end of the link and sectrunkmode holds the
                ' local end.
                firsttrunkmode = fetch_trunkmode(rnexthopdevname, trunkinsecdev)
                sectrunkmode = fetch_trunkmode(deviceused, trunkin1strdev)

            End If

        End While
        rdev_read.Close()

        ' rnexthopdevname now holds the neighbour from the last row read, whatever its device id,
        ' and that device's links are walked to find the next hop.
        If nxtvtpmode = "transparent" Then
            dev_conmmand = New OleDbCommand("SELECT int_name,next_hop_devname,next_hop_intname,next_hopip FROM " & rdevtble & _
                    " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & _
                    rdevtble & "].[dev_name] = ? and next_hop_devname <>'UA'", con)
            dev_conmmand.Parameters.AddWithValue("@dev_name", If(rnexthopdevname, ""))

            rdev_read = dev_conmmand.ExecuteReader

            While rdev_read.Read

                thirdprevdevname = rdev_read(0)

                thirddevname = rdev_read(1)
                thirdintname = rdev_read(2)
                thirddev = thirdintname & "_trunk_opmode"

                dev_id = fetch_deviceid(thirddevname)

                If dev_id = 2 Then
                    forvtpmode = fetch_vtpmode(rnexthopdevname)
                    forvtpdom = fetch_vtpdomainname(thirddevname)
                    forvtppass = fetch_vtppass(thirddevname)
                    thirdtrunkmode = fetch_trunkmode(thirddevname, thirddev)
                End If

            End While
            rdev_read.Close()


        End If


        ' If no neighbour qualified, every nxt value and firsttrunkmode are still "", so the Else
        ' branch returns False even when the local domain and password are empty.
        If nxtvtpmode = "transparent" Then

            If vtpdom = forvtpdom And vtppass = forvtppass And (sectrunkmode = "trunk" And thirdtrunkmode = "trunk" And firsttrunkmode = "trunk") Then

                Return True

            Else
                Return False
            End If
        Else
            If vtpdom = nxtvtpdom And vtppass = nxtvtppass And (firsttrunkmode = "trunk" And sectrunkmode = "trunk") Then
                Return True
            Else
                Return False
            End If
        End If


    End Function
    ''' <summary>
    ''' Returns the trunk setting stored under the variable trunken for device strdevname, with a
    ''' case-insensitive column match. Only the first returned row is examined, and "" is returned
    ''' when there is no row or no matching column.
    ''' </summary>
    Private Function fetch_trunkmode(ByVal strdevname As String, ByVal trunken As String) As String
        Dim rcnn_disp As OleDbDataAdapter
        Dim rdata_Sets As New DataTable
        Dim rstr_ext As String = ""
        rcnn_disp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ? ", con)
        rcnn_disp.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(trunken, ""))
        rcnn_disp.Fill(rdata_Sets)
        Dim row As DataRow
        Dim col As DataColumn
        For Each row In rdata_Sets.Rows
            For Each col In rdata_Sets.Columns
                If StrComp(col.ColumnName, strdevname, CompareMethod.Text) = 0 Then
                    rstr_ext = row(col)
                    Exit For
                End If
            Next
            Exit For
        Next
        Return rstr_ext
    End Function
    ''' <summary>
    ''' Returns the first column of the first device row with this name, or 0 when no row exists,
    ''' because an Integer local starts at 0.
    ''' </summary>
    Private Function fetch_deviceid(ByVal nxtdev As String) As Integer       'validating devices if it is a l2 device

        Dim dev_command As New OleDbCommand("select * from device where Device_Name = ?", con)
        dev_command.Parameters.AddWithValue("@Device_Name", If(nxtdev, ""))
        Dim dev_read As OleDbDataReader
        Dim deviceid As Integer

        dev_read = dev_command.ExecuteReader
        If dev_read.HasRows Then
            dev_read.Read()
            deviceid = dev_read(0)

        End If
        dev_read.Close()
        Return deviceid
    End Function
    ''' <summary>
    ''' Unlike fetch_trunkmode, the outer loop has no Exit For, so if several vtp_mode rows exist
    ''' the last one with a matching column wins.
    ''' </summary>
    Private Function fetch_vtpmode(ByVal devname As String) As String
        Dim rcnn_disp As OleDbDataAdapter
        Dim rdata_Sets As New DataTable
        Dim rstr_ext As String = ""
        rcnn_disp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'vtp_mode' ", con)
        rcnn_disp.Fill(rdata_Sets)
        Dim row As DataRow
        Dim col As DataColumn
        For Each row In rdata_Sets.Rows
            For Each col In rdata_Sets.Columns
                If StrComp(col.ColumnName, devname) = 0 Then
                    rstr_ext = row(col)
                    Exit For
                End If
            Next
        Next
        Return rstr_ext


    End Function
    Private Function fetch_vtppass(ByVal devname As String) As String
        Dim rcnn_disp As OleDbDataAdapter
        Dim rdata_Sets As New DataTable
        Dim rstr_ext As String = ""
        rcnn_disp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'vtp_pass' ", con)
        rcnn_disp.Fill(rdata_Sets)
        Dim row As DataRow
        Dim col As DataColumn
        For Each row In rdata_Sets.Rows
            For Each col In rdata_Sets.Columns
                If StrComp(col.ColumnName, devname) = 0 Then
                    rstr_ext = row(col)
                    Exit For
                End If
            Next
        Next
        Return rstr_ext

    End Function
    ''' <summary>
    ''' Builds the "show vtp status" text. The VLAN count depends on the mode: client counts every
    ''' VLAN in vlan_info only when the domain check passes and otherwise shows 0; server counts
    ''' every VLAN when the check passes and otherwise only its own; transparent always counts only
    ''' its own.
    ''' </summary>
    Private Sub disp_switch_vtpstatus()
        Dim vlan_dev As OleDbCommand
        Dim dev_ind As Integer = 0
        Dim vtpdom As String
        Dim vlanread As OleDbDataReader
        Dim vtpmode As String
        Dim totalvlan As Integer = 0
        Dim disp_vtpsum_sty As String
        Dim vtpprun As String


        ' dev_ind is the key that ties rows in vlan_info to this switch through ref_dev.
        dev_ind = functoret_switchdevind()
        vtpmode = findvtpmode(deviceused)
        Select Case vtpmode
            Case "client"

                If vtpdomainpassmodecheck() = True Then


                    vlan_dev = New OleDbCommand("select count(vlan_num) from vlan_info", con)
                    vlanread = vlan_dev.ExecuteReader
                    vlanread.Read()
                    totalvlan = vlanread(0)
                    vlanread.Close()
                End If

            Case "server"

                ' In server mode vlanread is opened in both branches, so the single Close after
                ' the If covers either path.
                If vtpdomainpassmodecheck() = True Then
                    vlan_dev = New OleDbCommand("select count(vlan_num) from vlan_info", con)
                    vlanread = vlan_dev.ExecuteReader
                    vlanread.Read()
                    totalvlan = vlanread(0)

                Else
                    vlan_dev = New OleDbCommand("select count(vlan_num) from vlan_info where ref_dev =" & dev_ind, con)
                    vlanread = vlan_dev.ExecuteReader
                    vlanread.Read()
                    totalvlan = vlanread(0)
                End If


                vlanread.Close()


            Case "transparent"
                vlan_dev = New OleDbCommand("select count(vlan_num) from vlan_info where ref_dev =" & dev_ind, con)
                vlanread = vlan_dev.ExecuteReader
                vlanread.Read()
                totalvlan = vlanread(0)
                vlanread.Close()

        End Select

        vtpdom = fetch_vtpdomainname(deviceused)
        vtpprun = fetch_vtp_prun()

        ' Each label is padded to 32 characters before the colon. For example "VTP Version" has 11
        ' characters, and 11 plus Space(21) gives 32. The timestamp is the current time as
        ' dd-MM-yy HH:mm:ss.
        disp_vtpsum_sty = "VTP Version" & Space(21) & ": 2" & vbNewLine & "Configuration Revision" & Space(10) & ": " & conf_Rev & vbNewLine & "Maximum VLANs supported locally" & Space(1) & ": 1005" & vbNewLine & _
                          "Number of existing VLANs" & Space(8) & ": " & totalvlan & vbNewLine & "VTP Operating Mode" & Space(14) & ": " & vtpmode & vbNewLine & "VTP Domain Name" & Space(17) & ": " & vtpdom & vbNewLine & _
                          "VTP Pruning Mode" & Space(16) & ": " & vtpprun & vbNewLine & "VTP V2 Mode" & Space(21) & ": Disabled" & vbNewLine & "VTP Traps Generation" & Space(12) & ": Disabled" & vbNewLine & _
                          "MD5 digest" & Space(22) & ": <removed>" & vbNewLine & "Configuration last modified by 0.0.0.0 at " & Date.Now.ToString("dd-MM-yy") & " " & Date.Now.ToString("HH:mm:ss")

        buffer1 = disp_vtpsum_sty & vbNewLine

    End Sub

    ''' <summary>
    ''' Reads the vtp_prun value for deviceused directly rather than taking a device parameter.
    ''' </summary>
    Private Function fetch_vtp_prun() As String
        Dim rcnn_disp As OleDbDataAdapter
        Dim rdata_Sets As New DataTable
        Dim rstr_ext As String = ""
        rcnn_disp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'vtp_prun' ", con)
        rcnn_disp.Fill(rdata_Sets)
        Dim row As DataRow
        Dim col As DataColumn
        For Each row In rdata_Sets.Rows
            For Each col In rdata_Sets.Columns
                If StrComp(col.ColumnName, deviceused) = 0 Then
                    rstr_ext = row(col)
                    Exit For
                End If
            Next
        Next
        Return rstr_ext

    End Function
    ''' <summary>
    ''' Like fetch_trunkmode, only the first vtp_domain row is checked, and "" is returned when
    ''' there is no row or no matching column.
    ''' </summary>
    Private Function fetch_vtpdomainname(ByVal strdevname As String) As String
        Dim rcnn_disp As OleDbDataAdapter
        Dim rdata_Sets As New DataTable
        Dim rstr_ext As String = ""
        rcnn_disp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'vtp_domain' ", con)
        rcnn_disp.Fill(rdata_Sets)
        Dim row As DataRow
        Dim col As DataColumn
        For Each row In rdata_Sets.Rows
            For Each col In rdata_Sets.Columns
                If StrComp(col.ColumnName, strdevname) = 0 Then
                    rstr_ext = row(col)
                    Exit For
                End If
            Next
            Exit For
        Next
        Return rstr_ext

    End Function
    ''' <summary>
    ''' Builds the port-to-VLAN membership table for FastEthernet0/1 to 0/12 and labels every port
    ''' "Static".
    ''' </summary>
    Private Sub disp_switch_vlanmembershipdet()
        Dim vlan_for_sql As OleDbCommand
        Dim iterator, stringind As Integer
        Dim rconf As OleDbDataReader
        Dim int_vlan As Integer
        ' Slot i-1 holds the VLAN for port i. Twelve of the sixteen slots are used, and a port
        ' with no stored value keeps 0.
        Dim arr_vlan_val(15) As Integer
        Dim rdata_Sets As DataTable
        Dim vlanfor_intname, vlan_val, stext As String
        Dim vlan_con_dt As OleDbDataAdapter
        Dim row As DataRow
        Dim col As DataColumn
        Dim buffertext, bufferdummy As String

        int_vlan = 0
        rdata_Sets = New DataTable
        buffertext = "Port      VLAN    Membership Type"
        bufferdummy = buffertext
        buffertext = "-------------------------------"
        bufferdummy = bufferdummy & vbNewLine & buffertext

        ' The same DataTable is refilled on each pass. Its rows are cleared at the end, but the
        ' columns from the first Fill stay in place.
        For iterator = 1 To 12
            vlanfor_intname = "FastEthernet0/" & iterator & "_vlan"
            vlan_con_dt = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & vlanfor_intname & "' ", con)
            vlan_con_dt.Fill(rdata_Sets)
            For Each row In rdata_Sets.Rows
                For Each col In rdata_Sets.Columns
                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        ' stringind starts at 0 and goes up once per port, whether or not a value
                        ' was found, which keeps the slot lined up with the port number.
                        arr_vlan_val(stringind) = row(col)
                        vlan_for_sql = New OleDbCommand("select * from vlan_info where vlan_num = " & arr_vlan_val(stringind), con)
                        rconf = vlan_for_sql.ExecuteReader
                        If rconf.HasRows Then
                            rconf.Read()
                            int_vlan = rconf(0)
                            stext = rconf(1)

                        End If
                        rconf.Close()
                        ' A VLAN not found in vlan_info leaves int_vlan at the previous port's
                        ' value, so the comparison fails and the port is shown in VLAN 1. For
                        ' example, port 3 set to 20 with no VLAN 20 row, after port 2 found 10, is
                        ' shown as 1.
                        If arr_vlan_val(stringind) = Val(int_vlan) Then
                            arr_vlan_val(stringind) = int_vlan


                        Else
                            arr_vlan_val(stringind) = 1

                        End If
                        Exit For
                    End If
                Next
                Exit For
            Next

            stringind = stringind + 1            'this is used for the int_vlanval

            rdata_Sets.Rows.Clear()
        Next

        For iterator = 1 To 12
            ' Port number and VLAN are each padded to 10 columns. For example port 1 in VLAN 10
            ' gives "1", nine spaces, "10", eight spaces, then "Static".
            vlan_val = iterator & Space(10 - Len(CStr(iterator))) & arr_vlan_val(iterator - 1) & Space(10 - Len(CStr(arr_vlan_val(iterator - 1)))) & "Static"
            bufferdummy = bufferdummy & vbNewLine & vlan_val

        Next
        buffer1 = bufferdummy & vbNewLine

    End Sub
    ''' <summary>
    ''' Builds the "show vlan" text from the default VLAN section plus the section for the current
    ''' VTP mode. Only one mode string is filled, and the other two add only blank lines.
    ''' </summary>
    Private Sub disp_switch_vlandet()
        Dim dev_ind As Integer
        Dim vtpmode As String
        Dim disp_vlandet_string As String
        Dim trans_vlan_string As String
        Dim serv_vlan_string As String
        Dim client_vlan_string As String
        Dim trunkmode() As String
        Dim defvlanset As String

        disp_vlandet_string = ""
        trans_vlan_string = ""
        serv_vlan_string = ""
        client_vlan_string = ""
        ' This array is replaced straight away by the array that functoret_trunkmode returns.
        ReDim trunkmode(11)
        defvlanset = ""
        dev_ind = functoret_switchdevind()

        vtpmode = findvtpmode(deviceused)
        trunkmode = functoret_trunkmode()

        defvlanset = disp_defvlandet(trunkmode)

        If vtpmode = "transparent" Then
            trans_vlan_string = functoret_vlantransmode(dev_ind)


        ElseIf vtpmode = "server" Then
            serv_vlan_string = functoret_vlanservmode(dev_ind)


        ElseIf vtpmode = "client" Then
            client_vlan_string = functoret_vlanclientmode(dev_ind)


        End If

        disp_vlandet_string = defvlanset & vbNewLine & trans_vlan_string & vbNewLine & serv_vlan_string & vbNewLine & client_vlan_string

        buffer1 = disp_vlandet_string & vbNewLine

    End Sub
    ''' <summary>
    ''' For each VLAN owned by this switch (ref_dev = dev_ind), lists the ports among fa0/1 to
    ''' fa0/12 whose stored VLAN equals the VLAN id, and formats one line per VLAN.
    ''' </summary>
    Private Function functoret_vlantransmode(ByVal dev_ind As Integer) As String
        Dim disp_vlan_str As OleDbCommand
        Dim rvlanname As OleDbDataReader
        Dim int_vlanid As Integer
        Dim str_vlanname As String
        Dim rconfmode As Integer
        Dim rdata_Sets As DataTable
        Dim vlanfor_intname As String
        Dim vlan_con_dt As OleDbDataAdapter
        Dim row As DataRow
        Dim col As DataColumn
        Dim tmp_vlan_str As String = ""
        Dim asign_vlanmode As String = ""
        ' Counts assigned ports across all VLANs and is never reset per VLAN, so the point where a
        ' line wraps depends on ports already listed for earlier VLANs.
        Dim int_vlan_desig As Integer = 0
        Dim intcount As Integer = 0

        rdata_Sets = New DataTable
        asign_vlanmode = ""
        disp_vlan_str = New OleDbCommand("select * from vlan_info where ref_dev = " & dev_ind, con)
        rvlanname = disp_vlan_str.ExecuteReader
        While rvlanname.Read
            int_vlanid = rvlanname(0)
            str_vlanname = rvlanname(1)
            tmp_vlan_str = ""

            For intcount = 1 To 12
                vlanfor_intname = "FastEthernet0/" & intcount & "_vlan"
                vlan_con_dt = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & vlanfor_intname & "' ", con)
                vlan_con_dt.Fill(rdata_Sets)
                For Each row In rdata_Sets.Rows
                    For Each col In rdata_Sets.Columns
                        If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            rconfmode = row(col)
                            If rconfmode = int_vlanid Then
                                ' Wraps when the count is 5, 9, 13 and so on. The ports counted 0
                                ' to 4 stay on one line, so the sixth port overall starts a new
                                ' line indented by 50 spaces.
                                If int_vlan_desig Mod 4 = 1 And int_vlan_desig > 4 Then
                                    tmp_vlan_str = tmp_vlan_str & "," & vbNewLine & Space(50) & "fa0/" & intcount
                                Else
                                    tmp_vlan_str = tmp_vlan_str & ",fa0/" & intcount
                                End If
                                int_vlan_desig = int_vlan_desig + 1
                            End If
                            Exit For
                        End If
                    Next
                    Exit For
                Next
                rdata_Sets.Rows.Clear()
            Next

            If tmp_vlan_str <> "" Then

                ' Removes only the leading comma of the first entry. Entries after a wrap keep
                ' their comma before the line break.
                tmp_vlan_str = Right(tmp_vlan_str, Len(tmp_vlan_str) - 1)

            End If


            ' The id is padded to 6 columns and the name to 36. For example VLAN 10 gets four
            ' spaces after it, followed by "active" and the port list.
            asign_vlanmode = asign_vlanmode & vbNewLine & int_vlanid & Space(6 - Len(CStr(int_vlanid))) & str_vlanname & Space(36 - Len(str_vlanname)) & "active  " & tmp_vlan_str & vbNewLine
            asign_vlanmode = asign_vlanmode & vbNewLine

        End While

        rvlanname.Close()
        Return asign_vlanmode

    End Function


End Module
