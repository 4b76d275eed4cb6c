' Builds a text report resembling a switch's spanning-tree status for the device named by the
' shared deviceused value and writes it into the shared buffer1. Working tables are read through
' the shared connection con: temptbl holds link rows keyed by a device index, tempstp holds each
' device's port roles (root switch, root port, designated port), and stp_info, pvst_info and
' stp_portinfo hold timers and priorities. proctosel_desport and its helpers fill tempstp from the
' root switch outward, so it has to run before display_spanningtree_vlaninfo reads the roles back.
' Missing or zero settings fall back to the standard spanning-tree defaults: hello 2, forward
' delay 15, max age 20, bridge priority 32768, port priority 128.
Imports System.Data.OleDb

Partial Module Modcon
    ''' <summary>
    ''' For each link of device brdgdev_ind whose neighbour is not 'UA', inserts a temppvst row
    ''' marking that local interface of brdgdevname as a root-switch designated port for spvlannum,
    ''' and collects the neighbour names. The returned array always keeps one empty trailing slot,
    ''' so two links give a length-3 array with indices 0 and 1 filled. A neighbour reached over two
    ''' links appears twice.
    ''' </summary>
    Private Function insert_pvsttable(ByVal brdgdev_ind As Integer, ByVal brdgdevname As String, ByVal spvlannum As Integer) As String()
        Dim mycommand As OleDbCommand
        Dim myread As OleDbDataReader
        Dim strsw(0) As String
        mycommand = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & brdgdev_ind & " and next_hop_devname<>'UA'", con)
        myread = mycommand.ExecuteReader
        Do While myread.Read
            ' The name goes into the current last slot; the ReDim at the end of the loop then
            ' opens a new empty slot.
            strsw(UBound(strsw)) = myread(1)
            ' True is joined into the SQL text, so both flags are literals, while the device name
            ' and interface are positional parameters bound in the order they are added.
            mycommand = New OleDbCommand("insert into temppvst(rootswitch,devname,ports,desport,vlannum) values(" & True & ",?,?," & True & "," & spvlannum & ")", con)
            mycommand.Parameters.AddWithValue("?", If(brdgdevname, ""))
            mycommand.Parameters.AddWithValue("?", myread(0).ToString())
            mycommand.ExecuteNonQuery()
            ReDim Preserve strsw(UBound(strsw) + 1)
        Loop
        myread.Close()
        Return strsw
    End Function
    ''' <summary>
    ''' Returns the vlan_name of the first pvst_info row for deviceused and vlannum, or an empty
    ''' string when there is none; a Nothing deviceused is bound as an empty string.
    ''' </summary>
    Private Function functoret_vlanname(ByVal vlannum As Integer) As String
        Dim mycommand As OleDbCommand
        Dim myread As OleDbDataReader
        Dim vlanname As String
        vlanname = ""
        mycommand = New OleDbCommand("select vlan_name from pvst_info where vlan_num=" & vlannum & " and devname=?", con)
        mycommand.Parameters.AddWithValue("?", If(deviceused, ""))
        myread = mycommand.ExecuteReader
        If myread.HasRows Then
            myread.Read()
            vlanname = myread(0)
        End If
        myread.Close()
        Return vlanname
    End Function
    ''' <summary>
    ''' Resolves deviceused to a device index and reports whether vlan_info has a row for VLAN vnum
    ''' on that device. VLAN 1 is always reported as existing.
    ''' </summary>
    Private Function fnd_vlanexists(ByVal vnum As Integer) As Boolean
        Dim mycommand As OleDbCommand
        Dim devind As Integer = 0
        Dim myread As OleDbDataReader
        ' The table name in rdevtble is spliced into the SQL text, while the device name is passed
        ' as a parameter.
        mycommand = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        mycommand.Parameters.AddWithValue("?", If(deviceused, ""))
        myread = mycommand.ExecuteReader
        If myread.HasRows Then
            myread.Read()
            devind = myread(0)
        Else
            myread.Close()
            ' Fallback lookup: column 0 of the device row is used as the index. If both lookups
            ' miss, devind stays 0 and the vlan_info query runs with ref_dev=0.
            mycommand = New OleDbCommand("select * from device where Device_Name = ?", con)
            mycommand.Parameters.AddWithValue("?", If(deviceused, ""))
            myread = mycommand.ExecuteReader
            If myread.HasRows Then
                myread.Read()
                devind = myread(0)
            End If
            myread.Close()
        End If
        myread.Close()
        ' The VLAN 1 shortcut comes after the device lookup, so those queries run even for VLAN 1.
        If vnum = 1 Then
            Return True
        End If
        mycommand = New OleDbCommand("select * from vlan_info where vlan_num=" & vnum & " and ref_dev=" & devind, con)
        myread = mycommand.ExecuteReader
        If myread.HasRows Then
            myread.Read()
            fnd_vlanexists = True
        Else
            fnd_vlanexists = False
        End If
        myread.Close()

    End Function
    ''' <summary>
    ''' Fills buffer1 with a root-bridge section, then port lines. When deviceused is the root
    ''' switch, buffer1 is replaced and only its designated ports are listed. Otherwise text is
    ''' appended: a bridge section built from deviceused's own timers, then root port lines, then
    ''' designated and blocked lines. Nothing is written when tempstp has no root switch.
    ''' </summary>
    Private Sub display_spanningtree_vlaninfo(Optional ByVal vlannum As Integer = 0)
        Dim tmpcontent, macaddar, tmp As String
        Dim pric, secc, prt, tmpp As Integer
        Dim strrootswitch, strport As String
        Dim strdatainfo() As String
        Dim intRPpriority As Long
        Dim strdesports() As String
        Dim strinfo As String
        Dim swpriority As Long
        Dim tmppriority As Long
        Dim tmparr() As String
        Dim devind As Integer
        strrootswitch = ""
        macaddar = ""
        ReDim strdesports(0)

        ' The '#' string is name#hello#forward#maxage#priority, so pric is hello, secc is forward
        ' delay and prt is max age. With no root switch it is "#0#0#0#0", so Split still yields
        ' five fields.
        strinfo = functoret_rootswitchdet()
        strdatainfo = Split(strinfo, "#")
        strrootswitch = strdatainfo(0)
        pric = strdatainfo(1)
        secc = strdatainfo(2)
        prt = strdatainfo(3)
        swpriority = strdatainfo(4)
        If Not strrootswitch = "" Then
            macaddar = find_macaddressof_switch(strrootswitch)
            strdesports = functoret_desportinterfaces(strrootswitch)
            ' Only this branch assigns buffer1 outright; the other branch appends to whatever
            ' buffer1 already holds.
            If strrootswitch = deviceused Then
                tmpcontent = "VLAN0001" & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & _
                        "Root ID Priority " & swpriority & vbCrLf & "Address " & macaddar & vbCrLf & _
                        "Cost 19" & vbCrLf & "Hello Time " & pric & " sec Max Age " & prt & " sec Forward Delay " & secc & " sec"
                buffer1 = tmpcontent

                tmpcontent = "Interface        Role    Sts   Cost  Prio.Nbr  Type"
                buffer1 = buffer1 & vbCrLf & tmpcontent
                ' Stops at UBound - 1 to skip the empty trailing slot the helper always leaves.
                For i As Integer = 0 To UBound(strdesports) - 1
                    strport = strdesports(i)
                    intRPpriority = functo_retportpriority(strrootswitch, strport)
                    tmpp = intRPpriority
                    ' tmpp is the digit count of the priority, which sets the padding after it.
                    tmpp = Len(CStr(tmpp))
                    ' With priority 128 (3 digits), Space(7) follows it, so "P2p" starts in the
                    ' same column as for any other priority.
                    tmpcontent = strport & Space(2) & "Desg    FWD   19    " & intRPpriority & Space(10 - tmpp) & "P2p"
                    buffer1 = buffer1 & vbCrLf & tmpcontent & vbCrLf

                Next i
            Else
                ' This index of deviceused selects the temptbl rows used later for the
                ' blocked-port lines.
                devind = functofnddevid(deviceused)
                tmpcontent = "VLAN0001" & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & _
                        "Root ID Priority " & swpriority & vbCrLf & "Address " & macaddar & vbCrLf & _
                        "Cost 19" & vbCrLf & "Hello Time " & pric & " sec Max Age " & prt & " sec Forward Delay " & secc & " sec"
                buffer1 = buffer1 & vbCrLf & tmpcontent
                ' tmpcontent is reused here to hold deviceused's MAC address for the bridge
                ' section.
                tmpcontent = functofndmacadd(deviceused)
                tmppriority = func_tofindpriority(deviceused)
                ' The helper returns hello#forward#maxage, so the assignments below keep pric,
                ' secc and prt meaning the same as in the root section.
                tmp = functofindtimedelay(deviceused)
                tmparr = Split(tmp, "#")
                pric = tmparr(0)
                secc = tmparr(1)
                prt = tmparr(2)
                tmpcontent = "Bridge ID Priority " & tmppriority & vbCrLf & "Address " & tmpcontent & vbCrLf & _
                "Hello Time " & pric & " sec Max Age " & prt & " sec Forward Delay " & secc & " sec" & vbCrLf & "Aging Time 300"

                buffer1 = buffer1 & vbCrLf & tmpcontent
                tmpcontent = "Interface        Role    Sts   Cost  Prio.Nbr  Type"
                buffer1 = buffer1 & vbCrLf & tmpcontent

                ' Each returned line already starts with vbCrLf, so joining with another vbCrLf
                ' leaves an empty line after the header.
                tmp = functoretrootportdet()
                buffer1 = buffer1 & vbCrLf & tmp

                tmp = functoretdesportdet(devind)
                buffer1 = buffer1 & vbCrLf & tmp & vbCrLf
            End If
        End If


    End Sub
    ''' <summary>
    ''' Builds the port lines for deviceused in two passes. First, every tempstp designated port
    ''' becomes a "Desg FWD" line. Then every interface of device tmpdevind in temptbl is checked,
    ''' and any with no tempstp row for deviceused becomes an "NDP BLK" line. Ports holding any role
    ''' in tempstp are therefore never shown as blocked. tmpdevind is expected to be deviceused's
    ''' own index.
    ''' </summary>
    Private Function functoretdesportdet(ByVal tmpdevind As Integer) As String
        Dim mycommand As OleDbCommand
        Dim myread, myread1 As OleDbDataReader
        Dim prt, ret As String
        Dim pricval, tt As Integer
        Dim intportpriority As Long
        Dim strdesports() As String
        ret = ""
        ' Each line is built with a leading vbCrLf, so the result is an empty string when no rows
        ' match.
        mycommand = New OleDbCommand("select ports from tempstp where devname=? and desport=Yes", con)
        mycommand.Parameters.AddWithValue("?", If(deviceused, ""))
        myread = mycommand.ExecuteReader
        Do While myread.Read
            prt = myread(0)
            mycommand = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
            mycommand.Parameters.AddWithValue("?", If(deviceused, ""))
            mycommand.Parameters.AddWithValue("?", prt)
            myread1 = mycommand.ExecuteReader
            If myread1.HasRows Then
                myread1.Read()
                intportpriority = myread1(0)
            Else
                ' 128 is used when stp_portinfo has no entry for this port.
                intportpriority = 128
            End If
            myread1.Close()
            pricval = intportpriority
            pricval = Len(CStr(pricval))
            ret = ret & vbCrLf & prt & Space(2) & "Desg    FWD   19    " & intportpriority & Space(10 - pricval) & "P2p"

        Loop
        myread.Close()
        ' The ordering by int_name fixes the order of the ports' lines in ret.
        mycommand = New OleDbCommand("select int_name from temptbl where ref=" & tmpdevind & " order by int_name", con)
        myread = mycommand.ExecuteReader
        ' The list keeps an empty trailing slot; unlike the 'UA' filters elsewhere, this query
        ' includes every interface of the device.
        ReDim strdesports(0)
        Do While myread.Read
            strdesports(UBound(strdesports)) = myread(0)
            ReDim Preserve strdesports(UBound(strdesports) + 1)
        Loop
        myread.Close()
        ' Stops at UBound - 1 to skip the trailing empty slot.
        For tt = 0 To UBound(strdesports) - 1
            mycommand = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
            mycommand.Parameters.AddWithValue("?", If(deviceused, ""))
            mycommand.Parameters.AddWithValue("?", strdesports(tt))
            myread = mycommand.ExecuteReader
            If myread.HasRows Then
                myread.Read()
                intportpriority = myread(0)
            Else
                intportpriority = 128
            End If
            myread.Close()
            pricval = intportpriority
            pricval = Len(CStr(pricval))
            mycommand = New OleDbCommand("select ports from tempstp where devname=? and ports=?", con)
            mycommand.Parameters.AddWithValue("?", If(deviceused, ""))
            mycommand.Parameters.AddWithValue("?", strdesports(tt))
            myread = mycommand.ExecuteReader
            ' Absence from tempstp, with any role, is what marks the interface as blocked.
            If Not myread.HasRows Then
                myread.Read()
                ret = ret & vbCrLf & strdesports(tt) & Space(2) & "NDP     BLK   19    " & intportpriority & Space(10 - pricval) & "P2p"

            End If
            myread.Close()
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Returns one "RP FWD" line for each tempstp port of deviceused flagged as a root port, using
    ''' the same priority lookup, 128 default and column padding as the designated lines. Returns an
    ''' empty string when there is none.
    ''' </summary>
    Private Function functoretrootportdet() As String
        Dim mycommand As OleDbCommand
        Dim myread, myread1 As OleDbDataReader
        Dim prt, ret As String
        Dim pricval As Integer
        Dim intportpriority As Long
        ret = ""
        mycommand = New OleDbCommand("select ports from tempstp where devname=? and rootport=Yes", con)
        mycommand.Parameters.AddWithValue("?", If(deviceused, ""))
        myread = mycommand.ExecuteReader
        Do While myread.Read
            prt = myread(0)
            mycommand = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
            mycommand.Parameters.AddWithValue("?", If(deviceused, ""))
            mycommand.Parameters.AddWithValue("?", prt)
            myread1 = mycommand.ExecuteReader
            If myread1.HasRows Then
                myread1.Read()
                intportpriority = myread1(0)
            Else
                intportpriority = 128
            End If
            myread1.Close()
            pricval = intportpriority
            pricval = Len(CStr(pricval))
            ret = ret & vbCrLf & prt & Space(2) & "RP      FWD   19    " & intportpriority & Space(10 - pricval) & "P2p"

        Loop
        myread.Close()
        Return ret
    End Function
    ''' <summary>
    ''' Returns "hello#forward#maxage" from the first stp_info row when vlannum is 0, or from the
    ''' first pvst_info row for that VLAN otherwise. A stored 0 is replaced by its default: stored
    ''' values 0, 10, 0 give "2#10#20". With no row the result is "2#15#20".
    ''' </summary>
    Private Function functofindtimedelay(ByVal tdevname As String, Optional ByVal vlannum As Integer = 0) As String
        Dim mycommand As OleDbCommand
        Dim myread As OleDbDataReader
        Dim ret As String
        Dim fact, hell, maxact As Integer
        If vlannum = 0 Then
            mycommand = New OleDbCommand("select hello_time,forward_time,max_age from stp_info where devname=?", con)
            mycommand.Parameters.AddWithValue("?", If(tdevname, ""))
            myread = mycommand.ExecuteReader
            If myread.HasRows Then
                myread.Read()
                hell = myread(0)
                fact = myread(1)
                maxact = myread(2)
                If hell = 0 Then
                    hell = 2
                End If
                If fact = 0 Then
                    fact = 15
                End If
                If maxact = 0 Then
                    maxact = 20
                End If
                ret = hell & "#" & fact & "#" & maxact
                functofindtimedelay = ret
            Else
                ret = 2 & "#" & 15 & "#" & 20
                functofindtimedelay = ret
            End If
            myread.Close()
        Else
            mycommand = New OleDbCommand("select hello_time,forward_time,max_age from pvst_info where devname=? and vlan_num=" & vlannum, con)
            mycommand.Parameters.AddWithValue("?", If(tdevname, ""))
            myread = mycommand.ExecuteReader
            If myread.HasRows Then
                myread.Read()
                hell = myread(0)
                fact = myread(1)
                maxact = myread(2)
                If hell = 0 Then
                    hell = 2
                End If
                If fact = 0 Then
                    fact = 15
                End If
                If maxact = 0 Then
                    maxact = 20
                End If
                ret = hell & "#" & fact & "#" & maxact
                functofindtimedelay = ret
            Else
                ret = 2 & "#" & 15 & "#" & 20
                functofindtimedelay = ret
            End If
            myread.Close()
        End If
    End Function
    ''' <summary>
    ''' Returns switch_priority from stp_info when vlannum is 0, or from pvst_info for that VLAN
    ''' otherwise. With no row, ret is never assigned and the result is Nothing, not 32768;
    ''' concatenated into display text, it shows as empty.
    ''' </summary>
    Private Function func_tofindpriority(ByVal tdevname As String, Optional ByVal vlannum As Integer = 0)
        Dim mycommand As OleDbCommand
        Dim myread As OleDbDataReader
        Dim ret

        If vlannum = 0 Then
            mycommand = New OleDbCommand("select switch_priority from stp_info where devname=?", con)
            mycommand.Parameters.AddWithValue("?", If(tdevname, ""))
            myread = mycommand.ExecuteReader
            If myread.HasRows Then
                myread.Read()

                ret = myread(0)
            End If
            myread.Close()
        Else
            mycommand = New OleDbCommand("select switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, con)
            mycommand.Parameters.AddWithValue("?", If(tdevname, ""))
            myread = mycommand.ExecuteReader
            If myread.HasRows Then
                myread.Read()
                ret = myread(0)

            End If
            myread.Close()
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Returns the first stp_portinfo priority for this device and port, or 128 when there is no
    ''' entry. Nothing arguments are bound as empty strings.
    ''' </summary>
    Private Function functo_retportpriority(ByVal strdevname As String, ByVal ports As String) As Long
        Dim mycommand As OleDbCommand
        Dim myread As OleDbDataReader
        Dim intportpriority As Long
        mycommand = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
        mycommand.Parameters.AddWithValue("?", If(strdevname, ""))
        mycommand.Parameters.AddWithValue("?", If(ports, ""))
        myread = mycommand.ExecuteReader
        If myread.HasRows Then
            myread.Read()
            intportpriority = myread(0)
            myread.Close()
            Return intportpriority
        Else
            intportpriority = 128
            myread.Close()
            Return intportpriority
        End If
    End Function
    ''' <summary>
    ''' Lists strdevname's designated ports from tempstp, with an empty trailing slot, so callers
    ''' loop to UBound - 1. With no rows, the result is a one-element array holding Nothing.
    ''' </summary>
    Private Function functoret_desportinterfaces(ByVal strdevname As String) As String()
        Dim mycommand As OleDbCommand
        Dim myread As OleDbDataReader
        Dim strretval(0) As String
        mycommand = New OleDbCommand("select ports from tempstp where devname=? and desport=Yes", con)
        mycommand.Parameters.AddWithValue("?", If(strdevname, ""))
        myread = mycommand.ExecuteReader
        Do While myread.Read
            strretval(UBound(strretval)) = myread(0)
            ReDim Preserve strretval(UBound(strretval) + 1)
        Loop
        myread.Close()
        Return strretval
    End Function
    ''' <summary>
    ''' Returns name#hello#forward#maxage#priority for the first tempstp row flagged as root switch.
    ''' With no stp_info row, it uses 2, 15, 20 and 32768. Zero timers get their defaults, but a
    ''' stored priority is used as is, even 0. With no root row, it returns "#0#0#0#0".
    ''' </summary>
    Private Function functoret_rootswitchdet() As String
        Dim mycommand As OleDbCommand
        Dim myread, myread1 As OleDbDataReader
        Dim pric, secc, prt As Integer
        Dim strrootswitch As String
        Dim swpriority As Long
        strrootswitch = ""
        mycommand = New OleDbCommand("select devname from tempstp where rootswitch=yes", con)
        myread = mycommand.ExecuteReader
        If myread.HasRows Then
            myread.Read()
            strrootswitch = myread(0)
            mycommand = New OleDbCommand("select hello_time,forward_time,max_age,switch_priority from stp_info where devname=?", con)
            mycommand.Parameters.AddWithValue("?", strrootswitch)
            myread1 = mycommand.ExecuteReader
            If myread1.HasRows Then
                myread1.Read()
                pric = myread1(0)
                secc = myread1(1)
                prt = myread1(2)
                If pric = 0 Then
                    pric = 2
                End If
                If secc = 0 Then
                    secc = 15
                End If
                If prt = 0 Then
                    prt = 20
                End If
                swpriority = myread1(3)
            Else
                pric = 2
                prt = 20
                secc = 15
                swpriority = 32768
            End If
            myread1.Close()
        End If
        myread.Close()
        Return strrootswitch & "#" & pric & "#" & secc & "#" & prt & "#" & swpriority
    End Function

    ''' <summary>
    ''' Rebuilds tempstp from scratch. It takes the root switch from functofind_rootswitch and walks
    ''' each neighbour of the root through its non-'UA' links, ordered by neighbour name. A link
    ''' back to the root is that neighbour's root port. A link to another root neighbour goes to
    ''' insertupdatestptbl. A link to a device further out goes to insertupdate_desportdet.
    ''' </summary>
    Private Sub proctosel_desport()
        Dim tdevname As String
        Dim tid, tind As Integer
        tdevname = ""
        Dim mycommand As OleDbCommand
        Dim myread As OleDbDataReader
        Dim t1, t2 As String
        Dim fondflag As Boolean
        Dim nxtindex As Integer = 0
        Dim fctarr() As String
        Dim nxthop As String = ""
        Dim rootswit As String
        Dim tarr() As String
        ' Clearing first keeps roles from an earlier run from mixing with this one; all later
        ' inserts depend on an empty table.
        mycommand = New OleDbCommand("delete * from tempstp", con)
        mycommand.ExecuteNonQuery()
        remove_redundant_connection()
        rootswit = functofind_rootswitch()
        tarr = Split(rootswit, "#")
        ' The name is taken only when the string contains at least one '#'. Otherwise tdevname
        ' stays empty and nothing is inserted.
        If UBound(tarr) > 0 Then
            tdevname = tarr(0)
        End If
        tid = functofnddevid(tdevname)
        If Not tdevname = "" Then
            ReDim fctarr(0)
            fctarr = functo_retnexthopdevnames(tid, tdevname)

            ' The neighbour list keeps an empty trailing slot, hence UBound - 1.
            For i As Integer = 0 To UBound(fctarr) - 1
                nxtindex = functofnddevid(fctarr(i))
                mycommand = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & nxtindex & " and next_hop_devname<>'UA' order by next_hop_devname", con)
                myread = mycommand.ExecuteReader
                Do While myread.Read
                    fondflag = False
                    nxthop = myread(1)

                    If nxthop = tdevname Then
                        ' Marks the interface on neighbour fctarr(i) that faces the root as that
                        ' neighbour's root port.
                        mycommand = New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", con)
                        mycommand.Parameters.AddWithValue("?", If(fctarr(i), ""))
                        mycommand.Parameters.AddWithValue("?", myread(0).ToString())
                        mycommand.ExecuteNonQuery()
                    Else
                        For j As Integer = 0 To UBound(fctarr) - 1
                            If nxthop = fctarr(j) Then
                                ' Both sides are passed as "device#interface", for example "A#p1"
                                ' and "B#p2", for a link between two neighbours of the root.
                                t1 = fctarr(i) & "#" & myread(0)
                                t2 = nxthop & "#" & myread(2)
                                insertupdatestptbl(t1, t2)
                                fondflag = True
                                Exit For
                            End If
                        Next
                        If Not fondflag Then
                            ' The index of the farther device selects whose links
                            ' insertupdate_desportdet scans.
                            tind = functofnddevid(myread(1))
                            insertupdate_desportdet(tind, fctarr(i), fctarr, nxthop)

                        End If
                    End If

                Loop
                myread.Close()
            Next
        End If

    End Sub
    ''' <summary>
    ''' Scans the links of the farther device tmpdevind. For every link to one of the root's
    ''' neighbours in tmpdevname, it records that neighbour's priority and MAC address in parallel
    ''' arrays, one entry per link. For links back to tmpdevname1, it marks that neighbour-side
    ''' interface as designated in tempstp. Both arrays end with an empty slot and are passed on to
    ''' checkfor_priorityandmacaddress.
    ''' </summary>
    Private Sub insertupdate_desportdet(ByVal tmpdevind As Integer, ByVal tmpdevname1 As String, ByVal tmpdevname() As String, ByVal tmpnxthopdevname As String)
        Dim mycommand As OleDbCommand
        Dim myread As OleDbDataReader
        Dim t1 As String = ""
        Dim strmacadd() As String
        Dim intpriori(0) As Long
        ReDim strmacadd(0)
        mycommand = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & tmpdevind & " and next_hop_devname<>'UA' order by next_hop_devname", con)
        myread = mycommand.ExecuteReader
        Do While myread.Read
            ' Loops to UBound - 1 because tmpdevname keeps an empty trailing slot; Exit For
            ' records each link once.
            For i As Integer = 0 To UBound(tmpdevname) - 1
                If myread(1) = tmpdevname(i) Then
                    intpriori(UBound(intpriori)) = findswitchpriority(myread(1))
                    ReDim Preserve intpriori(UBound(intpriori) + 1)
                    strmacadd(UBound(strmacadd)) = functofndmacadd(myread(1))
                    ReDim Preserve strmacadd(UBound(strmacadd) + 1)
                    Exit For
                End If
            Next
            If myread(1) = tmpdevname1 Then
                ' The row stores next_hop_devname (equal to tmpdevname1 here) with
                ' next_hop_intname, so the designated port belongs to tmpdevname1, not tmpdevind.
                mycommand = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
                mycommand.Parameters.AddWithValue("?", myread(1).ToString())
                mycommand.Parameters.AddWithValue("?", myread(2).ToString())
                mycommand.ExecuteNonQuery()
            End If

        Loop
        myread.Close()
        checkfor_priorityandmacaddress(intpriori, strmacadd, tmpdevname1, tmpdevind, tmpnxthopdevname)
    End Sub
End Module
