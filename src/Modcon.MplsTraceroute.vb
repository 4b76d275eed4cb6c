' Simulates an MPLS traceroute and a few related command-line helpers against an OLE DB database
' of devices, their IP rows and per-device config variables. routetrace_formpls reads the
' destination from query_rec into des_ip and collects the source device's addresses into
' source_dev_int. It then resets all_paths and all_paths_ind and calls path_find. The two
' *_formpls helpers walk next hops, growing the shared path array and the caller's IpAddress
' stack, and call calculatepath once des_ip is reached on an MPLS-enabled interface. Because
' des_ip, path and leaset_path_end are module-level, des_ip must be set before any walk runs.
Imports System.Data.OleDb

Partial Module Modcon

  Public riptbl As String
  Public device_cat As String
  Public query_rec As String

  Private des_ip As String
  Private source_dev_int() As String
  Private start_dev As String
  Private src_dev As String
  Private all_paths() As String
  Private all_paths_ind() As String
  Private leaset_path_end As Integer
  Private path() As String

  ''' <summary>
  ''' Takes one step of the walk from src1_ip and returns the updated stack index k. Only the first
  ''' row found for src1_ip is used, and its next_hopip column is what nexthopintname holds. On a
  ''' usable hop it appends the hop to path and either finishes or expands the next-hop device. On a
  ''' rejected hop it backtracks by one.
  ''' </summary>
  Private Function condforpathfind_for_nexthopip_formpls(ByVal src1_ip As String, ByVal src_ipaddress() As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String, ByVal k As Integer, ByRef IpAddress() As String) As Integer

    Dim cmd As OleDbCommand
    Dim recset As OleDbDataReader
    Dim nexthopname As String = ""
    Dim nexthopintname As String = ""
    Dim i, d As Integer
    Dim nexthop, repeated, intro, f As Boolean
    Dim strn, interfacenext_hop, nexthopip As String
    Dim mplsout As Boolean = False

    Dim strtmp As String = ""
    strn = ""
    Dim int_to As String

    cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[next_hopmask],[" & riptbl & "].[int_name] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip]  = ? ", con)
    cmd.Parameters.AddWithValue("?", If(src1_ip, ""))
    recset = cmd.ExecuteReader
    If recset.HasRows = True Then
      recset.Read()
      nexthop = False
      nexthopname = recset(3)
      nexthopintname = recset(2)
      interfacenext_hop = recset(5)
      strtmp = recset(4)
      strn = recset(6)

      ' mplsout is only evaluated for a real next hop, so it stays False when next_hopip is empty
      ' or "UA".
      If nexthopintname <> "" And nexthopintname <> "UA" Then
        int_to = nexthopintname
        d = functoret_devnumfrom_routdevtable(nexthopname)
        mplsout = checkmplsenabled(strtmp, d, nexthopname)
      End If
    End If
    recset.Close()
    repeated = False
    intro = False
    Dim r As Integer
    ' intro flags a next hop that is one of the source addresses, which would loop the path back
    ' to its start.
    For r = 0 To UBound((src_ipaddress))
      If nexthopintname = src_ipaddress(r) Then
        intro = True
        Exit For
      End If
    Next r

    ' The walk advances only when the hop is a real address, not a source address, and MPLS is
    ' enabled on the next hop's interface.
    If nexthopintname <> "UA" And nexthopintname <> "" And nexthopintname <> "NA" And intro = False And mplsout = True Then

      uip_index = uip_index + 1

      ' An empty last slot is reused, otherwise path grows by one. For example, {"A",""} writes
      ' the hop at index 1, while {"A","B"} writes it at index 2. The index travels through the
      ' String nexthopip by implicit conversion.
      If path(UBound((path))) <> "" Then
        nexthopip = UBound((path)) + 1
      Else
        nexthopip = UBound((path))
      End If

      ReDim Preserve used_ip(uip_index)
      ReDim Preserve path(CInt(nexthopip))

      used_ip(uip_index) = nexthopintname
      path(nexthopip) = nexthopintname

      If nexthopintname = des_ip And mplsout = True Then
        calculatepath()
        Exit Function
      Else
        ' fetch_otheripsfor_nexthopdev1_formpls returns Nothing when it finishes the path, and
        ' that converts to 0 here.
        k = fetch_otheripsfor_nexthopdev1_formpls(nexthopname, nexthopintname, used_ip, IpAddress, k)
      End If
    Else
      ' A real but rejected hop pops one stack entry and drops the last element of path.
      If nexthopintname <> "UA" And nexthopintname <> "" And nexthopintname <> "NA" Then
        k = k - 1
        nexthopip = UBound((path)) - 1
        ReDim Preserve path(CInt(nexthopip))
      End If
    End If
    Return k
  End Function
  ''' <summary>
  ''' Reads the next-hop device's rows three times. The first pass sets mplsout and stops at
  ''' calculatepath if the device owns des_ip. The second pass counts unvisited candidate addresses,
  ''' and the third pushes them onto IpAddress. If there are no candidates, it pops the top of
  ''' IpAddress and cuts path back to just before that address.
  ''' </summary>
  Private Function fetch_otheripsfor_nexthopdev1_formpls(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal used_ip() As String, ByRef IpAddress() As String, ByVal k As Integer) As Object

    Dim cmd As OleDbCommand
    Dim recset As OleDbDataReader
    Dim found, repeated, Intro As Boolean
    Dim num, RM, noofotherips, l, u As Integer

    Dim n_name, intname, N_IP As String
    Dim strtmp As String

    Dim sn_int As String = ""
    Dim r, d As Integer
    Dim mplsout As Boolean

    cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[ip],[" & riptbl & "].[int_name] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]= [" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ?", con)
    cmd.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
    recset = cmd.ExecuteReader()
    While recset.Read()
      found = False
      ' mplsout is overwritten for every address other than the incoming one, so the last such row
      ' decides it for all later checks.
      If recset(1) <> "" And recset(1) <> "UA" And recset(1) <> nexthop_ip1 Then
        sn_int = recset(2)
        d = functoret_devnumfrom_routdevtable(nexthop_dev1)
        mplsout = checkmplsenabled(sn_int, d, nexthop_dev1)
        intname = recset(1)
        N_IP = recset(2)
      End If

      ' Exit Function leaves the Object result as Nothing.
      If recset(1) = des_ip And mplsout = True Then
        recset.Close()
        calculatepath()
        Exit Function
      End If
    End While
    recset.Close()
    cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[ip],[" & riptbl & "].[int_name] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ?", con)
    cmd.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
    recset = cmd.ExecuteReader()

    noofotherips = 0
    While recset.Read()
      found = False
      If recset(1) <> "" And recset(1) <> "UA" Then
        intname = recset(1)
        N_IP = recset(2)
      End If

      ' A candidate must differ from the incoming address and must not be "UA", empty or
      ' "Unassigned" (the last test ignores case). It also needs mplsout True and must not already
      ' appear in used_ip.
      If recset(1) <> nexthop_ip1 And recset(1) <> "UA" And recset(1) <> "" And (StrComp(recset(1), "Unassigned", CompareMethod.Text) <> 0) And mplsout = True Then
        found = False
        For r = 0 To UBound((used_ip))
          If (recset(1) = used_ip(r)) Then
            found = True
            Exit For
          End If
        Next
        If found = False Then
          noofotherips = noofotherips + 1
        End If
      End If

    End While
    recset.Close()
    If noofotherips > 0 Then

      'Retreating the dataset

      cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[ip],[" & riptbl & "].[int_name] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ?", con)
      cmd.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
      recset = cmd.ExecuteReader()
      ' Candidates go after the current upper bound. For example, with UBound 3 and 2 candidates,
      ' RM is 5, the writes land at 4 and 5, and k becomes 5.
      RM = noofotherips + UBound((IpAddress))
      l = UBound((IpAddress)) + 1
      ReDim Preserve IpAddress(RM)

      ' This pass repeats the counting filter exactly, because the array was sized from that
      ' count.
      While recset.Read()
        found = False
        If recset(1) <> "" And recset(1) <> "UA" Then
          intname = recset(1)
          N_IP = recset(2)
        End If

        If recset(1) <> nexthop_ip1 And recset(1) <> "UA" And recset(1) <> "" And (StrComp(recset(1), "Unassigned", CompareMethod.Text) <> 0) And mplsout = True Then
          found = False
          For u = 0 To UBound((used_ip))
            If (recset(1) = used_ip(u)) Then
              found = True
              Exit For
            End If
          Next
          If found = False Then
            IpAddress(l) = recset(1)
            l = l + 1
          End If
        End If
      End While
      recset.Close()
      k = l - 1

    Else
      ' Dead end: the device has no unvisited addresses to explore.
      If noofotherips = 0 Then
        found = False
        n_name = nexthop_ip1
        If n_name <> "" And n_name <> "UA" Then
        End If

        If nexthop_ip1 = des_ip And mplsout = True Then
          calculatepath()
          Exit Function
        End If
        ' The address on top of the stack is popped. path is then truncated before its first
        ' occurrence, so {"A","B","C"} with "B" becomes {"A"}.
        strtmp = IpAddress(k)

        k = k - 1
        For u = 0 To UBound((path))
          If path(u) = strtmp Then
            ReDim Preserve path(u - 1)
            Exit For
          End If
        Next u
      End If

    End If
    Return k
  End Function

  ''' <summary>
  ''' The config table stores one column per device. This reads the ip_cef row, finds the column
  ''' whose name matches the device case-insensitively, and treats a DBNull value as "disable". The
  ''' result is True only for the exact string "enable", and False when no column matches.
  ''' </summary>
  Private Function check_ipcefenabled(ByVal strtmpdevname As String) As Boolean
    Dim data_adp As OleDbDataAdapter
    Dim data_set As New DataTable
    Dim intro As String = ""

    check_ipcefenabled = False
    data_adp = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'ip_cef' ", con)
    data_adp.Fill(data_set)

    For Each drow As DataRow In data_set.Rows()
      For Each dcol As DataColumn In data_set.Columns()
        If StrComp(dcol.ColumnName, strtmpdevname, CompareMethod.Text) = 0 Then
          intro = IIf(IsDBNull(drow(dcol)), "disable", drow(dcol))
          Exit For
        End If
      Next
    Next

    If intro = "enable" Then
      check_ipcefenabled = True
    End If
    Return check_ipcefenabled

  End Function

  ''' <summary>
  ''' Builds the whole traceroute reply in response and returns True only when hops or the
  ''' self-address header were produced. query_rec must contain at least four space-separated words,
  ''' since the fourth one is the destination.
  ''' </summary>
  Private Function routetrace_formpls() As Boolean
    Dim cmd As OleDbCommand
    Dim recset As OleDbDataReader
    Dim i, no_of_des_ips, no_of_des_intf As Integer
    Dim des As String
    Dim no_of_src_intf As Integer
    Dim str_src As String
    Dim str, ip_cefenabled_forswitchdevice As Boolean
    Dim traceroutepls As String
    Dim src1 As String
    Dim q As Integer, ch As String
    Dim q1() As String

    q1 = Split(query_rec, " ")
    des = q1(3)
    des_ip = des
    start_dev = deviceused
    src_dev = deviceused
    ip_cefenabled_forswitchdevice = check_ipcefenabled(deviceused)

    str = False

    cmd = New OleDbCommand("select [" & rdevtble & "].[dev_name],[" & riptbl & "].[ip] From " & rdevtble & " inner join " & riptbl & " on [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
    recset = cmd.ExecuteReader()
    While recset.Read()
      ' If the destination is one of the start device's own addresses and CEF is enabled, only the
      ' code legend is returned.
      If recset(1) = des_ip And recset(0) = start_dev And recset(1) <> "UA" And ip_cefenabled_forswitchdevice = True Then
        response = vbCrLf & "Tracing MPLS Label Switched Path to " & des_ip & ", timeout is 2 seconds" & vbCrLf & "Codes: '!' - success, 'Q' - request not sent, '.' - timeout," & vbCrLf & "'L' - labeled output interface, 'B' - unlabeled output interface," & vbCrLf & "'D' - DS Map mismatch, 'F' - no FEC mapping, 'f' - FEC mismatch," & vbCrLf & "'M' - malformed request, 'm' - unsupported tlvs, 'N' - no label entry," & vbCrLf & "'P' - no rx intf label prot, 'p' - premature termination of LSP," & vbCrLf & "'R' - transit router, 'I' - unknown upstream index," & vbCrLf & "'X' - unknown return code, 'x' - return code 0"
        str = True
        recset.Close()
        Return str
      End If
    End While
    recset.Close()

    cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
    recset = cmd.ExecuteReader()
    no_of_src_intf = 0

    ' Two passes over the same join: the first counts the source device's real addresses so that
    ' source_dev_int can be sized, and the second fills it. When the count is zero, source_dev_int
    ' is not redimensioned.
    While recset.Read()
      If recset(0) = src_dev And (recset(1) <> "UA" And recset(1) <> "") Then
        no_of_src_intf = no_of_src_intf + 1
      End If
    End While
    recset.Close()
    If no_of_src_intf > 0 Then
      ReDim source_dev_int(no_of_src_intf - 1)
    End If
    no_of_src_intf = 0

    cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
    recset = cmd.ExecuteReader()
    While recset.Read()
      If recset(0) = src_dev And (recset(1) <> "UA" And recset(1) <> "") Then
        source_dev_int(no_of_src_intf) = recset(1)
        no_of_src_intf = no_of_src_intf + 1
      End If
    End While
    recset.Close()

    Dim es As Integer
    es = 0
    ' Both path arrays are reset to a single element so that path_find starts from a clean state.
    ReDim all_paths_ind(es)
    all_paths_ind(es) = 0

    ReDim all_paths(0)

    path_find()

    ' ch marks the first hop to print and is used as the loop start through implicit conversion.
    ch = alternate_pathexist_fortraceroot1()

    ' A leaset_path_end of zero or below means no path was found.
    If leaset_path_end <= 0 Then
      str = False
      response = "Trying " & des_ip & vbCrLf & "% Destination unreachable; gateway or host down"
    Else
      If (mplsenabled_forallpaths() = True) Then

        ' Hops are printed only when all_paths has more than one element. Each line reads "B i.
        ' address MRU 1500 [No Label] 256 ms". str becomes True only if at least one line is
        ' written.
        If UBound(all_paths) > 0 Then

          response = "Type escape sequence to abort." & vbCrLf
          For i = ch To leaset_path_end
            response = response & "B " & i & ". " & all_paths(i) & " MRU 1500 [No Label] 256 ms" & vbCrLf
            str = True
          Next i
        End If
        If str = True Then
          traceroutepls = vbCrLf & "Tracing MPLS Label Switched Path to " & des_ip & ", timeout is 2 seconds" & vbCrLf & vbCrLf & "Codes: '!' - success, 'Q' - request not sent, '.' - timeout," & vbCrLf & "'L' - labeled output interface, 'B' - unlabeled output interface," & vbCrLf & "'D' - DS Map mismatch, 'F' - no FEC mapping, 'f' - FEC mismatch," & vbCrLf & "'M' - malformed request, 'm' - unsupported tlvs, 'N' - no label entry," & vbCrLf & "'P' - no rx intf label prot, 'p' - premature termination of LSP," & vbCrLf & "'R' - transit router, 'I' - unknown upstream index," & vbCrLf & "'X' - unknown return code, 'x' - return code 0"
          response = traceroutepls & vbCrLf & vbCrLf & response
        Else
          response = "Trying " & des_ip & vbCrLf & "% Destination unreachable; gateway or host down"
        End If

      Else

        response = "Trying " & des_ip & vbCrLf & "% Destination unreachable; gateway or host down"
      End If
    End If

    Return str

  End Function

  ''' <summary>
  ''' For config variable con_query, overwrites the current device's column with the no-NVRAM
  ''' message when a column of that name exists. The device name is placed into the SQL as a column
  ''' name. The update runs once per row returned.
  ''' </summary>
  Private Sub fnerase(ByVal con_query As String)
    Dim a As Integer
    Dim cmd As OleDbCommand
    Dim data_adp As OleDbDataAdapter
    Dim data_set As New DataTable
    Dim intro As String

    intro = ""
    a = 0

    data_adp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ?", con)
    data_adp.SelectCommand.Parameters.AddWithValue("?", If(con_query, ""))
    data_adp.Fill(data_set)

    For Each drow As DataRow In data_set.Rows()
      For Each dcol As DataColumn In data_set.Columns()

        intro = dcol.ColumnName
        If StrComp(intro, deviceused, CompareMethod.Text) = 0 Then
          cmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & deviceused & " = '%% Non-volatile configuration memory is not present' where Config_Variable = ? ", con)
          cmd.Parameters.AddWithValue("?", If(con_query, ""))
          cmd.ExecuteNonQuery()
          Exit For
        End If
      Next
    Next
  End Sub
  ''' <summary>
  ''' Rebuilds the show command and passes it to showcmddisplay. Unless the second word is history
  ''' or clock, the device category is inserted after the first word: for example,
  ''' {"show","ip","route"} with dev_used_ind 1 gives "show Router ip route". For any other
  ''' dev_used_ind, device_cat keeps its previous value. scmds needs at least two elements.
  ''' </summary>
  Private Sub condfor_showcommands()
    Dim str As String
    Dim j As Integer
    Dim int_to, int_to1, int_to2, int_to3, int_to4 As Integer

    If scmds(1) <> "history" And scmds(1) <> "clock" Then

      If dev_used_ind = 1 Then
        device_cat = "Router"
      ElseIf dev_used_ind = 2 Then
        device_cat = "Switch"
      End If

      str = scmds(0) & " " & device_cat

    Else
      str = scmds(0)
    End If

    For j = 1 To UBound((scmds))
      If scmds(j) <> "" Then
        str = str & " " & scmds(j)
      End If
    Next
    showcmddisplay(str)

  End Sub
  ''' <summary>
  ''' Collapses runs of spaces by dropping the empty tokens that Split produces. For example, "show
  ''' ip" becomes "show ip". A leading space survives because q(0) is kept even when empty. An empty
  ''' query returns Nothing.
  ''' </summary>
  Public Function Trim_spaces(ByVal query As String) As String


    Dim i As Integer
    Dim st As String
    Dim q() As String
    Dim str As String


    If query <> "" Then

      q = Split(query, " ")

      st = q(0)

      For i = 1 To UBound(q)
        If q(i) <> "" Then
          st = st & " " & q(i)
        End If
      Next
      str = st
    End If
    Return str
  End Function
  Public Sub L2isdn_check()
    Dim dev_used_id, updown As Integer
    Dim sw_type_exists, encap_exists, dia_map_exists, dia_list_exists, dia_grp_exists, dia_string_exists As Boolean

    sw_type_exists = False
    encap_exists = False
    dia_map_exists = False
    dia_list_exists = False
    dia_grp_exists = False
    dia_string_exists = False
    updown = 0
    dev_used_id = functo_retdevidfrom_routdevtable()

    sw_type_exists = checkswitchtypeexists()
    encap_exists = checkencapexists()
    dia_map_exists = checkfordialermapexists()
    dia_list_exists = checkfordialerlistexists()
    dia_grp_exists = checkfordialergroupexists()
    dia_string_exists = checkfordialerstringexists()
    ' The state is up (1) only when all six dialer and ISDN settings exist. Otherwise it is 0, and
    ' either value is written for the current device id.
    If sw_type_exists = True And encap_exists = True And dia_map_exists = True And dia_list_exists = True And dia_grp_exists = True And dia_string_exists = True Then
      updown = 1
      update_ripospfandeigrp_tableforl2isdn(updown, dev_used_id)
    Else
      updown = 0
      update_ripospfandeigrp_tableforl2isdn(updown, dev_used_id)
    End If

  End Sub


End Module
