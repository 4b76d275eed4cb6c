' Builds text that imitates a switch's spanning-tree status display, for a single VLAN (PVST, from
' pvst_info) or for VLAN 1 (from stp_info and tempstp). It reads device settings through the
' shared connection con and compares against the current device in deviceused. A root-finding
' function picks the root switch: first a row flagged as root, else the lowest switch_priority,
' and on a tie the lowest MAC address. It returns "name#mac", which the display functions split on
' "#". Root and local details come back as "#"-joined strings with fixed field positions. Wherever
' a stored hello, max-age or forward time is read as 0, it is replaced by 2, 20 or 15 seconds.
Imports System.Data.OleDb

Partial Module Modcon

    ''' <summary>
    ''' Builds the PVST display for one VLAN from the "name#mac" root result. If the current device
    ''' is the root, both the Root ID and Bridge ID sections show its own row. Otherwise the Root ID
    ''' section comes from the root's row and the Bridge ID section from the current device. When no
    ''' root name is found, the return value is never assigned, so the function returns Nothing.
    ''' </summary>
    Private Function display_pvstinfo(ByVal spvlannum As Integer, ByVal spvlanname As String) As String
        Dim cmdrootswitchforpvst As OleDbCommand
        ' Holds the switch priority; stays 0 when no pvst_info row matches.
        Dim belmentdet As Long
        Dim stpcom As String
        Dim drrootswitchforpvst As OleDbDataReader
        Dim depstp As String
        Dim rootportmacaddress As String
        Dim rootdev_name As String
        Dim rootdevmacaddress As String
        Dim hellotime As Integer
        Dim maxage As Integer
        Dim fwdtime As Integer
        Dim strrootswitchforpvst As String
        Dim strrootswitchdetforpvst As Object

        rootdev_name = ""
        rootportmacaddress = ""
        depstp = ""
        rootdevmacaddress = ""
        ' Returns "name#mac", e.g. "SW1#aa.bb" gives rootdev_name "SW1" and rootportmacaddress
        ' "aa.bb".
        strrootswitchforpvst = functofind_rootswitchforpvst(spvlannum)
        Dim conrootswitchforpvst() As String = Split(strrootswitchforpvst, "#")
        ' UBound > 0 needs at least one "#", so a result with no separator leaves the name empty
        ' and the function returns Nothing.
        If UBound(conrootswitchforpvst) > 0 Then
            rootdev_name = conrootswitchforpvst(0)
            rootportmacaddress = conrootswitchforpvst(1)
        End If

        If rootdev_name <> "" Then


            ' Chooses between the "this bridge is the root" layout and the layout that shows a
            ' separate root and local bridge.
            If rootdev_name = deviceused Then

                ' The VLAN number is concatenated into the SQL text, while the device name is
                ' bound to the positional "?" placeholder. OleDb matches parameters by position,
                ' not by name.
                cmdrootswitchforpvst = New OleDbCommand("select hello_time,max_age,forward_time,switch_priority from pvst_info where devname=? and vlan_num=" & spvlannum, con)
                cmdrootswitchforpvst.Parameters.AddWithValue("?", If(rootdev_name, ""))
                drrootswitchforpvst = cmdrootswitchforpvst.ExecuteReader()

                If drrootswitchforpvst.HasRows Then
                    drrootswitchforpvst.Read()
                    hellotime = CInt(drrootswitchforpvst(0))
                    ' A stored 0 counts as unset and becomes the default: hello 2 s here, max age
                    ' 20 s and forward delay 15 s below.
                    If hellotime = 0 Then
                        hellotime = 2
                    End If
                    maxage = CInt(drrootswitchforpvst(1))
                    If maxage = 0 Then
                        maxage = 20
                    End If
                    fwdtime = CInt(drrootswitchforpvst(2))
                    If fwdtime = 0 Then
                        fwdtime = 15
                    End If
                    belmentdet = CLng(drrootswitchforpvst(3))

                End If


                drrootswitchforpvst.Close()

                ' Because this device is the root, the root's MAC from the root lookup also serves
                ' as the bridge address, so both Address lines print the same value.
                depstp = spvlanname & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & _
                                 "Root ID Priority " & belmentdet & vbCrLf & _
                                 "        Address " + rootportmacaddress & vbCrLf & _
                                 "This bridge is the root" & vbCrLf & _
                                 "Hello time " & hellotime & " sec Max Age " & maxage & " sec Forward Delay " & fwdtime & " sec" & vbCrLf & _
                                 "Bridge ID Priority " & belmentdet & vbCrLf & _
                                 "        Address " + rootportmacaddress & vbCrLf & _
                                 "Hello time " & hellotime & " sec Max Age " & maxage & " sec Forward Delay " & fwdtime & " sec" & vbCrLf & _
                                 "[output omitted for brevity]"
                'stage one ends here.
                stpcom = depstp
            Else


                ' Non-root case: the current device's own MAC is needed for the Bridge ID section.
                cmdrootswitchforpvst = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                cmdrootswitchforpvst.Parameters.AddWithValue("?", If(deviceused, ""))
                drrootswitchforpvst = cmdrootswitchforpvst.ExecuteReader()

                If drrootswitchforpvst.HasRows Then
                    drrootswitchforpvst.Read()
                    rootdevmacaddress = drrootswitchforpvst(0)
                End If


                drrootswitchforpvst.Close()


                ' Columns are ordered differently from the query in the root branch, so the reader
                ' indexes shift: 0 is priority, then hello, max age and forward time.
                cmdrootswitchforpvst = New OleDbCommand("select switch_priority,hello_time,max_age,forward_time from pvst_info where devname=? and vlan_num=" & spvlannum, con)
                cmdrootswitchforpvst.Parameters.AddWithValue("?", If(deviceused, ""))
                drrootswitchforpvst = cmdrootswitchforpvst.ExecuteReader()
                If drrootswitchforpvst.HasRows Then
                    drrootswitchforpvst.Read()
                    belmentdet = CLng(drrootswitchforpvst(0))
                    hellotime = CInt(drrootswitchforpvst(1))
                    If hellotime = 0 Then
                        hellotime = 2
                    End If
                    maxage = CInt(drrootswitchforpvst(2))
                    If maxage = 0 Then
                        maxage = 20
                    End If
                    fwdtime = CInt(drrootswitchforpvst(3))
                    If fwdtime = 0 Then
                        fwdtime = 15
                    End If
                End If
                drrootswitchforpvst.Close()
                ' Fetches the root's values as "priority#hello#forward#maxage". Index 2 is forward
                ' delay and index 3 is max age, which is why the output prints (3) after "Max Age"
                ' and (2) after "Forward Delay".
                strrootswitchforpvst = functofindrootswitchdetforpvst(rootdev_name, spvlannum)
                ' The variable is declared As Object, so indexing the resulting String array below
                ' is late-bound.
                strrootswitchdetforpvst = Split(strrootswitchforpvst, "#")
                ' The helper always joins four fields, so UBound is 3 and this test passes even
                ' when the root has no pvst_info row; the fields are then "0".
                If UBound(strrootswitchdetforpvst) > 0 Then
                    'stage two begins here.
                    depstp = spvlanname & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & _
                                     "Root ID Priority " & strrootswitchdetforpvst(0) & vbCrLf & _
                                     "        Address " + rootportmacaddress & vbCrLf & _
                                     "Hello time " & strrootswitchdetforpvst(1) & " sec" & " Max Age " & strrootswitchdetforpvst(3) & " sec " & "Forward Delay " & strrootswitchdetforpvst(2) & " sec" & vbCrLf & _
                                     "Bridge ID Priority " & belmentdet & vbCrLf & _
                                     "        Address " & rootdevmacaddress & vbCrLf & _
                                     "Hello time " & hellotime & " sec" & " Max Age " & maxage & " sec " & "Forward Delay " & fwdtime & " sec" & vbCrLf & _
                                     "[output omitted for brevity]"
                End If
                stpcom = depstp
            End If
            display_pvstinfo = stpcom
        End If


    End Function


    ''' <summary>
    ''' Has no As clause, so the return type is Object holding a String. It reads the given device's
    ''' row for the VLAN and returns "priority#hello#forward#maxage". With no row, nothing is read
    ''' and defaults are not applied, giving "0#0#0#0".
    ''' </summary>
    Private Function functofindrootswitchdetforpvst(ByVal dev_name As String, ByVal vlannum As Integer)
        Dim retval As String
        Dim cmdrootswitchdet As OleDbCommand
        Dim mytime As Long
        Dim drrootswitchdet As OleDbDataReader
        Dim hellotime As Integer
        Dim maxage As Integer
        Dim fwdtime As Integer
        cmdrootswitchdet = New OleDbCommand("select switch_priority,hello_time,forward_time,max_age from pvst_info where devname=? and vlan_num=" & vlannum, con)
        cmdrootswitchdet.Parameters.AddWithValue("?", If(dev_name, ""))
        drrootswitchdet = cmdrootswitchdet.ExecuteReader()
        If drrootswitchdet.HasRows Then
            drrootswitchdet.Read()
            mytime = CLng(drrootswitchdet(0))
            hellotime = CInt(drrootswitchdet(1))
            fwdtime = CInt(drrootswitchdet(2))

            maxage = CInt(drrootswitchdet(3))
            ' The defaults apply only after a row was read, because they sit inside the HasRows
            ' block.
            If hellotime = 0 Then
                hellotime = 2
            End If
            If maxage = 0 Then
                maxage = 20
            End If

            If fwdtime = 0 Then
                fwdtime = 15
            End If


        End If

        drrootswitchdet.Close()
        retval = mytime & "#" & hellotime & "#" & fwdtime & "#" & maxage
        functofindrootswitchdetforpvst = retval
    End Function

    ''' <summary>
    ''' Finds the root switch for one VLAN and returns "name#mac". The steps are: a row flagged
    ''' root_switch=Yes; otherwise the single switch with the minimum switch_priority; otherwise,
    ''' among switches tied at that minimum, the lowest MAC.
    ''' </summary>
    Private Function functofind_rootswitchforpvst(ByVal vlnum As Integer) As String
        Dim cmdrootswitchforpvst As OleDbCommand
        Dim no_of_swhavingsameprority As Long
        Dim drrootswitchforpvst As OleDbDataReader
        Dim nosw As Integer
        Dim counter As Integer
        Dim rootdevice As String
        Dim rootportmacaddress As String
        Dim cniarray() As String
        Dim cimarray() As String
        Dim cnn As Integer
        Dim cmdrootswitchclist As OleDbCommand
        Dim retval As String
        rootdevice = ""
        rootportmacaddress = ""
        ReDim cniarray(0)
        ReDim cimarray(0)
        ' Only the first row read is used if several rows for the VLAN are flagged as root.
        cmdrootswitchforpvst = New OleDbCommand("select devnum,devname from pvst_info where root_switch=Yes and vlan_num=" & vlnum, con)
        drrootswitchforpvst = cmdrootswitchforpvst.ExecuteReader()

        If drrootswitchforpvst.HasRows Then
            drrootswitchforpvst.Read()
            rootdevice = drrootswitchforpvst(1)
            ' The MAC comes from switch_macaddr and is "" when that device has no row there.
            rootportmacaddress = find_macaddressof_switch(rootdevice)
            retval = rootdevice & "#" & rootportmacaddress
            functofind_rootswitchforpvst = retval
            drrootswitchforpvst.Close()
        Else
            Dim strrootswitch As String
            Dim secondcondstr As String
            ' The subquery takes the minimum priority within the VLAN. The first matching row
            ' supplies a candidate device name and that minimum value.
            strrootswitch = "select devnum,devname,switch_priority from pvst_info where switch_priority=" & _
                      "(select min(switch_priority) from pvst_info where vlan_num=" & vlnum & ") and vlan_num=" & vlnum
            'if the root switch is not mentioned explicitly then checking is done for the root switch on the basis of lowest
            'switch priority and mac address.
            cmdrootswitchforpvst = New OleDbCommand(strrootswitch, con)

            drrootswitchforpvst = cmdrootswitchforpvst.ExecuteReader()

            If drrootswitchforpvst.HasRows Then
                drrootswitchforpvst.Read()
                nosw = CInt(drrootswitchforpvst(0))
                rootdevice = drrootswitchforpvst(1)
                ' no_of_swhavingsameprority holds the minimum priority value read here. It stays 0
                ' and rootdevice stays "" when the VLAN has no rows.
                no_of_swhavingsameprority = CLng(drrootswitchforpvst(2))

            End If
            'closing the current data reader
            drrootswitchforpvst.Close()
            ' Counts the VLAN's rows at the minimum priority. E.g. priorities 4096, 4096 and 32768
            ' give minimum 4096 and cnn = 2, which sends control to the MAC tie-break.
            secondcondstr = "select count(switch_priority) from pvst_info where switch_priority=" & no_of_swhavingsameprority & " and vlan_num=" & vlnum
            cmdrootswitchforpvst = New OleDbCommand(secondcondstr, con)
            drrootswitchforpvst = cmdrootswitchforpvst.ExecuteReader()
            If drrootswitchforpvst.HasRows Then
                drrootswitchforpvst.Read()
                cnn = CInt(drrootswitchforpvst(0))
            End If

            drrootswitchforpvst.Close()
            ' With cnn = 0 nothing more is looked up, and the result is built from whatever was
            ' read above, typically "#". The caller then sees an empty name.
            If cnn <> 0 Then

                If cnn > 1 Then

                    'if the root switch is not identified on the basis of switch priority and more
                    'that 1 switch is there for a given switch priority then the root switch is identified 
                    'on the basis of lowest mac address.
                    cmdrootswitchforpvst = New OleDbCommand("select devname from pvst_info where vlan_num=" & vlnum & " and switch_priority=" & no_of_swhavingsameprority, con)

                    ' Each name goes into the current last slot, and then the array grows by one.
                    ' After the loop the final slot is always empty and counter equals the number
                    ' of names.
                    drrootswitchforpvst = cmdrootswitchforpvst.ExecuteReader()
                    While drrootswitchforpvst.Read
                        cniarray(UBound(cniarray)) = drrootswitchforpvst(0)
                        ReDim Preserve cniarray(UBound(cniarray) + 1)
                        counter = counter + 1
                    End While
                    drrootswitchforpvst.Close()
                    ' With exactly one name, its MAC is read directly and no comparison is made.
                    If counter = 1 Then
                        'if only one cisco ios switch configured as a cisco catalyst switch
                        'displaying the information of that switch.
                        rootdevice = cniarray(0)
                        cmdrootswitchclist = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                        cmdrootswitchclist.Parameters.AddWithValue("?", If(rootdevice, ""))
                        drrootswitchforpvst = cmdrootswitchclist.ExecuteReader()

                        If drrootswitchforpvst.HasRows Then
                            drrootswitchforpvst.Read()
                            rootportmacaddress = drrootswitchforpvst(0)
                            drrootswitchforpvst.Close()

                        End If

                    Else
                        ' Stops at UBound - 1 to skip the empty trailing slot. A name with no
                        ' switch_macaddr row leaves its slot as Nothing, so cimarray index i still
                        ' matches cniarray index i.
                        For i As Integer = 0 To UBound(cniarray) - 1
                            cmdrootswitchclist = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                            cmdrootswitchclist.Parameters.AddWithValue("?", If(cniarray(i), ""))
                            drrootswitchforpvst = cmdrootswitchclist.ExecuteReader()
                            If drrootswitchforpvst.HasRows Then
                                drrootswitchforpvst.Read()


                                cimarray(UBound(cimarray)) = drrootswitchforpvst(0)
                            End If
                            ReDim Preserve cimarray(UBound(cimarray) + 1)
                            drrootswitchforpvst.Close()
                        Next

                        'asper the mac address of the switch root switch is find out
                        rootportmacaddress = cimarray(0)
                        ' In VB, Nothing compares equal to "", so missing MACs are skipped. The
                        ' remaining MACs are compared as strings under the module's Option Compare
                        ' setting. E.g. "aa.01" and "aa.02" give "aa.01", and with binary compare
                        ' upper-case hex letters sort before lower-case ones.
                        For i As Integer = 0 To UBound(cimarray) - 1
                            If cimarray(i) <> "" AndAlso (rootportmacaddress = "" OrElse cimarray(i) < rootportmacaddress) Then
                                rootportmacaddress = cimarray(i)
                            End If
                        Next
                        'finding the device name for the root switch
                        cmdrootswitchclist = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
                        cmdrootswitchclist.Parameters.AddWithValue("?", If(rootportmacaddress, ""))
                        drrootswitchforpvst = cmdrootswitchclist.ExecuteReader()
                        If drrootswitchforpvst.HasRows Then
                            drrootswitchforpvst.Read()

                            rootdevice = drrootswitchforpvst(0)
                        End If

                        drrootswitchforpvst.Close()

                    End If
                Else
                    ' Only one switch has the minimum priority, so the name already read is the
                    ' root and only its MAC is fetched.
                    If cnn = 1 Then
                        'find the switch having the lowest priority and only
                        'finding the mac address of the switch
                        cmdrootswitchclist = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                        cmdrootswitchclist.Parameters.AddWithValue("?", If(rootdevice, ""))
                        drrootswitchforpvst = cmdrootswitchclist.ExecuteReader()

                        If drrootswitchforpvst.HasRows Then
                            drrootswitchforpvst.Read()


                            rootportmacaddress = drrootswitchforpvst(0)

                        End If
                        drrootswitchforpvst.Close()
                    End If
                End If
            End If

            ' Same "name#mac" format as the flagged-root branch, so callers split both results the
            ' same way.
            retval = rootdevice & "#" & rootportmacaddress
            functofind_rootswitchforpvst = retval
        End If
    End Function

    ''' <summary>
    ''' Builds the VLAN 1 display for a device that is not the root. The Bridge ID section uses the
    ''' current device's stp_info row and MAC. The Root ID section uses the root that
    ''' functofindrootswitchdet finds through tempstp. The pieces are assembled in a 21-element
    ''' array and then concatenated.
    ''' </summary>
    Private Function functoret_spanningtreeswitchdet1() As String
        Dim cmdswitchdetails As OleDbCommand
        Dim drswdet As OleDbDataReader
        Dim swmacinfo As String
        Dim depstp As String
        Dim belmentdet As Long
        Dim hellotime As Integer
        Dim maxage As Integer
        Dim fwdtime As Integer
        Dim stpcom As String = ""
        Dim strrootswitch As String
        Dim strrootswitchdet() As String
        swmacinfo = ""
        depstp = ""

        swmacinfo = ""
        ' The MAC is fetched before the stp_info query so that this lookup's reader is closed
        ' before the next one opens.
        swmacinfo = find_macaddressof_switch(deviceused)

        cmdswitchdetails = New OleDbCommand("select switch_priority,hello_time,max_age,forward_time from stp_info where devname=?", con)
        cmdswitchdetails.Parameters.AddWithValue("?", If(deviceused, ""))
        drswdet = cmdswitchdetails.ExecuteReader()
        ' Without a row, priority and all three timers stay 0, because the defaults below are
        ' applied only inside this block.
        If drswdet.HasRows Then
            drswdet.Read()
            belmentdet = CLng(drswdet(0))
            hellotime = CInt(drswdet(1))
            If hellotime = 0 Then
                hellotime = 2
            End If
            maxage = CInt(drswdet(2))
            If maxage = 0 Then
                maxage = 20
            End If
            fwdtime = CInt(drswdet(3))
            If fwdtime = 0 Then
                fwdtime = 15
            End If
        End If
        drswdet.Close()


        ' Returns "mac#priority#hello#forward#maxage". It always has five fields, so the UBound
        ' check below always passes.
        strrootswitch = functofindrootswitchdet()

        strrootswitchdet = Split(strrootswitch, "#")
        If UBound(strrootswitchdet) > 0 Then
            ' Indices 0 to 20 alternate fixed text with values. The root values map as: index 1 is
            ' priority, 0 is MAC, 2 is hello, 4 is max age and 3 is forward delay.
            Dim spanningtreedata(20) As String
            spanningtreedata(0) = "VLAN0001" & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & "Root ID Priority "
            spanningtreedata(1) = strrootswitchdet(1)
            spanningtreedata(2) = vbCrLf & "        Address "
            spanningtreedata(3) = strrootswitchdet(0)
            spanningtreedata(4) = vbCrLf & "Hello time "
            spanningtreedata(5) = strrootswitchdet(2)
            spanningtreedata(6) = " sec" & " Max Age "
            spanningtreedata(7) = strrootswitchdet(4)
            spanningtreedata(8) = " sec" & " Forward Delay "
            spanningtreedata(9) = strrootswitchdet(3)
            spanningtreedata(10) = " sec" & vbCrLf & "Bridge ID Priority "
            ' Numeric values are converted to strings implicitly when stored in the String array.
            spanningtreedata(11) = belmentdet
            spanningtreedata(12) = vbCrLf & "        Address "
            spanningtreedata(13) = swmacinfo
            spanningtreedata(14) = vbCrLf & "Hello time "
            spanningtreedata(15) = hellotime
            spanningtreedata(16) = " sec" & " Max Age "
            spanningtreedata(17) = maxage
            spanningtreedata(18) = " sec" & " Forward Delay "
            spanningtreedata(19) = fwdtime
            spanningtreedata(20) = " sec"
            ' String.Concat joins the array elements with no separator, so all spacing and line
            ' breaks must live in the literal pieces.
            depstp = String.Concat(spanningtreedata)
            stpcom = depstp
            Dim st As String
            st = "[output omitted for brevity]"
            stpcom = stpcom & vbCrLf & st & vbCrLf
        End If


        functoret_spanningtreeswitchdet1 = stpcom

    End Function


    ''' <summary>
    ''' Takes the root from tempstp (the row flagged rootswitch=Yes), then reads its MAC from
    ''' switch_macaddr and its timers from stp_info. Returns "mac#priority#hello#forward#maxage".
    ''' With no flagged row, the later lookups are skipped and the result is "#0#0#0#0".
    ''' </summary>
    Private Function functofindrootswitchdet() As String
        Dim retval As String
        Dim cmdrootswitchdet As OleDbCommand
        Dim mytime As Long
        Dim drrootswitchdet As OleDbDataReader
        Dim hellotime As Integer
        Dim maxage As Integer
        Dim fwdtime As Integer
        Dim macaddrofrootsw As String
        Dim rootswitchdevname As String


        rootswitchdevname = ""
        macaddrofrootsw = ""
        cmdrootswitchdet = New OleDbCommand("select devname from tempstp where rootswitch=Yes ", con)
        drrootswitchdet = cmdrootswitchdet.ExecuteReader()

        If drrootswitchdet.HasRows Then
            drrootswitchdet.Read()
            rootswitchdevname = drrootswitchdet(0)
        End If


        drrootswitchdet.Close()
        ' The MAC and stp_info lookups run only when a root name was found.
        If rootswitchdevname <> "" Then

            cmdrootswitchdet = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
            cmdrootswitchdet.Parameters.AddWithValue("?", If(rootswitchdevname, ""))
            drrootswitchdet = cmdrootswitchdet.ExecuteReader()

            If drrootswitchdet.HasRows Then
                drrootswitchdet.Read()
                macaddrofrootsw = drrootswitchdet(0)


            End If
            drrootswitchdet.Close()


            cmdrootswitchdet = New OleDbCommand("select switch_priority,hello_time,forward_time,max_age from stp_info where devname=?", con)
            cmdrootswitchdet.Parameters.AddWithValue("?", If(rootswitchdevname, ""))
            drrootswitchdet = cmdrootswitchdet.ExecuteReader()
            If drrootswitchdet.HasRows Then
                drrootswitchdet.Read()
                mytime = CLng(drrootswitchdet(0))
                hellotime = CInt(drrootswitchdet(1))
                fwdtime = CInt(drrootswitchdet(2))

                maxage = CInt(drrootswitchdet(3))
                ' As in the other readers, the defaults take effect only when the stp_info row
                ' exists; otherwise the timers stay 0.
                If hellotime = 0 Then
                    hellotime = 2
                End If
                If maxage = 0 Then
                    maxage = 20
                End If

                If fwdtime = 0 Then
                    fwdtime = 15
                End If


            End If
            drrootswitchdet.Close()

        End If
        retval = macaddrofrootsw & "#" & mytime & "#" & hellotime & "#" & fwdtime & "#" & maxage
        functofindrootswitchdet = retval
    End Function

    ''' <summary>
    ''' Builds the VLAN 1 display for a switch that is itself the root. The Root ID and Bridge ID
    ''' sections repeat the same priority and the caller-supplied MAC. When the device has no
    ''' stp_info row, priority and timers print as 0.
    ''' </summary>
    Private Function functoret_spanningtreeswitchdet(ByVal swdevname As String, ByVal sp_macaddr As String) As String

        Dim cmddet As OleDbCommand
        Dim drdet As OleDbDataReader
        Dim spschd As String
        Dim prio As Long
        Dim stpcom As String
        ' Column order here is hello, max age, forward, priority, unlike the query in
        ' functofindrootswitchdet. Indices 0 to 3 below follow this order.
        cmddet = New OleDbCommand("select hello_time,max_age,forward_time,switch_priority from stp_info where devname=?", con)
        cmddet.Parameters.AddWithValue("?", If(swdevname, ""))
        drdet = cmddet.ExecuteReader()
        Dim spanningtreedata(20) As String
        Dim hellotime As Integer
        Dim maxage As Integer
        Dim fwdtime As Integer
        If drdet.HasRows Then
            drdet.Read()


            hellotime = CInt(drdet(0))
            If hellotime = 0 Then
                hellotime = 2
            End If
            maxage = CInt(drdet(1))
            If maxage = 0 Then
                maxage = 20
            End If
            fwdtime = CInt(drdet(2))
            If fwdtime = 0 Then
                fwdtime = 15
            End If
            prio = CLng(drdet(3))
        End If
        drdet.Close()
        spanningtreedata(0) = "VLAN0001" & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & "Root ID Priority "
        spanningtreedata(1) = prio
        spanningtreedata(2) = vbCrLf & "        Address "
        spanningtreedata(3) = sp_macaddr
        ' Unlike the non-root layout, this one adds the "This bridge is the root" line before the
        ' timers.
        spanningtreedata(4) = vbCrLf & "This bridge is the root" & vbCrLf & "Hello time "
        spanningtreedata(5) = hellotime
        spanningtreedata(6) = " sec" & " Max Age "
        spanningtreedata(7) = maxage
        spanningtreedata(8) = " sec" & " Forward Delay "
        spanningtreedata(9) = fwdtime
        spanningtreedata(10) = " sec" & vbCrLf & "Bridge ID Priority "
        spanningtreedata(11) = prio
        spanningtreedata(12) = vbCrLf & "        Address "
        spanningtreedata(13) = sp_macaddr
        spanningtreedata(14) = vbCrLf & "Hello time "
        spanningtreedata(15) = hellotime
        spanningtreedata(16) = " sec" & " Max Age "
        spanningtreedata(17) = maxage
        spanningtreedata(18) = " sec" & " Forward Delay "
        spanningtreedata(19) = fwdtime
        spanningtreedata(20) = " sec"
        spschd = String.Concat(spanningtreedata)
        stpcom = spschd
        Dim stp As String
        stp = "[output omitted for brevity]"
        stpcom = stpcom & vbCrLf & stp & vbCrLf
        Return stpcom
    End Function

    ''' <summary>
    ''' Returns the first mac_addr row for the device, or "" when there is none. A Nothing name is
    ''' bound as "".
    ''' </summary>
    Private Function find_macaddressof_switch(ByVal strswdevname As String) As String
        Dim finddevmac As String = ""
        Dim cmdfindmacaddress As OleDbCommand
        Dim drmacaddress As OleDbDataReader
        cmdfindmacaddress = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
        cmdfindmacaddress.Parameters.AddWithValue("?", If(strswdevname, ""))
        drmacaddress = cmdfindmacaddress.ExecuteReader()
        If drmacaddress.HasRows Then
            drmacaddress.Read()

            finddevmac = drmacaddress(0)

        End If
        drmacaddress.Close()
        Return finddevmac


    End Function

    ''' <summary>
    ''' Finds the VLAN 1 root in stp_info with no VLAN filter and returns "name#mac". It follows the
    ''' same order as the PVST version: a flagged root, then the minimum priority, then the lowest
    ''' MAC. Here, though, the MAC tie-break is done in a single SQL query rather than in VB.
    ''' </summary>
    Private Function functofind_rootswitch() As String
        Dim cmdrootswitch As OleDbCommand
        Dim no_of_swhavingsameprority As Long
        Dim drrootswitch As OleDbDataReader
        Dim nosw As Integer
        Dim rootdevice As String
        Dim rootportmacaddress As String
        Dim cnn As Integer
        Dim retval As String
        rootdevice = ""
        rootportmacaddress = ""
        cmdrootswitch = New OleDbCommand("select devnum,devname from stp_info where root_switch=Yes", con)
        drrootswitch = cmdrootswitch.ExecuteReader()

        If drrootswitch.HasRows Then
            drrootswitch.Read()
            ' The first flagged row wins.
            rootdevice = drrootswitch(1)
            rootportmacaddress = find_macaddressof_switch(rootdevice)
            retval = rootdevice & "#" & rootportmacaddress
            functofind_rootswitch = retval
            drrootswitch.Close()
        Else
            Dim strrootswitch As String
            Dim secondcondstr As String
            ' The subquery finds the table-wide minimum priority. The first row at that value
            ' supplies a candidate name and the priority.
            strrootswitch = "select devnum,devname,switch_priority from stp_info where switch_priority=" & _
                      "(select min(switch_priority) from stp_info)"
            'if the root switch is not mentioned expilicitly then checking is done for the root switch on the basis of lowest
            'switch priority and mac address.
            cmdrootswitch = New OleDbCommand(strrootswitch, con)

            drrootswitch = cmdrootswitch.ExecuteReader()

            If drrootswitch.HasRows Then
                drrootswitch.Read()
                nosw = CInt(drrootswitch(0))
                rootdevice = drrootswitch(1)
                no_of_swhavingsameprority = CLng(drrootswitch(2))

            End If
            'closing the current data reader
            drrootswitch.Close()
            ' Counts the switches sharing the minimum priority. E.g. two at 4096 give cnn = 2 and
            ' lead to the MAC query.
            secondcondstr = "select count(switch_priority) from stp_info where switch_priority=" & no_of_swhavingsameprority
            cmdrootswitch = New OleDbCommand(secondcondstr, con)
            drrootswitch = cmdrootswitch.ExecuteReader()
            If drrootswitch.HasRows Then
                drrootswitch.Read()
                cnn = CInt(drrootswitch(0))
            End If

            drrootswitch.Close()
            If cnn <> 0 Then

                ' The query collects the MACs of all devices at the minimum priority and takes
                ' their min(mac_addr). It then returns the device row carrying that MAC, so text
                ' ordering is decided by the database, not by VB string comparison. If nothing
                ' matches, the candidate name from above is kept with an empty MAC.
                If cnn > 1 Then

                    'if the root switch is not identified on the basis of switch priority and more
                    'that 1 switch is there for a given switch priority then the root switch is identified 
                    'on the basis of lowest mac address.
                    cmdrootswitch = New OleDbCommand("select dev_name,mac_addr from switch_macaddr where dev_name in " & _
                     "(select devname from stp_info where switch_priority=" & no_of_swhavingsameprority & ") and mac_addr=" & _
                     "(select min(mac_addr) from switch_macaddr where dev_name in " & _
                     "(select devname from stp_info where switch_priority=" & no_of_swhavingsameprority & "))", con)
                    drrootswitch = cmdrootswitch.ExecuteReader()
                    If drrootswitch.HasRows Then
                        drrootswitch.Read()
                        rootdevice = drrootswitch(0)
                        rootportmacaddress = drrootswitch(1)

                    End If
                    drrootswitch.Close()
                Else
                    ' A single switch at the minimum priority is the root, and its MAC comes from
                    ' the helper.
                    If cnn = 1 Then
                        'find the switch having the lowest priority and only
                        'finding the mac address of the switch
                        rootportmacaddress = find_macaddressof_switch(rootdevice)
                    End If
                End If
            End If

            ' When cnn is 0, this yields whatever was read above, typically "#" with an empty name
            ' and MAC.
            retval = rootdevice & "#" & rootportmacaddress
            functofind_rootswitch = retval
        End If
    End Function

End Module
