' Works out spanning-tree roles for switches from database tables and builds the spanning-tree
' display text. All routines share the module connection con and communicate only through tables.
' stp_info and switch_macaddr hold each device's bridge priority and MAC, and the lower priority
' wins, with ties going to the lower MAC string. The results become rows in tempstp flagged
' rootswitch, rootport or desport. Within this file only remove_redundant_connection fills
' temptbl, which collapses parallel links from riptbl to one row per neighbour, so it must run
' before the routines that read temptbl.
Imports System.Data.OleDb
Imports System.IO.File
Imports System.Data.SqlClient
Imports System.Convert

Partial Module Modcon

    ''' <summary>
    ''' Records a root-port row in tempstp for tmpnxthopdevname when tmpdevname1 is the bridge with
    ''' the lowest priority, or with the lowest MAC when priorities are at the default. The port
    ''' stored is the first interface found on tmpdevind whose next hop is tmpdevname1. If
    ''' tmpdevname1 does not win, nothing is written.
    ''' </summary>
    Private Sub checkfor_priorityandmacaddress(ByVal tmppriority() As Long, ByVal tmpmacaddr() As String, ByVal tmpdevname1 As String, ByVal tmpdevind As Integer, ByVal tmpnxthopdevname As String)
        Dim i As Integer = 0
        Dim tmpmacaddrstr As String
        Dim tmempp As Long
        Dim tmpdevnam As String = ""
        Dim dbcmd As OleDbCommand

        Dim dbread, dbread1 As OleDbDataReader
        ' The scan stops before the last slot, which matches the assign-then-grow arrays used in
        ' this module, where the final slot is never filled. With a single element the loop does
        ' not run and element 0 is the minimum.
        tmempp = tmppriority(0)
        For i = 0 To UBound(tmppriority) - 1
            If tmppriority(i) < tmempp Then
                tmempp = tmppriority(i)
            End If
        Next
        ' A minimum of 0 or 32768 is treated as every bridge using the default priority, so the
        ' MAC decides instead. For example, minimum 32768 with MACs "0a..." and "0b..." selects
        ' the device owning "0a...".
        If tmempp = 0 Or tmempp = 32768 Then
            tmempp = 32768
            tmpmacaddrstr = tmpmacaddr(0)
            ' MACs are compared as strings, so the order is text order and not numeric order.
            For i = 0 To UBound(tmpmacaddr) - 1
                If tmpmacaddr(i) < tmpmacaddrstr Then
                    tmpmacaddrstr = tmpmacaddr(i)
                End If
            Next
            dbcmd = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
            dbcmd.Parameters.AddWithValue("?", If(tmpmacaddrstr, ""))
            dbread = dbcmd.ExecuteReader
            If dbread.HasRows Then
                dbread.Read()
                ' Only the first switch_macaddr row for that MAC is read, and the candidate must
                ' be tmpdevname1 for any row to be written.
                If dbread.Item(0) = tmpdevname1 Then
                    ' In this branch the interface comes from temptbl, the de-duplicated link
                    ' table, and only its first matching row is used.
                    dbcmd = New OleDbCommand("select int_name,next_hop_intname from temptbl where next_hop_devname=? and ref=" + CStr(tmpdevind), con)
                    dbcmd.Parameters.AddWithValue("?", If(tmpdevname1, ""))
                    dbread1 = dbcmd.ExecuteReader()
                    If dbread1.HasRows Then
                        dbread1.Read()
                        ' True is concatenated into the SQL text as a boolean literal, so rootport
                        ' is set while desport and rootswitch are left unset.
                        dbcmd = New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", con)
                        dbcmd.Parameters.AddWithValue("?", If(tmpnxthopdevname, ""))
                        dbcmd.Parameters.AddWithValue("?", dbread1.Item(0))
                        dbcmd.ExecuteNonQuery()


                    End If
                    dbread1.Close()
                End If
            End If
            dbread.Close()
        Else
            ' Matches the lowest value against switch_priority in stp_info. The result is Nothing
            ' when no row matches, and VB string equality treats that as "".
            tmpdevnam = functofinddevname(tmempp)
            If tmpdevnam = tmpdevname1 Then
                ' In the priority branch the interface comes from riptbl rather than temptbl, so
                ' parallel links are not collapsed here.
                dbcmd = New OleDbCommand("select int_name,next_hop_intname from " & riptbl & " where next_hop_devname=? and ref=" & tmpdevind, con)
                dbcmd.Parameters.AddWithValue("?", If(tmpdevname1, ""))
                dbread = dbcmd.ExecuteReader()
                If dbread.HasRows Then
                    dbread.Read()
                    dbcmd = New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", con)
                    dbcmd.Parameters.AddWithValue("?", If(tmpnxthopdevname, ""))
                    dbcmd.Parameters.AddWithValue("?", dbread.Item(0))
                    dbcmd.ExecuteNonQuery()

                End If
                dbread.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the devname of the first stp_info row with exactly this priority, or Nothing when
    ''' none matches. When two devices share a priority, which one is returned depends on row order.
    ''' </summary>
    Private Function functofinddevname(ByVal priority As Long) As String
        Dim dbcmd As OleDbCommand
        Dim dbread As OleDbDataReader
        dbcmd = New OleDbCommand("select devname from stp_info where switch_priority=" + CStr(priority), con)
        dbread = dbcmd.ExecuteReader()
        If dbread.HasRows Then
            dbread.Read()
            functofinddevname = dbread.Item(0)

        End If
        dbread.Close()
    End Function
    ''' <summary>
    ''' Returns the device's stp_info priority, or 32768 when the device has no row.
    ''' </summary>
    Private Function findswitchpriority(ByVal tmpdevname As String) As Long
        Dim dbcmd As OleDbCommand
        Dim dbread As OleDbDataReader
        dbcmd = New OleDbCommand("select switch_priority from stp_info where devname=?", con)
        dbcmd.Parameters.AddWithValue("?", If(tmpdevname, ""))
        dbread = dbcmd.ExecuteReader()
        If dbread.HasRows Then
            dbread.Read()
            findswitchpriority = dbread.Item(0)
        Else
            findswitchpriority = 32768
        End If
        dbread.Close()
    End Function

    ''' <summary>
    ''' s1 and s2 must each be "devname#ports"; without a "#" the index 1 read fails. Whichever end
    ''' has the lower bridge priority, or on a tie the lower MAC, gets its port rewritten in tempstp
    ''' as designated.
    ''' </summary>
    Private Sub insertupdatestptbl(ByVal s1 As String, ByVal s2 As String)
        Dim s11() As String = Split(s1, "#")
        Dim s22() As String = Split(s2, "#")
        Dim devname, ports, devname1, ports1 As String
        Dim device_macaddr, device_macaddr1 As String

        Dim dbcmd As OleDbCommand
        Dim dbread As OleDbDataReader
        Dim switch_priority, switch_priority1 As Long

        devname = s11(0)
        ports = s11(1)
        devname1 = s22(0)
        ports1 = s22(1)
        ' A device with no stp_info row keeps the Long default 0 and so compares as the lowest
        ' priority.
        dbcmd = New OleDbCommand("select switch_priority from stp_info where devname=?", con)
        dbcmd.Parameters.AddWithValue("?", devname)
        dbread = dbcmd.ExecuteReader()
        If dbread.HasRows Then
            dbread.Read()
            switch_priority = dbread.Item(0)
        End If
        dbread.Close()
        dbcmd = New OleDbCommand("select switch_priority from stp_info where devname=?", con)
        dbcmd.Parameters.AddWithValue("?", devname1)
        dbread = dbcmd.ExecuteReader()
        If dbread.HasRows Then
            dbread.Read()
            switch_priority1 = dbread.Item(0)
        End If
        dbread.Close()
        ' Example: priorities 4096 and 32768 make the first device's port designated. Deleting
        ' before inserting leaves one row for that devname and port, and drops any earlier
        ' rootport flag on it.
        If switch_priority < switch_priority1 Then
            dbcmd = New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
            dbcmd.Parameters.AddWithValue("?", devname)
            dbcmd.Parameters.AddWithValue("?", ports)
            dbcmd.ExecuteNonQuery()
            dbcmd = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
            dbcmd.Parameters.AddWithValue("?", devname)
            dbcmd.Parameters.AddWithValue("?", ports)
            dbcmd.ExecuteNonQuery()

        ElseIf switch_priority1 < switch_priority Then
            dbcmd = New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
            dbcmd.Parameters.AddWithValue("?", devname1)
            dbcmd.Parameters.AddWithValue("?", ports1)
            dbcmd.ExecuteNonQuery()
            dbcmd = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
            dbcmd.Parameters.AddWithValue("?", devname1)
            dbcmd.Parameters.AddWithValue("?", ports1)
            dbcmd.ExecuteNonQuery()
        ElseIf switch_priority = switch_priority1 Then
            ' On equal priorities the MAC decides. Equal MACs, or both missing, fall to the Else
            ' branch and favour the second device.
            device_macaddr = functofndmacadd(devname)
            device_macaddr1 = functofndmacadd(devname1)
            If device_macaddr < device_macaddr1 Then
                dbcmd = New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
                dbcmd.Parameters.AddWithValue("?", devname)
                dbcmd.Parameters.AddWithValue("?", ports)
                dbcmd.ExecuteNonQuery()
                dbcmd = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
                dbcmd.Parameters.AddWithValue("?", devname)
                dbcmd.Parameters.AddWithValue("?", ports)
                dbcmd.ExecuteNonQuery()
            Else
                dbcmd = New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
                dbcmd.Parameters.AddWithValue("?", devname1)
                dbcmd.Parameters.AddWithValue("?", ports1)
                dbcmd.ExecuteNonQuery()
                dbcmd = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
                dbcmd.Parameters.AddWithValue("?", devname1)
                dbcmd.Parameters.AddWithValue("?", ports1)
                dbcmd.ExecuteNonQuery()

            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the first MAC stored for the device, or Nothing when it has none.
    ''' </summary>
    Private Function functofndmacadd(ByVal tmpdevname As String) As String
        Dim dbcmd As OleDbCommand
        Dim dbread As OleDbDataReader
        dbcmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
        dbcmd.Parameters.AddWithValue("?", If(tmpdevname, ""))
        dbread = dbcmd.ExecuteReader()
        If dbread.HasRows Then
            dbread.Read()
            functofndmacadd = dbread.Item(0)
        End If
        dbread.Close()
    End Function
    ''' <summary>
    ''' Marks every non-'UA' link of device brdgdev_ind in temptbl as a designated port of
    ''' brdgdevname on the root switch. It returns the neighbours' names in query order.
    ''' </summary>
    Private Function functo_retnexthopdevnames(ByVal brdgdev_ind As Integer, ByVal brdgdevname As String) As String()
        Dim ret(0) As String
        Dim dbcmd As OleDbCommand
        Dim dbread As OleDbDataReader
        dbcmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" + CStr(brdgdev_ind) + " and next_hop_devname<>'UA'", con)
        dbread = dbcmd.ExecuteReader()
        ' Each neighbour is stored and then the array grows, so the result always ends with an
        ' unfilled slot. With no links it is a one-element array holding Nothing.
        While dbread.Read
            ret(UBound(ret)) = dbread.Item(1)
            dbcmd = New OleDbCommand("insert into tempstp(rootswitch,devname,ports,desport) values(" & True & ",?,?," & True & ")", con)
            dbcmd.Parameters.AddWithValue("?", If(brdgdevname, ""))
            dbcmd.Parameters.AddWithValue("?", dbread.Item(0))
            dbcmd.ExecuteNonQuery()
            ReDim Preserve ret(UBound(ret) + 1)
        End While
        dbread.Close()
        Return ret
    End Function
    ''' <summary>
    ''' Rebuilds temptbl from riptbl for every device in stp_info, keeping one row per neighbour.
    ''' When a device has several links to the same neighbour, the interface pair comes from
    ''' functofinddevandintname instead of the first link.
    ''' </summary>
    Private Sub remove_redundant_connection()
        Dim duplicate As Boolean
        Dim retint As String
        Dim tmpstr() As String
        Dim dbcmd As OleDbCommand
        Dim dbread, dbread1 As OleDbDataReader
        ' temptbl is emptied first, so each run reflects only the current riptbl.
        dbcmd = New OleDbCommand("delete * from temptbl", con)
        dbcmd.ExecuteNonQuery()
        dbcmd = New OleDbCommand("select devnum,devname from stp_info order by devnum,devname", con)
        dbread = dbcmd.ExecuteReader
        While dbread.Read
            dbcmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from " & riptbl & " where ref=? and next_hop_devname<>'UA'", con)
            dbcmd.Parameters.AddWithValue("?", dbread.Item(0))
            dbread1 = dbcmd.ExecuteReader()
            ' tmparr lists the neighbours already seen for the current device only; it is
            ' re-created for each device.
            Dim tmparr(0) As String
            While dbread1.Read
                Dim i As Integer
                duplicate = False
                ' The loop covers only filled slots, so the first link to any neighbour never
                ' matches and is inserted unchanged. A second link finds the name and replaces
                ' that row.
                For i = 0 To UBound(tmparr) - 1
                    duplicate = False
                    If UBound(tmparr) > 0 Then
                        If dbread1.Item(1) = tmparr(i) Then
                            ' A third link to the same neighbour repeats this delete and insert
                            ' with the same chosen pair, so the neighbour still ends with a single
                            ' row.
                            retint = functofinddevandintname(CStr(dbread1.Item(1)), CStr(dbread.Item(1)))
                            tmpstr = Split(retint, "#")
                            dbcmd = New OleDbCommand("delete from temptbl where next_hop_devname=? and ref=?", con)
                            dbcmd.Parameters.AddWithValue("?", dbread1.Item(1))
                            dbcmd.Parameters.AddWithValue("?", dbread.Item(0))
                            dbcmd.ExecuteNonQuery()
                            dbcmd = New OleDbCommand("insert into temptbl(int_name,next_hop_devname,next_hop_intname,ref) values(?,?,?,?)", con)
                            ' retint is "first#second". When the neighbour has the lower MAC, the
                            ' first part is the neighbour's interface, otherwise the local one. The
                            ' local part is written as int_name and the other as next_hop_intname.
                            Dim locpart As Integer = If(find_macaddressof_switch(CStr(dbread1.Item(1))) < find_macaddressof_switch(CStr(dbread.Item(1))), 1, 0)
                            dbcmd.Parameters.AddWithValue("?", tmpstr(locpart))
                            dbcmd.Parameters.AddWithValue("?", dbread1.Item(1))
                            dbcmd.Parameters.AddWithValue("?", tmpstr(1 - locpart))
                            dbcmd.Parameters.AddWithValue("?", dbread.Item(0))
                            dbcmd.ExecuteNonQuery()
                            duplicate = True
                            Exit For
                        End If
                    End If
                Next
                ' The neighbour is recorded whether or not it was a duplicate, then the array
                ' grows by one for the next row.
                tmparr(UBound(tmparr)) = CStr(dbread1.Item(1))
                If duplicate = False Then
                    dbcmd = New OleDbCommand("insert into temptbl(int_name,next_hop_devname,next_hop_intname,ref) values(?,?,?,?)", con)
                    dbcmd.Parameters.AddWithValue("?", dbread1.Item(0))
                    dbcmd.Parameters.AddWithValue("?", dbread1.Item(1))
                    dbcmd.Parameters.AddWithValue("?", dbread1.Item(2))
                    dbcmd.Parameters.AddWithValue("?", dbread.Item(0))
                    dbcmd.ExecuteNonQuery()
                End If
                ReDim Preserve tmparr(UBound(tmparr) + 1)

            End While
            dbread1.Close()

        End While
        dbread.Close()

    End Sub

    ''' <summary>
    ''' Picks the link between devname and devname1 used as the preferred one, returned as
    ''' "devnameInterface#devname1Interface". tmpdevind is devname's devnum, and riptbl rows under
    ''' it list devname's interfaces toward devname1.
    ''' </summary>
    Private Function checkfor_switchpriority(ByVal devname As String, ByVal devname1 As String, ByVal tmpdevind As Integer) As String
        Dim dbcmd As OleDbCommand
        Dim dbread, dbread1 As OleDbDataReader
        Dim int_prio As Long
        Dim prio_flag As Boolean = False
        Dim int_prio_arr(0) As Long
        Dim i As Integer
        dbcmd = New OleDbCommand("select int_name from " & riptbl & " where ref=" & tmpdevind & " and next_hop_devname=?", con)
        dbcmd.Parameters.AddWithValue("?", If(devname1, ""))
        dbread = dbcmd.ExecuteReader
        While dbread.Read
            ' A port missing from stp_portinfo counts as priority 128.
            dbcmd = New OleDbCommand("select port_priority from stp_portinfo where ports=? and devname=?", con)
            dbcmd.Parameters.AddWithValue("?", dbread.Item(0))
            dbcmd.Parameters.AddWithValue("?", If(devname, ""))
            dbread1 = dbcmd.ExecuteReader
            If dbread1.HasRows Then
                dbread1.Read()
                int_prio_arr(UBound(int_prio_arr)) = dbread1.Item(0)
                ReDim Preserve int_prio_arr(UBound(int_prio_arr) + 1)
            Else
                int_prio_arr(UBound(int_prio_arr)) = 128
                ReDim Preserve int_prio_arr(UBound(int_prio_arr) + 1)
            End If
            dbread1.Close()
        End While
        dbread.Close()

        ' When no link was found, element 0 is still 0, the loop is skipped and the lookup runs
        ' with priority 0. With one link the loop is also skipped and that link's priority is
        ' used.
        int_prio = int_prio_arr(0)
        For i = 1 To UBound(int_prio_arr) - 1
            ' StrComp turns both Longs into text, so it matches only equal numbers. The flag ends
            ' True only when the lowest value is matched again later. For example, [128,128] picks
            ' the lowest interface name, while [64,128] and [128,64] pick the port with priority 64.
            If StrComp(int_prio, int_prio_arr(i), CompareMethod.Text) = 0 Then
                int_prio = int_prio_arr(i)
                prio_flag = True
            ElseIf int_prio_arr(i) < int_prio Then
                int_prio = int_prio_arr(i)
                prio_flag = False
            End If
        Next
        If prio_flag = True Then
            Return functoret_switchinterface(devname, devname1, tmpdevind)
        Else
            Return functoret_switchinterface1(devname, devname1, tmpdevind, int_prio)
        End If
    End Function
    ''' <summary>
    ''' Mirror of checkfor_switchpriority with the two devices swapped: tmpdevind is devname1's
    ''' devnum, and the port priorities are read for devname1. The returned pair therefore starts
    ''' with devname1's interface.
    ''' </summary>
    Private Function checkfor_switchpriority1(ByVal devname As String, ByVal devname1 As String, ByVal tmpdevind As Integer) As String
        Dim dbcmd As OleDbCommand
        Dim dbread, dbread1 As OleDbDataReader
        Dim int_prio As Long
        Dim prio_flag As Boolean = False
        Dim int_prio_arr(0) As Long
        Dim i As Integer
        dbcmd = New OleDbCommand("select int_name from " & riptbl & " where ref=" & tmpdevind & " and next_hop_devname=?", con)
        dbcmd.Parameters.AddWithValue("?", If(devname, ""))
        dbread = dbcmd.ExecuteReader
        While dbread.Read
            dbcmd = New OleDbCommand("select port_priority from stp_portinfo where ports=? and devname=?", con)
            dbcmd.Parameters.AddWithValue("?", dbread.Item(0))
            dbcmd.Parameters.AddWithValue("?", If(devname1, ""))
            dbread1 = dbcmd.ExecuteReader
            If dbread1.HasRows Then
                dbread1.Read()
                int_prio_arr(UBound(int_prio_arr)) = dbread1.Item(0)
                ReDim Preserve int_prio_arr(UBound(int_prio_arr) + 1)
            Else
                int_prio_arr(UBound(int_prio_arr)) = 128
                ReDim Preserve int_prio_arr(UBound(int_prio_arr) + 1)
            End If
            dbread1.Close()
        End While
        dbread.Close()

        int_prio = int_prio_arr(0)
        For i = 1 To UBound(int_prio_arr) - 1
            If StrComp(int_prio, int_prio_arr(i), CompareMethod.Text) = 0 Then
                int_prio = int_prio_arr(i)
                prio_flag = True
            ElseIf int_prio_arr(i) < int_prio Then
                int_prio = int_prio_arr(i)
                prio_flag = False
            End If
        Next
        If prio_flag = True Then
            ' devname1 is passed first so that the first part of the result names its own
            ' interface.
            Return functoret_switchinterface(devname1, devname, tmpdevind)
        Else
            Return functoret_switchinterface1(devname1, devname, tmpdevind, int_prio)
        End If
    End Function
    ''' <summary>
    ''' Returns "port#neighbourPort" for the first stp_portinfo port of devname having
    ''' smallpriority. Either part stays empty when its lookup finds no row.
    ''' </summary>
    Private Function functoret_switchinterface1(ByVal devname As String, ByVal devname1 As String, ByVal tmpdevind As Integer, ByVal smallpriority As Long) As String
        Dim dbcmd As OleDbCommand
        Dim dbread As OleDbDataReader
        Dim dev_int, next_hop_int As String
        dev_int = ""
        next_hop_int = ""

        ' This query filters only by device and priority, so the next-hop lookup below returns a
        ' name only when that port is listed in riptbl toward devname1.
        dbcmd = New OleDbCommand("select ports from stp_portinfo where devname=? and port_priority=" & smallpriority, con)
        dbcmd.Parameters.AddWithValue("?", If(devname, ""))
        dbread = dbcmd.ExecuteReader
        If dbread.HasRows Then
            dbread.Read()
            dev_int = dbread.Item(0)
        End If
        dbread.Close()

        dbcmd = New OleDbCommand("select next_hop_intname from " & riptbl & " where ref=" & tmpdevind & " and next_hop_devname=? and int_name=?", con)
        dbcmd.Parameters.AddWithValue("?", If(devname1, ""))
        dbcmd.Parameters.AddWithValue("?", If(dev_int, ""))
        dbread = dbcmd.ExecuteReader
        If dbread.HasRows Then
            dbread.Read()
            next_hop_int = dbread.Item(0)
        End If
        dbread.Close()

        Return dev_int & "#" & next_hop_int
    End Function
    ''' <summary>
    ''' Returns "port#neighbourPort" for the link from devname to devname1 whose interface name
    ''' sorts lowest. This is used when several links share the lowest port priority.
    ''' </summary>
    Private Function functoret_switchinterface(ByVal devname As String, ByVal devname1 As String, ByVal tmpdevind As Integer) As String
        Dim dev_int, next_hop_int As String
        dev_int = ""
        next_hop_int = ""
        Dim dbcmd As OleDbCommand
        Dim dbread As OleDbDataReader

        ' min works on text, so "Fa0/10" sorts before "Fa0/2".
        dbcmd = New OleDbCommand("select min(int_name) from " & riptbl & " where ref=" & tmpdevind & " and next_hop_devname=?", con)
        dbcmd.Parameters.AddWithValue("?", If(devname1, ""))
        dbread = dbcmd.ExecuteReader
        If dbread.HasRows Then
            dbread.Read()
            dev_int = dbread.Item(0)
        End If
        dbread.Close()

        dbcmd = New OleDbCommand("select next_hop_intname from " & riptbl & " where ref=" & tmpdevind & " and next_hop_devname=? and int_name=?", con)
        dbcmd.Parameters.AddWithValue("?", If(devname1, ""))
        dbcmd.Parameters.AddWithValue("?", If(dev_int, ""))
        dbread = dbcmd.ExecuteReader
        If dbread.HasRows Then
            dbread.Read()
            next_hop_int = dbread.Item(0)
        End If
        dbread.Close()

        Return dev_int & "#" & next_hop_int
    End Function
    ''' <summary>
    ''' Compares the two devices' MACs and asks the lower-MAC device to choose the link toward the
    ''' other. Equal MACs go to the Else branch. The first part of the result is always the
    ''' interface on the lower-MAC device.
    ''' </summary>
    Private Function functofinddevandintname(ByVal devname As String, ByVal devname1 As String) As String
        Dim device_macaddr, device_macaddr1 As String

        device_macaddr = find_macaddressof_switch(devname)
        device_macaddr1 = find_macaddressof_switch(devname1)
        If device_macaddr < device_macaddr1 Then
            Dim dev_ind As Integer
            Dim int1 As String
            dev_ind = functofnddevid(devname)
            int1 = checkfor_switchpriority(devname, devname1, dev_ind)
            Return int1
        Else
            Dim dev_ind As Integer
            Dim int1 As String
            dev_ind = functofnddevid(devname1)
            int1 = checkfor_switchpriority1(devname, devname1, dev_ind)
            Return int1

        End If

    End Function
    ''' <summary>
    ''' Returns the device's devnum from stp_info, or 0 when the device has no row.
    ''' </summary>
    Private Function functofnddevid(ByVal dev_name As String) As Integer
        Dim dbcmd As OleDbCommand
        Dim dbread As OleDbDataReader
        dbcmd = New OleDbCommand("select devnum from stp_info where devname=?", con)
        dbcmd.Parameters.AddWithValue("?", If(dev_name, ""))
        dbread = dbcmd.ExecuteReader()
        If dbread.HasRows Then
            dbread.Read()
            functofnddevid = dbread.Item(0)

        End If
        dbread.Close()
    End Function
    ''' <summary>
    ''' Builds buffer1 from the root switch's details followed by the text for each enabled VLAN of
    ''' deviceused. tempstp is reset here with the root row.
    ''' </summary>
    Private Sub disp_spanningtree_info()
        Dim rootswitchinfo, rootswitch_name, rootport, vlan_name As String
        Dim getroot() As String
        Dim dbcmd As OleDbCommand
        Dim dbread, dbread1 As OleDbDataReader
        Dim tmpbuf, retpvst As String
        Dim vlan_in As Integer
        Dim flag1 As Boolean
        rootswitch_name = ""
        rootport = ""
        tmpbuf = ""

        rootswitchinfo = functofind_rootswitch()
        getroot = Split(rootswitchinfo, "#")
        ' The root info is expected as "name#port". Without a "#" the name stays empty, the VLAN
        ' section is skipped and buffer1 becomes just a newline, although tempstp is still
        ' cleared.
        If UBound(getroot) > 0 Then
            rootswitch_name = getroot(0)
            rootport = getroot(1)
        End If
        dbcmd = New OleDbCommand("delete * from tempstp", con)
        dbcmd.ExecuteNonQuery()
        If rootswitch_name <> "" Then
            dbcmd = New OleDbCommand("insert into tempstp(rootswitch,devname) values(" & True & ",?)", con)
            dbcmd.Parameters.AddWithValue("?", rootswitch_name)
            dbcmd.ExecuteNonQuery()
            ' The root's own detail routine is used when deviceused is the root; otherwise the
            ' non-root variant is used.
            If rootswitch_name = deviceused Then

                tmpbuf = functoret_spanningtreeswitchdet(rootswitch_name, rootport)
            Else
                tmpbuf = functoret_spanningtreeswitchdet1()

            End If
            ' VLAN 0 is excluded, and VLANs are listed in ascending number.
            dbcmd = New OleDbCommand("select vlan_num,vlan_name from pvst_info where devname=? and vlan_num<>0 order by vlan_num", con)
            dbcmd.Parameters.AddWithValue("?", If(deviceused, ""))
            dbread = dbcmd.ExecuteReader
            While dbread.Read
                vlan_in = dbread.Item(0)
                vlan_name = dbread.Item(1)
                retpvst = display_pvstinfo(vlan_in, vlan_name)
                ' flag1 keeps its earlier value when a VLAN has no sp_endis row. It starts False,
                ' so the first VLAN without a row is left out.
                dbcmd = New OleDbCommand("select sp_endis from pvst_info where devname=? and vlan_num=" & vlan_in, con)
                dbcmd.Parameters.AddWithValue("?", If(deviceused, ""))
                dbread1 = dbcmd.ExecuteReader
                If dbread1.HasRows Then
                    dbread1.Read()
                    flag1 = dbread1.Item(0)
                End If
                dbread1.Close()
                ' display_pvstinfo has already run for this VLAN, but its text is appended only
                ' when spanning tree is enabled for it.
                If flag1 = True Then
                    tmpbuf = tmpbuf & vbNewLine & retpvst
                End If
            End While
            dbread.Close()

        End If
        ' buffer1 is overwritten rather than appended to, and always ends with a newline.
        buffer1 = tmpbuf & vbNewLine


    End Sub
End Module
