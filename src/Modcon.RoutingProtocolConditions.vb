' Decides whether a route may run from an address to its next hop under RIP, EIGRP or OSPF, tests
' whether two IPv6 addresses share a prefix, records newly found paths, and collects the source
' device's addresses, all through the OLE DB connection con. The three protocol checks follow the
' same order. First they read IPV_Info for both ends to confirm the protocol code and get each
' end's ref. Then they use that ref to read the per-protocol interface tables.
' route_subnetcalforipv6 relies on converttobinary to turn addresses into bit strings, and
' calculatepath works only on arrays and indexes shared across Modcon.
Imports System.Data.OleDb
Partial Module Modcon
    ''' <summary>
    ''' Builds temp_path from the all_paths entries between path_intiindex and currentip_index-1
    ''' (leaving out des_ip), followed by the whole of path. It then appends that sequence to
    ''' all_paths only when all_paths does not already hold it in order and no node of the slice
    ''' also appears in path.
    ''' </summary>
    Private Sub calculatepath()
        ' Makes room for every slice entry plus all of path. For example, path_intiindex 2,
        ' currentip_index 4 and a two-node path give ReDim temp_path(1 + 2), which is four slots
        ' for A, B, C, D. Slice entries skipped as des_ip leave trailing slots unset.
        ReDim temp_path(UBound(path) + (currentip_index - path_intiindex))
        Dim i As Integer
        Dim next_hop_path_count As Integer
        next_hop_path_count = 0
        ' Copies the prefix slice first, so temp_path keeps the order in which nodes were reached.
        For k = path_intiindex To currentip_index - 1
            If all_paths(k) <> des_ip Then
                temp_path(next_hop_path_count) = all_paths(k)
                next_hop_path_count = next_hop_path_count + 1
            End If
        Next
        ' Then copies path after the prefix, continuing from the next free slot.
        For k = 0 To UBound(path)
            temp_path(next_hop_path_count) = path(k)
            next_hop_path_count = next_hop_path_count + 1
        Next
        Dim current_path_node As String
        current_path_node = temp_path(0)
        ' Stays False if temp_path has only one entry, because the matching loop below starts at t
        ' = 1 and does not run.
        path_exists = False
        ' Tries each position where temp_path(0) occurs and stops at the first position where the
        ' whole sequence follows.
        For k = 0 To UBound(all_paths)
            If current_path_node = all_paths(k) Then
                ' A separate index walks along all_paths from the entry after k while temp_path
                ' is matched entry by entry, so path_exists ends True only when every entry after
                ' temp_path(0) follows in order.
                Dim match_index As Integer = k + 1
                For t = 1 To UBound(temp_path)
                    ' The AndAlso bound check means a run that reaches the end of all_paths before
                    ' temp_path is used up counts as no match, and no out-of-range index is read.
                    If match_index <= UBound(all_paths) AndAlso temp_path(t) = all_paths(match_index) Then
                        path_exists = True
                        match_index = match_index + 1
                    Else
                        path_exists = False
                        Exit For
                    End If
                Next
                If path_exists = True Then
                    Exit For
                End If
            End If
        Next
        Dim same_node_exist As Boolean
        same_node_exist = False
        ' Exit For leaves only the inner loop. The flag is never reset to False, so one shared
        ' node anywhere in the slice is enough.
        For k = path_intiindex To currentip_index - 1
            If all_paths(k) <> des_ip Then
                For t = 0 To UBound(path)
                    If path(t) = all_paths(k) Then
                        same_node_exist = True
                        Exit For
                    End If
                Next
            End If
        Next
        ' Both tests must fail before anything is appended, so repeated paths and paths that
        ' revisit a node are not stored.
        If same_node_exist = False And path_exists = False Then
            ' Writing starts at the old upper bound, so the former last slot of all_paths receives
            ' the first new node. The ReDim adds (currentip_index - path_intiindex) + UBound(path)
            ' + 1 slots.
            i = UBound(all_paths)
            ReDim Preserve all_paths(UBound(path) + UBound(all_paths) + 1 + (currentip_index - path_intiindex))
            For k = path_intiindex To currentip_index - 1
                If all_paths(k) <> des_ip Then
                    all_paths(i) = all_paths(k)
                    i = i + 1
                End If
            Next
            For k = 0 To UBound(path)
                all_paths(i) = path(k)
                i = i + 1
            Next
            ' Records the new upper bound of all_paths, marking where this path's slots end.
            ReDim Preserve all_paths_ind(UBound(all_paths_ind) + 1)
            all_paths_ind(UBound(all_paths_ind)) = UBound(all_paths)
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when both addresses are marked "r" in IPV_Info, both interfaces have
    ''' int_status True in the riptbl table, and the rip_name found for each interface is the same.
    ''' Each Exit Function returns the default False.
    ''' </summary>
    Private Function rip_cond_check(ByVal strIp As String, ByVal strNxtHopIP As String, ByVal strIFace As String, ByVal strNxtIFace As String) As Boolean
        Dim current_ref As Integer = 0
        Dim nxt_ref As Integer
        Dim nxt_int_status, int_status As Boolean
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim current_riptbl_int_name, nxt_riptbl_int_name As String
        current_riptbl_int_name = ""
        nxt_riptbl_int_name = ""
        Dim ck As Boolean = False
        ' The ref read here is the key for this address's rows in the interface and RIP tables
        ' queried below.
        command = New OleDbCommand("select nw_protocol,ref from IPV_Info where ip_fulladd=?", con)
        command.Parameters.AddWithValue("@ip_fulladd", strIp)
        reader = command.ExecuteReader()
        ' If strIp has no IPV_Info row, Read returns False and so does the function.
        If reader.Read() AndAlso reader(0) = "r" Then
            ck = True
            current_ref = reader(1)
        End If
        reader.Close()
        If ck = False Then
            Exit Function
        End If
        ck = False
        command = New OleDbCommand("select nw_protocol,ref from IPV_Info where ip_fulladd=?", con)
        command.Parameters.AddWithValue("@ip_fulladd", strNxtHopIP)
        reader = command.ExecuteReader()
        If reader.Read() AndAlso reader(0) = "r" Then
            ck = True
            nxt_ref = reader(1)
        End If
        reader.Close()
        If ck = False Then
            Exit Function
        End If
        ' riptbl is joined into the SQL as a table name. If no row matches, int_status keeps its
        ' default False and the function returns False.
        command = New OleDbCommand("select int_status from " & riptbl & " where int_name=? and ref=?", con)
        command.Parameters.AddWithValue("@int_name", strIFace)
        command.Parameters.AddWithValue("@ref", current_ref)
        reader = command.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            int_status = reader(0)
        End If
        reader.Close()
        If int_status = True Then
            ck = True
        Else
            ck = False
            Exit Function
        End If
        ' The same lookup for the next-hop side, keyed by that side's interface name and ref.
        command = New OleDbCommand("select int_status from " & riptbl & " where int_name=? and ref=?", con)
        command.Parameters.AddWithValue("@int_name", strNxtIFace)
        command.Parameters.AddWithValue("@ref", nxt_ref)
        reader = command.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            nxt_int_status = reader(0)
        End If
        reader.Close()
        If nxt_int_status = True Then
            ck = True
        Else
            ck = False
            Exit Function
        End If
        ck = False
        ' If no row matches, current_riptbl_int_name stays "". When both rows are missing, the two
        ' "" values compare equal and the function returns True.
        command = New OleDbCommand("select rip_name from IPV6_rip_info where ref=? and int_name=?", con)
        command.Parameters.AddWithValue("@ref", current_ref)
        command.Parameters.AddWithValue("@int_name", strIFace)
        reader = command.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            current_riptbl_int_name = reader(0)
        End If
        reader.Close()
        command = New OleDbCommand("select rip_name from IPV6_rip_info where ref=? and int_name=?", con)
        command.Parameters.AddWithValue("@ref", nxt_ref)
        command.Parameters.AddWithValue("@int_name", strNxtIFace)
        reader = command.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            nxt_riptbl_int_name = reader(0)
        End If
        reader.Close()
        If current_riptbl_int_name = nxt_riptbl_int_name Then
            ck = True
        End If
        Return ck
    End Function
    ''' <summary>
    ''' Applies the same protocol and interface-status gate as rip_cond_check, but with the code "e"
    ''' and the table eiiptbl. It then requires usable router IDs, a True shut_down value on both
    ''' sides, and equal eigrp_num values from IPV6_eigrp_info.
    ''' </summary>
    Private Function eigrp_cond_check(ByVal strIp As String, ByVal strNxtHopIP As String, ByVal strIFace As String, ByVal strNxtIFace As String) As Boolean
        Dim current_num, nxt_num, current_ref, nxt_ref As Integer
        Dim nxt_int_status, int_status As Boolean
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim ck As Boolean
        Dim current_router_id, nxt_router_id As String
        current_router_id = ""
        nxt_router_id = ""
        ck = False
        command = New OleDbCommand("select nw_protocol,ref from IPV_Info where ip_fulladd=?", con)
        command.Parameters.AddWithValue("@ip_fulladd", strIp)
        reader = command.ExecuteReader()
        ' The code "e" marks the address as using EIGRP. Any other code, or no row, ends the check
        ' with False.
        If reader.Read() AndAlso reader(0) = "e" Then
            ck = True
            current_ref = reader(1)
        End If
        reader.Close()
        If ck = False Then
            Exit Function
        End If
        ck = False
        command = New OleDbCommand("select nw_protocol,ref from IPV_Info where ip_fulladd=?", con)
        command.Parameters.AddWithValue("@ip_fulladd", strNxtHopIP)
        reader = command.ExecuteReader()
        If reader.Read() AndAlso reader(0) = "e" Then
            ck = True
            nxt_ref = reader(1)
        End If
        reader.Close()
        If ck = False Then
            Exit Function
        End If
        ck = False
        command = New OleDbCommand("select int_status from " & eiiptbl & " where int_name=? and ref=?", con)
        command.Parameters.AddWithValue("@int_name", strIFace)
        command.Parameters.AddWithValue("@ref", current_ref)
        reader = command.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            int_status = reader(0)
        End If
        reader.Close()
        If int_status = True Then
            ck = True
        Else
            ck = False
            Exit Function
        End If
        ck = False
        command = New OleDbCommand("select int_status from " & eiiptbl & " where int_name=? and ref=?", con)
        command.Parameters.AddWithValue("@int_name", strNxtIFace)
        command.Parameters.AddWithValue("@ref", nxt_ref)
        reader = command.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            nxt_int_status = reader(0)
        End If
        reader.Close()
        If nxt_int_status = True Then
            ck = True
        Else
            ck = False
            Exit Function
        End If

        ck = False
        ' The shut_down column is read into int_status and nxt_int_status, replacing the interface
        ' status checked above. If no row matches, the variables keep their earlier values: status
        ' True, number 0 and router ID "".
        command = New OleDbCommand("select eigrp_num,shut_down,router_id from IPV6_eigrp_info where ref=? and int_name=?", con)
        command.Parameters.AddWithValue("@ref", current_ref)
        command.Parameters.AddWithValue("@int_name", strIFace)
        reader = command.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            current_num = reader(0)
            int_status = reader(1)
            current_router_id = reader(2)
        End If
        reader.Close()
        command = New OleDbCommand("select eigrp_num,shut_down,router_id from IPV6_eigrp_info where ref=? and int_name=?", con)
        command.Parameters.AddWithValue("@ref", nxt_ref)
        command.Parameters.AddWithValue("@int_name", strNxtIFace)
        reader = command.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            nxt_num = reader(0)
            nxt_int_status = reader(1)
            nxt_router_id = reader(2)
        End If
        reader.Close()
        ' A router ID of "UA" on either side fails the check. The "" left by a missing row passes.
        If current_router_id <> "UA" And nxt_router_id <> "UA" Then
            ck = True
        Else
            ck = False
            Exit Function
        End If
        ck = False
        ' For example, shut_down True on both sides with eigrp_num 10 and 10 returns True. The
        ' same with 10 and 20, or shut_down False on either side, returns False.
        If int_status = True And nxt_int_status = True Then
            If current_num = nxt_num Then
                ck = True
            Else
                ck = False
            End If
        Else
            ck = False
        End If
        Return ck
    End Function
    ''' <summary>
    ''' Returns True when both addresses are marked "o" in IPV_Info and their interfaces have the
    ''' same int_area_num in IPV6_OSPF_Info. Unlike the RIP and EIGRP checks, no interface status is
    ''' read.
    ''' </summary>
    Private Function ospf_cond_check(ByVal strIp As String, ByVal strNxtHopIP As String, ByVal strIFace As String, ByVal strNxtIFace As String) As Boolean
        Dim current_area, nxt_area As Integer
        Dim current_ref, nxt_ref As Integer
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim ck As Boolean = False
        command = New OleDbCommand("select nw_protocol,ref from IPV_Info where ip_fulladd=?", con)
        command.Parameters.AddWithValue("@ip_fulladd", strIp)
        reader = command.ExecuteReader()
        If reader.Read() AndAlso reader(0) = "o" Then
            ck = True
            current_ref = reader(1)
        End If
        reader.Close()
        If ck = False Then
            Exit Function
        End If
        ck = False
        command = New OleDbCommand("select nw_protocol,ref from IPV_Info where ip_fulladd=?", con)
        command.Parameters.AddWithValue("@ip_fulladd", strNxtHopIP)
        reader = command.ExecuteReader()
        If reader.Read() AndAlso reader(0) = "o" Then
            ck = True
            nxt_ref = reader(1)
        End If
        reader.Close()
        If ck = False Then
            Exit Function
        End If
        ck = False
        command = New OleDbCommand("select int_area_num from IPV6_OSPF_Info where ref=? and int_name=?", con)
        command.Parameters.AddWithValue("@ref", current_ref)
        command.Parameters.AddWithValue("@int_name", strIFace)
        reader = command.ExecuteReader()
        ' A missing row leaves the area at 0. Two missing rows, or one missing row against area 0,
        ' therefore count as the same area.
        If reader.HasRows Then
            reader.Read()
            current_area = reader(0)
        End If
        reader.Close()
        command = New OleDbCommand("select int_area_num from IPV6_OSPF_Info where ref=? and int_name=?", con)
        command.Parameters.AddWithValue("@ref", nxt_ref)
        command.Parameters.AddWithValue("@int_name", strNxtIFace)
        reader = command.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            nxt_area = reader(0)
        End If
        reader.Close()
        If current_area = nxt_area Then
            ck = True
        End If
        Return ck
    End Function
    ''' <summary>
    ''' Returns True when the first subnet_mask bits of cur_ipadd equal the first next_hopmask bits
    ''' of that row's next_hopip. If cur_ipadd has no IPV_Info row, the result is never assigned and
    ''' is False.
    ''' </summary>
    Private Function route_subnetcalforipv6(ByVal cur_ipadd As String) As Boolean
        Dim subnetcmd As New OleDbCommand("SELECT subnet_mask,next_hopip, next_hopmask,ip_fulladd from IPV_Info where ip_fulladd = ?", con)
        subnetcmd.Parameters.AddWithValue("@ip_fulladd", cur_ipadd)
        Dim mysubnetresult_set As OleDbDataReader = subnetcmd.ExecuteReader()
        Dim subnet_ip_add As String
        If mysubnetresult_set.HasRows Then
            mysubnetresult_set.Read()
            Dim cur_ip_subnet_mask As String
            cur_ip_subnet_mask = mysubnetresult_set(0)
            Dim nextipadd As String
            Dim nexthopip, nexthopsubnetmask As String
            ' The next hop is rejected only when both fields are "" or both are "UA". One usable
            ' field is enough to go on to the comparison.
            If (mysubnetresult_set(1) <> "" Or mysubnetresult_set(2) <> "") And (mysubnetresult_set(1) <> "UA" Or mysubnetresult_set(2) <> "UA") Then
                nexthopip = mysubnetresult_set(1)
                nextipadd = converttobinary(nexthopip)
                nexthopsubnetmask = mysubnetresult_set(2)
                subnet_ip_add = cur_ipadd
                subnet_ip_add = converttobinary(subnet_ip_add)
                ' Left turns the mask text into a length in bits. For example, 2001:DB8::1/64 and
                ' a next hop 2001:DB8::2/64 both start with the same 64 bits, so compare is 0 and
                ' the result is True.
                subnet_ip_add = Left(subnet_ip_add, cur_ip_subnet_mask)
                nextipadd = Left(nextipadd, nexthopsubnetmask)
                Dim compare As Integer
                ' If the two masks differ, the prefixes differ in length and compare is never 0.
                ' The strings hold only 0 and 1, so a text comparison behaves the same as a binary
                ' one.
                compare = StrComp(subnet_ip_add, nextipadd, CompareMethod.Text)
                If compare = 0 Then
                    route_subnetcalforipv6 = True
                Else
                    route_subnetcalforipv6 = False
                End If
            Else
                route_subnetcalforipv6 = False
            End If
        End If
        mysubnetresult_set.Close()
    End Function
    ''' <summary>
    ''' Turns a colon-separated hexadecimal address into a string of "0" and "1" characters, four
    ''' per hex digit and sixteen per group. Input with no colon gives "".
    ''' </summary>
    Private Function converttobinary(ByVal ipadd As String) As String
        Dim biniary_add As String = ""
        Dim i, j As Integer
        Dim pointedip As String
        Dim Ipsplit() As String
        Dim converted_value As String
        Dim current_Char_value As String
        Ipsplit = Split(ipadd, ":")
        ' A valid address is first written out as eight four-digit groups, so "::" and short
        ' groups such as "DB8" give all 128 bits.
        Dim parsed As Net.IPAddress = Nothing
        ' For two bytes, BitConverter.ToString returns text such as "20-01", and removing "-"
        ' gives "2001". So "2001:DB8::1" becomes "2001", "0DB8", six groups of "0000" ending
        ' "0001".
        If UBound(Ipsplit) > 0 AndAlso Net.IPAddress.TryParse(ipadd, parsed) Then Ipsplit = Enumerable.Range(0, 8).Select(Function(g) BitConverter.ToString(parsed.GetAddressBytes(), 2 * g, 2).Replace("-", "")).ToArray()
        If UBound(Ipsplit) > 0 Then
            ' Only the hex digits 0–9 and A–F (in either case) add bits. Any other character adds
            ' nothing, so the result comes out shorter.
            For i = 0 To UBound(Ipsplit)
                pointedip = Ipsplit(i)
                For k = 1 To 4
                    converted_value = Left(pointedip, 1)
                    current_Char_value = converted_value
                    If current_Char_value = CStr(0) Then
                        converted_value = "0000"
                        biniary_add = biniary_add + converted_value
                    ElseIf current_Char_value = CStr(1) Then
                        converted_value = "0001"
                        biniary_add = biniary_add + converted_value
                    ElseIf current_Char_value = CStr(2) Then
                        converted_value = "0010"
                        biniary_add = biniary_add + converted_value
                    ElseIf current_Char_value = CStr(3) Then
                        converted_value = "0011"
                        biniary_add = biniary_add + converted_value
                    ElseIf current_Char_value = CStr(4) Then
                        converted_value = "0100"
                        biniary_add = biniary_add + converted_value
                    ElseIf current_Char_value = CStr(5) Then
                        converted_value = "0101"
                        biniary_add = biniary_add + converted_value
                    ElseIf current_Char_value = CStr(6) Then
                        converted_value = "0110"
                        biniary_add = biniary_add + converted_value
                    ElseIf current_Char_value = CStr(7) Then
                        converted_value = "0111"
                        biniary_add = biniary_add + converted_value
                    ElseIf current_Char_value = CStr(8) Then
                        converted_value = "1000"
                        biniary_add = biniary_add + converted_value
                    ElseIf current_Char_value = CStr(9) Then
                        converted_value = "1001"
                        biniary_add = biniary_add + converted_value
                    ElseIf current_Char_value = "A" OrElse current_Char_value = "a" Then
                        converted_value = "1010"
                        biniary_add = biniary_add + converted_value
                    ElseIf current_Char_value = "B" OrElse current_Char_value = "b" Then
                        converted_value = "1011"
                        biniary_add = biniary_add + converted_value
                    ElseIf current_Char_value = "C" OrElse current_Char_value = "c" Then
                        converted_value = "1100"
                        biniary_add = biniary_add + converted_value
                    ElseIf current_Char_value = "D" OrElse current_Char_value = "d" Then
                        converted_value = "1101"
                        biniary_add = biniary_add + converted_value
                    ElseIf current_Char_value = "E" OrElse current_Char_value = "e" Then
                        converted_value = "1110"
                        biniary_add = biniary_add + converted_value
                    ElseIf current_Char_value = "F" OrElse current_Char_value = "f" Then
                        converted_value = "1111"
                        biniary_add = biniary_add + converted_value
                    End If
                    ' Each group needs at least four characters. Once pointedip is empty, Right
                    ' gets a length of -1 and throws, which only input that is no valid address
                    ' can reach. Characters after the fourth in a group are ignored.
                    pointedip = Right(pointedip, Len(pointedip) - 1)
                Next
            Next
        End If
        ' For example, the group "0DB8" contributes 0000110110111000.
        Return biniary_add
    End Function
    ''' <summary>
    ''' Returns ip_fulladd for each IPV_Info row whose device, matched through dev_no = ref, is
    ''' named src_dev, skipping "" and "UA". The first pass counts the matches and the second fills
    ''' the array, so the two filters must stay identical. With no match, the result is a
    ''' one-element array holding Nothing.
    ''' </summary>
    Private Function fetch_all_srcipaddresses() As String()
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim i As Integer
        Dim temp_src_ip(0) As String
        ' rdevtble is joined into the SQL as a bracketed table name, and each IPV_Info row is
        ' linked to its device through ref.
        cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.next_hopip,IPV_Info.next_hop_dev,IPV_Info.next_hop_intname FROM " + rdevtble + " INNER JOIN IPV_Info ON [" + rdevtble + "].[dev_no]=IPV_Info.ref", con)
        reader = cmd.ExecuteReader
        i = 0
        While reader.Read()
            ' And, not AndAlso, so all three comparisons are evaluated on every row.
            If reader(0) = src_dev And (reader(1) <> "" And reader(1) <> "UA") Then
                i = i + 1
            End If
        End While
        reader.Close()
        ' ReDim runs only when there is at least one match, since i - 1 would be -1 otherwise.
        If i > 0 Then
            ReDim temp_src_ip(i - 1)
        End If

        cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.next_hopip,IPV_Info.next_hop_dev,IPV_Info.next_hop_intname FROM " + rdevtble + " INNER JOIN IPV_Info ON [" + rdevtble + "].[dev_no]=IPV_Info.ref", con)
        reader = cmd.ExecuteReader
        i = 0
        While reader.Read()
            If reader(0) = src_dev And (reader(1) <> "" And reader(1) <> "UA") Then
                ' Uses the same filter as the counting pass, so i stays within the bounds sized
                ' above.
                temp_src_ip(i) = reader(1)
                i = i + 1
            End If
        End While
        reader.Close()
        Return temp_src_ip
    End Function
End Module
