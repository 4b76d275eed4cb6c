' Builds OSPF route text for the device named by deviceused, reading the OleDb tables reached
' through con, which must already be open. findospfdet first collects the device's own active OSPF
' networks. It then collects the active OSPF networks of each reachable neighbour, keeping all of
' them in four parallel arrays that go to the class A, B or C helpers to produce text. When that
' yields any text, functo_retredistforospf appends external-route lines for routes that other
' devices redistribute from the tables queried with protocol codes 'r' and 'e'.
Imports System.Net.Mail
Imports System.IO.StringReader
Imports System.IO.Directory
Imports System.Object
Imports System.IO.Path
Imports System.IO.DirectoryInfo
Imports System.IO.File
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Module Modcon


    ''' <summary>
    ''' Returns the accumulated route text, or an empty string when no entry is classified; strtmp
    ''' is only passed through to the class helpers.
    ''' </summary>
    Private Function findospfdet(ByVal strtmp As String) As String
        Dim osinterfacecmd, osinterfacecmd2, interfacecmd3 As OleDbCommand
        Dim osindr, osindr2, rindr As OleDbDataReader
        Dim srcip(), destip(), cdestip(), hstid, cnt As Integer
        Dim osdevicey, osinterfacey, osdevicey2, osinterfacey2 As String
        Dim data, observerd, iptostr(), srcbits(), destbits() As String
        Dim ip As Integer, iplist(), ipcnt, ipnet As String
        data = ""
        ipcnt = ""
        Dim addressnotexist(), autosummarz(), ripnotexist() As String
        ' The device's own networks come only from interfaces marked OSPF ('o') and active. A
        ' Nothing deviceused is sent as an empty string so the query still runs.
        osinterfacecmd = New OleDbCommand("SELECT [" & osiptbl & "].[int_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[mask]" & " " _
                                          & "FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON" & " " _
                                          & "[" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref]" & " " _
                                          & "where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o' and [" & osiptbl & "].[int_status] = yes", con)
        osinterfacecmd.Parameters.AddWithValue("?", If(deviceused, ""))
        osindr = osinterfacecmd.ExecuteReader
        ' The four arrays stay parallel: index i in each describes the same network. Each array
        ' starts with one empty slot, which the next row fills.
        ReDim Preserve iplist(0)
        ReDim Preserve addressnotexist(0)
        ReDim Preserve ripnotexist(0)
        ReDim Preserve autosummarz(0)

        Do While (osindr.Read)
            srcbits = Split(osindr(1), ".")
            destbits = Split(osindr(2), ".")
            ipcnt = CLng(srcbits(0)) And CLng(destbits(0))
            For cnt = 1 To 3
                ipcnt = ipcnt & "." & (CLng(srcbits(cnt)) And CLng(destbits(cnt)))
            Next
            iplist(UBound(iplist)) = ipcnt
            ' Local entries are tagged "NA" as their next hop and carry their own interface name;
            ' every entry starts flagged "N".
            addressnotexist(UBound(addressnotexist)) = "NA"
            ripnotexist(UBound(ripnotexist)) = osindr(0)
            autosummarz(UBound(autosummarz)) = "N"
            ' Growing the arrays after each fill leaves one empty slot at the end of every array.
            ' That is why the classification loop stops at UBound - 1.
            ReDim Preserve iplist(UBound(iplist) + 1)
            ReDim Preserve addressnotexist(UBound(addressnotexist) + 1)
            ReDim Preserve ripnotexist(UBound(ripnotexist) + 1)
            ReDim Preserve autosummarz(UBound(autosummarz) + 1)
        Loop
        osindr.Close()

        ' The second pass reads every OSPF interface of the device, whether active or not,
        ' together with its next-hop columns.
        osinterfacecmd = New OleDbCommand("SELECT [" & osiptbl & "].[int_name],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[next_hopip] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON" & " " _
                                          & "[" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref]" & " " _
                                          & "where [" & osdevtble & "].[dev_name] = ? " _
                                          & "and [" & osiptbl & "].[nw_protocol] = 'o' ", con)
        osinterfacecmd.Parameters.AddWithValue("?", If(deviceused, ""))
        osindr = osinterfacecmd.ExecuteReader

        Do While (osindr.Read)
            osinterfacey = osindr(0)
            ' Column 1 is next_hop_devname and column 3 is next_hopip. So osdevicey holds the
            ' neighbour's name and osdevicey2 holds its address.
            osdevicey = osindr(1)
            osinterfacey2 = osindr(2)
            osdevicey2 = osindr(3)
            ' Only neighbours whose next-hop address passes interfaceup_check are expanded.
            If interfaceup_check(osdevicey2) = True Then
                ' Reads the neighbour's active OSPF interfaces, except those pointing back at
                ' deviceused, so the local networks are not added a second time through the
                ' neighbour.
                osinterfacecmd2 = New OleDbCommand("SELECT [" & osiptbl & "].[int_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[mask]" & " " _
                                                   & "FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON" & " " _
                                                   & "[" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref]" & " " _
                                                   & "where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o' and [" & osiptbl & "].[next_hop_devname] <> ? and [" & osiptbl & "].[int_status] =yes", con)
                osinterfacecmd2.Parameters.AddWithValue("?", osdevicey)
                osinterfacecmd2.Parameters.AddWithValue("?", If(deviceused, ""))
                osindr2 = osinterfacecmd2.ExecuteReader
                Do While (osindr2.Read)
                    srcbits = Split(osindr2(1), ".")
                    destbits = Split(osindr2(2), ".")
                    ipcnt = CLng(srcbits(0)) And CLng(destbits(0))
                    For cnt = 1 To 3
                        ipcnt = ipcnt & "." & (CLng(srcbits(cnt)) And CLng(destbits(cnt)))
                    Next
                    iplist(UBound(iplist)) = ipcnt
                    ' Remote entries record the neighbour's next-hop address and the local
                    ' interface that leads to it. A neighbour reached over several local
                    ' interfaces adds its networks once for each of them.
                    addressnotexist(UBound(addressnotexist)) = osdevicey2
                    ripnotexist(UBound(ripnotexist)) = osinterfacey
                    autosummarz(UBound(autosummarz)) = "N"
                    ReDim Preserve iplist(UBound(iplist) + 1)
                    ReDim Preserve addressnotexist(UBound(addressnotexist) + 1)
                    ReDim Preserve ripnotexist(UBound(ripnotexist) + 1)
                    ReDim Preserve autosummarz(UBound(autosummarz) + 1)
                Loop
                osindr2.Close()
            End If
        Loop
        osindr.Close()

        ' Only entries whose flag is still "N" when reached are handed on, and the complete arrays
        ' go to the helper on each call.
        For hstid = 0 To UBound(iplist) - 1
            If autosummarz(hstid) = "N" Then
                observerd = iplist(hstid)
                iptostr = Split(iplist(hstid), ".")
                ip = iptostr(0)
                ' The split uses the first octet. 1-127 is class A and passes only that octet.
                ' 128-191 is class B and passes two octets, such as "172.16". 192-223 is class C
                ' and passes three. A first octet of 0, or of 224 and above, produces nothing.
                If ip > 0 And ip < 128 Then
                    ' Each helper result is prefixed with a line break, so non-empty output begins
                    ' with vbCrLf.
                    data = data & vbCrLf & condfor_classAipadd(iplist, autosummarz, ripnotexist, addressnotexist, ip, strtmp)
                ElseIf ip > 127 And ip < 192 Then
                    ipnet = iptostr(0) & "." & iptostr(1)
                    data = data & vbCrLf & condfor_classBipadd(iplist, autosummarz, ripnotexist, addressnotexist, ipnet, strtmp)
                ElseIf ip > 191 And ip < 224 Then
                    ipnet = iptostr(0) & "." & iptostr(1) & "." & iptostr(2)
                    data = data & vbCrLf & condfor_classCipadd(iplist, autosummarz, ripnotexist, addressnotexist, ipnet, strtmp)
                End If
            End If
        Next
        ' Redistributed routes are added only when at least one OSPF network produced text.
        If data <> "" Then
            Dim redistdata = functo_retredistforospf()
            data = data & vbCrLf & redistdata
        End If

        Return data
    End Function

    ''' <summary>
    ''' Builds external-route lines from other devices' redistribution rows with protocol 'o', using
    ''' the first matching 'r' or 'e' route of each such device.
    ''' </summary>
    Private Function functo_retredistforospf() As String
        Dim rdevno As Integer
        Dim str, ospfdata, redistdata, ripnotexistonint, ipnotexistonint, ipofint, area As String
        Dim subnet, autosumm, redistifneeded, redistellong, redistelshort As Boolean
        Dim rrinr, rinr, eigrpripinr As OleDbDataReader
        Dim rricmd, ricmd, eigrpricmd As OleDbCommand
        Dim observerd, iptostr(), devnoofint, hpdevname, redistint As String
        Dim osnet, redhrip As String
        str = ""
        redistint = ""
        redhrip = ""
        ' The device number is the first column of the device's row in rdevtble. With no row it
        ' stays 0, and the next query then excludes only ref 0.
        rricmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        rricmd.Parameters.AddWithValue("?", If(deviceused, ""))
        rrinr = rricmd.ExecuteReader()
        If rrinr.HasRows = True Then
            rrinr.Read()
            rdevno = rrinr(0)
        End If
        rrinr.Close()

        ' Rows owned by deviceused are skipped, so only routes redistributed by other devices
        ' appear.
        rricmd = New OleDbCommand("select * from redist_tbl where nw_protocol='o' and ref<>" & rdevno, con)
        rrinr = rricmd.ExecuteReader()
        Do While (rrinr.Read)

            ' Column 7 selects the 'r' table and column 8 the 'e' table; when both are set, only
            ' the first branch runs.
            redistifneeded = rrinr(7)
            redistelshort = rrinr(8)
            ' rdevno is reused here to hold the redistributing device's number from column 10,
            ' which keys both lookups below.
            rdevno = rrinr(10)

            If redistifneeded = True Then
                ' Takes only the first route of that device that has known addresses and whose
                ' next hop is not deviceused.
                rricmd = New OleDbCommand("select int_name,ip,mask,next_hop_devname,next_hop_intname,next_hopip,next_hopmask from " & riptbl & " " _
                                          & "where nw_protocol='r' and ip<>'UA' and next_hopip<>'UA' and ref=" & rdevno & " and next_hop_devname<>?", con)
                rricmd.Parameters.AddWithValue("?", If(deviceused, ""))
                rinr = rricmd.ExecuteReader()
                If rinr.HasRows = True Then
                    rinr.Read()
                    ' subnetanding computes the advertised network from the next hop's address and
                    ' mask. The first and second octets of that address drive the heading below.
                    ospfdata = subnetanding(rinr(5), rinr(6))
                    iptostr = Split(rinr(5), ".")
                    ipofint = iptostr(0)
                    area = iptostr(1)
                    hpdevname = rinr(3)
                    ' The "via" address and interface come from the first interface on the same
                    ' device that does not face the route's next-hop device. If there is none,
                    ' redistint and redhrip keep the values from an earlier row, or stay empty.
                    rricmd = New OleDbCommand("select int_name,ip from " & riptbl & " " _
                                                  & "where ref=" & rdevno & " and ip<>'UA' and next_hop_devname<>?", con)
                    rricmd.Parameters.AddWithValue("?", hpdevname)
                    eigrpripinr = rricmd.ExecuteReader()
                    If eigrpripinr.HasRows = True Then
                        eigrpripinr.Read()
                        redistint = eigrpripinr(0)
                        redhrip = eigrpripinr(1)
                    End If
                    eigrpripinr.Close()
                    If ipofint > 0 And ipofint < 128 Then
                        str = str & Space(6) & ipofint & ".0.0.0 is subnetted, 1 subnets " & vbCrLf & "O E2      " & ospfdata & " [170/284160] via " & redhrip & " " & redistint
                    ElseIf ipofint > 127 And ipofint < 192 Then
                        str = str & Space(6) & ipofint & "." & area & ".0.0 is subnetted, 1 subnets " & vbCrLf & "O E2      " & ospfdata & " [170/284160] via " & redhrip & " " & redistint
                    ElseIf ipofint > 191 And ipofint < 224 Then
                        str = str & Space(6) & ospfdata & " is subnetted, 1 subnets " & vbCrLf & "O E2      " & ospfdata & " [170/284160] via " & redhrip & " " & redistint
                    End If
                End If
                rinr.Close()
            ElseIf redistelshort = True Then
                rricmd = New OleDbCommand("select int_name,ip,mask,next_hop_devname,next_hop_intname,next_hopip,next_hopmask from " & eiiptbl & " " _
                                          & "where nw_protocol='e' and ip<>'UA' and next_hopip<>'UA' and ref=" & rdevno & " and next_hop_devname<>?", con)
                rricmd.Parameters.AddWithValue("?", If(deviceused, ""))

                rinr = rricmd.ExecuteReader()
                If rinr.HasRows = True Then
                    rinr.Read()
                    ospfdata = subnetanding(rinr(5), rinr(6))
                    iptostr = Split(rinr(5), ".")
                    ipofint = iptostr(0)
                    area = iptostr(1)
                    hpdevname = rinr(3)
                    rricmd = New OleDbCommand("select int_name,ip from " & eiiptbl & " " _
                                                  & "where ref=" & rdevno & " and ip<>'UA' and next_hop_devname<>?", con)
                    rricmd.Parameters.AddWithValue("?", hpdevname)
                    eigrpripinr = rricmd.ExecuteReader()
                    If eigrpripinr.HasRows = True Then
                        eigrpripinr.Read()
                        redistint = eigrpripinr(0)
                        redhrip = eigrpripinr(1)
                    End If
                    eigrpripinr.Close()
                    If ipofint > 0 And ipofint < 128 Then
                        str = str & Space(6) & ipofint & ".0.0.0 is subnetted, 1 subnets " & vbCrLf & "O E2      " & ospfdata & " [170/284160] via " & redhrip & " " & redistint
                    ElseIf ipofint > 127 And ipofint < 192 Then
                        str = str & Space(6) & ipofint & "." & area & ".0.0 is subnetted, 1 subnets " & vbCrLf & "O E2      " & ospfdata & " [170/284160] via " & redhrip & " " & redistint
                    ElseIf ipofint > 191 And ipofint < 224 Then
                        str = str & Space(6) & ospfdata & " is subnetted, 1 subnets " & vbCrLf & "O E2      " & ospfdata & " [170/284160] via " & redhrip & " " & redistint
                    End If
                End If
                rinr.Close()
            End If
        Loop
        rrinr.Close()
        ' Returns an empty string when no redistribution row yields a route.
        Return str
    End Function

End Module
