' Builds console-style text for the current device (deviceused): an IP CEF summary and an ipconfig
' /all listing, both read from OleDb tables over the shared connection con. The CEF path starts in
' proctodisp_ipcefsummarydet. It resets the module arrays stripaddarr and deviceinfoarr, then sums
' prefix counts from its neighbours' addresses (fetch_negipnetworkaddrdet1_forcefsummary) and from
' the neighbours' own neighbours (fetchotheripsofthe_nexthopdev1_forcefsummary and its _1_
' helper), and writes the text to buffer1. The ipconfig path starts in proctodisp_ipconfigall,
' which reads the host's pcipv4prop row. When that row is missing it falls back to
' dispdefipv4prop, which uses the device's addressed interface and the gateway from
' functoretdefgateadd. Small helpers split interface names and render dotted values in binary.
Imports System.Data.OleDb

Partial Module Modcon

    ''' <summary>
    ''' Puts a space between an interface's type and number for three shapes: "interface X" with two
    ''' tokens, "interface X point-to-point", and "show interfaces X" other than trunk, both with
    ''' three tokens. Any other input is returned unchanged. The split falls just before the
    ''' character preceding the first "/", else the first ".", else before the last character.
    ''' Example: in "interface fa0/1" the "/" is at 14, so Mid from 13 gives "0/1" and the result is
    ''' "interface fa 0/1". For "interface fa10/1" the result is "interface fa1 0/1", since only one
    ''' character before the separator moves.
    ''' </summary>
    Private Function functoret_interfacecombination(ByVal qrec As String) As String
        Dim pos As Integer
        Dim pos1 As Integer
        Dim strtmpstrarr() As String
        Dim strtmpintname As String
        Dim strtmpintnum As String
        Dim strrettmpintname As String

        ' Splitting on a single space means repeated spaces create empty tokens and raise UBound,
        ' which sends the input to the unchanged branches.
        strtmpstrarr = Split(qrec, " ")
        If (UBound(strtmpstrarr) > 0) Then
            If (UBound(strtmpstrarr) = 1) Then
                If (strtmpstrarr(0) = "interface") Then
                    strtmpintname = qrec
                    pos = InStr(strtmpintname, "/")
                    pos1 = InStr(strtmpintname, ".")
                    If (pos > 0) Then
                        strtmpintnum = Mid(strtmpintname, pos - 1)
                        ' The name part is the whole input minus the number part's length, so the
                        ' two parts always rejoin to the original text plus one space.
                        strrettmpintname = Left(strtmpintname, Len(strtmpintname) - Len(strtmpintnum))
                    ElseIf (pos1 > 0) Then
                        strtmpintnum = Mid(strtmpintname, pos1 - 1)
                        strrettmpintname = Left(strtmpintname, Len(strtmpintname) - Len(strtmpintnum))
                    Else
                        ' With no "/" or ".", the last character alone is the number, e.g.
                        ' "interface lo0" becomes "interface lo 0".
                        strrettmpintname = Left(strtmpintname, Len(strtmpintname) - 1)
                        strtmpintnum = Right(strtmpintname, 1)
                    End If
                    strrettmpintname = strrettmpintname & " " & strtmpintnum
                Else
                    strrettmpintname = qrec
                End If
            ElseIf (UBound(strtmpstrarr) = 2) Then
                If (strtmpstrarr(0) = "interface" And strtmpstrarr(2) = "point-to-point") Then
                    strtmpintname = qrec
                    ' The separator is searched in the whole line, so the number part keeps
                    ' everything after it. For example, "interface s0/0 point-to-point" becomes
                    ' "interface s 0/0 point-to-point".
                    pos = InStr(strtmpintname, "/")
                    pos1 = InStr(strtmpintname, ".")
                    If (pos > 0) Then
                        strtmpintnum = Mid(strtmpintname, pos - 1)
                        strrettmpintname = Left(strtmpintname, Len(strtmpintname) - Len(strtmpintnum))
                    ElseIf (pos1 > 0) Then
                        strtmpintnum = Mid(strtmpintname, pos1 - 1)
                        strrettmpintname = Left(strtmpintname, Len(strtmpintname) - Len(strtmpintnum))
                    Else
                        strrettmpintname = Left(strtmpintname, Len(strtmpintname) - 1)
                        strtmpintnum = Right(strtmpintname, 1)
                    End If
                    strrettmpintname = strrettmpintname & " " & strtmpintnum

                ElseIf (strtmpstrarr(0) = "show" And strtmpstrarr(1) = "interfaces" And strtmpstrarr(2) <> "trunk" And UBound(strtmpstrarr) = 2) Then
                    strtmpintname = qrec
                    pos = InStr(strtmpintname, "/")
                    pos1 = InStr(strtmpintname, ".")
                    If (pos > 0) Then
                        strtmpintnum = Mid(strtmpintname, pos - 1)
                        strrettmpintname = Left(strtmpintname, Len(strtmpintname) - Len(strtmpintnum))
                    ElseIf (pos1 > 0) Then
                        strtmpintnum = Mid(strtmpintname, pos1 - 1)
                        strrettmpintname = Left(strtmpintname, Len(strtmpintname) - Len(strtmpintnum))
                    Else
                        strrettmpintname = Left(strtmpintname, Len(strtmpintname) - 1)
                        strtmpintnum = Right(strtmpintname, 1)
                    End If
                    strrettmpintname = strrettmpintname & " " & strtmpintnum

                Else
                    strrettmpintname = qrec
                End If
            Else
                strrettmpintname = qrec
            End If
        Else
            strrettmpintname = qrec
        End If
        Return strrettmpintname
    End Function

    Private Function functo_convert_hexadecimalto_binary(ByVal strtmpipadd As String) As String
        Dim strTemp1 As String
        Dim strarr1() As String
        Dim str1 As String

        strTemp1 = ""
        strarr1 = Split(strtmpipadd, ".")
        For Each str1 In strarr1
            strTemp1 = strTemp1 & System.Convert.ToString(CInt(str1), 2).PadLeft(8, "0"c) & " "
        Next
        ' Removes the space left after the last group.
        strTemp1 = RTrim(strTemp1)
        Return strTemp1
    End Function

    ''' <summary>
    ''' Splits a fixed string: the first space token "111-TRIAL-question?" is split on "-", and its
    ''' third segment, "question?", is shown in a message box. A token with fewer than three hyphen
    ''' segments would throw at index 2.
    ''' </summary>
    Private Sub codeforsqllight()
        Dim tmpqstr As String = "111-TRIAL-question? 111"
        Dim tmprecarr() As String
        Dim tmprecarr1() As String
        Dim tmpselcnt2 As String

        tmprecarr = Split(tmpqstr, " ")
        tmprecarr1 = Split(tmprecarr(0), "-")
        tmpselcnt2 = tmprecarr1(2)

        MsgBox(tmpselcnt2)

    End Sub

    ''' <summary>
    ''' Builds the CEF summary text for deviceused and stores it in buffer1. The prefix count adds
    ''' neighbour addresses from interfaces passing checkmplsenabled to addresses found one hop
    ''' further out. The device's own interface networks go into stripaddarr but are not counted.
    ''' </summary>
    Private Sub proctodisp_ipcefsummarydet()
        Dim recindex As Integer
        Dim readintname As String
        Dim readneghopdevname As String
        Dim tmpnwaddcnt As Integer
        Dim fetchroutdevid As Integer
        Dim readrouter As Boolean
        Dim readip As String
        Dim readmask As String
        Dim readpcip As String
        Dim tmpipcefsummary As String

        readpcip = ""
        readmask = ""
        tmpnwaddcnt = 0
        ' Both module arrays restart with one empty slot. The helpers append by writing the last
        ' slot and growing it by one. This reset means deviceinfoarr, which checkipaddfinalrepeat
        ' receives, holds only pairs from this run.
        ReDim stripaddarr(0)
        ReDim deviceinfoarr(0)
        fetchroutdevid = functoret_devnumfrom_routdevtable(deviceused)
        ' 'UA' marks an interface with no next hop, so only interfaces with a neighbour are read.
        Dim cmd As OleDbCommand = New OleDbCommand("select int_name,next_hop_devname,next_hopip from " & riptbl & " where ref=" & fetchroutdevid & " and next_hop_devname<>'UA'", con)
        Dim recset As OleDbDataReader = cmd.ExecuteReader()
        Do While recset.Read()
            readintname = recset(0)
            ' Only interfaces that checkmplsenabled accepts contribute. The helper appends their
            ' neighbour's addresses to stripaddarr and returns how many it added.
            readrouter = checkmplsenabled(recset(0), fetchroutdevid, deviceused)

            If (readrouter = True) Then
                readneghopdevname = recset(1)
                readpcip = recset(2)
                tmpnwaddcnt = tmpnwaddcnt + fetch_negipnetworkaddrdet1_forcefsummary(readneghopdevname, readpcip, readintname)
            End If
        Loop
        recset.Close()

        ' The device's own addressed interfaces are reduced with subnetanding and appended to
        ' stripaddarr, without changing tmpnwaddcnt.
        cmd = New OleDbCommand("select ip,mask from " & riptbl & " where ref=" & fetchroutdevid & " and ip<>'UA'", con)
        recset = cmd.ExecuteReader()
        Do While recset.Read()
            readip = recset(0)
            readmask = recset(1)
            readip = subnetanding(readip, readmask)
            stripaddarr(UBound(stripaddarr)) = readip
            ' Growing after each write leaves an empty trailing slot, so the array always has one
            ' more entry than the number of addresses stored.
            ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)
        Loop
        recset.Close()

        ' Runs after stripaddarr holds both neighbour and own network addresses, and adds the
        ' second-hop count.
        recindex = fetchotheripsofthe_nexthopdev1_forcefsummary()
        tmpnwaddcnt = tmpnwaddcnt + recindex
        ' With a zero count, check_ipcefenabled alone picks between the one-line enabled banner
        ' and "% CEF not running". A nonzero count always prints the full block. With 5 prefixes,
        ' for example, it reads "5 prefixes (5/0 fwd/non-fwd)" and "(5 entries at this epoch)".
        If (tmpnwaddcnt = 0 And check_ipcefenabled(deviceused) = True) Then
            tmpipcefsummary = "IPv4(CEF is enabled And running)"
        Else
            If (tmpnwaddcnt = 0 And check_ipcefenabled(deviceused) = False) Then
                tmpipcefsummary = "% CEF not running"
            Else
                tmpipcefsummary = "IPv4(CEF is enabled And running)" & vbCrLf & _
                "VRF Default:" & vbCrLf & _
                CStr(tmpnwaddcnt) & " prefixes (" & CStr(tmpnwaddcnt) & "/0 fwd/non-fwd)" & vbCrLf & _
                "Table id 0, 1 resets" & vbCrLf & _
                "Database epoch: 0 (" & CStr(tmpnwaddcnt) & " entries at this epoch)"
            End If
        End If
        buffer1 = tmpipcefsummary & vbCrLf

    End Sub

    ''' <summary>
    ''' Counts addresses reachable through each neighbour's other neighbours. For every neighbour of
    ''' deviceused, it lists that neighbour's next hops other than deviceused and sums the counts
    ''' from fetchotheripsofthe_nexthopdev1_1_forcefsummary for each one.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev1_forcefsummary() As Integer
        Dim cmd As OleDbCommand
        Dim fetchroutdevid As Integer
        Dim totalfetchroutdevid As Integer
        Dim recset As OleDbDataReader
        Dim tmpnwaddcnt As Integer = 0
        Dim strreadrec As String
        Dim strtmparr() As String
        Dim gotintname As String
        Dim gotnexhopdevname As String
        Dim gotip As String
        Dim arryotherinfo(0) As String

        fetchroutdevid = functoret_devnumfrom_routdevtable(deviceused)
        cmd = New OleDbCommand("select int_name,next_hop_devname,next_hopip from " & riptbl & " where ref=" & fetchroutdevid & " and next_hop_devname<>'UA'", con)

        recset = cmd.ExecuteReader()
        Do While recset.Read()
            ' Each row is joined with "#" and split again below, so a "#" inside a field would
            ' shift the fields.
            strreadrec = recset(0) & "#" & recset(1) & "#" & recset(2)
            arryotherinfo(UBound(arryotherinfo)) = strreadrec
            ReDim Preserve arryotherinfo(UBound(arryotherinfo) + 1)
        Loop
        recset.Close()

        Dim initcnt As Integer
        Dim recmaxcnt As Integer

        initcnt = 0
        ' Subtracting 1 skips the empty trailing slot. With no rows this gives -1, so the loop
        ' does not run.
        recmaxcnt = UBound(arryotherinfo) - 1
        For initcnt = 0 To recmaxcnt
            strtmparr = Split(arryotherinfo(initcnt), "#")
            gotintname = strtmparr(0)
            gotnexhopdevname = strtmparr(1)
            gotip = strtmparr(2)
            totalfetchroutdevid = functoret_devnumfrom_routdevtable(gotnexhopdevname)
            ' Excluding deviceused stops the path from leading straight back to the device being
            ' summarised. A Nothing deviceused is sent as "".
            cmd = New OleDbCommand("select next_hop_devname from " & riptbl & " where ref=" & totalfetchroutdevid & " and next_hop_devname<>'UA'  and next_hop_devname<>?", con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            recset = cmd.ExecuteReader()
            Do While recset.Read()
                strreadrec = recset(0)
                tmpnwaddcnt = tmpnwaddcnt + fetchotheripsofthe_nexthopdev1_1_forcefsummary(gotintname, gotip, strreadrec)
            Loop
            recset.Close()
        Next
        Return tmpnwaddcnt

    End Function

    ''' <summary>
    ''' Counts one second-hop device's addresses. Each addressed interface becomes a network
    ''' address, or the host address for a loopback. It is counted once when checknegipexistalready
    ''' and checkipaddfinalrepeat both return False for it, paired with the neighbour address
    ''' strdevip1.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev1_1_forcefsummary(ByVal strint1 As String, ByVal strdevip1 As String, ByVal strtmpnxthopdev As String) As Integer
        Dim cmd As OleDbCommand
        Dim totalfetchroutdevid As Integer
        Dim tmpnwaddcnt As Integer = 0
        Dim recset As OleDbDataReader
        Dim readintname As String
        Dim readip As String
        Dim readmask As String
        Dim genmplslabel1 As Integer
        Dim genmplslabel2 As Integer

        totalfetchroutdevid = functoret_devnumfrom_routdevtable(strtmpnxthopdev)
        cmd = New OleDbCommand("select int_name,ip,mask from " & riptbl & " where ref=" & totalfetchroutdevid & " and ip<>'UA'", con)
        recset = cmd.ExecuteReader()
        Do While recset.Read()
            readintname = recset(0)
            readip = recset(1)
            readmask = recset(2)
            ' The "LOOPBACK" test is case-insensitive and matches anywhere in the name. Loopbacks
            ' keep their host address, while other interfaces are masked to their network.
            If (InStr(UCase(readintname), "LOOPBACK") > 0) Then
                readip = readip
            Else
                readip = subnetanding(readip, readmask)
            End If

            ' Only addresses for which checknegipexistalready returns False are recorded or
            ' counted.
            If (checknegipexistalready(readip) = False) Then
                genmplslabel1 = generatempls_label()
                genmplslabel2 = generatempls_label()
                If (checkipaddfinalrepeat(deviceinfoarr, readip, strdevip1) = False) Then
                    tmpnwaddcnt = tmpnwaddcnt + 1
                End If
                ' The "address#neighbour address" pair is recorded whether or not it was counted.
                ' As a result, deviceinfoarr holds every such pair seen since the reset in
                ' proctodisp_ipcefsummarydet.
                deviceinfoarr(UBound(deviceinfoarr)) = readip & "#" & strdevip1
                ReDim Preserve deviceinfoarr(UBound(deviceinfoarr) + 1)

            End If
        Loop
        recset.Close()
        Return tmpnwaddcnt
    End Function

    ''' <summary>
    ''' Collects a neighbour device's addresses for the CEF count. Each interface row that
    ''' checkmplsenabled accepts and that has an address other than "UA" is appended to stripaddarr
    ''' and adds one. No repeat check is made here, so equal addresses are counted separately.
    ''' </summary>
    Private Function fetch_negipnetworkaddrdet1_forcefsummary(ByVal strnegdevname As String, ByVal strnegip As String, ByVal strdevintname As String) As Integer
        Dim tmpnwaddcnt As Integer
        Dim cmd As OleDbCommand
        Dim fetchrotdevid As Integer
        Dim recset As OleDbDataReader
        Dim genmplslabel1 As Integer
        Dim genmplslabel2 As Integer
        Dim readip As String = ""
        Dim readmask As String
        Dim negdevip As String = ""

        tmpnwaddcnt = 0

        fetchrotdevid = functoret_devnumfrom_routdevtable(strnegdevname)
        ' Selecting all columns makes the positional reads below depend on riptbl's column order.
        ' A Nothing strnegip is sent as "".
        cmd = New OleDbCommand("select * from " & riptbl & " where ref=" & fetchrotdevid & " and ip<>?", con)
        cmd.Parameters.AddWithValue("?", If(strnegip, ""))
        recset = cmd.ExecuteReader()
        Do While recset.Read()
            ' Column 2 is passed to checkmplsenabled and tested for "LOOPBACK", column 3 supplies
            ' the address and column 4 the mask.
            If (checkmplsenabled(recset(2), fetchrotdevid, strnegdevname) = True) Then
                readip = recset(2)
                negdevip = recset(3)
                readmask = recset(4)
                Dim strreadint As String
                strreadint = recset(5)
                If (negdevip <> "UA") Then
                    genmplslabel1 = generatempls_label()
                    genmplslabel2 = generatempls_label()
                    If (InStr(UCase(readip), "LOOPBACK") > 0) Then
                        negdevip = negdevip
                    Else
                        ' Non-loopback addresses are masked to their network address before being
                        ' stored.
                        negdevip = subnetanding(negdevip, readmask)
                    End If

                    stripaddarr(UBound(stripaddarr)) = negdevip
                    ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)
                    tmpnwaddcnt = tmpnwaddcnt + 1
                End If
            End If
        Loop
        recset.Close()
        Return tmpnwaddcnt
    End Function

    ''' <summary>
    ''' Returns an ipconfig /all style listing for deviceused when its platform is "PC" or "Wireless
    ''' PC". The platform selects the adapter heading and description. For any other platform no
    ''' Return is reached, so the function returns Nothing.
    ''' </summary>
    Public Function proctodisp_ipconfigall() As String
        Dim tmpdevtype As String
        Dim tmpmacaddstr As String
        Dim cmd As OleDbCommand
        Dim dhcpalloc As Boolean
        Dim readmacaddstr As String
        Dim readpcip As String
        Dim readmask As String
        Dim readdefaultgate As String
        Dim readdhcpserver As String
        Dim readdhcpservaddr As String
        Dim readconnnotusedns As String
        Dim readipconfigDNS1 As String
        Dim readipconfigDNS2 As String
        Dim recset As OleDbDataReader
        Dim tmpdhcpalloc As String
        Dim tmpipconfigall As String
        Dim readconnnotusedns1 As String
        Dim readdevdesc As String

        readmacaddstr = ""
        readconnnotusedns1 = ""
        readdhcpserver = ""

        tmpdevtype = fetchdevplatform(deviceused)
        If (tmpdevtype = "PC") Then
            readmacaddstr = "Ethernet adapter Local Area Connection:"
            readconnnotusedns1 = "Wired Network Adapter"
            readdhcpserver = "UA"
        ElseIf (tmpdevtype = "Wireless PC") Then
            readmacaddstr = "Wireless LAN adapter Wireless Network Connection:"
            readconnnotusedns1 = "Wireless Network Adapter"
            readdhcpserver = "UA"
        End If

        If ((tmpdevtype = "PC" Or tmpdevtype = "Wireless PC")) Then
            ' Only the first row for the host is used, and its fields are read by column position.
            ' Reordering pcipv4prop's columns therefore changes the listing.
            cmd = New OleDbCommand("select * from pcipv4prop where hostname=?", con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            recset = cmd.ExecuteReader()
            If (recset.HasRows = True) Then
                recset.Read()
                readconnnotusedns = recset(1)
                tmpmacaddstr = recset(9)
                readpcip = recset(2)
                readmask = recset(3)
                readdefaultgate = recset(4)
                readdhcpservaddr = recset(5)
                readipconfigDNS1 = recset(6)
                ' The column value is converted to Boolean and printed as "Yes" or "No" in the
                ' DHCP Enabled line.
                dhcpalloc = recset(7)
                readdevdesc = recset(5)
                readipconfigDNS2 = recset(6)
                If (dhcpalloc = True) Then
                    tmpdhcpalloc = "Yes"
                Else
                    tmpdhcpalloc = "No"
                End If

                tmpipconfigall = readmacaddstr & vbCrLf & _
                  "Host Name .....................: " & readconnnotusedns & vbCrLf & _
                  "Connection-specific DNS Suffix.: " & vbCrLf & _
                   "Description ...................: " & readconnnotusedns1 & vbCrLf & _
                          "Physical Address ..............: " & tmpmacaddstr & vbCrLf & _
                          "DHCP Enabled ..................: " & tmpdhcpalloc & vbCrLf & _
                          "IPv4 Address ..................: " & readpcip & vbCrLf & _
                           "Subnet Mask ...................: " & readmask & vbCrLf & _
                           "Default Gateway ...............: " & readdefaultgate & vbCrLf & _
                           "DHCP Server ...................: " & readdhcpserver & vbCrLf & _
                           "DNS Server1 ...................: " & readdevdesc & vbCrLf & _
                          "DNS Server2 ...................: " & readipconfigDNS2

                recset.Close()
            Else
                recset.Close()
                ' With no pcipv4prop row, the listing is built from the device's interface table
                ' instead.
                tmpipconfigall = dispdefipv4prop(readmacaddstr, readconnnotusedns1)
            End If
            Return tmpipconfigall
        End If

    End Function

    ''' <summary>
    ''' Builds the fallback listing from the device's first row in riptbl that has an address,
    ''' taking IP, mask and physical address from it. DHCP is always "No", and the DHCP and DNS
    ''' servers are always "-".
    ''' </summary>
    Private Function dispdefipv4prop(ByVal strtext As String, ByVal strdes As String) As String
        Dim fetchdevid As Integer
        Dim readdefgateadd As String
        Dim cmd As OleDbCommand
        Dim recset As OleDbDataReader
        Dim tmpipconfigall As String

        fetchdevid = fetchdeviceid()
        readdefgateadd = functoretdefgateadd()
        ' The placeholder gateway values "Unassigned", "UA" and "" are shown as "-".
        If (readdefgateadd = "Unassigned" Or readdefgateadd = "" Or readdefgateadd = "UA") Then
            readdefgateadd = "-"
        End If
        ' There is no ORDER BY, so the interface used is whichever addressed row the provider
        ' returns first.
        cmd = New OleDbCommand("select ip,mask,mac_addr from " & riptbl & " where ref=" & fetchdevid & " and ip<>'UA'", con)
        recset = cmd.ExecuteReader()
        If (recset.HasRows = True) Then
            recset.Read()
            tmpipconfigall = strtext & vbCrLf & _
                           "Host Name .....................: " & deviceused & vbCrLf & _
                           "Connection-specific DNS Suffix.: " & vbCrLf & _
                            "Description ...................: " & strdes & vbCrLf & _
                           "Physical Address ..............: " & recset(2) & vbCrLf & _
                           "DHCP Enabled ..................: " & "No" & vbCrLf & _
                           "IPv4 Address ..................: " & recset(0) & vbCrLf & _
                           "Subnet Mask ...................: " & recset(1) & vbCrLf & _
                           "Default Gateway ...............: " & readdefgateadd & vbCrLf & _
                           "DHCP Server ...................: " & "-" & vbCrLf & _
                           "DNS Server1 ...................: " & "-" & vbCrLf & "DNS Server2 ...................: " & "-"
        Else
            ' With no addressed interface, every field is "-", including the gateway that was
            ' looked up.
            tmpipconfigall = strtext & vbCrLf & _
                 "Host Name .....................: " & deviceused & vbCrLf & _
                 "Connection-specific DNS Suffix.: " & vbCrLf & _
                  "Description ...................: " & strdes & vbCrLf & _
                 "Physical Address ..............: " & "-" & vbCrLf & _
                 "DHCP Enabled ..................: " & "No" & vbCrLf & _
                 "IPv4 Address ..................: " & "-" & vbCrLf & _
                 "Subnet Mask ...................: " & "-" & vbCrLf & _
                 "Default Gateway ...............: " & "-" & vbCrLf & _
                 "DHCP Server ...................: " & "-" & vbCrLf & _
                 "DNS Server1 ...................: " & "-" & vbCrLf & "DNS Server2 ...................: " & "-"
        End If
        recset.Close()
        Return tmpipconfigall
    End Function

    ''' <summary>
    ''' Returns the address that issues DHCP leases for the device category. A PC uses the first
    ''' server row in dhcpserver_tbl. A Wireless PC uses the local address of the access point it
    ''' connects to. Lookups with no match give "-". Any other category leaves the result
    ''' unassigned, so Nothing is returned.
    ''' </summary>
    Private Function functoretdhcpservadd(ByVal devcat As String) As String
        Dim devissueaddr As String
        Dim cmd As OleDbCommand
        Dim recset As OleDbDataReader
        Dim readconndev As String
        Dim fetchdevid As Integer

        readconndev = ""
        If (devcat = "PC") Then
            ' The query has no filter, so the first server row applies to every PC.
            cmd = New OleDbCommand("select servipadd from dhcpserver_tbl", con)
            recset = cmd.ExecuteReader()
            If (recset.HasRows = True) Then
                recset.Read()
                devissueaddr = recset(0)
            Else
                devissueaddr = "-"
            End If
            recset.Close()
        ElseIf (devcat = "Wireless PC") Then
            fetchdevid = fetchdeviceid()
            ' The device's first neighbour is taken as the access point. With no neighbour,
            ' readconndev stays "" and the next query searches for an empty hostname.
            cmd = New OleDbCommand("select next_hop_devname from " & riptbl & " where ref=" & fetchdevid & " and next_hop_devname<>'UA'", con)
            recset = cmd.ExecuteReader()
            If (recset.HasRows = True) Then
                recset.Read()
                readconndev = recset(0)
            End If
            recset.Close()
            cmd = New OleDbCommand("select localip_add from accpoint_setup_autoconfdhcp where hostname=?", con)
            cmd.Parameters.AddWithValue("?", If(readconndev, ""))
            recset = cmd.ExecuteReader()
            If (recset.HasRows = True) Then
                recset.Read()
                devissueaddr = recset(0)
            Else
                devissueaddr = "-"
            End If
            recset.Close()
        End If
        Return devissueaddr
    End Function

    ''' <summary>
    ''' Returns the first column of the first device-table row whose dev_name equals deviceused.
    ''' With no match it returns the Integer default, 0, and callers use this value as the ref in
    ''' riptbl queries.
    ''' </summary>
    Private Function fetchdeviceid() As Integer
        Dim cmd As OleDbCommand
        Dim recset As OleDbDataReader
        Dim returntotdevtypeid As Integer
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        recset = cmd.ExecuteReader()
        If (recset.HasRows = True) Then
            recset.Read()
            returntotdevtypeid = recset(0)
        End If
        recset.Close()
        Return returntotdevtypeid

    End Function

    ''' <summary>
    ''' Finds deviceused's default gateway. The variables table keeps one column per device name,
    ''' and only the row whose Config_Variable is 'default_gateway' is read.
    ''' </summary>
    Private Function functoretdefgateadd() As String
        Dim cmd As OleDbCommand
        Dim recset As OleDbDataReader
        Dim tmpdefgate As String = ""

        Dim da As New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'default_gateway' ", con)
        Dim dt As New DataTable
        da.Fill(dt)
        If dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                For Each colmn As DataColumn In dt.Columns
                    ' Column names are matched to deviceused case-insensitively. Only the first
                    ' row is examined, because the outer loop exits after it.
                    If StrComp(colmn.ColumnName, deviceused, vbTextCompare) = 0 Then
                        tmpdefgate = dr(colmn)
                        Exit For
                    End If
                Next
                Exit For
            Next
        End If
        dt.Rows.Clear()

        ' A missing column or any placeholder ("UA", "", "Unassigned", "NA") falls back to
        ' pcipv4prop. If that has no row, the placeholder is returned unchanged.
        If (tmpdefgate = "UA" Or tmpdefgate = "" Or tmpdefgate = "Unassigned" Or tmpdefgate = "NA") Then
            cmd = New OleDbCommand("select defgateway from pcipv4prop where hostname=?", con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            recset = cmd.ExecuteReader()
            If (recset.HasRows = True) Then
                recset.Read()
                tmpdefgate = recset(0)
            End If
            recset.Close()
        End If

        Return tmpdefgate
    End Function

End Module
