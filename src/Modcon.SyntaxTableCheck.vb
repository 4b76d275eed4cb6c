Imports System.Data.OleDb

Partial Module Modcon


    ''' <summary>
    ''' Returns True when cmndvalue is valid for the syntax token tmpvalue. Returns False when it is
    ''' not valid or when no row of tblevalsyntax holds that token. Some tokens also append the
    ''' accepted value to routvalues at position rval.
    ''' </summary>
    Public Function syntaxtblecheck(ByVal tmpvalue As String, ByVal cmndvalue As String) As Boolean
        ' To check from the syntax from tblevalsyntax
        Dim accmndsyn As New OleDbCommand("select * from tblevalsyntax", con)
        ' The reader is created once and read forward through the rows of tblevalsyntax. Each call
        ' to syntaxtblecheck runs a fresh query and reads rows until an arm leaves the loop or the
        ' table ends.
        Dim rdder As OleDbDataReader
        ' iptpleresult holds each validator's result. rtrntrueflag is the value returned and
        ' starts as False.
        Dim iptpleresult As Boolean
        ' Arms with no Exit While at all can overwrite a True from an earlier matching row,
        ' because each matching row resets the flag before testing. Arms that leave only on
        ' success cannot do this, since a True there has already ended the loop.
        Dim rtrntrueflag As Boolean
        ' ExecuteReader needs con to be open already. The reader is closed once the loop ends.
        rdder = accmndsyn.ExecuteReader
        ' The Try covers only the scan, so rdder.Close in the Finally runs however the loop ends:
        ' normally, through Exit While, or by unwinding from an exception raised by a conversion
        ' or a validator.
        Try
        ' Read returns False after the last row. With an empty table the body never runs and False
        ' is returned. Rows whose column 1 differs from the token are skipped without touching the
        ' flag.
        While rdder.Read
            ' Column 1 is compared with the token. Rows are read in table order, and for most arms
            ' the first matching row decides the result.
            If rdder(1) = tmpvalue Then
                ' The dispatch is on tmpvalue, which equals column 1 of the current row at this
                ' point. A token that is in the table but matches no Case falls through the
                ' Select, leaves the flag unchanged, and the scan moves to the next row.
                Select Case tmpvalue
                    ' Both outcomes reach Exit While, so the first row holding this token decides
                    ' and no later row is read. The value is stored only when validateipaddandmask
                    ' returns True.
                    Case "<A.B.C.D>"
                        ' validateipaddandmask is given the token as well as the value, while most
                        ' arms pass only the value to their validator.
                        iptpleresult = validateipaddandmask(tmpvalue, cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            ' Accepted values are appended in the order they are checked, and rval
                            ' always points at the next free slot, so later code reads them by
                            ' position.
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                        Else
                            rtrntrueflag = False
                        End If
                        Exit While
                    Case "<ipv6-prefix/prefixlength>"
                        ' The flag is cleared first, so a failed check returns False even though
                        ' the call itself gives nothing back.
                        rtrntrueflag = False
                        ' validate_ipv6addresses reports through stripvaddr instead of a return
                        ' value, so the outcome is read from that module variable after the call.
                        Call validate_ipv6addresses(cmndvalue)
                        ' This arm does not append the value to routvalues. Only the flag records
                        ' the outcome, and stripvaddr keeps whatever the validator left in it.
                        If stripvaddr <> "" Then
                            rtrntrueflag = True
                        Else
                            rtrntrueflag = False
                        End If
                        Exit While
                    Case "<ipv6-address>"
                        ' This validator returns its result directly, so no module variable is
                        ' read and nothing is appended to routvalues. The first matching row
                        ' decides.
                        iptpleresult = validate_ipv6add_forpingcommand(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        Else
                            rtrntrueflag = False
                        End If
                        Exit While
                    Case "<ipv6>"
                        rtrntrueflag = False
                        ' Both sides are upper-cased and compared as text, so any case of ipv6
                        ' matches. The value goes to cmndvalue1, not routvalues.
                        If StrComp(UCase(cmndvalue), UCase("ipv6"), CompareMethod.Text) = 0 Then
                            rtrntrueflag = True
                            cmndvalue1 = cmndvalue
                        End If
                        Exit While
                    ' <WORD> and <list_name> share one check. validate_alphanumericchar is given
                    ' the token as well as the value, and neither arm stores the value.
                    Case "<WORD>", "<list_name>"
                        iptpleresult = False
                        rtrntrueflag = False
                        iptpleresult = validate_alphanumericchar(tmpvalue, cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                        Exit While
                    Case "<Pool_Name>", "<peer-group-name>"
                        ' Pool names and peer-group names go through one validator that sees only
                        ' the value, so both tokens accept the same strings and neither stores
                        ' them.
                        iptpleresult = condfor_poolnameand_peergroupcommand(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        Else
                            rtrntrueflag = False
                        End If
                        Exit While
                    Case "<Domain_Name>"
                        ' Domain names are checked without being stored. The Exit While after the
                        ' If means the first matching row decides between True and False.
                        iptpleresult = condfor_domainnamecommand(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        Else
                            rtrntrueflag = False
                        End If
                        Exit While
                    Case "<WORD1>", "<map-tag>"
                        ' <WORD1> and <map-tag> share condfor_maptagandword1, which receives only
                        ' the value, so the two tokens accept the same inputs.
                        iptpleresult = condfor_maptagandword1(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        Else
                            rtrntrueflag = False
                        End If
                        Exit While
                    ' <LINE> and <BANNER> each hand the value to their own validator and leave the
                    ' loop on either outcome. Nothing is appended to routvalues.
                    Case "<LINE>"
                        iptpleresult = condfor_LINEcommand(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        Else
                            rtrntrueflag = False
                        End If
                        Exit While
                    Case "<BANNER>"
                        iptpleresult = condfor_bannercommand(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        Else
                            rtrntrueflag = False
                        End If
                        Exit While
                    Case "<NUMBER>"
                        ' Worked case: 1200 passes the numeric check and equals 1200, so it is
                        ' stored and rval moves up by one. 9600 passes the numeric check but
                        ' leaves the flag False and stores nothing.
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' The numeric check runs first because comparing the string with a
                            ' number converts it implicitly. Only the value 1200 is accepted and
                            ' stored.
                            If cmndvalue = 1200 Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While
                    Case "<NUMBER1>"
                        rtrntrueflag = False
                        ' If condtocheck_numeric lets through text that CInt cannot hold, such as
                        ' a value above the Integer range, CInt raises OverflowException. That
                        ' exception leaves the function after the Finally closes the reader.
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' CInt converts the text before the range test of 1 to 64, and the
                            ' value is not stored.
                            If CInt(cmndvalue) >= 1 And CInt(cmndvalue) <= 64 Then
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While
                    Case "<Metric>"
                        rtrntrueflag = False
                        ' Because one operand is a String and the other a number, the text is
                        ' converted to Double for both comparisons. So 0 and 4294967295 pass,
                        ' while 4294967296 fails and the loop still ends.
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' 4294967295 is 2^32 - 1, so any value from 0 up to the unsigned
                            ' 32-bit maximum passes.
                            If cmndvalue >= 0 And cmndvalue <= 4294967295 Then
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While

                    Case "<Delay>"
                        ' <Delay> uses the same 0 to 4294967295 bound as <Metric>. Neither arm
                        ' stores the value, and both leave the loop on either outcome.
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 0 And cmndvalue <= 4294967295 Then
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While
                    ' Unlike most numeric arms, the range test is handed to
                    ' condfor_loadandreliability with a mode string, and neither token's value is
                    ' stored.
                    Case "<MTU>", "<Bandwidth1>"
                        rtrntrueflag = False
                        ' MTU and Bandwidth1 share the mtub limits in condfor_loadandreliability.
                        iptpleresult = condfor_loadandreliability("mtub", cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            ' Exit happens only on success. On failure the Select ends and the
                            ' loop reads on, so a later row with the same token is checked again,
                            ' and the result stays False unless that check passes.
                            Exit While
                        End If

                    ' This arm has the same success-only exit as the MTU arm but uses the load
                    ' limits.
                    Case "<Load>"
                        rtrntrueflag = False
                        iptpleresult = condfor_loadandreliability("load", cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If
                    ' The reliability limits live inside condfor_loadandreliability. This arm only
                    ' selects them by mode string and stores nothing.
                    Case "<Reliability>"
                        rtrntrueflag = False
                        iptpleresult = condfor_loadandreliability("reliability", cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If

                    ' Worked case: 120 passes the numeric check and 120 < 3600, so it is stored at
                    ' routvalues(rval) and rval moves up by one. 4000 leaves the flag False and
                    ' stores nothing.
                    Case "<SECONDS>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Only the upper bound is tested here: 3599 passes and is stored, but
                            ' 3600 does not.
                            If cmndvalue < 3600 Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                rtrntrueflag = True

                            End If
                        End If
                        Exit While

                    Case "<SECONDS1>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' This uses the same bound as <SECONDS>, but the value is not stored.
                            If cmndvalue < 3600 Then
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While


                    ' condfor_minutes checks the minutes. The value is not stored, and only a pass
                    ' ends the scan.
                    Case "<MINUTES>"
                        rtrntrueflag = False
                        iptpleresult = condfor_minutes(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If

                    ' The value goes to condfor_ppphdlc. As in the minutes arm, only a pass ends
                    ' the scan, and a failure lets later rows with this token be tried.
                    Case "<PPP/HDLC>"
                        rtrntrueflag = False
                        iptpleresult = condfor_ppphdlc(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If

                    Case "<ANUM>", "<AGROUP>"
                        rtrntrueflag = False
                        ' The mode string selects which number rule condfor_accnum applies to the
                        ' plain tokens and to the 1-suffixed tokens.
                        iptpleresult = condfor_accnum(cmndvalue, "anumg")
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                        ' Both the anumg and anum1g arms leave the loop whether or not the check
                        ' passes, so the first matching row decides for both token pairs.
                        Exit While
                    Case "<ANUM1>", "<AGROUP1>"
                        rtrntrueflag = False
                        iptpleresult = condfor_accnum(cmndvalue, "anum1g")
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                        Exit While

                    ' The three access-list arms share protocolcheckfor_acclist and choose the
                    ' rule with the prottype, oprtr or protoport mode string. Each leaves the loop
                    ' only when its check passes.
                    Case "<PROT_TYPE>"
                        rtrntrueflag = False
                        iptpleresult = protocolcheckfor_acclist(cmndvalue, "prottype")
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If
                    Case "<OPRTR>"
                        rtrntrueflag = False
                        iptpleresult = protocolcheckfor_acclist(cmndvalue, "oprtr")
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If

                    Case "<PROTOCOL_PORT>"
                        rtrntrueflag = False
                        iptpleresult = protocolcheckfor_acclist(cmndvalue, "protoport")
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If

                    Case "<PROTOCOL_PNUM>", "<weight>", "<sequence-number>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' 65535 is 2^16 - 1, the 16-bit maximum. This range is shared by all
                            ' three tokens and by <PROC_ID1> and <AS_NUMBER> below.
                            If cmndvalue >= 0 And cmndvalue <= 65535 Then
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While
                    Case "<PERMIT/DENY>"
                        rtrntrueflag = False
                        ' Either keyword passes in any case and is stored for later use.
                        If (StrComp(cmndvalue, "permit", CompareMethod.Text) = 0 Or _
                            StrComp(cmndvalue, "deny", CompareMethod.Text) = 0) Then
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                            rtrntrueflag = True
                        End If
                        Exit While
                    ' <AGNUM> and <TELNET_ID> each hand the value to a single validator and, like
                    ' the MTU arm, end the scan only on success. Neither value is stored.
                    Case "<AGNUM>"
                        rtrntrueflag = False
                        iptpleresult = condfor_agnum(cmndvalue)

                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If
                    Case "<TELNET_ID>"
                        rtrntrueflag = False
                        iptpleresult = condfor_telnetid(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If
                    Case "<Dist_Metric>"
                        rtrntrueflag = False
                        ' This reuses the load mode, so a distance metric gets the same limits as
                        ' <Load>.
                        iptpleresult = condfor_loadandreliability("load", cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If
                    ' The vlannum mode gives VLAN numbers their own limits inside
                    ' condfor_loadandreliability, apart from the mtub, load and reliability modes
                    ' used above.
                    Case "<VLAN_NUM>"
                        rtrntrueflag = False
                        iptpleresult = condfor_loadandreliability("vlannum", cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If

                    Case "<SPEED>"
                        rtrntrueflag = False
                        If condtocheck_alphabetic(cmndvalue) = True Then
                            ' Only 10, 100 or auto in any case are stored, and only after the
                            ' alphabetic check passes.
                            If (cmndvalue = "10") Or (cmndvalue = "100") Or (StrComp(cmndvalue, "auto", CompareMethod.Text) = 0) Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While
                    ' <PNUM> and <PNUM1> call two different validators, condfor_portnumcheck and
                    ' condfor_portnumcheck1, so their rules are kept apart. Both end the scan only
                    ' on success.
                    Case "<PNUM>"
                        rtrntrueflag = False
                        iptpleresult = condfor_portnumcheck(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If
                    Case "<PNUM1>"
                        rtrntrueflag = False
                        iptpleresult = condfor_portnumcheck1(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If

                    ' Duplex type and the HH:MM:SS time format each have a dedicated validator. A
                    ' pass ends the scan, and a failure lets later rows with the same token be
                    ' tried.
                    Case "<DUPLEX_TYPE>"
                        rtrntrueflag = False
                        iptpleresult = condfor_duplextypecheck(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If

                    Case "<HH:MM:SS>"
                        rtrntrueflag = False
                        iptpleresult = condfor_timeformatcheck(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If

                    Case "<DAY>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' The day is checked against 1 to 31 only, without regard to the
                            ' month.
                            If (cmndvalue >= 1 And cmndvalue <= 31) Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While


                    ' Month and year share condfor_monthyearcheck, which is also called below with
                    ' the areaid, cost, autosys and autosysnum modes. The mode string alone picks
                    ' the rule.
                    Case "<MONTH>"
                        rtrntrueflag = False
                        iptpleresult = condfor_monthyearcheck(cmndvalue, "month")
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If
                    Case "<YEAR>"
                        rtrntrueflag = False
                        iptpleresult = condfor_monthyearcheck(cmndvalue, "year")
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If

                    ' condfor_macaddr checks MAC addresses, and they are not appended to
                    ' routvalues. Only a pass ends the scan.
                    Case "<MAC_ADDR>"
                        rtrntrueflag = False
                        iptpleresult = condfor_macaddr(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If

                    Case "<VIOLAT_MODE>"
                        rtrntrueflag = False
                        ' This arm has no Exit While, so scanning goes on after a match. The flag
                        ' is cleared on each matching row, so the last matching row decides, and
                        ' each passing row stores the value again.
                        If StrComp(cmndvalue, "shutdown", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "restrict", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "protect", CompareMethod.Text) = 0 Then
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                            rtrntrueflag = True
                        End If
                    Case "<MAX_MACADD>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' The accepted range is 1 to 132, and a passing value is stored.
                            If cmndvalue >= 1 And cmndvalue <= 132 Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While
                    Case "<AREA_ID>"
                        rtrntrueflag = False
                        ' Area IDs share condfor_monthyearcheck with month and year, and the mode
                        ' string tells them apart.
                        iptpleresult = condfor_monthyearcheck(cmndvalue, "areaid")
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If

                    Case "<PROC_ID>"
                        rtrntrueflag = False
                        ' Only the exact text 1 is accepted. Like the mode arm above, this arm
                        ' does not leave the loop, so the last matching row decides.
                        If cmndvalue = "1" Then
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                            rtrntrueflag = True
                        End If
                    ' Unlike <PROC_ID>, which accepts only 1 and stores it, this arm accepts 0 to
                    ' 65535 and stores nothing.
                    Case "<PROC_ID1>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 0 And cmndvalue <= 65535 Then
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While

                    ' AS numbers accept 0 to 65535 here. <AUT_SYS> and <AUT_SYSNUM> below use
                    ' condfor_monthyearcheck instead, so the three tokens do not share one check.
                    Case "<AS_NUMBER>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 0 And cmndvalue <= 65535 Then
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While

                    ' Local preference shares the 0 to 4294967295 bound of <Metric> and <Delay>. A
                    ' value such as 100 passes, and nothing is stored.
                    Case "<local_preference>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 0 And cmndvalue <= 4294967295 Then
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While

                    ' Cost uses the cost mode of condfor_monthyearcheck and ends the scan only on
                    ' success.
                    Case "<Cost>"
                        rtrntrueflag = False
                        iptpleresult = condfor_monthyearcheck(cmndvalue, "cost")
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If

                    Case "<HELLO_TIME>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Hello time accepts 1 to 10. Forward_Time (10 to 200) and Max_Age (6
                            ' to 200) below follow the same pattern, and none of them are stored.
                            If cmndvalue >= 1 And cmndvalue <= 10 Then
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While

                    ' 255 is 2^8 - 1, so every value that fits in one unsigned byte passes. 256
                    ' fails, and the loop still ends.
                    Case "<Port_Priority>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 0 And cmndvalue <= 255 Then
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While

                    Case "<Forward_Time>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 10 And cmndvalue <= 200 Then
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While

                    Case "<Max_Age>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 6 And cmndvalue <= 200 Then
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While

                    ' Only 2 to 7 passes: 7 is accepted and 8 returns False. The value is not
                    ' stored.
                    Case "<Diameter>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 2 And cmndvalue <= 7 Then
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While

                    ' condfor_switchpriority decides the switch priority. Only a pass ends the
                    ' scan, and the value is not stored.
                    Case "<Switch_Priority>"
                        rtrntrueflag = False
                        iptpleresult = condfor_switchpriority(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If

                    Case "<CLOCK_RATE>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepted clock rates run from 300 to 8000000. Values outside that
                            ' range are not stored.
                            If cmndvalue >= 300 And cmndvalue <= 8000000 Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While
                    Case "<BANDWIDTH>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Values from 0 to 44736 are accepted and stored.
                            If cmndvalue >= 0 And cmndvalue <= 44736 Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While

                    Case "<LMI_TYPE>"
                        rtrntrueflag = False
                        ' Any case of cisco, ansi or q933a is accepted and stored.
                        If StrComp(cmndvalue, "cisco", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "ansi", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "q933a", CompareMethod.Text) = 0 Then
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                            rtrntrueflag = True
                        End If
                        Exit While
                    ' Only ip is accepted. IP also passes because the comparison is by text, and
                    ' the accepted value is stored.
                    Case "<PROTOCOL_NAME>"
                        rtrntrueflag = False
                        If StrComp(cmndvalue, "ip", CompareMethod.Text) = 0 Then
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                            rtrntrueflag = True
                        End If
                        Exit While
                    Case "<DLCI_NUM>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' DLCI numbers from 16 to 1007 are accepted and stored.
                            If cmndvalue >= 16 And cmndvalue <= 1007 Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While
                    ' The four interface-format arms from here hand the value to separate checks
                    ' for port.subinterface, port, slot/port and slot/port.subinterface. None
                    ' stores the value, and each leaves the loop on either outcome.
                    Case "<PORT_NUMBER>.<SUBINT_NUM>"
                        rtrntrueflag = False
                        iptpleresult = portnumdotsubintnum(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                        Exit While

                    Case "<PORT_NUMBER>"
                        rtrntrueflag = False
                        iptpleresult = portnumchecking(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                        Exit While
                    Case "<SLOT_NUMBER>/<PORT_NUMBER>"
                        rtrntrueflag = False
                        iptpleresult = slotnumportnumchecking(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                        Exit While
                    Case "<SLOT_NUMBER>/<PORT_NUMBER>.<SUBINT_NUM>"
                        rtrntrueflag = False
                        iptpleresult = slotnumslashportnumdotsubintnum(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                        Exit While
                    ' condto_switchtype checks the switch type. The first matching row decides,
                    ' and nothing is stored.
                    Case "<SWITCH_TYPE>"
                        rtrntrueflag = False
                        iptpleresult = condto_switchtype(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                        Exit While
                    Case "<SPID_NUM>"
                        rtrntrueflag = False
                        ' Only the length is tested, so anything up to 9 characters, an empty
                        ' value included, is accepted and stored.
                        If Len(cmndvalue) < 10 Then
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                            rtrntrueflag = True
                        End If
                        Exit While
                    Case "<DEST_PHONE>"
                        rtrntrueflag = False
                        ' There is no Exit While here either, so the result comes from the last
                        ' matching row read.
                        iptpleresult = checkphonenumindialermap(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                    Case "<BROADCAST>"
                        rtrntrueflag = False
                        ' A binary comparison is case-sensitive, unlike the other keyword arms, so
                        ' only lowercase broadcast passes.
                        If StrComp(cmndvalue, "broadcast", CompareMethod.Binary) = 0 Then
                            rtrntrueflag = True
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                        End If
                        Exit While
                    ' Each of the three dialer arms calls its own check. <PERMIT_DENY> here uses
                    ' checkfor_permitdeny and stores nothing, unlike <PERMIT/DENY> above, which
                    ' compares the keywords inline and stores them.
                    Case "<D_LIST_NUM>"
                        rtrntrueflag = False
                        iptpleresult = checkfor_dialerlist(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                        Exit While
                    Case "<PERMIT_DENY>"
                        rtrntrueflag = False
                        iptpleresult = checkfor_permitdeny(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                        Exit While
                    Case "<D_GROUP_NUM>"
                        rtrntrueflag = False
                        iptpleresult = checkfor_dialergroupnum(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                        Exit While
                    ' condfor_loopback checks loopback numbers. The first matching row decides,
                    ' and the value is not stored.
                    Case "<LOOPBACK_NUM>"
                        rtrntrueflag = False
                        iptpleresult = condfor_loopback(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                        Exit While
                    ' The autosys mode of condfor_monthyearcheck is applied here, and the arm
                    ' leaves the loop on either outcome.
                    Case "<AUT_SYS>"
                        rtrntrueflag = False
                        iptpleresult = condfor_monthyearcheck(cmndvalue, "autosys")
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                        Exit While
                    ' Both branches reach an Exit While, so unlike the success-only arms, a
                    ' failure here also ends the scan and returns False.
                    Case "<AUT_SYSNUM>"
                        rtrntrueflag = False
                        iptpleresult = condfor_monthyearcheck(cmndvalue, "autosysnum")
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If
                        Exit While
                    ' This arm and the <SLOT_NUMBER1> subinterface arm below have the same shape:
                    ' an Exit While after the If makes the first matching row decide. The table
                    ' must hold <dotlq> spelled exactly as in this Case for the arm to run.
                    Case "<dotlq>"
                        rtrntrueflag = False
                        iptpleresult = condfor_dot1q(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If
                        Exit While
                    Case "<SLOT_NUMBER1>/<PORT_NUMBER1>.<SUBINT_NUM1>"
                        rtrntrueflag = False
                        iptpleresult = condfor_slotnumslashportnumdotsubintnum(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                            Exit While
                        End If
                        Exit While
                    ' The 1-suffixed slot/port formats use their own validators, separate from the
                    ' <SLOT_NUMBER>/<PORT_NUMBER> arms above, so the two forms keep separate
                    ' rules.
                    Case "<SLOT_NUMBER1>/<PORT_NUMBER1>"
                        rtrntrueflag = False
                        iptpleresult = checkcondfor_slotnum1byportnum1(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                        Exit While

                    ' checkport1_fornat decides the <PORT1> format. The value is not stored, and
                    ' the first matching row decides.
                    Case "<PORT1>"
                        rtrntrueflag = False
                        iptpleresult = checkport1_fornat(cmndvalue)
                        If iptpleresult = True Then
                            rtrntrueflag = True
                        End If
                        Exit While
                    Case "<method_list>"
                        rtrntrueflag = False
                        ' Only tacacs+ is accepted, in any case, and stored.
                        If StrComp(cmndvalue, "tacacs+", CompareMethod.Text) = 0 Then
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                            rtrntrueflag = True
                        End If
                        Exit While
                    Case "<LEVEL>"
                        rtrntrueflag = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Levels from 0 to 15 pass, and the value is not stored.
                            If cmndvalue >= 0 And cmndvalue <= 15 Then
                                rtrntrueflag = True
                            End If
                        End If
                        Exit While
                End Select

            End If
        End While
        Finally
        ' The flag is returned after the reader is closed. When no arm ran, the flag keeps its
        ' default of False.
        rdder.Close()
        End Try
        ' A True here means the value passed the check of the deciding row. Only some arms advance
        ' rval, so callers reading routvalues cannot take a True result to mean a new entry was
        ' stored.
        Return rtrntrueflag
    End Function
End Module
