' Builds router-style text output from the OleDb tables for the device named in deviceused: a
' RIP-view redistributed route list, classful route-table blocks, the default gateway, the EIGRP
' topology and neighbour tables, and a combined protocols summary. Every query runs on the shared
' connection con and identifies the current device by binding deviceused to a "?" placeholder. The
' classful helpers read parallel arrays and flip used_subnet entries to "Y", so successive calls
' with different networks never reprint an entry. The display subs put their finished text into
' buffer1, overwriting what was there.
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Data.OleDb
Partial Module Modcon

    ''' <summary>
    ''' Looks up the current device's number, then walks the redistribution rows of every other
    ''' device and builds one "R" route block per row from that router's first qualifying EIGRP or
    ''' OSPF address. Returns an empty string when nothing matches.
    ''' </summary>
    Private Function functo_retredistforrip() As String
        Dim devno As Integer
        Dim adp As OleDbCommand
        Dim dr As OleDbDataReader
        Dim dr1 As OleDbDataReader
        Dim dr2 As OleDbDataReader
        Dim r_bit As Boolean
        Dim e_bit As Boolean
        Dim first_octate As String
        Dim second_octate As String
        Dim strtmp As String
        Dim subnet_tmp As String
        Dim ds4val As String
        Dim nxthopip As String
        Dim router_no As Integer
        functo_retredistforrip = ""
        ds4val = ""
        nxthopip = ""
        Dim temp_split() As String
        Dim strtmp1(0 To 4) As String
        strtmp1(0) = "SELECT * from "
        strtmp1(1) = rdevtble
        strtmp1(2) = " where dev_name = "
        strtmp1(3) = "?"
        strtmp1(4) = " "
        adp = New OleDbCommand(String.Concat(strtmp1), con)
        adp.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = adp.ExecuteReader
        ' If the device name is not found, devno stays 0 and the next query excludes only rows
        ' with ref 0.
        If dr.HasRows = True Then
            dr.Read()
            devno = dr(0)
        End If
        dr.Close()

        adp = New OleDbCommand("select * from redist_tbl where nw_protocol='r' and ref<>" & devno, con)
        dr = adp.ExecuteReader
        While dr.Read
            ' Columns are read by position: 1 and 2 are the EIGRP and OSPF flags, 10 is the router
            ' number used as ref in the address tables.
            r_bit = dr(1)
            e_bit = dr(2)
            router_no = dr(10)
            ' When both flags are set only the EIGRP branch runs, because the OSPF check is an
            ' ElseIf.
            If r_bit = True Then
                ReDim strtmp1(6)
                strtmp1(0) = "select int_name,ip,mask,next_hop_devname,next_hop_intname,next_hopip,next_hopmask from "
                strtmp1(1) = eiiptbl
                strtmp1(2) = " where nw_protocol='e' and ip<>'UA' and next_hopip<>'UA' and ref="
                ' router_no is stored into a String array slot, so it is converted to text and
                ' joined into the SQL directly; only the device name goes through a parameter.
                strtmp1(3) = router_no
                strtmp1(4) = " and next_hop_devname<>"
                strtmp1(5) = "?"
                strtmp1(6) = ""

                adp = New OleDbCommand(String.Concat(strtmp1), con)
                ' Binding deviceused here skips addresses whose next hop is the current device
                ' itself.
                adp.Parameters.AddWithValue("?", If(deviceused, ""))
                dr1 = adp.ExecuteReader
                If dr1.HasRows = True Then
                    ' Only the first returned row is used; any further addresses of that router
                    ' are ignored.
                    dr1.Read()
                    ' strtmp is the result of subnetanding on the next hop address (column 5) and
                    ' next hop mask (column 6), and is printed as the route prefix.
                    strtmp = subnetanding(dr1(5), dr1(6))
                    ' The next hop address must be dotted with at least two parts, otherwise
                    ' temp_split(1) fails.
                    temp_split = Split(dr1(5), ".", -1)
                    first_octate = temp_split(0)
                    second_octate = temp_split(1)
                    subnet_tmp = dr1(3) 'next hop 
                    ReDim strtmp1(6)
                    strtmp1(0) = "select int_name,ip from "
                    strtmp1(1) = eiiptbl
                    strtmp1(2) = " where ref="
                    strtmp1(3) = router_no
                    strtmp1(4) = " and ip<>'UA' and next_hop_devname<>"
                    strtmp1(5) = "?"
                    strtmp1(6) = ""
                    adp = New OleDbCommand(String.Concat(strtmp1), con)
                    ' The second lookup finds an interface and address on the same router whose
                    ' next hop is not the neighbour just found. If it returns no row, ds4val and
                    ' nxthopip keep the values from the previous redistribution row, since they
                    ' are cleared only once before the loop.
                    adp.Parameters.AddWithValue("?", subnet_tmp)
                    dr2 = adp.ExecuteReader
                    If dr2.HasRows = True Then
                        dr2.Read()
                        ds4val = dr2(0)
                        nxthopip = dr2(1)
                    End If
                    dr2.Close()
                    If first_octate > 0 And first_octate < 128 Then
                        ' The administrative distance and metric [170/284160] are fixed text, not
                        ' read from the tables.
                        functo_retredistforrip = functo_retredistforrip + Space(6) & first_octate & ".0.0.0 is subnetted, 1 subnets " & vbCrLf & "R       " & strtmp & " [170/284160] via " & nxthopip & " " & ds4val
                    ElseIf first_octate > 127 And first_octate < 192 Then
                        functo_retredistforrip = functo_retredistforrip + Space(6) & first_octate & "." & second_octate & ".0.0 is subnetted, 1 subnets " & vbCrLf & "R       " & strtmp & " [170/284160] via " & nxthopip & " " & ds4val
                    ElseIf first_octate > 191 And first_octate < 224 Then
                        functo_retredistforrip = functo_retredistforrip + Space(6) & strtmp & " is subnetted, 1 subnets " & vbCrLf & "R       " & strtmp & " [170/284160] via " & nxthopip & " " & ds4val
                    End If
                End If
                dr1.Close()
            ElseIf e_bit = True Then
                ReDim strtmp1(6)
                strtmp1(0) = "select int_name,ip,mask,next_hop_devname,next_hop_intname,next_hopip,next_hopmask from "
                strtmp1(1) = osiptbl
                strtmp1(2) = " where nw_protocol='o' and ip<>'UA' and next_hopip<>'UA' and ref="
                strtmp1(3) = router_no
                strtmp1(4) = " and next_hop_devname<>"
                strtmp1(5) = "?"
                strtmp1(6) = ""
                adp = New OleDbCommand(String.Concat(strtmp1), con)
                adp.Parameters.AddWithValue("?", If(deviceused, ""))
                dr1 = adp.ExecuteReader
                If dr1.HasRows = True Then
                    dr1.Read()
                    strtmp = subnetanding(dr1(5), dr1(6))
                    temp_split = Split(dr1(5), ".", -1)
                    first_octate = temp_split(0)
                    second_octate = temp_split(1)
                    subnet_tmp = dr1(3) 'next hop 
                    ReDim strtmp1(6)
                    strtmp1(0) = "select int_name,ip from "
                    strtmp1(1) = osiptbl
                    strtmp1(2) = " where ref="
                    strtmp1(3) = router_no
                    strtmp1(4) = " and ip<>'UA' and next_hop_devname<>"
                    strtmp1(5) = "?"
                    strtmp1(6) = ""
                    adp = New OleDbCommand(String.Concat(strtmp1), con)
                    adp.Parameters.AddWithValue("?", subnet_tmp)
                    dr2 = adp.ExecuteReader
                    If dr2.HasRows = True Then
                        dr2.Read()
                        ds4val = dr2(0)
                        nxthopip = dr2(1)
                    End If
                    dr2.Close()
                    If first_octate > 0 And first_octate < 128 Then
                        functo_retredistforrip = functo_retredistforrip + Space(6) & first_octate & ".0.0.0 is subnetted, 1 subnets " & vbCrLf & "R        " & strtmp & " [170/284160] via " & nxthopip & " " & ds4val
                    ElseIf first_octate > 127 And first_octate < 192 Then
                        functo_retredistforrip = functo_retredistforrip + Space(6) & first_octate & "." & second_octate & ".0.0 is subnetted, 1 subnets " & vbCrLf & "R       " & strtmp & " [170/284160] via " & nxthopip & " " & ds4val
                    ElseIf first_octate > 191 And first_octate < 224 Then
                        functo_retredistforrip = functo_retredistforrip + Space(6) & strtmp & " is subnetted, 1 subnets " & vbCrLf & "R       " & strtmp & " [170/284160] via " & nxthopip & " " & ds4val
                    End If
                End If
                dr1.Close()
            End If
        End While
        dr.Close()
    End Function
    ''' <summary>
    ''' Prints every unused entry whose first three octets equal first_octate, which must therefore
    ''' hold "a.b.c", and then appends the classful header. strtmp supplies the route code for
    ''' entries reached through a next hop.
    ''' </summary>
    Private Function condfor_classCipadd(subnet() As String, used_subnet() As String, out_interface() As String, via_ip() As String, first_octate As String, strtmp As String) As String

        Dim classCsubnet As String
        Dim classC As Integer
        Dim cnt1 As Integer
        Dim subnet_split() As String
        Dim found As Boolean
        cnt1 = 0
        condfor_classCipadd = ""
        'to find the subnet address
        For C = 0 To UBound(subnet) - 1
            If used_subnet(C) = "N" Then
                ' Entries still marked "N" must be dotted addresses with at least three parts, or
                ' subnet_split(2) fails.
                subnet_split = Split(subnet(C), ".", -1)
                classCsubnet = subnet_split(0) & "." & subnet_split(1) & "." & subnet_split(2)
                If first_octate = classCsubnet Then
                    found = False
                    For d = 0 To UBound(subnet)
                        If subnet(d) = subnet(C) And d <> C And used_subnet(d) = "Y" Then
                            found = True
                            Exit For
                        End If
                    Next
                    If found = False Then
                        cnt1 = cnt1 + 1
                        ' A via_ip of "NA" marks a directly connected network, printed with code
                        ' "C"; any other value is printed as a next hop with fixed metric and age
                        ' text.
                        If via_ip(C) = "NA" Then
                            condfor_classCipadd = condfor_classCipadd & vbCrLf & "C    " & subnet(C) & " is directly connected, " & out_interface(C)
                        Else
                            condfor_classCipadd = condfor_classCipadd & vbCrLf & strtmp & "         " & subnet(C) & "       [110/324] via " & via_ip(C) & ", 00:00:08, " & out_interface(C)
                        End If
                    Else
                        If via_ip(C) = "NA" Then
                            condfor_classCipadd = condfor_classCipadd & vbCrLf & "C      is directly connected, " & out_interface(C)
                        Else
                            condfor_classCipadd = condfor_classCipadd & vbCrLf & strtmp & "                                   [110/324] via " & via_ip(C) & ", 00:00:08, " & out_interface(C)
                        End If
                    End If
                    ' Arrays are reference types, so this mark is visible to the caller even
                    ' though the array is passed ByVal. Later calls therefore skip this entry.
                    used_subnet(C) = "Y"
                End If
            End If
        Next
        ' The count header is appended after the entries, so it is the last line of the returned
        ' text.
        condfor_classCipadd = condfor_classCipadd & vbCrLf & "     " & first_octate & ".0 is subnetted, " & cnt1 & " subnets"
    End Function
    ''' <summary>
    ''' Same procedure as the class C helper, but it matches on the first two octets, so
    ''' first_octate must hold "a.b", and the header ends in ".0.0".
    ''' </summary>
    Private Function condfor_classBipadd(subnet() As String, used_subnet() As String, out_interface() As String, via_ip() As String, first_octate As String, strtmp As String) As String
        Dim classBsubnet As String
        Dim subnet_split() As String
        Dim classB_full As String
        Dim found As Boolean
        Dim cnt1 As Integer
        condfor_classBipadd = ""
        cnt1 = 0
        For C = 0 To UBound(subnet) - 1
            If used_subnet(C) = "N" Then
                subnet_split = Split(subnet(C), ".", -1)
                classB_full = subnet_split(0) & "." & subnet_split(1)
                classBsubnet = classB_full
                If first_octate = classBsubnet Then
                    found = False
                    For d = 0 To UBound(subnet)
                        If subnet(d) = subnet(C) And d <> C And used_subnet(d) = "Y" Then
                            found = True
                            Exit For
                        End If
                    Next
                    If found = False Then
                        cnt1 = cnt1 + 1
                        If via_ip(C) = "NA" Then
                            condfor_classBipadd = condfor_classBipadd & vbCrLf & "C    " & subnet(C) & " is directly connected, " & out_interface(C)
                        Else
                            condfor_classBipadd = condfor_classBipadd & vbCrLf & strtmp & "         " & subnet(C) & "       [110/324] via " & via_ip(C) & ", 00:00:08, " & out_interface(C)
                        End If
                    Else
                        If via_ip(C) = "NA" Then
                            condfor_classBipadd = condfor_classBipadd & vbCrLf & "C      is directly connected, " & out_interface(C)
                        Else
                            condfor_classBipadd = condfor_classBipadd & vbCrLf & strtmp & "                                   [110/324] via " & via_ip(C) & ", 00:00:08, " & out_interface(C)
                        End If
                    End If
                    used_subnet(C) = "Y"
                End If
            End If
        Next
        condfor_classBipadd = condfor_classBipadd & vbCrLf & "     " & first_octate & ".0.0 is subnetted, " & cnt1 & " subnets"
    End Function
    ''' <summary>
    ''' Same procedure again, matching on the first octet as an Integer. Because CInt is applied to
    ''' every entry still marked "N", those entries must begin with a numeric octet.
    ''' </summary>
    Private Function condfor_classAipadd(subnet() As String, used_subnet() As String, out_interface() As String, via_ip() As String, first_octate As Integer, strtmp As String) As String
        Dim classAsubnet As Integer
        Dim subnet_split() As String
        Dim found As Boolean
        Dim cnt1 As Integer
        condfor_classAipadd = ""
        cnt1 = 0
        For C = 0 To UBound(subnet) - 1
            If used_subnet(C) = "N" Then
                subnet_split = Split(subnet(C), ".", -1)
                classAsubnet = CInt(subnet_split(0))
                If first_octate = classAsubnet Then
                    found = False
                    For d = 0 To UBound(subnet)
                        If subnet(d) = subnet(C) And d <> C And used_subnet(d) = "Y" Then
                            found = True
                            Exit For
                        End If
                    Next
                    If found = False Then
                        cnt1 = cnt1 + 1
                        If via_ip(C) = "NA" Then
                            condfor_classAipadd = condfor_classAipadd & vbCrLf & "C        " & subnet(C) & " is directly connected, " & out_interface(C)
                        Else
                            condfor_classAipadd = condfor_classAipadd & vbCrLf & strtmp & "         " & subnet(C) & "       [110/324] via " & via_ip(C) & ", 00:00:08, " & out_interface(C)
                        End If
                    Else
                        If via_ip(C) = "NA" Then
                            condfor_classAipadd = condfor_classAipadd & vbCrLf & "C          is directly connected, " & out_interface(C)
                        Else
                            condfor_classAipadd = condfor_classAipadd & vbCrLf & strtmp & "                                   [110/324] via " & via_ip(C) & ", 00:00:08, " & out_interface(C)
                        End If
                    End If
                    used_subnet(C) = "Y"
                End If
            End If
        Next
        ' cnt1 counts distinct subnets only; continuation lines for duplicates do not add to it.
        condfor_classAipadd = condfor_classAipadd & vbCrLf & "     " & first_octate & ".0.0.0 is subnetted, " & cnt1 & " subnets"

    End Function
    ''' <summary>
    ''' Reads the default_gateway row of the variables table, where each device has its own column.
    ''' It returns the value in the column named after deviceused, or an empty string if there is no
    ''' such row or column.
    ''' </summary>
    Public Function finddefgateway() As String
        Dim ds As New DataTable
        Dim da As OleDbDataAdapter
        Dim gatwayip As String = ""
        da = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'default_gateway' ", con)
        da.Fill(ds)
        For Each dr As DataRow In ds.Rows
            For Each c As DataColumn In ds.Columns
                If c.ColumnName = deviceused Then
                    gatwayip = dr(c)
                    Exit For
                End If
            Next
            ' Only the first row is considered, even if several rows match.
            Exit For
        Next
        Return gatwayip
    End Function
    ''' <summary>
    ''' Builds the EIGRP topology listing for the current device from its EIGRP address rows and
    ''' stores it in buffer1.
    ''' </summary>
    Private Sub disp_routereigrptopology()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim dr1 As OleDbDataReader
        Dim tmpstrs As String
        Dim ipwithout_subnet As String
        Dim tmpintname As String
        Dim nxthopip As String
        Dim pipadd As String
        Dim pintname As String
        Dim host_number As Integer
        Dim strline As String
        strline = ""
        tmpstrs = "IP-EIGRP Topology Process 77" & vbCrLf & vbCrLf & "Codes: P - Passive, A - Active, U - Update, Q - Query," & vbCrLf & "r - Reply status" & vbCrLf
        cmd = New OleDbCommand("SELECT [" & eiiptbl & "].[int_name],[" & eiiptbl & "].[ip],[" & eiiptbl & "].[mask],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[next_hopip] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[nw_protocol] = 'e' ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = cmd.ExecuteReader
        While dr.Read
            pipadd = dr(1)
            ' pintname holds the mask column, not an interface name; it is passed to subnetanding
            ' as the mask.
            pintname = dr(2)
            nxthopip = dr(5)
            tmpintname = dr(4)
            ipwithout_subnet = subnetanding(pipadd, pintname)
            ' Addresses with no next hop, "UA" or empty, are left out of the listing.
            If nxthopip <> "UA" And nxthopip <> "" Then
                ' The successor count is the number of EIGRP rows on this device that share the
                ' same address, so an address with two next hops reports 2.
                cmd = New OleDbCommand("select count(next_hop_devname) from " & eiiptbl & " inner join " & eidevtble & " ON [" & eiiptbl & "].[ref]= [" & eidevtble & "].[dev_no] where [" & eidevtble & "].[dev_name]=? and [" & eiiptbl & "].[nw_protocol]='e' and [" & eiiptbl & "].[ip]=?", con)
                cmd.Parameters.AddWithValue("?", If(deviceused, ""))
                cmd.Parameters.AddWithValue("?", pipadd)
                dr1 = cmd.ExecuteReader
                dr1.Read()
                host_number = dr1(0)
                dr1.Close()
                ' strline is never filled, so a bare ", " follows the prefix. The FD value is
                ' always printed as "-".
                tmpstrs = tmpstrs & vbCrLf & "P " & ipwithout_subnet & " " & strline & ", " & host_number & " successors, FD is - " & vbCrLf & "via " & nxthopip & ", " & tmpintname & vbCrLf
            End If
        End While
        dr.Close()
        buffer1 = tmpstrs

    End Sub
    ''' <summary>
    ''' Builds the EIGRP neighbour table. For each active EIGRP interface of the current device, it
    ''' looks up the matching interface on the neighbour device, then prints that neighbour's
    ''' address and its own next hop interface name in fixed-width columns.
    ''' </summary>
    Private Sub disp_routereigrpnegdet()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim dr1 As OleDbDataReader
        Dim tmpstrs As String
        Dim devn As String
        Dim tmpintname As String
        tmpstrs = "Address           Interface   Holdtime  Uptime    Q      Seq   SRTT   RTO   " & vbCrLf & Space(30) & "(secs)    (h:m:s)   count  Num   (ms)   (ms)   "
        ' "int_status = yes" filters on a Yes/No column, so inactive interfaces produce no
        ' neighbour line.
        cmd = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[nw_protocol] = 'e' and [" & eiiptbl & "].[int_status] = yes ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = cmd.ExecuteReader
        While dr.Read
            devn = dr(0)
            tmpintname = dr(1)
            ' The query is identified by the neighbour's device name and interface name taken from
            ' the outer row, not by deviceused.
            cmd = New OleDbCommand("SELECT [" & eiiptbl & "].[ip],[" & eiiptbl & "].[next_hop_intname] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[int_name] = ? and [" & eiiptbl & "].[nw_protocol] = 'e' and [" & eiiptbl & "].[int_status] = yes ", con)
            cmd.Parameters.AddWithValue("?", devn)
            cmd.Parameters.AddWithValue("?", tmpintname)
            dr1 = cmd.ExecuteReader
            If dr1.HasRows = True Then
                dr1.Read()
                ' Neighbours whose address is unassigned, "UA" or empty, are skipped.
                If dr1(0) <> "UA" And dr1(0) <> "" Then
                    ' The address is padded to 18 characters, which is enough for any dotted IPv4
                    ' address. The interface column uses Max(0, ...) so a name longer than 12
                    ' characters is printed without padding instead of failing. The timer and
                    ' queue columns are placeholders.
                    tmpstrs = tmpstrs & vbCrLf & dr1(0) & Space(18 - Len(dr1(0))) & dr1(1) & Space(Max(0, 12 - Len(dr1(1)))) & " -        " & " -        " & " -     " & " -    " & " -     " & " -    "
                End If
            End If
            dr1.Close()
        End While
        dr.Close()
        buffer1 = tmpstrs & vbCrLf
    End Sub
    ''' <summary>
    ''' Concatenates the EIGRP, RIP and OSPF protocol summaries in that order, separated by line
    ''' breaks, and stores the result in buffer1.
    ''' </summary>
    Private Sub procto_showipprotocols()
        Dim tmpstrs As String = ""
        Dim ipeigrpstr As String = ""
        Dim ipripstr As String = ""
        Dim ipospfstr As String = ""
        ipeigrpstr = ipeigrpprotdet()
        ipripstr = ipripprotdet()
        ipospfstr = ipospfprotdet()

        tmpstrs = ipeigrpstr & vbCrLf & ipripstr & vbCrLf & ipospfstr
        buffer1 = tmpstrs
    End Sub

End Module
