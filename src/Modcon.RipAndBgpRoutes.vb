' Builds routing-configuration text for the device named in deviceused, reading its RIP or BGP
' interface rows over the shared connection con. Each function first collects the networks of the
' device's own active interfaces, then, for every row whose next-hop IP passes interfaceup_check,
' collects the active networks of that neighbour device. The collected networks go into four
' parallel arrays: network, next-hop IP or "NA", local interface name, and a status flag. Each
' flagged network is then sent by address class to the condfor_class helpers, and the output lines
' are joined with CRLF.
Imports System.Data.OleDb
Imports System
Imports Microsoft.VisualBasic


Partial Module Modcon

    ''' <summary>
    ''' Returns the RIP configuration text for deviceused, or an empty string when no collected
    ''' network has a first octet from 1 to 223.
    ''' </summary>
    Private Function findriproute(ByVal strtmp As String) As String
        Dim cmd As OleDbCommand
        Dim dtrdev, dtrrouterint As OleDbDataReader
        Dim a() As String
        Dim test1(), test2 As String
        Dim tester, tester1() As String
        Dim intstat() As String
        Dim netip(), netmask(), intname() As String
        Dim i As Integer
        Dim routing As String
        Dim nullinfor, nexthopdev, nexthopint, devname As String
        Dim c1, c4 As String

        nullinfor = ""
        routing = ""
        ' The positional ? is bound to deviceused, and only rows with nw_protocol 'r' and an
        ' active int_status are read.
        cmd = New OleDbCommand("SELECT [" & riptbl & "].[int_name]," & _
               "[" & riptbl & "].[ip]," & "[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & _
               riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & _
               "].[dev_name] = ? and [" & riptbl & "].[nw_protocol] = 'r' and [" & _
               riptbl & "].[int_status] = yes ", con)
        cmd.Parameters.AddWithValue("?", deviceused)

        dtrdev = cmd.ExecuteReader
        ' Each array starts with one empty slot. Every row fills the last slot and then grows the
        ' array, so the top slot is always empty and the later loop stops at UBound - 1.
        ReDim Preserve netip(0)
        ReDim Preserve netmask(0)
        ReDim Preserve intname(0)
        ReDim Preserve intstat(0)
        While dtrdev.Read
            a = Split(dtrdev(1), ".")
            tester1 = Split(dtrdev(2), ".")
            routing = (a(0) And tester1(0))
            For i = 1 To 3
                routing = routing & "." & (a(i) And tester1(i))
            Next i
            netip(UBound(netip)) = routing
            ' "NA" marks a directly connected network. Neighbour-learned entries store the
            ' next-hop IP in this slot instead.
            netmask(UBound(netmask)) = "NA"
            intname(UBound(intname)) = dtrdev(0)
            intstat(UBound(intstat)) = "N"
            ReDim Preserve netip(UBound(netip) + 1)
            ReDim Preserve netmask(UBound(netmask) + 1)
            ReDim Preserve intname(UBound(intname) + 1)
            ReDim Preserve intstat(UBound(intstat) + 1)
        End While
        dtrdev.Close()
        ' This reads every RIP row of the device, whatever its int_status, so that each next hop
        ' can be checked separately.
        cmd = New OleDbCommand("SELECT [" & riptbl & "].[int_name]," & _
                        "[" & riptbl & "].[next_hop_devname]," & "[" & riptbl & "].[next_hop_intname]," & "[" & riptbl & _
                        "].[next_hopip] FROM " & rdevtble & " INNER JOIN " & _
                        riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & _
                       "].[dev_name] = ? and [" & riptbl & "].[nw_protocol] = 'r' ", con)
        cmd.Parameters.AddWithValue("?", deviceused)

        dtrdev = cmd.ExecuteReader
        While dtrdev.Read
            devname = dtrdev(0)
            nexthopdev = dtrdev(1)
            nexthopint = dtrdev(2)
            c4 = dtrdev(3)
            ' Only neighbours whose next-hop IP passes interfaceup_check add their networks.
            If interfaceup_check(c4) = True Then
                ' This selects the neighbour's own active RIP interfaces, except those whose next
                ' hop is deviceused. That leaves out the link back to this device.
                cmd = New OleDbCommand("SELECT [" & riptbl & "].[int_name]," & _
                          "[" & riptbl & "].[ip]," & _
                          "[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & _
                         riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & _
                         "].[dev_name] = ? and [" & riptbl & "].[nw_protocol] = 'r' and [" & riptbl & _
                         "].[next_hop_devname] <> ? and [" & riptbl & "].[int_status] = yes", con)
                ' OleDb binds ? by position, so nexthopdev must be added before deviceused to
                ' match dev_name and then next_hop_devname.
                cmd.Parameters.AddWithValue("?", nexthopdev)
                cmd.Parameters.AddWithValue("?", deviceused)

                dtrrouterint = cmd.ExecuteReader
                While dtrrouterint.Read
                    a = Split(dtrrouterint(1), ".")
                    tester1 = Split(dtrrouterint(2), ".")
                    routing = (a(0) And tester1(0))
                    For i = 1 To 3
                        routing = routing & "." & (a(i) And tester1(i))
                    Next i
                    netip(UBound(netip)) = routing
                    netmask(UBound(netmask)) = c4
                    ' The local interface name from the outer row is stored, not the neighbour's,
                    ' so the entry records which local interface reaches that network.
                    intname(UBound(intname)) = devname
                    intstat(UBound(intstat)) = "N"
                    ReDim Preserve netip(UBound(netip) + 1)
                    ReDim Preserve netmask(UBound(netmask) + 1)
                    ReDim Preserve intname(UBound(intname) + 1)
                    ReDim Preserve intstat(UBound(intstat) + 1)
                End While
                dtrrouterint.Close()
            End If
        End While
        dtrdev.Close()

        ' Only filled slots are visited. With no rows the upper bound is 0, and the loop does not
        ' run.
        For i = 0 To UBound(netip) - 1
            If intstat(i) = "N" Then
                tester = netip(i)
                test1 = Split(netip(i), ".")
                test2 = test1(0)
                ' test2 is a string compared with numbers, so it is converted to a number. A first
                ' octet of 0 or 224 and above matches no branch and adds nothing.
                If (test2 > 0 And test2 < 128) Then 'class a
                    nullinfor = nullinfor & vbCrLf & condfor_classAipadd(netip, intstat, intname, netmask, test2, strtmp)
                ElseIf (test2 > 127 And test2 < 192) Then  'class b
                    ' For class B, the helper gets the first two octets as a prefix, for example
                    ' "172.16".
                    test2 = test1(0) & "." & test1(1)
                    nullinfor = nullinfor & vbCrLf & condfor_classBipadd(netip, intstat, intname, netmask, test2, strtmp)
                ElseIf (test2 > 191 And test2 < 224) Then 'class c
                    test2 = test1(0) & "." & test1(1) & "." & test1(2)
                    nullinfor = nullinfor & vbCrLf & condfor_classCipadd(netip, intstat, intname, netmask, test2, strtmp)
                End If
            End If
        Next i
        ' The text from functo_retredistforrip is appended only when at least one class branch
        ' produced output.
        If nullinfor <> "" Then
            c1 = functo_retredistforrip()
            nullinfor = nullinfor & vbCrLf & c1
        End If


        ' The result starts with a CRLF, because each piece is added after a line break.
        findriproute = nullinfor


    End Function

    ''' <summary>
    ''' This follows the same steps as findriproute, using the BGP tables and protocol 'b', with
    ''' int_status compared with 1 rather than yes.
    ''' </summary>
    Private Function findbgproute(ByVal strtmp As String) As String
        Dim cmd As OleDbCommand
        Dim dtrdev, dtrrouterint As OleDbDataReader
        Dim i, classetest As Integer
        Dim a(), test1() As String
        Dim intstat() As String
        Dim networkadd(), maskadd(), intname() As String
        Dim ipadd1, ipadd2() As String
        Dim routing As String
        Dim nullinfor, nexthopdev, nexthopint, devname, c4 As String

        nullinfor = ""
        routing = ""

        cmd = New OleDbCommand("SELECT [" & bgpiptbl & "].[int_name]," & _
               "[" & bgpiptbl & "].[ip_add]," & "[" & bgpiptbl & "].[mask_add] FROM " & bgpdevtbl & " INNER JOIN " & _
               bgpiptbl & " ON [" & bgpdevtbl & "].[dev_no]=[" & bgpiptbl & "].[ref] where [" & bgpdevtbl & _
                           "].[dev_name] = ? and [" & bgpiptbl & "].[nw_protocol] = 'b' and [" & bgpiptbl & _
                           "].[int_status] = 1 ", con)
        cmd.Parameters.AddWithValue("?", deviceused)

        dtrdev = cmd.ExecuteReader
        ' This sets up the same one-spare-slot array layout as the RIP version, so the class loop
        ' again stops at UBound - 1.
        ReDim Preserve networkadd(0)
        ReDim Preserve maskadd(0)
        ReDim Preserve intname(0)
        ReDim Preserve intstat(0)
        While dtrdev.Read
            a = Split(dtrdev(1), ".")
            test1 = Split(dtrdev(2), ".")
            routing = (a(0) And test1(0))
            For i = 1 To 3
                routing = routing & "." & (a(i) And test1(i))
            Next i
            networkadd(UBound(networkadd)) = routing
            maskadd(UBound(maskadd)) = "NA"
            intname(UBound(intname)) = dtrdev(0)
            intstat(UBound(intstat)) = "N"
            ReDim Preserve networkadd(UBound(networkadd) + 1)
            ReDim Preserve maskadd(UBound(maskadd) + 1)
            ReDim Preserve intname(UBound(intname) + 1)
            ReDim Preserve intstat(UBound(intstat) + 1)
        End While
        dtrdev.Close()
        ' This reads every BGP row of the device so that each next-hop IP can be checked for
        ' reachability.
        cmd = New OleDbCommand("SELECT [" & bgpiptbl & "].[int_name]," & _
               "[" & bgpiptbl & "].[next_hop_devname]," & "[" & _
               bgpiptbl & "].[next_hop_intname]," & "[" & bgpiptbl & _
               "].[next_hopip] FROM " & bgpdevtbl & " INNER JOIN " & _
               bgpiptbl & " ON [" & bgpdevtbl & "].[dev_no]=[" & bgpiptbl & _
               "].[ref] where [" & bgpdevtbl & _
               "].[dev_name] = ? and [" & bgpiptbl & "].[nw_protocol] = 'b' ", con)
        cmd.Parameters.AddWithValue("?", deviceused)

        dtrdev = cmd.ExecuteReader
        While dtrdev.Read
            devname = dtrdev(0)
            nexthopdev = dtrdev(1)
            nexthopint = dtrdev(2)
            c4 = dtrdev(3)
            If interfaceup_check(c4) = True Then
                ' This gets the neighbour's active BGP interfaces except those pointing back to
                ' deviceused. The parameter order below must match the two ? marks.
                cmd = New OleDbCommand("SELECT [" & bgpiptbl & "].[int_name]," & _
                                       "[" & bgpiptbl & "].[ip_add]," & _
                                       "[" & bgpiptbl & "].[mask_add] FROM " & bgpdevtbl & " INNER JOIN " & _
                                      bgpiptbl & " ON [" & bgpdevtbl & "].[dev_no]=[" & bgpiptbl & "].[ref] where [" & bgpdevtbl & _
                                       "].[dev_name] = ? and [" & bgpiptbl & _
                                       "].[nw_protocol] = 'b' and [" & bgpiptbl & _
                                       "].[next_hop_devname] <> ? and [" & bgpiptbl & _
                                       "].[int_status] = 1  ", con)
                cmd.Parameters.AddWithValue("?", nexthopdev)
                cmd.Parameters.AddWithValue("?", deviceused)

                dtrrouterint = cmd.ExecuteReader
                While dtrrouterint.Read
                    a = Split(dtrrouterint(1), ".")
                    test1 = Split(dtrrouterint(2), ".")
                    routing = (a(0) And test1(0))
                    For i = 1 To 3
                        routing = routing & "." & (a(i) And test1(i))
                    Next i
                    networkadd(UBound(networkadd)) = routing
                    ' This slot holds the next-hop IP the network was learned through. Own
                    ' interfaces hold "NA".
                    maskadd(UBound(maskadd)) = c4
                    intname(UBound(intname)) = devname
                    intstat(UBound(intstat)) = "N"
                    ReDim Preserve networkadd(UBound(networkadd) + 1)
                    ReDim Preserve maskadd(UBound(maskadd) + 1)
                    ReDim Preserve intname(UBound(intname) + 1)
                    ReDim Preserve intstat(UBound(intstat) + 1)
                End While
                dtrrouterint.Close()
            End If
        End While
        dtrdev.Close()


        For i = 0 To UBound(networkadd) - 1
            If intstat(i) = "N" Then
                ipadd1 = networkadd(i)
                ipadd2 = Split(networkadd(i), ".")
                ' The first octet becomes an Integer here. A non-numeric octet throws.
                classetest = ipadd2(0)
                If (classetest > 0 And classetest < 128) Then 'class a
                    ' Unlike the RIP version, the class A branch passes the Integer first octet
                    ' rather than a string.
                    nullinfor = nullinfor & vbCrLf & condfor_classAipadd(networkadd, intstat, intname, maskadd, classetest, strtmp)
                ElseIf (classetest > 127 And classetest < 192) Then  'class b
                    ipadd1 = ipadd2(0) & "." & ipadd2(1)
                    nullinfor = nullinfor & vbCrLf & condfor_classBipadd(networkadd, intstat, intname, maskadd, ipadd1, strtmp)
                ElseIf (classetest > 191 And classetest < 224) Then 'class c
                    ipadd1 = ipadd2(0) & "." & ipadd2(1) & "." & ipadd2(2)
                    nullinfor = nullinfor & vbCrLf & condfor_classCipadd(networkadd, intstat, intname, maskadd, ipadd1, strtmp)
                End If
            End If
        Next i
        ' As in findriproute, the closing text comes from functo_retredistforrip and is appended
        ' only when there is other output.
        If nullinfor <> "" Then
            ipadd1 = functo_retredistforrip()
            nullinfor = nullinfor & vbCrLf & ipadd1
        End If
        ' This returns an empty string when nothing matched, otherwise CRLF-separated lines with a
        ' leading line break.
        findbgproute = nullinfor
    End Function


End Module
