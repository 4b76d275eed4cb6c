' Builds spanning-tree summary and per-VLAN PVST report text for the device held in deviceused by
' querying tempstp, temppvst, pvst_info, stp_info, stp_portinfo and temptbl over the shared
' connection con. The summary path runs display_stp_summary1, which works out the VLANs this
' device is root for, and then display_stpsummary, which writes a header into buffer1 and lets the
' row helpers append VLAN rows. Port counts come from matching the device's temptbl interfaces
' against the port tables, and from whether each neighbour also has a pvst_info row for the VLAN.
' The per-VLAN path starts at display_pvst_vlaninfo and picks a root or non-root layout. Several
' helpers append to buffer1 themselves, so the order of calls decides the order of the output
' lines.
Imports System.IO.Ports
Imports System.Drawing.Image

Partial Module Modcon
   
    ''' <summary>
    ''' Writes the plain STP summary into buffer1, replacing any earlier content; when tempstp has
    ''' no root switch the buffer becomes just a line break.
    ''' </summary>
    Private Sub display_stp_summary()
        Dim intblocked, intlisten, intlearning, intfwd, intton As Integer
        Dim strblocked As String = ""
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim dr As System.Data.OleDb.OleDbDataReader
        Dim strtemp As String = ""
        Dim strroot As String
        ' The first row flagged as root decides the root switch; strblocked holds that device's
        ' name here and stays empty when no row matches.
        cmd = New OleDb.OleDbCommand("select devname from tempstp where rootswitch=yes", con)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            strblocked = dr(0)
        End If
        dr.Close()
        ' The root column shows 1 only when the current device is the root, otherwise none.
        If strblocked = deviceused Then
            strroot = "1"
        Else
            strroot = "none"
        End If
        ' With no root switch in tempstp, no header or rows are produced.
        If strblocked <> "" Then
            strtemp = "Root switch for vlans: " & strroot & vbCrLf & "Portfast bpdu-guard disabled for bridge." & vbCrLf & "UplinkFast is disabled" & vbCrLf & vbCrLf & "Summary of connected spanning tree ports by vlan" & vbCrLf & "Name      Blocking   Listening   Learning  Forwarding   STP Active"
            strtemp = strtemp & vbCrLf & "------------------------------------------------------------------"
            ' If(deviceused, "") binds an empty name instead of Nothing when no device is
            ' selected.
            cmd = New OleDb.OleDbCommand("select count(ports) from tempstp where devname=?", con)
            cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                intton = dr(0)
                ' Blocked is 16 minus the device's port count in tempstp; for example, 3 ports
                ' give 13 blocked, 3 forwarding and 16 in the STP Active column.
                intblocked = 16 - intton
                ' Space(11 - Len(...)) pads the blocked figure to an 11-character column, so 13,
                ' having two digits, is followed by nine spaces; the totals row below repeats the
                ' same figures.
                strtemp = strtemp & vbCrLf & "VLAN1     " & intblocked & Space(11 - Len(CStr(intblocked))) & "0           0         " & intton & Space(13) & 16
                strtemp = strtemp & vbCrLf & "------------------------------------------------------------------"
                strtemp = strtemp & vbCrLf & "1 VLAN    " & intblocked & Space(11 - Len(CStr(intblocked))) & "0           0         " & intton & Space(13) & 16
            End If
            dr.Close()
        End If
        buffer1 = strtemp & vbCrLf
    End Sub

    ''' <summary>
    ''' Collects the list of VLANs this device is root for and, when a root exists in either table,
    ''' passes that list and the switch mode to display_stpsummary.
    ''' </summary>
    Private Sub display_stp_summary1()
        Dim rowno, intrtrootvlan, spvlannum, intfwd, intton As Integer
        Dim strblocked As String = ""
        Dim strrootswitch As String = ""
        Dim strvlanroot As String = ""
        Dim strvlanname, strroot, strswmode, roottemp As String
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim dr, rrdr As System.Data.OleDb.OleDbDataReader
        Dim strtemp As String = ""
        roottemp = ""
        ' strrootswitch starts as the STP root, and the loop overwrites it only when a PVST VLAN
        ' has a root, so it is non-empty if any root was found in either table.
        cmd = New OleDb.OleDbCommand("select devname from tempstp where rootswitch=Yes", con)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            strrootswitch = dr(0)
        End If
        dr.Close()
        ' VLAN0001 seeds the list only when this device is the STP root; otherwise none is a
        ' placeholder that the first matching VLAN name replaces, e.g. root of STP and of VLAN V10
        ' gives VLAN0001,V10.
        If strrootswitch = deviceused Then
            strroot = "VLAN0001"
        Else
            strroot = "none"
        End If

        ' Walks every PVST VLAN configured on the device and looks up that VLAN's root in temppvst
        ' by its number.
        cmd = New OleDb.OleDbCommand("select vlan_num,vlan_name from pvst_info where devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr = cmd.ExecuteReader
        While dr.Read()
            spvlannum = dr(0)
            strvlanname = dr(1)
            '''''''root switch'''''''''''''''''''''''''''''''''''''''''
            cmd = New OleDb.OleDbCommand("select devname from temppvst where vlannum=" & spvlannum & " and rootswitch=Yes", con)
            ' cmd is reassigned while dr is still open; dr keeps reading the outer result.
            ' strvlanroot is cleared on each pass, so a VLAN with no root row cannot inherit the
            ' previous VLAN's root.
            rrdr = cmd.ExecuteReader
            strvlanroot = ""
            If rrdr.HasRows Then
                rrdr.Read()
                strvlanroot = rrdr(0)
                strrootswitch = strvlanroot
            End If
            rrdr.Close()
            If strvlanroot = deviceused Then
                If strroot <> "none" Then
                    strroot = strroot & "," & strvlanname
                Else
                    strroot = strvlanname
                End If
            End If
        End While
        dr.Close()
        ' sp_mode becomes the mode line of the header and stays empty when stp_info has no row for
        ' the device.
        cmd = New OleDb.OleDbCommand("select sp_mode from stp_info where devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            roottemp = dr(0)
        End If
        dr.Close()
        If strrootswitch <> "" Then
            ' spvlannum is the last vlan_num read, or 0 when there were none;
            ' functoret_otherstpdet reassigns it before any use.
            Call display_stpsummary(roottemp, strroot, spvlannum)
        End If
    End Sub
    ''' <summary>
    ''' Writes the summary header into buffer1, replacing earlier content, then appends the VLAN1
    ''' row, the PVST rows and their totals line.
    ''' </summary>
    Private Sub display_stpsummary(ByVal swmode As String, ByVal strtemp As String, ByVal spvlannum As Integer)
        Dim uplinkfast, backbfast, portfast, str, strtemp2 As String

        ' fetch_fromstptable always returns three #-separated fields (uplink, backbone, portfast),
        ' each empty when the device has no stp_info row, so indexes 0 to 2 always exist.
        Dim tmp As String = fetch_fromstptable()
        Dim tmparr() = Split(tmp, "#")

        uplinkfast = tmparr(0)
        backbfast = tmparr(1)
        portfast = tmparr(2)

        ' Mode UA leaves out the "Switch is in ... mode" line; every other value, including an
        ' empty one, prints it.
        If swmode = "UA" Then
        str = "Root switch for vlans: " & strtemp & vbCrLf & "Portfast is " & portfast & " for bridge." & vbCrLf & "UplinkFast is " & uplinkfast & vbCrLf & "Backbonefast is " & backbfast & vbCrLf & vbCrLf & "Summary of connected spanning tree ports by vlan" & vbCrLf & "Name      Blocking   Listening   Learning  Forwarding   STP Active"
        Else
            str = "Switch is in " & swmode & " mode" & vbCrLf & "Root switch for vlans: " & strtemp & vbCrLf & "Portfast is " & portfast & " for bridge." & vbCrLf & "UplinkFast is " & uplinkfast & vbCrLf & "Backbonefast is " & backbfast & vbCrLf & vbCrLf & "Summary of connected spanning tree ports by vlan" & vbCrLf & "Name      Blocking   Listening   Learning  Forwarding   STP Active"
        End If
        buffer1 = str

        ' The VLAN1 row is built from tempstp counts; see functoret_blkedandfwdport.
        strtemp2 = functoret_blkedandfwdport()

        buffer1 = buffer1 & vbCrLf & strtemp2

        ' functoret_otherstpdet appends its rows straight to buffer1 during this call, so the next
        ' line reads a buffer that already holds them; its returned text is empty, so only two
        ' line breaks follow.
        strtemp2 = functoret_otherstpdet(spvlannum)

        buffer1 = buffer1 & vbCrLf & strtemp2 & vbCrLf

    End Sub

    ''' <summary>
    ''' Appends one row per PVST VLAN enabled on the device, then a totals row, directly to buffer1.
    ''' </summary>
    Private Function functoret_otherstpdet(ByVal spvlannum As Integer) As String
        Dim str As String
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim dr, pvstdr, spdr As System.Data.OleDb.OleDbDataReader
        Dim strstr As String
        Dim ifNotfnd As Boolean
        Dim intton, intfwd, intblked As Integer
        Dim vlanstring, strnewtxt As String
        Dim inttmp As Integer
        Dim inttodisplay As String
        Dim blkport, totalfwdandblkingports, rtfwdandblked, rotherports As Integer
        cmd = New OleDb.OleDbCommand("select vlan_num from pvst_info where devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        Dim strfwdandblkports As String
        Dim arrstr() As String
        dr = cmd.ExecuteReader
        While dr.Read()
            spvlannum = dr(0)
            ' sp_endis decides whether the VLAN gets a row; a missing pvst_info row counts as
            ' disabled.
            cmd = New OleDb.OleDbCommand("select sp_endis from pvst_info where devname=? and vlan_num=" & spvlannum, con)
            cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            spdr = cmd.ExecuteReader
            If spdr.HasRows Then
                spdr.Read()
                ifNotfnd = spdr(0)
            Else
                ifNotfnd = False
            End If
            spdr.Close()
            If ifNotfnd Then
                rotherports = rotherports + 1

                ' func_tofindfwdandblkedports returns forwarding#blocked, e.g. 2#1, and its result
                ' always contains #, so both parts are parsed each time.
                strfwdandblkports = func_tofindfwdandblkedports(spvlannum)
                arrstr = Split(strfwdandblkports, "#")
                If UBound(arrstr) > 0 Then
                    intfwd = arrstr(0)
                    intblked = arrstr(1)
                End If

                totalfwdandblkingports = totalfwdandblkingports + intfwd

                ' The blocked figure adds the device's temptbl interfaces found in temppvst for
                ' any VLAN to the ports facing neighbours without this VLAN, e.g. 4 + 1 = 5.
                blkport = func_tofindblockedportforpvst(deviceused)
                blkport = blkport + intblked

                rtfwdandblked = rtfwdandblked + blkport
                ' inttodisplay only measures the VLAN label so that the first column pads to 10
                ' characters.
                inttodisplay = "VLAN" & spvlannum
                intton = intfwd + blkport

                ' For VLAN 10 with 2 forwarding and 5 blocked: VLAN10 plus 4 spaces, 5 plus 10
                ' spaces, the fixed zero Listening and Learning columns, 2 plus 12 spaces, then 7
                ' under STP Active.
                vlanstring = "VLAN" & spvlannum & Space(10 - Len(inttodisplay)) & blkport & Space(11 - Len(CStr(blkport))) & "0           0         " & intfwd & Space(13 - Len(CStr(intfwd))) & intton
                buffer1 = buffer1 & vbCrLf & vlanstring
            End If
        End While
        dr.Close()

        ' When no VLAN was enabled, every counter is still zero and vlanstring is Nothing, so the
        ' first append adds only a line break and the row prints 1 VLAN with zeros.
        If rotherports = 0 Then
            intton = rtfwdandblked + totalfwdandblkingports
            buffer1 = buffer1 & vbCrLf & vlanstring
            strnewtxt = "1 VLAN    " & blkport & Space(11 - Len(CStr(blkport))) & "0           0         " & intfwd & Space(13 - Len(CStr(intfwd))) & intton
            buffer1 = buffer1 & vbCrLf & strnewtxt
        Else
            intton = rtfwdandblked + totalfwdandblkingports
            ' The label is one more than the enabled VLAN count, e.g. two enabled give 3 VLANS,
            ' while the figures sum only the PVST rows.
            rotherports = rotherports + 1
            strnewtxt = rotherports & " VLANS   " & rtfwdandblked & Space(11 - Len(CStr(rtfwdandblked))) & "0           0         " & totalfwdandblkingports & Space(13 - Len(CStr(totalfwdandblkingports))) & intton
            buffer1 = buffer1 & vbCrLf & strnewtxt
        End If
        Return str
    End Function
    ''' <summary>
    ''' Counts, for one VLAN, the device's temppvst ports whose neighbour in temptbl (under the
    ''' device's ref id) also has a pvst_info row for that VLAN (forwarding) or lacks one (blocked).
    ''' </summary>
    Private Function func_tofindfwdandblkedports(ByVal spvlannum As Integer) As String
        Dim strport As String
        Dim dr, pvstdr, prdr As System.Data.OleDb.OleDbDataReader
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim devind, intblked, intfwd As Integer
        Dim rmtdev As String
        devind = functofnddevid(deviceused)

        cmd = New OleDb.OleDbCommand("select ports from temppvst where devname=? and vlannum=" & spvlannum, con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        pvstdr = cmd.ExecuteReader

        While pvstdr.Read
            strport = pvstdr(0)

            ' A port with no temptbl entry for this device counts as neither forwarding nor
            ' blocked.
            cmd = New OleDb.OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & devind, con)
            cmd.Parameters.AddWithValue("@int_name", strport)
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                rmtdev = dr(0)

                cmd = New OleDb.OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & spvlannum, con)
                cmd.Parameters.AddWithValue("@devname", rmtdev)
                prdr = cmd.ExecuteReader
                If prdr.HasRows Then
                    prdr.Read()
                    intfwd = intfwd + 1
                Else
                    intblked = intblked + 1
                End If
                prdr.Close()
            End If
            dr.Close()
        End While
        pvstdr.Close()

        ' Returns forwarding#blocked, which is 0#0 when nothing matched.
        Return intfwd & "#" & intblked
    End Function

    ''' <summary>
    ''' Counts the device's temptbl interfaces that appear in temppvst for deviceused in any VLAN;
    ''' the result builds up in the function name and is 0 when none match.
    ''' </summary>
    Private Function func_tofindblockedportforpvst(ByVal devname As String) As Integer
        Dim strport As String
        Dim dr As System.Data.OleDb.OleDbDataReader
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim devind, i, boundincr As Integer
        Dim actport() As String
        Dim ifNotfnd As Boolean
        devind = functofnddevid(deviceused)
        ' actport keeps one empty slot at its end: each read fills the last slot and grows the
        ' array, so 3 interfaces give UBound 3 and the loop stops at UBound - 1.
        ReDim actport(0)

        cmd = New OleDb.OleDbCommand("select int_name from temptbl where ref=" & devind & " order by int_name", con)
        dr = cmd.ExecuteReader
        While dr.Read
            actport(UBound(actport)) = dr(0)
            ReDim Preserve actport(UBound(actport) + 1)
        End While
        dr.Close()

        ' An interface listed twice in temptbl is queried and counted twice.
        For i = 0 To UBound(actport) - 1
            cmd = New OleDb.OleDbCommand("select ports from temppvst where devname=? and ports=?", con)
            cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cmd.Parameters.AddWithValue("@ports", actport(i))
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                func_tofindblockedportforpvst = func_tofindblockedportforpvst + 1
            End If
            dr.Close()
        Next

    End Function
    ''' <summary>
    ''' Builds the VLAN1 row: forwarding is the device's tempstp port count, blocked comes from
    ''' func_tofindblockedport, and STP Active is their sum, e.g. 3 and 2 give 5.
    ''' </summary>
    Private Function functoret_blkedandfwdport() As String

        Dim strport As String
        Dim dr As System.Data.OleDb.OleDbDataReader
        Dim cmd = New OleDb.OleDbCommand("select count(ports) from tempstp where devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        Dim intblocked, intlisten, intlearning, intfwd, intfwding, intton As Integer
        dr = cmd.ExecuteReader
        ' A count query without grouping returns one row even when nothing matches, so the row is
        ' built with 0 forwarding in that case.
        If dr.HasRows Then
            dr.Read()
            intton = dr(0)
            intfwd = intton
            intblocked = func_tofindblockedport(deviceused)
            intfwding = intfwd + intblocked
            strport = "VLAN1     " & intblocked & Space(11 - Len(CStr(intblocked))) & "0           0         " & intton & Space(13 - Len(CStr(intton))) & intfwding
        End If
        dr.Close()
        Return strport
    End Function

    ''' <summary>
    ''' Same interface walk as func_tofindblockedportforpvst, but matched against tempstp ports of
    ''' deviceused, with the same trailing empty slot in actport.
    ''' </summary>
    Private Function func_tofindblockedport(ByVal devname As String) As Integer
        Dim strport As String
        Dim dr As System.Data.OleDb.OleDbDataReader
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim devind, i, boundincr As Integer
        Dim actport() As String
        Dim ifNotfnd As Boolean
        devind = functofnddevid(deviceused)
        ReDim actport(0)

        cmd = New OleDb.OleDbCommand("select int_name from temptbl where ref=" & devind & " order by int_name", con)
        dr = cmd.ExecuteReader
        While dr.Read
            actport(UBound(actport)) = dr(0)
            ReDim Preserve actport(UBound(actport) + 1)
        End While
        dr.Close()

        For i = 0 To UBound(actport) - 1
            cmd = New OleDb.OleDbCommand("select ports from tempstp where devname=? and ports=?", con)
            cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cmd.Parameters.AddWithValue("@ports", actport(i))
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                func_tofindblockedport = func_tofindblockedport + 1
            End If
            dr.Close()
        Next

    End Function

    ''' <summary>
    ''' Turns the three stp_info flags into enabled or disabled and joins them as
    ''' uplink#backbone#portfast; with no row the result is ##, so callers still get three fields.
    ''' </summary>
    Private Function fetch_fromstptable() As String
        Dim rtpath, backbfast, status As Boolean
        Dim str As String = ""
        Dim stpstr, ufast, bfast, pfast As String
        Dim portfast As Boolean
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim dr As System.Data.OleDb.OleDbDataReader
        ufast = ""
        bfast = ""
        pfast = ""
        stpstr = ""
        cmd = New OleDb.OleDbCommand("select uplink_fast,backbone_fast,port_fast from stp_info where devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            If dr(0) = True Then
                ufast = "enabled"
            Else
                ufast = "disabled"
            End If

            If dr(1) = True Then
                bfast = "enabled"
            Else
                bfast = "disabled"
            End If
            If dr(2) = True Then
                pfast = "enabled"
            Else
                pfast = "disabled"
            End If
        End If
        dr.Close()

        stpstr = ufast & "#" & bfast & "#" & pfast
        Return stpstr
    End Function
    ''' <summary>
    ''' Reports one VLAN: a VLAN unknown to fnd_vlanexists sets response, a VLAN with one or no
    ''' pvst_info devices returns with no output, and otherwise proctosel_desport_forpvst1 runs
    ''' before display_spanningtree_pvstinfo.
    ''' </summary>
    Private Sub display_pvst_vlaninfo(ByVal vlannum As Integer)
        Dim vlanname As String
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim intvncnt As Integer
        Dim dr As System.Data.OleDb.OleDbDataReader
        If fnd_vlanexists(vlannum) Then
            cmd = New OleDb.OleDbCommand("select count(devname) from pvst_info where vlan_num=" & vlannum, con)
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                intvncnt = dr(0)
                ' More than one device must run PVST on the VLAN; the reader is closed before the
                ' early return.
                If intvncnt > 1 Then
                    Call proctosel_desport_forpvst1(vlannum)
                    Call display_spanningtree_pvstinfo(vlannum)
                Else
                    dr.Close()
                    Return
                End If
            End If
            dr.Close()
        Else
            response = "This Vlan number doesn't exist in the vlan database"
        End If
    End Sub
    ''' <summary>
    ''' Chooses between the root and non-root report for a VLAN; nothing is written when the root
    ''' lookup gives an empty name or PVST is disabled on this device for the VLAN.
    ''' </summary>
    Private Sub display_spanningtree_pvstinfo(ByVal vlannum As Integer)
        Dim enisval As Boolean
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim dr As System.Data.OleDb.OleDbDataReader
        Dim rootswitch As String
        Dim thlldevname As String
        Dim pvstinfo, macad As String
        Dim rtmacaddr, strstpdet, strarray() As String
        Dim desport() As String
        Dim ifnotfnd As Boolean
        pvstinfo = ""
        strstpdet = ""
        macad = ""
        ReDim desport(0)
        ' enisval stays False when the device has no pvst_info row for the VLAN.
        cmd = New OleDb.OleDbCommand("select sp_endis from pvst_info where devname=? and vlan_num=" & vlannum, con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            enisval = dr(0)
        End If
        dr.Close()

        ' Only the first #-field, the root device name, is used here; the whole string is passed
        ' on to the report routines.
        pvstinfo = fetch_pvstinfo_forrootswitch(vlannum)
        strarray = Split(pvstinfo, "#")
        strstpdet = strarray(0)
        If strstpdet <> "" Then
            macad = find_macaddressof_switch(strstpdet)
            ' Collects the root device's designated ports across all VLANs, again leaving one
            ' empty slot at the end of desport.
            cmd = New OleDb.OleDbCommand("select ports from temppvst where devname=? and desport=Yes", con)
            cmd.Parameters.AddWithValue("@devname", strstpdet)
            dr = cmd.ExecuteReader
            While dr.Read
                desport(UBound(desport)) = dr(0)
                ReDim Preserve desport(UBound(desport) + 1)
            End While
            If enisval Then
                ' When this device is the root it gets the root layout with the designated port
                ' list; otherwise the root's MAC and this device's own bridge details are printed.
                If strstpdet = deviceused Then
                    Call display_spanningtree_pvstinfo_fordeviceused(vlannum, pvstinfo, desport, macad)
                Else
                    Call display_spanningtree_pvstinfo_forotherdeviceused(vlannum, pvstinfo, macad)
                End If
            End If
            dr.Close()
        End If
    End Sub
    ''' <summary>
    ''' Appends the non-root report to buffer1: the root ID block with the root's priority, MAC and
    ''' timers, the bridge ID block for this device, then the root-port and designated-port lines.
    ''' </summary>
    Private Sub display_spanningtree_pvstinfo_forotherdeviceused(ByVal vlannum As Integer, ByVal strpvstinfo As String, ByVal rtmacaddr As String)
        Dim strval As String
        Dim longval As Long
        Dim inthtm, intfwt, intmxa, devind As Integer
        Dim txt As String
        Dim ifp As Long
        Dim h1, h2 As String
        devind = functofnddevid(deviceused)
        Dim rtname As String = Split(strpvstinfo, "#")(0)
        ' functofindtimedelay returns three #-fields; index 0 prints as Hello Time, index 2 as Max
        ' Age and index 1 as Forward Delay.
        Dim rttimers() As String = Split(functofindtimedelay(rtname, vlannum), "#")
        ifp = func_tofindpriority(rtname, vlannum)
        inthtm = rttimers(0)
        intfwt = rttimers(1)
        intmxa = rttimers(2)
        ' ToString("0000") pads the VLAN number to four digits, so 10 prints as VLAN0010; Cost 19
        ' and Aging Time 300 are fixed text.
        txt = "VLAN" & vlannum.ToString("0000") & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & "Root ID Priority " & ifp & vbCrLf & "Address " & rtmacaddr & vbCrLf & "Cost 19" & vbCrLf & "Hello Time " & inthtm & " sec Max Age " & intmxa & " sec Forward Delay " & intfwt & " sec"
        buffer1 = buffer1 & vbCrLf & txt
        strval = functofndmacadd(deviceused)
        longval = func_tofindpriority(deviceused, vlannum)
        Dim stimers As String
        Dim arrst() As String
        stimers = functofindtimedelay(deviceused, vlannum)
        arrst = Split(stimers, "#")
        inthtm = arrst(0)
        intfwt = arrst(1)
        intmxa = arrst(2)
        txt = "Bridge ID Priority " & longval & vbCrLf & "Address " & strval & vbCrLf & "Hello Time " & inthtm & " sec Max Age " & intmxa & " sec Forward Delay " & intfwt & " sec" & vbCrLf & "Aging Time 300"
        buffer1 = buffer1 & vbCrLf & txt

        txt = "Interface        Role    Sts   Cost  Prio.Nbr  Type"
        buffer1 = buffer1 & vbCrLf & txt
        ' Root-port lines come before designated-port lines, each preceded by a line break.
        h1 = display_rootportdet(devind, vlannum)
        buffer1 = buffer1 & vbCrLf & h1
        h2 = display_desportdet(devind, vlannum)
        buffer1 = buffer1 & vbCrLf & h2
    End Sub
    ''' <summary>
    ''' Lists this device's designated ports for the VLAN, then appends the lines from
    ''' display_otherdesportdet for the same device index and VLAN.
    ''' </summary>
    Private Function display_desportdet(ByVal tmpdevind As Integer, ByVal vlannum As Integer) As String
        Dim intpriority As Long
        Dim str As String = ""
        Dim cnt As Integer
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim dr, pvstdr, prdr As System.Data.OleDb.OleDbDataReader
        Dim strdes, rtdevname As String
        cmd = New OleDb.OleDbCommand("select ports from temppvst where devname=? and desport=Yes and vlannum=" & vlannum, con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))

        dr = cmd.ExecuteReader
        While dr.Read
            strdes = dr(0)
            ' A port without a stp_portinfo row uses priority 128.
            cmd = New OleDb.OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
            cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cmd.Parameters.AddWithValue("@ports", strdes)
            prdr = cmd.ExecuteReader
            If prdr.HasRows Then
                prdr.Read()
                intpriority = prdr(0)
            Else
                intpriority = 128
            End If
            prdr.Close()
            cnt = CStr(intpriority)
            ' cnt is the width of the priority text, so Space(10 - cnt) keeps the Type column
            ' aligned; 128 gives 7 spaces.
            cnt = Len(CStr(intpriority))

            ' The neighbour decides the role: one with a pvst_info row for the VLAN makes the port
            ' Desg FWD, otherwise Altn BLK; a port with no temptbl neighbour produces no line.
            cmd = New OleDb.OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & tmpdevind, con)
            cmd.Parameters.AddWithValue("@int_name", strdes)
            prdr = cmd.ExecuteReader

            If prdr.HasRows Then
                prdr.Read()
                rtdevname = prdr(0)
                cmd = New OleDb.OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, con)
                cmd.Parameters.AddWithValue("@devname", rtdevname)
                pvstdr = cmd.ExecuteReader
                If pvstdr.HasRows Then
                    pvstdr.Read()
                    ' The first line has no leading break and later lines are joined with vbCrLf,
                    ' e.g. P1 followed by two spaces, Desg, FWD, 19, 128, seven spaces and P2p.
                    str = str & If(str = "", "", vbCrLf) & strdes & Space(2) & "Desg    FWD   19    " & intpriority & Space(10 - cnt) & "P2p"
                Else
                    str = str & If(str = "", "", vbCrLf) & strdes & Space(2) & "Altn    BLK   19    " & intpriority & Space(10 - cnt) & "P2p"
                End If
                pvstdr.Close()
            End If
            prdr.Close()
        End While
        dr.Close()
        ' A line break is added even when str is empty, so the other designated-port text always
        ' starts on a new line.
        str = str & vbCrLf & display_otherdesportdet(tmpdevind, vlannum)
        Return str
    End Function
End Module
