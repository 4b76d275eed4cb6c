' Answers NAT and interface questions by querying the shared OleDb connection con with positional
' ? parameters. Table names and trace state come from module-level variables such as riptbl,
' rdevtble, src_dev, src_prot and nexthop_ip. master_ipcheckfor_natdevice selects a NAT device's
' outside interfaces that match an inside global address and appends them to a caller's array.
' nat_status_check reads a device's NAT flag, and functoret_curdevinterfacedet lists src_dev's
' addressed interfaces. The two funct_toret_sourceprot variants look up the routing protocol of
' nexthop_ip.
Imports System.Data.OleDb

Partial Module Modcon


    Private Function master_ipcheckfor_natdevice(ByVal master_ip As String, ByVal nat_device As String, ByVal inside_global As String, ByVal in_gl_prot As String, ByVal source_dev_int1() As String) As String()

        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader

        ' Gate: the outside interfaces are examined only when master_ip is a NAT inside interface
        ' of nat_device; otherwise source_dev_int1 is returned unchanged.
        cmd = New OleDbCommand("SELECT [" & riptbl & "].[ip]  FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] = ? and [" & riptbl & "].[nat_inside_int] = yes ", con)
        cmd.Parameters.AddWithValue("?", If(nat_device, ""))
        cmd.Parameters.AddWithValue("?", If(master_ip, ""))
        rd = cmd.ExecuteReader
        If rd.HasRows = True Then
            ' The first reader is closed before the second command runs, so only one reader is
            ' open on con at a time.
            rd.Close()
            cmd = New OleDbCommand("SELECT [" & riptbl & "].[ip],[" & riptbl & "].[mask],[" & riptbl & "].[nw_protocol] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[nat_outside_int] = yes ", con)
            cmd.Parameters.AddWithValue("?", If(nat_device, ""))

            rd = cmd.ExecuteReader
            While rd.Read
                ' Rows whose ip is empty or "UA" are skipped, since they have no octets to mask.
                If rd.Item(0) <> "UA" And rd.Item(0) <> "" Then
                    Dim gip, gsm, ifin(), ntinfo(), nwip As String
                    gip = rd.Item(0)
                    gsm = rd.Item(1)
                    ifin = Split(gip, ".")
                    ntinfo = Split(gsm, ".")
                    nwip = ifin(0) And ntinfo(0)
                    Dim i As Integer
                    For i = 1 To 3
                        nwip = nwip & "." & (ifin(i) And ntinfo(i))
                    Next

                    Dim ifin1() As String
                    ifin1 = Split(inside_global, ".")
                    Dim nwip1 As String
                    nwip1 = ifin1(0) And ntinfo(0)
                    Dim j As Integer
                    For j = 1 To 3
                        nwip1 = nwip1 & "." & (ifin1(j) And ntinfo(j))
                    Next

                    ' A subnet match adds the interface. Failing that, the ElseIf adds it when the
                    ' row's nw_protocol equals in_gl_prot and in_gl_prot is not "d", because
                    ' comparisons bind tighter than And and chain left to right.
                    If StrComp(nwip1, nwip, CompareMethod.Text) = 0 Then
                        ' Writes into the current last slot and then grows the array by one, so
                        ' after an append the last element is an empty slot for the next one.
                        source_dev_int1(UBound(source_dev_int1)) = gip
                        ReDim Preserve source_dev_int1(UBound(source_dev_int1) + 1)
                    ElseIf rd.Item(2) = in_gl_prot And in_gl_prot = "d" = False Then
                        source_dev_int1(UBound(source_dev_int1)) = gip
                        ReDim Preserve source_dev_int1(UBound(source_dev_int1) + 1)

                    End If
                End If
            End While
            rd.Close()
        Else
            rd.Close()
        End If
        Return source_dev_int1
    End Function

    Public Function nat_status_check(ByVal nat_device As String) As Boolean
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim tmp As Boolean
        tmp = False
        cmd = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[nat_status] FROM " & tbl_nat_dev & " where [" & tbl_nat_dev & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(nat_device, ""))
        rd = cmd.ExecuteReader
        ' Returns False when no row matches or when dev_used_ind is 1; otherwise returns the first
        ' row's nat_status converted to Boolean.
        If rd.HasRows = True And dev_used_ind <> 1 Then
            rd.Read()
            tmp = rd.Item(0)
        End If
        rd.Close()
        Return tmp
    End Function



    Private Function functoret_curdevinterfacedet() As String()
        Dim source_dev_int(0) As String
        Dim cmd As OleDbCommand
        Dim ct As Integer
        Dim rd As OleDbDataReader
        ' The first pass only counts src_dev's interfaces whose ip is neither empty nor "UA",
        ' filtering client-side over the whole join, so the array can be sized exactly.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        rd = cmd.ExecuteReader
        While rd.Read = True
            If rd.Item(0) = src_dev And (rd.Item(1) <> "" And rd.Item(1) <> "UA") Then
                ct = ct + 1
            End If
        End While
        rd.Close()
        If ct > 0 Then
            ' With no match, the initial one-element array is kept, so the result holds a single
            ' Nothing element rather than being empty.
            ReDim source_dev_int(ct - 1)
        End If
        ct = 0
        ' The second pass repeats the same query and filter, filling indexes 0 to ct-1 in reader
        ' order.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        rd = cmd.ExecuteReader
        While rd.Read = True
            If rd.Item(0) = src_dev And (rd.Item(1) <> "" And rd.Item(1) <> "UA") Then
                source_dev_int(ct) = rd.Item(1)
                ct = ct + 1
            End If
        End While
        rd.Close()

        Return source_dev_int
    End Function
    Private Function funct_toret_sourceprot() As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader

        funct_toret_sourceprot = ""
        ' Yields "" unless ip_prev is non-empty and src_prot is r, o or e. In that case it returns
        ' nw_protocol from the first rout_tabl row whose ip equals nexthop_ip.
        If ip_prev <> "" Then
            funct_toret_sourceprot = ""
            If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
                cmd = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", con)
                cmd.Parameters.AddWithValue("?", If(nexthop_ip, ""))
                rd = cmd.ExecuteReader
                If rd.HasRows = True Then
                    rd.Read()
                    funct_toret_sourceprot = rd.Item(0)
                End If
                rd.Close()
            End If
        End If
    End Function
    Private Function funct_toret_sourceprot1() As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader

        funct_toret_sourceprot1 = ""
        ' Same lookup as funct_toret_sourceprot, but without the ip_prev guard.
        If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
            cmd = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", con)
            cmd.Parameters.AddWithValue("?", If(nexthop_ip, ""))
            rd = cmd.ExecuteReader
            If rd.HasRows = True Then
                rd.Read()
                funct_toret_sourceprot1 = rd.Item(0)
            End If
            rd.Close()
        End If
    End Function
End Module
