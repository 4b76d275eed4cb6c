' Decides how a path continues through a next-hop device by reading that device's other interfaces
' from the tables chosen by the module-level src_prot ("r", "e", or otherwise the tables that also
' carry area, backbone and virtual-link columns). function_toreturn_levels counts the interfaces
' that pass the routing, interface-up, area and AS checks. fetch_otherips scans the same rows for
' one that reaches des_ip, closes its reader and calls calculatepath. Both rely on the shared
' connection con and on module state such as nexthop_ip, des_ip and the NAT flags.
' functoret_destipintname supplies the interface name that the loopback shortcut needs.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Partial Module Modcon


    ''' <summary>
    ''' Returns how many interfaces of nexthop_dev, other than the one at nexthop_ip, pass every
    ''' check in the final test. The area values, in_check flags, ip_current and ip_prev it compares
    ''' against are read from module state rather than from parameters, so callers must set them
    ''' first. Zero means no row qualified or the device has no rows.
    ''' </summary>
    Private Function function_toreturn_levels(ByVal protocol As String, ByVal nxtdevasnum As Integer, ByVal nexthop_dev As String) As Integer
        Dim data As OleDbDataReader
        Dim dna As OleDbCommand
        Dim osdevtbleqry As String
        Dim tmpnxtdevasnum As Integer
        Dim levels As Integer

        ' Each branch stores the SQL text in osdevtbleqry and also runs it once. The "r" and "e"
        ' tables return seven columns; the last branch adds area, backbone and virtual-link
        ' columns, so indexes 6 to 10 exist only there.
        If src_prot = "r" Then
            osdevtbleqry = "SELECT [" & rdevtble & "].[dev_name], " & "[" & riptbl & "].[ip], " & "[" & riptbl & "].[next_hopip]" & "," & "[" & riptbl & "].[next_hop_devname]" & "," & "[" & riptbl & "].[next_hop_intname]" & "," & "[" & riptbl & "].[int_status]" & "," & "[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=" & "[" & riptbl & "].[ref] where " & "[" & rdevtble & "].[dev_name] = " & "? and [" & riptbl & "].[ip] <> ? "
            dna = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], " & "[" & riptbl & "].[ip], " & "[" & riptbl & "].[next_hopip]" & "," & "[" & riptbl & "].[next_hop_devname]" & "," & "[" & riptbl & "].[next_hop_intname]" & "," & "[" & riptbl & "].[int_status]" & "," & "[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=" & "[" & riptbl & "].[ref] where " & "[" & rdevtble & "].[dev_name] = " & "? and [" & riptbl & "].[ip] <> ? ", con)
            ' OLE DB binds "?" placeholders by position, so the device name must be added before
            ' the address. The parameter names are not used for matching. If() turns Nothing into
            ' an empty string.
            dna.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
            dna.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
            data = dna.ExecuteReader
        ElseIf src_prot = "e" Then
            osdevtbleqry = "SELECT [" & eidevtble & "].[dev_name], " & "[" & eiiptbl & "].[ip], " & "[" & eiiptbl & "].[next_hopip]" & "," & "[" & eiiptbl & "].[next_hop_devname]" & "," & "[" & eiiptbl & "].[next_hop_intname]" & "," & "[" & eiiptbl & "].[int_status]" & "," & "[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=" & "[" & eiiptbl & "].[ref] where " & "[" & eidevtble & "].[dev_name] = " & "? and [" & eiiptbl & "].[ip] <> ? "
            dna = New OleDbCommand("SELECT [" & eidevtble & "].[dev_name], " & "[" & eiiptbl & "].[ip], " & "[" & eiiptbl & "].[next_hopip]" & "," & "[" & eiiptbl & "].[next_hop_devname]" & "," & "[" & eiiptbl & "].[next_hop_intname]" & "," & "[" & eiiptbl & "].[int_status]" & "," & "[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=" & "[" & eiiptbl & "].[ref] where " & "[" & eidevtble & "].[dev_name] = " & "? and [" & eiiptbl & "].[ip] <> ? ", con)
            dna.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
            dna.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
            data = dna.ExecuteReader
            ' Only this branch reads the first result. Every row has dev_name equal to
            ' nexthop_dev, so the first row gives that device's AS number. With no rows, or in the
            ' other branches, tmpnxtdevasnum stays 0, so a row is counted only when nxtdevasnum is
            ' also 0.
            If data.HasRows Then
                data.Read()
                tmpnxtdevasnum = fetchasnum(data.Item(0))
            End If
        Else
            osdevtbleqry = "SELECT [" & osdevtble & "].[dev_name], " & "[" & osiptbl & "].[ip], " & "[" & osiptbl & "].[next_hopip]" & "," & "[" & osiptbl & "].[next_hop_devname]" & "," & "[" & osiptbl & "].[next_hop_intname]" & "," & "[" & osiptbl & "].[int_status]" & "," & "[" & osiptbl & "].[int_area_num]" & "," & "[" & osiptbl & "].[int_area_type]" & "," & "[" & osiptbl & "].[con_to_backbone]" & "," & "[" & osiptbl & "].[mask]" & "," & "[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=" & "[" & osiptbl & "].[ref] where " & "[" & osdevtble & "].[dev_name] = " & "? and [" & osiptbl & "].[ip] <> ? "
            dna = New OleDbCommand("SELECT [" & osdevtble & "].[dev_name], " & "[" & osiptbl & "].[ip], " & "[" & osiptbl & "].[next_hopip]" & "," & "[" & osiptbl & "].[next_hop_devname]" & "," & "[" & osiptbl & "].[next_hop_intname]" & "," & "[" & osiptbl & "].[int_status]" & "," & "[" & osiptbl & "].[int_area_num]" & "," & "[" & osiptbl & "].[int_area_type]" & "," & "[" & osiptbl & "].[con_to_backbone]" & "," & "[" & osiptbl & "].[mask]" & "," & "[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=" & "[" & osiptbl & "].[ref] where " & "[" & osdevtble & "].[dev_name] = " & "? and [" & osiptbl & "].[ip] <> ? ", con)
            dna.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
            dna.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
            data = dna.ExecuteReader
        End If

        ' The first reader must be closed before a new one is opened on con. The stored query text
        ' is then run again so the loop starts from the first row.
        data.Close()
        dna = New OleDbCommand(osdevtbleqry, con)
        dna.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
        dna.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
        data = dna.ExecuteReader
        Do While data.Read
            Dim areamatch_without_vl As Boolean
            Dim other_routing As Boolean = False
            Dim other_int_up As Boolean = False


            Dim nxt_virtual_link As Boolean

            ' Empty and "UA" addresses are not checked. check_routing runs only when the requested
            ' protocol matches src_prot, so for a different protocol other_routing stays False and
            ' the row cannot be counted.
            If data.Item(1) <> "" And data.Item(1) <> "UA" Then
                Dim otherip As String
                otherip = data.Item(1)
                If protocol = src_prot And src_prot <> "" Then
                    other_routing = check_routing(protocol, otherip)
                End If
                other_int_up = interfaceup_check(otherip)
            End If

            ' Only the last table set has area columns. For other protocols the nxt_* values are
            ' not read from the row and keep whatever values they already hold.
            If src_prot = "o" Then
                nxt_int_area_num = data.Item(6)
                nxt_int_area_type = data.Item(7)
                nxt_con_to_backbone = data.Item(8)
                nxt_virtual_link = data.Item(10)
            End If
            ' Different areas still match in three cases. First, both are type N or S and both are
            ' connected to the backbone. Second, the local type is N or S, the next is T, and both
            ' are connected. Third, either side is not connected and the next device has a virtual
            ' link. Example: local area 1 type S connected and next area 2 type T connected takes
            ' the second case, so the result is True.
            areamatch_without_vl = True
            If int_area_num <> nxt_int_area_num Then
                areamatch_without_vl = False

                If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True Then
                    areamatch_without_vl = True
                ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True Then
                    areamatch_without_vl = True
                ElseIf (con_to_backbone = False Or nxt_con_to_backbone = False) And nxt_virtual_link = True Then
                    areamatch_without_vl = True
                End If
            End If

            ' VB's And does not short-circuit, so every comparison is evaluated. Example: the rows
            ' are "UA", an address equal to ip_prev, and one address passing all checks. The first
            ' two are skipped and levels ends at 1. "Unassigned" is rejected case-insensitively.
            If data.Item(1) <> nexthop_ip And (data.Item(1) <> "UA" And data.Item(1) <> "") And Not (StrComp(data.Item(1), "Unassigned", CompareMethod.Text) = 0) And data.Item(1) <> ip_current And data.Item(1) <> ip_prev And other_routing = True And other_int_up = True And areamatch_without_vl = True And in_check = True And in_check1 = True And incheckforname = True And tmpnxtdevasnum = nxtdevasnum Then
                levels = levels + 1
            End If


        Loop

        data.Close()

        Return levels

    End Function

    ''' <summary>
    ''' Unlike function_toreturn_levels, this takes the local area, backbone flag and check flags as
    ''' parameters. It returns True after calling calculatepath for the first row that reaches the
    ''' destination. It returns False when no row does.
    ''' </summary>
    Private Function fetch_otherips(ByVal nexthop_dev As String, ByVal int_area_num As Integer, ByVal int_area_type As String, ByVal con_to_backbone As Boolean, ByVal nxtdevasnum As Integer, ByVal in_check As Boolean, ByVal in_check1 As Boolean, ByVal incheckforname As Boolean, ByVal protocol As String) As Boolean
        Dim data As OleDbDataReader
        Dim dna As OleDbCommand
        Dim osdevtbleqry As String
        Dim tmpnxtdevasnum As Integer
        Dim f1 As Boolean
        Dim return_value As Boolean = False

        Dim nxt_int_area_num As Integer
        Dim nxt_int_area_type As String = ""
        Dim nxt_con_to_backbone As Boolean
        Dim nxt_virtual_link As Boolean


        If src_prot = "r" Then

            osdevtbleqry = "SELECT [" & rdevtble & "].[dev_name], " & "[" & riptbl & "].[ip], " & "[" & riptbl & "].[next_hopip]" & "," & "[" & riptbl & "].[next_hop_devname]" & "," & "[" & riptbl & "].[next_hop_intname]" & "," & "[" & riptbl & "].[int_status]" & "," & "[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=" & "[" & riptbl & "].[ref] where " & "[" & rdevtble & "].[dev_name] = " & "? and [" & riptbl & "].[ip] <> ? "
            dna = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], " & "[" & riptbl & "].[ip], " & "[" & riptbl & "].[next_hopip]" & "," & "[" & riptbl & "].[next_hop_devname]" & "," & "[" & riptbl & "].[next_hop_intname]" & "," & "[" & riptbl & "].[int_status]" & "," & "[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=" & "[" & riptbl & "].[ref] where " & "[" & rdevtble & "].[dev_name] = " & "? and [" & riptbl & "].[ip] <> ? ", con)
            dna.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
            dna.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
            data = dna.ExecuteReader

        ElseIf src_prot = "e" Then
            osdevtbleqry = "SELECT [" & eidevtble & "].[dev_name], " & "[" & eiiptbl & "].[ip], " & "[" & eiiptbl & "].[next_hopip]" & "," & "[" & eiiptbl & "].[next_hop_devname]" & "," & "[" & eiiptbl & "].[next_hop_intname]" & "," & "[" & eiiptbl & "].[int_status]" & "," & "[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=" & "[" & eiiptbl & "].[ref] where " & "[" & eidevtble & "].[dev_name] = " & "? and [" & eiiptbl & "].[ip] <> ? "
            dna = New OleDbCommand("SELECT [" & eidevtble & "].[dev_name], " & "[" & eiiptbl & "].[ip], " & "[" & eiiptbl & "].[next_hopip]" & "," & "[" & eiiptbl & "].[next_hop_devname]" & "," & "[" & eiiptbl & "].[next_hop_intname]" & "," & "[" & eiiptbl & "].[int_status]" & "," & "[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=" & "[" & eiiptbl & "].[ref] where " & "[" & eidevtble & "].[dev_name] = " & "? and [" & eiiptbl & "].[ip] <> ? ", con)
            dna.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
            dna.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
            data = dna.ExecuteReader
            ' The AS number comes from the first row's dev_name. In the "r" and other branches it
            ' stays 0, which then has to equal nxtdevasnum.
            If data.HasRows Then
                data.Read()
                tmpnxtdevasnum = fetchasnum(data.Item(0))
            End If
        Else
            osdevtbleqry = "SELECT [" & osdevtble & "].[dev_name], " & "[" & osiptbl & "].[ip], " & "[" & osiptbl & "].[next_hopip]" & "," & "[" & osiptbl & "].[next_hop_devname]" & "," & "[" & osiptbl & "].[next_hop_intname]" & "," & "[" & osiptbl & "].[int_status]" & "," & "[" & osiptbl & "].[int_area_num]" & "," & "[" & osiptbl & "].[int_area_type]" & "," & "[" & osiptbl & "].[con_to_backbone]" & "," & "[" & osiptbl & "].[mask]" & "," & "[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=" & "[" & osiptbl & "].[ref] where " & "[" & osdevtble & "].[dev_name] = " & "? and [" & osiptbl & "].[ip] <> ? "
            dna = New OleDbCommand("SELECT [" & osdevtble & "].[dev_name], " & "[" & osiptbl & "].[ip], " & "[" & osiptbl & "].[next_hopip]" & "," & "[" & osiptbl & "].[next_hop_devname]" & "," & "[" & osiptbl & "].[next_hop_intname]" & "," & "[" & osiptbl & "].[int_status]" & "," & "[" & osiptbl & "].[int_area_num]" & "," & "[" & osiptbl & "].[int_area_type]" & "," & "[" & osiptbl & "].[con_to_backbone]" & "," & "[" & osiptbl & "].[mask]" & "," & "[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=" & "[" & osiptbl & "].[ref] where " & "[" & osdevtble & "].[dev_name] = " & "? and [" & osiptbl & "].[ip] <> ? ", con)
            dna.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
            dna.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
            data = dna.ExecuteReader
            data.Read()
        End If


        ' The reader is reopened from the stored query so that the rows read above are scanned
        ' from the start.
        data.Close()
        dna = New OleDbCommand(osdevtbleqry, con)
        dna.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
        dna.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
        data = dna.ExecuteReader
        Do While data.Read

            Dim new_nexthopip As String
            Dim nexthoproute As Boolean
            Dim nexthopup As Boolean
            If data.Item(1) <> "" And data.Item(1) <> "UA" Then
                new_nexthopip = data.Item(1)
                nexthoproute = False
                nexthopup = interfaceup_check(new_nexthopip)
                ' With "dr" and "sr" the route is accepted without calling check_routing.
                ' check_routing is called only when protocol equals src_prot. Otherwise
                ' nexthoproute stays False for a non-empty address.
                If protocol = src_prot And src_prot <> "" And src_prot <> "dr" And src_prot <> "sr" Then
                    nexthoproute = check_routing(protocol, new_nexthopip)
                ElseIf src_prot <> "" And src_prot = "dr" Then
                    nexthoproute = True
                ElseIf src_prot <> "" And src_prot = "sr" Then
                    nexthoproute = True
                End If
            End If

            Dim areamatch_without_vl As Boolean

            If src_prot = "o" Then
                nxt_int_area_num = data.Item(6)
                nxt_int_area_type = data.Item(7)
                nxt_con_to_backbone = data.Item(8)
                nxt_virtual_link = data.Item(10)
            End If
            ' This uses the same area rule as function_toreturn_levels, but it compares against
            ' this method's parameters and its own locals.
            areamatch_without_vl = True
            If int_area_num <> nxt_int_area_num Then
                areamatch_without_vl = False

                If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True Then
                    areamatch_without_vl = True
                ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True Then
                    areamatch_without_vl = True
                ElseIf (con_to_backbone = False Or nxt_con_to_backbone = False) And nxt_virtual_link = True Then
                    areamatch_without_vl = True
                End If
            End If


            ' Every path leaves f1 True, so in the final test the dest_nat branch depends only on
            ' dest_nat. check_dest_nat is still called once per row with the device name.
            f1 = True
            If check_dest_nat(data.Item(0)) = True Then


                f1 = True
                If data.Item(1) <> "UA" And data.Item(1) <> "" Then

                End If


            End If
            ' A row whose address is des_ip on an interface named with "LOOPBACK" (any case) ends
            ' the search at once. It skips the routing, up, area and AS checks.
            If data.Item(1) = des_ip Then
                Dim int_name As String
                int_name = functoret_destipintname(des_ip)
                If InStr(UCase(int_name), "LOOPBACK") > 0 Then

                    ' The reader is closed before calculatepath runs, because returning here
                    ' leaves the loop and the final Close is never reached.
                    data.Close()
                    calculatepath()
                    return_value = True
                    Return return_value

                End If
            End If

            ' And binds tighter than Or inside the parentheses. A row matches when it is des_ip
            ' with no NAT, or dest_nat is set, or it is des_ip with out_glob_des set. It must also
            ' pass the route, up, area, flag and AS checks. Example: dest_nat True with all checks
            ' True succeeds even if the address is not des_ip.
            If ((data.Item(1) = des_ip And dest_nat = False And src_nat = False) Or dest_nat = True And f1 = True Or (data.Item(1) = des_ip And out_glob_des = True)) And nexthoproute = True And nexthopup = True And areamatch_without_vl = True And in_check = True And in_check1 = True And incheckforname = True And tmpnxtdevasnum = nxtdevasnum Then

                data.Close()
                calculatepath()

                return_value = True
                Return return_value

            End If

        Loop

        data.Close()

        Return return_value

    End Function
    ''' <summary>
    ''' Looks the address up in riptbl whatever src_prot is. It returns the first matching row's
    ''' int_name, or an empty string when no row matches.
    ''' </summary>
    Private Function functoret_destipintname(ByVal tmpdesip As String) As String
        Dim dna As OleDbCommand
        Dim data As OleDbDataReader
        functoret_destipintname = ""
        dna = New OleDbCommand("select int_name from " & riptbl & " where ip=?", con)
        dna.Parameters.AddWithValue("@ip", If(tmpdesip, ""))
        data = dna.ExecuteReader()
        If data.HasRows Then
            data.Read()
            functoret_destipintname = (data.Item(0))
        End If
        data.Close()

    End Function
End Module
