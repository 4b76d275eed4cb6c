Imports System.Data.OleDb

Partial Module Modcon
    
     
    ''' <summary>
    ''' Records one AAA, HTTP-server or transport line for the device named by deviceused. The
    ''' device number is looked up first. Then query_rec is split into words for the stored values,
    ''' while the branch is chosen from the shared scmds words, so both must describe the same
    ''' command. Each branch keeps a single aaaservtbl row per device: it checks for a row with that
    ''' dev_no, then updates one or more columns or inserts a row holding only dev_no and those
    ''' columns. A command that matches no branch writes nothing.
    ''' </summary>
    Private Sub procto_update_aaaservtable()
        Dim cmd As OleDbCommand
        Dim found_dev_no As Integer = 0
        Dim datar As OleDbDataReader
        Dim query() As String
        Dim intname As String = ""
        ' Finds the device number for the device in use. If no row matches, found_dev_no stays 0,
        ' and every row below is then written under device number 0.
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        ' Nothing is sent as an empty string, so the parameter is never null.
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        datar = cmd.ExecuteReader()
        If datar.HasRows Then
            datar.Read()
            ' The first column of the device table is taken as the device number. Only the first
            ' matching row is used.
            found_dev_no = CInt(datar(0))
        End If
        datar.Close()
        ' Splits on single spaces only, so a double space gives an empty token and shifts every
        ' later index.
        query = Split(query_rec, " ")
        ' Commands with fewer than two words are ignored. No other length check is made, so each
        ' branch needs enough words for the indexes it reads.
        If UBound(query) > 0 Then
            ' VB's And evaluates both sides, and an unmatched command is tested against every
            ' ElseIf. So scmds must hold at least four entries, with absent words as empty
            ' strings.
            If scmds(0) = "aaa" And scmds(1) = "new-model" Then
                ' Each branch updates the device's row in aaaservtbl if one exists, otherwise it
                ' inserts one. Each setting is one column of a single row per device.
                cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & found_dev_no, con)
                ' The existence reader stays open while the update or insert runs on the same
                ' connection. It is closed only afterwards, which is why each branch ends with
                ' datar.Close.
                datar = cmd.ExecuteReader()
                If datar.HasRows Then
                    ' An update changes only the named column, so settings saved by earlier
                    ' commands in the same row are kept.
                    cmd = New OleDbCommand("update aaaservtbl set aaanewmodel=true where dev_no=" & found_dev_no, con)
                    cmd.ExecuteNonQuery()
                Else
                    ' The Boolean is written as the word True inside the SQL text, so for device 3
                    ' the statement ends "values(3,True)". Columns not listed get whatever the
                    ' table gives a new row.
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,aaanewmodel) values(" & found_dev_no & "," & "True" & ")", con)
                    cmd.ExecuteNonQuery()
                End If
                datar.Close()
            ElseIf scmds(0) = "no" And scmds(1) = "aaa" And scmds(2) = "new-model" Then
                cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & found_dev_no, con)
                datar = cmd.ExecuteReader()
                If datar.HasRows Then
                    cmd = New OleDbCommand("update aaaservtbl set aaanewmodel=false where dev_no=" & found_dev_no, con)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,aaanewmodel) values(" & found_dev_no & "," & "False" & ")", con)
                    cmd.ExecuteNonQuery()
                End If
                datar.Close()
            ElseIf scmds(0) = "tacacs-server" And scmds(1) = "host" Then
                cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & found_dev_no, con)
                datar = cmd.ExecuteReader()
                If datar.HasRows Then
                    ' Both columns are overwritten together, so a later host line without a key
                    ' replaces an earlier key with null.
                    cmd = New OleDbCommand("update aaaservtbl set tacacshost=?,tacacskey=? where dev_no=" & found_dev_no, con)
                    cmd.Parameters.AddWithValue("@tacacshost", query(2))
                    cmd.Parameters.AddWithValue("@tacacskey", If(UBound(query) >= 4, CObj(query(4)), DBNull.Value))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,tacacshost,tacacskey) values(" & found_dev_no & ",?,?)", con)
                    cmd.Parameters.AddWithValue("@tacacshost", query(2))
                    cmd.Parameters.AddWithValue("@tacacskey", If(UBound(query) >= 4, CObj(query(4)), DBNull.Value))
                    cmd.ExecuteNonQuery()
                End If
                datar.Close()
            ElseIf scmds(0) = "aaa" And scmds(1) = "authentication" Then
                cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & found_dev_no, con)
                datar = cmd.ExecuteReader()
                If datar.HasRows Then
                    cmd = New OleDbCommand("update aaaservtbl set aaaauthen=? where dev_no=" & found_dev_no, con)
                    cmd.Parameters.AddWithValue("@aaaauthen", query(3))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,aaaauthen) values(" & found_dev_no & ",?)", con)
                    cmd.Parameters.AddWithValue("@aaaauthen", query(3))
                    cmd.ExecuteNonQuery()
                End If
                datar.Close()
            ElseIf scmds(0) = "aaa" And scmds(1) = "authorization" Then
                cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & found_dev_no, con)
                datar = cmd.ExecuteReader()
                If datar.HasRows Then
                    cmd = New OleDbCommand("update aaaservtbl set aaaauthor=? where dev_no=" & found_dev_no, con)
                    cmd.Parameters.AddWithValue("@aaaauthor", query(3))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,aaaauthor) values(" & found_dev_no & ",?)", con)
                    cmd.Parameters.AddWithValue("@aaaauthor", query(3))
                    cmd.ExecuteNonQuery()
                End If
                datar.Close()
            ElseIf scmds(0) = "username" And scmds(2) = "privilege" Then
                cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & found_dev_no, con)
                datar = cmd.ExecuteReader()
                If datar.HasRows Then
                    ' Placeholders are bound by position, so the parameters are added as name,
                    ' password, privilege to match the SET order.
                    cmd = New OleDbCommand("update aaaservtbl set user_name=?,user_pass=?,previlege=? where dev_no=" & found_dev_no, con)
                    cmd.Parameters.AddWithValue("@user_name", query(1))
                    cmd.Parameters.AddWithValue("@user_pass", query(5))
                    cmd.Parameters.AddWithValue("@previlege", query(3))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,user_name,user_pass,previlege) values(" & found_dev_no & ",?,?,?)", con)
                    cmd.Parameters.AddWithValue("@user_name", query(1))
                    cmd.Parameters.AddWithValue("@user_pass", query(5))
                    cmd.Parameters.AddWithValue("@previlege", query(3))
                    cmd.ExecuteNonQuery()
                End If
                datar.Close()

            ElseIf scmds(0) = "ip" And scmds(1) = "http" And scmds(2) = "server" Then
                cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & found_dev_no, con)
                datar = cmd.ExecuteReader()
                If datar.HasRows Then
                    cmd = New OleDbCommand("update aaaservtbl set httpserv=true where dev_no=" & found_dev_no, con)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,httpserv) values(" & found_dev_no & "," & "True" & ")", con)
                    cmd.ExecuteNonQuery()
                End If
                datar.Close()

            ElseIf scmds(0) = "ip" And scmds(1) = "http" And scmds(2) = "secure-server" Then
                cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & found_dev_no, con)
                datar = cmd.ExecuteReader()
                If datar.HasRows Then
                    cmd = New OleDbCommand("update aaaservtbl set httpsecserv=true where dev_no=" & found_dev_no, con)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,httpsecserv) values(" & found_dev_no & "," & "True" & ")", con)
                    cmd.ExecuteNonQuery()
                End If
                datar.Close()

            ElseIf scmds(0) = "ip" And scmds(1) = "http" And scmds(2) = "authentication" Then
                cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & found_dev_no, con)
                datar = cmd.ExecuteReader()
                If datar.HasRows Then
                    cmd = New OleDbCommand("update aaaservtbl set httpauthen=true where dev_no=" & found_dev_no, con)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,httpauthen) values(" & found_dev_no & "," & "True" & ")", con)
                    cmd.ExecuteNonQuery()
                End If
                datar.Close()
            ElseIf scmds(0) = "transport" And scmds(1) = "input" And scmds(2) = "telnet" And scmds(3) = "" Then
                cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & found_dev_no, con)
                datar = cmd.ExecuteReader()
                If datar.HasRows Then
                    cmd = New OleDbCommand("update aaaservtbl set telnetinput=true where dev_no=" & found_dev_no, con)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,telnetinput) values(" & found_dev_no & "," & "True" & ")", con)
                    cmd.ExecuteNonQuery()
                End If
                datar.Close()
            ElseIf scmds(0) = "transport" And scmds(1) = "input" And scmds(2) = "telnet" And scmds(3) = "ssh" Then
                cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & found_dev_no, con)
                datar = cmd.ExecuteReader()
                If datar.HasRows Then
                    cmd = New OleDbCommand("update aaaservtbl set telnetinputssh=true where dev_no=" & found_dev_no, con)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,telnetinputssh) values(" & found_dev_no & "," & "True" & ")", con)
                    cmd.ExecuteNonQuery()
                End If
                datar.Close()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Rows in MPLS_prot_det are keyed by device number plus interface name, and
    ''' checkintnamefordevexists decides between insert and update.
    ''' </summary>
    Private Sub procto_update_mplstable()
        Dim cmd As OleDbCommand
        Dim found_dev_no As Integer = 0
        Dim datar As OleDbDataReader
        Dim query() As String
        Dim intname As String = ""
        ' Same device lookup as the AAA procedure. With no match, the MPLS rows are keyed under
        ' device number 0.
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        datar = cmd.ExecuteReader()
        If datar.HasRows Then
            datar.Read()
            found_dev_no = CInt(datar(0))
        End If
        datar.Close()
        ' query is used only for the word test in the second branch. Every stored value comes from
        ' scmds, interface_type or riptbl.
        query = Split(query_rec, " ")
        If UBound(query) > 0 Then
            ' "mpls ip" writes to the interface held in interface_type. No prompt is checked for
            ' this branch.
            If scmds(0) = "mpls" And scmds(1) = "ip" Then
                ' interface_type names the interface the command applies to.
                If checkintnamefordevexists(found_dev_no, interface_type) = False Then
                    ' The True literal is joined into the SQL as text, so device 2 gives
                    ' "values(2,?,True)", with the interface name as the only bound value. An
                    ' inserted row has mplsen set and mpls_protocol left unset.
                    cmd = New OleDbCommand("insert into MPLS_prot_det(dev_num,interface_name,mplsen) values(" & found_dev_no & ",?," & True & ")", con)
                    cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("update MPLS_prot_det set mplsen=true where interface_name=? and dev_num=" & found_dev_no, con)
                    cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                    cmd.ExecuteNonQuery()
                End If

            ElseIf scmds(0) = "mpls" And query(1) = "label" And prompt = "(config-if)#" Then

                If checkintnamefordevexists(found_dev_no, interface_type) = False Then
                    cmd = New OleDbCommand("insert into MPLS_prot_det(dev_num,interface_name,mpls_protocol) values(" & found_dev_no & ",?,?)", con)
                    cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                    ' scmds(3) is the protocol word. In "mpls label protocol P", it is P.
                    cmd.Parameters.AddWithValue("@mpls_protocol", If(scmds(3), ""))
                    cmd.ExecuteNonQuery()
                Else
                    ' The protocol is added before the interface name because OleDb binds by
                    ' position, and the SET placeholder comes before the WHERE one.
                    cmd = New OleDbCommand("update MPLS_prot_det set mpls_protocol =? where interface_name=? and dev_num=" & found_dev_no, con)
                    cmd.Parameters.AddWithValue("@mpls_protocol", If(scmds(3), ""))
                    cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                    cmd.ExecuteNonQuery()
                End If
            ElseIf scmds(0) = "mpls" And scmds(1) = "label" And prompt = "(config)#" Then
                ' Lists the device's interfaces from riptbl, where ref holds the device number.
                ' The loop then creates or updates one MPLS row per interface.
                cmd = New OleDbCommand("select int_name from " & riptbl & " where ref=" & found_dev_no, con)
                ' The select's reader stays open across the loop while each pass runs a check and
                ' an insert or update on the same connection. cmd is reassigned inside the loop,
                ' but the loop reads only datar, so the reassignment does not disturb it.
                datar = cmd.ExecuteReader()
                Do While (datar.Read)
                    ' CStr throws on a null int_name, so every interface row for the device must
                    ' have a name.
                    intname = CStr(datar(0))
                    ' An interface with no MPLS row gets one with only the protocol set. Existing
                    ' rows keep their mplsen value and get the new protocol.
                    If checkintnamefordevexists(found_dev_no, intname) = False Then
                        cmd = New OleDbCommand("insert into MPLS_prot_det(dev_num,interface_name,mpls_protocol) values(" & found_dev_no & ",?,?)", con)
                        cmd.Parameters.AddWithValue("@interface_name", If(intname, ""))
                        cmd.Parameters.AddWithValue("@mpls_protocol", If(scmds(3), ""))
                        cmd.ExecuteNonQuery()
                    Else
                        cmd = New OleDbCommand("update MPLS_prot_det set mpls_protocol =? where interface_name=? and dev_num=" & found_dev_no, con)
                        cmd.Parameters.AddWithValue("@mpls_protocol", If(scmds(3), ""))
                        cmd.Parameters.AddWithValue("@interface_name", If(intname, ""))
                        cmd.ExecuteNonQuery()
                    End If

                Loop

                ' The reader is closed once every interface has been processed. A device with no
                ' interface rows writes nothing.
                datar.Close()

            End If


        End If

    End Sub

    ''' <summary>
    ''' Returns True when at least one MPLS row exists for this interface name and device number.
    ''' </summary>
    Private Function checkintnamefordevexists(ByVal intdev_num As Integer, ByVal strintname As String) As Boolean
        Dim cmd As OleDbCommand
        Dim datar As OleDbDataReader
        ' The device number is joined into the SQL as an integer, while the interface name is
        ' bound as the single parameter.
        cmd = New OleDbCommand("select * from MPLS_prot_det  where interface_name=? and dev_num=" & intdev_num, con)
        cmd.Parameters.AddWithValue("@interface_name", If(strintname, ""))
        datar = cmd.ExecuteReader()
        ' HasRows only tests for a row, so duplicate rows for the same pair also give True. The
        ' callers' updates then change all of them.
        If datar.HasRows Then
            datar.Close()
            Return True
        Else : datar.Close() : Return False

        End If


    End Function

    ''' <summary>
    ''' Stores a "route-map NAME ACTION SEQ" line. Any action other than "permit" is stored as
    ''' False. For example, "route-map R permit 10" gives name R, seq "10" and permit True. A
    ''' missing action is taken as permit, and a missing sequence number is stored as null.
    ''' </summary>
    Private Sub procto_update_routmaptbl(ByVal qrec As String)

        Dim cmd As OleDbCommand
        Dim log_rout_map As Boolean = False
        ' refid is the value findbgpnegdevid returns for deviceused. proctoupdate_routmap_match
        ' filters on the same ref, which is how its updates reach rows inserted here.
        Dim refid As Integer = findbgpnegdevid(deviceused)
        Dim query() As String
        ' Splits the qrec argument, not the shared query_rec, so the caller chooses the line.
        query = Split(qrec, " ")
        If UBound(query) > 0 Then
            If query(0) = "route-map" Then
                ' OrElse stops before query(2) is read when there are only two words, so
                ' "route-map R" gives permit True without an index error. "route-map R deny 20"
                ' gives False.
                If UBound(query) < 2 OrElse query(2) = "permit" Then
                    log_rout_map = True
                Else
                    log_rout_map = False

                End If

                ' Always inserts, so repeating the same name and sequence adds another row rather
                ' than updating the first.
                cmd = New OleDbCommand("insert into rout_map_tbl(routmap_name,seq_num,permit,ref) values(?,?," & log_rout_map & "," & refid & ")", con)
                cmd.Parameters.AddWithValue("@routmap_name", query(1))
                ' The sequence number is bound as the typed text; it is not converted to a number
                ' here.
                cmd.Parameters.AddWithValue("@seq_num", If(UBound(query) >= 3, CObj(query(3)), DBNull.Value))
                cmd.ExecuteNonQuery()

            End If

        End If


    End Sub


    ''' <summary>
    ''' Applies a match or set line to the current route map. The WHERE clause has no sequence
    ''' number, so every entry with that name under refid gets the same value.
    ''' </summary>
    Private Sub proctoupdate_routmap_match(ByVal qrec As String)
        Dim cmd As OleDbCommand
        ' refid must equal the ref used when the route map was inserted, or the update finds no
        ' row.
        Dim refid As Integer = findbgpnegdevid(deviceused)
        Dim query() As String
        ' The map name is not read from qrec. The shared routmapname selects which map's rows
        ' change.
        query = Split(qrec, " ")

        If UBound(query) > 0 Then
            ' The address test comes first. "match ip address N" and "match ip next-hop N" differ
            ' only in query(2), and both read query(3).
            If query(0) = "match" And query(1) = "ip" And query(2) = "address" Then
                ' Value first and name second, to match the placeholder order in SET and then
                ' WHERE.
                cmd = New OleDbCommand("update rout_map_tbl set acclist_num=? where routmap_name=? and ref=" & refid, con)
                cmd.Parameters.AddWithValue("@acclist_num", query(3))
                ' When routmapname is Nothing, an empty name is matched, so no named map is
                ' changed.
                cmd.Parameters.AddWithValue("@routmap_name", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            ElseIf query(0) = "match" And query(1) = "metric" Then
                cmd = New OleDbCommand("update rout_map_tbl set metric=? where routmap_name=? and ref=" & refid, con)
                cmd.Parameters.AddWithValue("@metric", query(2))
                cmd.Parameters.AddWithValue("@routmap_name", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            ElseIf query(0) = "match" And query(1) = "ip" And query(2) = "next-hop" Then
                cmd = New OleDbCommand("update rout_map_tbl set nexthop_ipadd=? where routmap_name=? and ref=" & refid, con)
                cmd.Parameters.AddWithValue("@nexthop_ipadd", query(3))
                cmd.Parameters.AddWithValue("@routmap_name", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            ElseIf query(0) = "match" And query(1) = "interface" Then
                ' match interface and set interface store into different columns, int_name and
                ' intname_set, so one map can hold both.
                cmd = New OleDbCommand("update rout_map_tbl set int_name=? where routmap_name=? and ref=" & refid, con)
                cmd.Parameters.AddWithValue("@int_name", query(2))
                cmd.Parameters.AddWithValue("@routmap_name", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            ElseIf query(0) = "set" And query(1) = "interface" Then
                cmd = New OleDbCommand("update rout_map_tbl set intname_set=? where routmap_name=? and ref=" & refid, con)
                cmd.Parameters.AddWithValue("@intname_set", query(2))
                cmd.Parameters.AddWithValue("@routmap_name", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            ElseIf query(0) = "set" And query(1) = "ip" And query(2) = "next-hop" Then
                ' Only the first address after next-hop, query(3), is stored; any later words are
                ' dropped.
                cmd = New OleDbCommand("update rout_map_tbl set nexthop_ipaddset=? where routmap_name=? and ref=" & refid, con)
                cmd.Parameters.AddWithValue("@nexthop_ipaddset", query(3))
                cmd.Parameters.AddWithValue("@routmap_name", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            ElseIf query(0) = "set" And query(1) = "metric" Then
                cmd = New OleDbCommand("update rout_map_tbl set metric_set=? where routmap_name=? and ref=" & refid, con)
                cmd.Parameters.AddWithValue("@metric_set", query(2))
                cmd.Parameters.AddWithValue("@routmap_name", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            ElseIf query(0) = "set" And query(1) = "weight" Then
                cmd = New OleDbCommand("update rout_map_tbl set weight_set=? where routmap_name=? and ref=" & refid, con)
                cmd.Parameters.AddWithValue("@weight_set", query(2))
                cmd.Parameters.AddWithValue("@routmap_name", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            ElseIf query(0) = "set" And query(1) = "local-preference" Then
                ' Each update writes the word as text. If no row has that name under refid,
                ' ExecuteNonQuery changes nothing and no row is inserted. A line that matches no
                ' branch is ignored.
                cmd = New OleDbCommand("update rout_map_tbl set localpref_set=? where routmap_name=? and ref=" & refid, con)
                cmd.Parameters.AddWithValue("@localpref_set", query(2))
                cmd.Parameters.AddWithValue("@routmap_name", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            End If
        End If

    End Sub


 
End Module
