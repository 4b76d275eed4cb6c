' Finds MPLS paths through the device and IP tables over the shared OleDb connection `con`. It
' joins `rdevtble` to `riptbl` on `dev_no` = `ref`, and filters out blank, "UA", "Unassigned",
' current and previous addresses. Some functions count the qualifying addresses of a next-hop
' device. Others collect them into arrays, and `condfor_pathfindformpls_when_kgreaterthanzero`
' walks those arrays from the last entry down, extending and trimming the module-level `path` and
' the `used_ip` list as it goes. Reaching `des_ip` hands off to `calculatepath`. Each reader is
' closed before the next command runs on `con`.
Imports System.Data.OleDb

Partial Module Modcon

  ''' <summary>
  ''' Appends qualifying addresses from `strsql` to `ipaddress` when `l` is positive. When `l` is
  ''' zero it checks the next hop against the destination, and when `l` is negative it backtracks.
  ''' It returns the index of the newest entry and its address.
  ''' </summary>
  Private Function condfor_l_check2_formpls(ByVal l As Integer, ByVal strsql As String, ByRef ipaddress() As String, _
    ByVal nexthop_ip1 As String, ByVal used_ip() As String, ByVal k As Integer, ByVal nexthop_dev1 As String, _
    ByVal nexthop_mask1 As String, ByVal def_gate As Boolean, ByVal uip_index As Integer, ByVal blnmplsen As Boolean) As String

    If l > 0 Then
      Dim cmd As New OleDbCommand(strsql, con)
      Dim reader As OleDbDataReader = cmd.ExecuteReader
      Dim ip As Boolean
      Dim cnt1, cnt2 As Integer
      Dim intstatus As String
      Dim intup As Boolean
      ' Example: with `ipaddress` holding 3 entries (UBound 2) and `l` = 2, `cnt2` = 4 and `cnt1`
      ' = 3, so new addresses fill slots 3 and 4.
      cnt2 = l + UBound(ipaddress)
      cnt1 = UBound(ipaddress) + 1
      ' ipaddress is ByRef, so the caller's array grows with it.
      ReDim Preserve ipaddress(cnt2)
      While reader.Read
        intup = False
        If reader(1) <> "" And reader(1) <> "UA" Then
          intstatus = reader(1)
          intup = interfaceup_check(intstatus)
        End If
        ' A row is kept only if its address is not the next hop, "UA", blank, any casing of
        ' "Unassigned", `ip_current` or `ip_prev`, and is not already in `used_ip`.
        If reader(1) <> nexthop_ip1 And reader(1) <> "UA" And reader(1) <> "" And _
          Not (StrComp(reader(1), "Unassigned", CompareMethod.Text) = 0) And reader(1) <> ip_current And reader(1) <> ip_prev Then
          ip = False
          For r As Integer = 0 To UBound(used_ip)
            If reader(1) = used_ip(r) Then
              ip = True
              Exit For
            End If
          Next
          If ip = False Then
            ipaddress(cnt1) = reader(1)
            cnt1 = cnt1 + 1
          End If
        End If
      End While
      reader.Close()
      ' `k` ends at the last filled slot; if no row qualified it stays at the old upper bound,
      ' here 2.
      k = cnt1 - 1
    Else
      If l = 0 Then
        condfor_l_check_forliszero_formpls(nexthop_ip1, nexthop_mask1, nexthop_dev1)
      Else
        Dim newesthopip As String = ipaddress(k)
        procto_elsecheckfor_l_formpls(ipaddress, k, used_ip, nexthop_dev1, uip_index)
      End If
    End If
    ' The result is "index#address", e.g. "4#" followed by the address in slot 4, for the caller
    ' to split on "#".
    condfor_l_check2_formpls = k & "#" & ipaddress(k)
  End Function
  ''' <summary>
  ''' Finds the device that owns `ipaddress(k)`, scans later entries for the first address on a
  ''' different device, then trims `path` back to just before that source address.
  ''' </summary>
  Private Sub procto_elsecheckfor_l_formpls(ByVal ipaddress() As String, ByVal k As Integer, ByVal used_ip() As String, _
  ByVal nexthop_dev1 As String, ByVal uip_index As Integer)
    Dim nexthop_dev As String = ""
    Dim sourcedev As String = ipaddress(k)
    Dim cmd As OleDbCommand
    Dim reader As OleDbDataReader
    cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip]" & _
      " FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & _
      "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?", con)
    ' Concatenating "" turns a Nothing entry into an empty string, so the parameter always has a
    ' value.
    cmd.Parameters.AddWithValue("@ip", sourcedev & "")
    reader = cmd.ExecuteReader
    If reader.HasRows Then
      reader.Read()
      nexthop_dev = reader(0)
    End If
    reader.Close()
    ' The scan starts at `k` itself, so the source address is compared against its own device
    ' first and never matches.
    For t As Integer = k To UBound(ipaddress)
      Dim s_dev As String = ipaddress(t)
      cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip]" & _
      " FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & _
      "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?", con)
      cmd.Parameters.AddWithValue("@ip", s_dev & "")
      reader = cmd.ExecuteReader
      If reader.HasRows Then
        reader.Read()
        If nexthop_dev <> reader(0) Then
          nexthop_dev1 = reader(0)
          reader.Close()
          Exit For
        End If
      End If
      reader.Close()
    Next
    k = k - 1
    ' Removes `sourcedev` and everything after it from `path`. If `sourcedev` is absent, `path` is
    ' left unchanged.
    For c As Integer = 0 To UBound(path)
      If path(c) = sourcedev Then
        ReDim Preserve path(c - 1)
        Exit For
      End If
    Next

  End Sub
  ''' <summary>
  ''' When `l` is zero there are no further candidates, so a path is calculated only if this next
  ''' hop is the destination address.
  ''' </summary>
  Private Sub condfor_l_check_forliszero_formpls(ByVal nexthop_ip1 As String, ByVal nexthop_mask1 As String, ByVal nexthop_dev1 As String)
    Dim intup As Boolean = False
    Select Case nexthop_ip1
      Case "", "UA"
      Case Else
        intup = interfaceup_check(nexthop_ip1)
    End Select
    If nexthop_ip1 = des_ip Then
      calculatepath()
    End If
  End Sub
  ''' <summary>
  ''' Counts rows of `strsql` that pass the same address filter, have an up interface, are not yet
  ''' in `used_ip`, and only when `blnmplsen` is True. Example: one "UA" row, one used address and
  ''' one new up address give 1.
  ''' </summary>
  Private Function condfor_l_check1_formpls(ByVal strsql As String, ByVal nexthop_ip1 As String, ByVal used_ip() As String, ByVal blnmplsen As Boolean) As Integer
    Dim cmd1 As New OleDbCommand(strsql, con)
    Dim reader1 As OleDbDataReader = cmd1.ExecuteReader
    Dim mple, intup As Boolean
    Dim Int_Status As String
    While reader1.Read
      mple = False
      intup = False
      If reader1(1) <> "" And reader1(1) <> "UA" Then
        Int_Status = (reader1(1))
        intup = interfaceup_check(Int_Status)
      End If
      If reader1(1) <> nexthop_ip1 And reader1(1) <> "UA" And reader1(1) <> "" _
       And Not (StrComp(reader1(1), "Unassigned", CompareMethod.Text) = 0) And reader1(1) <> ip_current And reader1(1) <> ip_prev And intup = True _
       And blnmplsen = True Then
        Dim ip As Boolean = False
        Dim k As Integer
        For k = 0 To UBound(used_ip)
          If reader1(1) = used_ip(k) Then
            ip = True
            Exit For
          End If
        Next
        If ip = False Then
          ' The function name acts as the counter and starts at 0, so with no qualifying row the
          ' result is 0.
          condfor_l_check1_formpls = condfor_l_check1_formpls + 1
        End If
      End If
    End While
    reader1.Close()
  End Function
  ''' <summary>
  ''' Counts the addresses on `nexthop_dev`, other than the module-level `nexthop_ip`, that pass the
  ''' address filter, sit on an MPLS-enabled interface and are not loopbacks.
  ''' </summary>
  Private Function function_toreturn_levels_formpls(ByVal nexthop_dev As String) As Integer
    Dim cnt As Integer = 0
    Dim mple As Boolean = False
    Dim cmd As OleDbCommand
    Dim reader As OleDbDataReader
    Dim Int_Status As String
    Dim intup As Boolean
    Dim intname As String = ""

    Dim strsql As String = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[int_name]," & _
      "[" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname]," & _
      "[" & riptbl & "].[int_status],[" & riptbl & "].[mask]" & _
      " FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & _
      riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> ? "

    cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip]," & _
      "[" & riptbl & "].[int_name], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname]," & _
      "[" & riptbl & "].[int_status],[" & riptbl & "].[mask]" & _
      " FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & _
      riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> ? ", con)
    cmd.Parameters.AddWithValue("@dev_name", nexthop_dev & "")
    cmd.Parameters.AddWithValue("@ip", nexthop_ip & "")
    reader = cmd.ExecuteReader
    reader.Close()

    ' Only this second reader feeds the count.
    cmd = New OleDbCommand(strsql, con)
    cmd.Parameters.AddWithValue("@dev_name", nexthop_dev & "")
    cmd.Parameters.AddWithValue("@ip", nexthop_ip & "")
    reader = cmd.ExecuteReader
    While reader.Read
      intup = False
      If reader(1) <> "" And reader(1) <> "UA" Then
        Int_Status = (reader(1))
        intname = (reader(2))
        Dim devname As Integer = functoret_devnumfrom_routdevtable(reader(0))
        mple = checkmplsenabled(intname, devname, reader(0))
        intup = interfaceup_check(Int_Status)
      End If
      ' `mple` and `intname` are not reset per row, but rows that skip the lookup are blank or
      ' "UA" and fail this test anyway.
      If reader(1) <> nexthop_ip And reader(1) <> "UA" And reader(1) <> "" _
       And Not (StrComp(reader(1), "Unassigned", CompareMethod.Text) = 0) And reader(1) <> ip_current And reader(1) <> ip_prev And mple = True Then
        ' The interface name is uppercased, so "Loopback0" and "LOOPBACK1" are both excluded.
        If InStr(UCase(intname), "LOOPBACK") = 0 Then
          cnt = cnt + 1
        End If
      End If
    End While
    reader.Close()
    Return cnt
  End Function
  ''' <summary>
  ''' Returns True after calling `calculatepath` as soon as `nexthop_dev` has an MPLS-enabled
  ''' address equal to `des_ip`; otherwise returns False after scanning every row.
  ''' </summary>
  Private Function fetch_otheripsformpls(ByVal nexthop_dev As String) As Boolean
    Dim mple As Boolean
    Dim cmd As OleDbCommand
    Dim reader As OleDbDataReader
    Dim Int_Status, intname, next_hop_ip As String
    Dim intup As Boolean

    Dim strsql As String = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name],[" & riptbl & "].[next_hopip]," & _
      "[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname]," & _
      "[" & riptbl & "].[int_status],[" & riptbl & "].[mask]" & _
      " FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & _
      riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> ? "

    cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname]," & _
            "[" & riptbl & "].[next_hop_intname]," & _
            "[" & riptbl & "].[int_status],[" & riptbl & "].[mask]" & _
            " FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & _
            riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> ? ", con)
    cmd.Parameters.AddWithValue("@dev_name", nexthop_dev & "")
    cmd.Parameters.AddWithValue("@ip", nexthop_ip & "")
    reader = cmd.ExecuteReader
    reader.Close()
    cmd = New OleDbCommand(strsql, con)
    cmd.Parameters.AddWithValue("@dev_name", nexthop_dev & "")
    cmd.Parameters.AddWithValue("@ip", nexthop_ip & "")
    reader = cmd.ExecuteReader
    While reader.Read
      If reader(1) <> "" And reader(1) <> "UA" Then
        Int_Status = (reader(1))
        intname = (reader(2))
        Dim dev_ind As Integer = functoret_devnumfrom_routdevtable(reader(0))
        mple = checkmplsenabled(intname, dev_ind, reader(0))
        intup = interfaceup_check(Int_Status)
      End If
      If reader(1) = des_ip And mple = True Then
        ' The reader is closed here because `Exit Function` skips the later `Close`.
        reader.Close()
        calculatepath()
        fetch_otheripsformpls = True
        Exit Function
      End If
    End While
    reader.Close()
  End Function
  ''' <summary>
  ''' Collects up to `l` MPLS-enabled, non-loopback addresses from `strsql` into a fresh array, then
  ''' starts the walk from its last entry. When `l` is not positive, `path` is reset first.
  ''' </summary>
  Private Sub condfor_pathfindformpls_when_liszero(ByVal strsql As String, ByVal l As Integer, ByVal nexthop_ip As String, _
    ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String, ByVal src_ipaddress() As String)
    Dim Int_Status As String = ""
    Dim c1 As OleDbCommand = New OleDbCommand(strsql, con)
    Dim reader1 As OleDbDataReader = c1.ExecuteReader
    Dim mple As Boolean
    Dim intup As Boolean
    ' `l` must be at least the number of rows passing the filter, or the store at `cnt` goes out
    ' of range.
    Dim ipaddress(l - 1) As String
    Dim cnt As Integer = 0
    Dim k As Integer
    reader1.Close()
    c1 = New OleDbCommand(strsql, con)
    reader1 = c1.ExecuteReader
    If l > 0 Then
      While reader1.Read
        intup = False
        If reader1(1) <> "" And reader1(1) <> "UA" Then
          Dim devicename As String = reader1(0)
          Dim devname As Integer = functoret_devnumfrom_routdevtable(devicename)
          mple = checkmplsenabled((reader1(2)), devname, devicename)
          Dim int_ip As String = (reader1(1))
          Int_Status = (reader1(2))
        End If
        If reader1(1) <> nexthop_ip And reader1(1) <> "UA" And reader1(1) <> "" _
           And Not (StrComp(reader1(1), "Unassigned", CompareMethod.Text) = 0) And mple = True Then
          ' `Int_Status` holds column 2, the interface name, so this is the loopback test.
          If InStr(UCase(Int_Status), "LOOPBACK") = 0 Then
            ipaddress(cnt) = reader1(1)
            cnt = cnt + 1
          End If
        End If
      End While
      k = cnt - 1
      reader1.Close()
    Else
      k = -1
      reader1.Close()

      ' Leaves `path` as a single empty slot, which the walk then overwrites instead of appending
      ' after.
      ReDim path(0)
      uip_index1 = 0
    End If
    condfor_pathfindformpls_when_kgreaterthanzero(k, ipaddress, uip_index, uip_index1, used_ip, src_ipaddress)
  End Sub

  ''' <summary>
  ''' Walks candidates from index `k` downward. Addresses already used are trimmed out of `path` and
  ''' skipped. The first unused one is added to `used_ip` and `path` and explored through
  ''' `condforpathfind_for_nexthopip_formpls`, whose returned index drives the next pass.
  ''' </summary>
  Private Sub condfor_pathfindformpls_when_kgreaterthanzero(ByVal k As Integer, ByVal IpAddress() As String, _
   ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String, ByVal src_ipaddress() As String)
    While k >= 0
      Dim condition As Boolean
      Dim ip As String = IpAddress(k)
      condition = False
      Do While k >= 0
        ip = IpAddress(k)
        Dim r As Integer
        For r = 0 To UBound(used_ip)
          If ip = used_ip(r) Then
            condition = True
            Exit For
          End If
        Next
        If condition = True Then
          condition = False
          ' If the used address starts the path, the whole path is reset to one empty slot rather
          ' than trimmed.
          If path(0) = ip Then
            ReDim path(0)
          Else
            Dim cnt2 As Integer
            For cnt2 = 0 To UBound(path)
              If path(cnt2) = ip Then
                ReDim Preserve path(cnt2 - 1)
                Exit For
              End If
            Next
          End If

          k = k - 1

        Else
          ' Each new address gets the next `used_ip` slot; the counter is advanced before the
          ' array is grown.
          uip_index = uip_index + 1


          Dim newpathcount As Integer
          ' Example: `path` = {"a"} gives slot 1, but `path` = {""} after a reset reuses slot 0.
          If path(UBound(path)) <> "" Then
            newpathcount = UBound(path) + 1
          Else
            newpathcount = UBound(path)
          End If
          ' `used_ip` is passed ByVal, so the grown list reaches the next call below but not this
          ' method's caller.
          ReDim Preserve used_ip(uip_index)
          ReDim Preserve path(newpathcount)
          used_ip(uip_index) = ip
          path(newpathcount) = ip
          Exit Do
        End If

      Loop
      If k < 0 Then
        Exit Sub
      Else

        ' The explored address's own candidates replace the list, so the returned index decides
        ' whether the outer loop continues.
        k = condforpathfind_for_nexthopip_formpls(ip, src_ipaddress, uip_index, uip_index1, used_ip, k, IpAddress)
        ReDim IpAddress(0)
        uip_index = uip_index + 1
      End If

    End While
  End Sub

End Module
