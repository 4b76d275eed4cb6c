' Validates single tokens of a parsed device command. For most accepted tokens it records a value
' in the shared routvalues array at index rval and then advances rval, so each successful check
' takes the next slot. Several checks ignore the token passed in and read the full command line
' from query_rec, and some read or set other shared values such as interface_type, routmapname,
' prflen and scmds. The database checks query the tables named by rdevtble and rvblestble through
' the shared OleDb connection con. condfor_portnumcheck1 builds interface_type, which
' update_inttypeinstptbl then writes to stp_portinfo, and the IPv6 checks split an address and
' optional prefix length before handing hex groups to checkforipv6_hexenry.
Imports System.Data.OleDb
Partial Module Modcon
    ''' <summary>
    ''' Accepts cmndvalue as the end of a port range whose start is read from query_rec; on success
    ''' it stores scmds(2) followed by "0/start-end" in interface_type.
    ''' </summary>
    Private Function condfor_portnumcheck1(ByVal cmndvalue As String) As Boolean
        Dim intarr As Integer
        Dim intportnum As Integer
        Dim strinttype As String
        Dim strportnumcheck1 As Boolean = False
        Dim strt As Integer
        Dim strtmp As String
        Dim strtmpstr As String
        Dim valarr As Object
        strtmp = query_rec
        ' The first "0" in the command line is taken as the start of a slot/port pair; if
        ' query_rec has no "0", InStr gives 0 and Mid raises an ArgumentException.
        strt = InStr(1, strtmp, "0")
        ' Only three characters are taken, so "0/3" yields start 3, while a two-digit port such as
        ' "0/10" is read as 1.
        strtmpstr = Mid(strtmp, strt, 3)
        valarr = Split(strtmpstr, "/")
        valarr(0) = Trim(valarr(0))
        valarr(1) = Trim(valarr(1))
        intarr = valarr(1)
        intportnum = (cmndvalue)
        ' Example: query_rec holding "0/3" with cmndvalue "8" gives start 3 and end 8; 8 >= 3, 3
        ' >= 1 and 8 <= 12, so the range is accepted, whereas an end of 2 or 13 is rejected.
        If Val(intportnum) >= intarr Then
            If Val(intarr) >= 1 And Val(intportnum) <= 12 Then
                Dim y As String = "0/"
                strinttype = y & valarr(1) & "-"
                ' For that example interface_type becomes scmds(2) & "0/3-8", the value later
                ' written to stp_portinfo.
                interface_type = scmds(2) & strinttype & cmndvalue
                strportnumcheck1 = True
            End If
        End If
        Return strportnumcheck1
    End Function
    ''' <summary>
    ''' Inserts a stp_portinfo row linking the device named by deviceused to the port range in
    ''' interface_type; the device number comes from the rdevtble table, or from the device table
    ''' when rdevtble has no matching row.
    ''' </summary>
    Private Sub update_inttypeinstptbl()
        Dim cmd As OleDbCommand
        Dim dev_num As Integer
        Dim reader As OleDbDataReader
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        ' OleDb binds ? placeholders by position, so parameters must be added in the order they
        ' appear; a null device name is sent as an empty string.
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = cmd.ExecuteReader()
        Try
        If reader.HasRows Then
            reader.Read()
            dev_num = reader.Item(0)
        Else
            ' The first reader is closed before another command runs on the same connection; the
            ' Finally then closes whichever reader is current.
            reader.Close()
            cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            reader = cmd.ExecuteReader()
            If reader.HasRows Then
                reader.Read()
                ' From the device table the first column of the first matching row is used as the
                ' number.
                dev_num = reader.Item(0)
            End If
        End If
        Finally
            reader.Close()
        End Try
        ' If neither lookup finds the device, dev_num keeps its default of 0 and the row is still
        ' inserted.
        cmd = New OleDbCommand("insert into stp_portinfo(devnum,devname,ports) values(?,?,?)", con)
        cmd.Parameters.AddWithValue("?", dev_num)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        cmd.Parameters.AddWithValue("?", If(interface_type, ""))
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Returns True when cmndvalue equals any column value of the first row whose Config_Variable
    ''' is telnetsession_id; the literal "nill" is never accepted, and an empty result gives False.
    ''' </summary>
    Private Function condfor_telnetid(ByVal cmndvalue As String) As Boolean
        Dim table As New DataTable
        Dim colname As String
        colname = ""
        Dim cmd_reader As OleDbDataAdapter
        cmd_reader = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' ", con)
        cmd_reader.Fill(table)
        condfor_telnetid = False
        For Each row As DataRow In table.Rows
            For Each column As DataColumn In table.Columns
                colname = (row.Item(column))
                If colname = cmndvalue And cmndvalue <> "nill" Then
                    condfor_telnetid = True
                    Exit For
                End If
            Next
            ' This unconditional exit limits the search to the first row returned.
            Exit For
        Next
        Return condfor_telnetid
    End Function
    ''' <summary>
    ''' Reads only the column names of the accesslist_num result: it finds the column named like
    ''' deviceused, ignoring case, and returns True only if cmndvalue equals that name; row values
    ''' are never read.
    ''' </summary>
    Private Function condfor_agnum(ByVal cmndvalue As String) As Boolean
        Dim table As New DataTable
        Dim colname As String = ""
        Dim cmd_reader As OleDbDataAdapter
        cmd_reader = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'accesslist_num'", con)
        cmd_reader.Fill(table)
        condfor_agnum = False
        For Each col As Data.DataColumn In table.Columns
            colname = col.ColumnName
            If StrComp(colname, deviceused, CompareMethod.Text) = 0 Then
                If cmndvalue = col.ColumnName Then
                    condfor_agnum = True
                End If
                ' The search stops at the first column that matches deviceused, whether or not
                ' cmndvalue matched it.
                Exit For
            End If
        Next
        Return condfor_agnum
    End Function
    ''' <summary>
    ''' Checks cmndvalue against a keyword list chosen by strtmpval: prottype allows tcp, udp, icmp
    ''' or ip; oprtr allows lt, gt or eq; protoport allows telnet, ftp, tftp, pop3 or http. Matching
    ''' ignores case, any other strtmpval gives False, and nothing is recorded in routvalues.
    ''' </summary>
    Private Function protocolcheckfor_acclist(ByVal cmndvalue As String, ByVal strtmpval As String) As Boolean
        Dim isprotocolvalid As Boolean = False
        If strtmpval = "prottype" Then
            isprotocolvalid = (StrComp(UCase(cmndvalue), UCase("tcp"), CompareMethod.Text) = 0 Or StrComp(UCase(cmndvalue), UCase("udp"), CompareMethod.Text) = 0 Or StrComp(UCase(cmndvalue), UCase("icmp"), CompareMethod.Text) = 0 Or StrComp(UCase(cmndvalue), UCase("ip"), CompareMethod.Text) = 0)
            If isprotocolvalid = True Then
                isprotocolvalid = True
            End If
        ElseIf strtmpval = "oprtr" Then
            isprotocolvalid = (StrComp(cmndvalue, "lt", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "gt", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "eq", CompareMethod.Text) = 0)
            If isprotocolvalid = True Then
                isprotocolvalid = True
            End If
        ElseIf strtmpval = "protoport" Then
            isprotocolvalid = (StrComp(UCase(cmndvalue), UCase("telnet"), CompareMethod.Text) = 0 Or StrComp(UCase(cmndvalue), UCase("ftp"), CompareMethod.Text) = 0 Or StrComp(UCase(cmndvalue), UCase("tftp"), CompareMethod.Text) = 0 Or StrComp(UCase(cmndvalue), UCase("pop3"), CompareMethod.Text) = 0 Or StrComp(UCase(cmndvalue), UCase("http"), CompareMethod.Text) = 0)
            If isprotocolvalid = True Then
                isprotocolvalid = True
            End If
        End If
        Return isprotocolvalid
    End Function
    ''' <summary>
    ''' Accepts a numeric access-list number in the range chosen by strtmpval (anumg: 1 to 99,
    ''' anum1g: 100 to 199) and records it; this signature takes the value first, the reverse of
    ''' condfor_loadandreliability.
    ''' </summary>
    Private Function condfor_accnum(ByVal cmndvalue As String, ByVal strtmpval As String) As Boolean
        Dim condtosatisfy_accnum As Boolean = False
        If condtocheck_numeric(cmndvalue) = True Then
            If strtmpval = "anumg" Then
                ' The string is converted to a number for these comparisons, so "150" under anum1g
                ' passes and is stored as the string "150".
                If cmndvalue >= 1 And cmndvalue <= 99 Then
                    routvalues(rval) = cmndvalue
                    rval = rval + 1
                    condtosatisfy_accnum = True
                End If
            ElseIf strtmpval = "anum1g" Then
                If cmndvalue >= 100 And cmndvalue <= 199 Then
                    routvalues(rval) = cmndvalue
                    rval = rval + 1
                    condtosatisfy_accnum = True
                End If
            End If
        End If
        Return condtosatisfy_accnum
    End Function
    ''' <summary>
    ''' Accepts PPP or hdlc in any letter case and records the token as typed.
    ''' </summary>
    Private Function condfor_ppphdlc(ByVal cmndvalue As String) As Boolean
        ' This Boolean named con hides the shared OleDb connection of the same name inside this
        ' function only.
        Dim con As Boolean = False
        If StrComp(cmndvalue, "PPP", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "hdlc", CompareMethod.Text) = 0 Then
            routvalues(rval) = cmndvalue
            rval = rval + 1
            con = True
        End If
        Return con
    End Function
    ''' <summary>
    ''' Accepts a numeric value below 60, so 59 is recorded and 60 is rejected.
    ''' </summary>
    Private Function condfor_minutes(ByVal cmndvalue As String) As Boolean
        Dim con As Boolean = False
        If condtocheck_numeric(cmndvalue) = True Then
            If cmndvalue < 60 Then
                routvalues(rval) = cmndvalue
                rval = rval + 1
                con = True
            End If
        End If
        Return con
    End Function
    ''' <summary>
    ''' Range checks keyed by strtmpval: load 1 to 255, reliability 0 to 255, mtub 1 to 4294967295
    ''' (the largest unsigned 32-bit value) and vlannum 1 to 1005; the category comes first and the
    ''' value second.
    ''' </summary>
    Private Function condfor_loadandreliability(ByVal strtmpval As String, ByVal cmndvalue As String) As Boolean
        Dim condfor_lar As Boolean = False
        If condtocheck_numeric(cmndvalue) = True Then
            If strtmpval = "load" Then
                If cmndvalue >= 1 And cmndvalue <= 255 Then
                    condfor_lar = True
                End If
            ElseIf strtmpval = "reliability" Then
                If cmndvalue >= 0 And cmndvalue <= 255 Then
                    condfor_lar = True
                End If
            ElseIf strtmpval = "mtub" Then
                If cmndvalue >= 1 And cmndvalue <= 4294967295 Then
                    condfor_lar = True
                End If
            ElseIf strtmpval = "vlannum" Then
                ' Only vlannum records the accepted value in routvalues; the other three
                ' categories just return True.
                If cmndvalue >= 1 And cmndvalue <= 1005 Then
                    routvalues(rval) = cmndvalue
                    rval = rval + 1
                    condfor_lar = True
                End If
            End If
        End If
        Return condfor_lar
    End Function
    ''' <summary>
    ''' Extracts a delimited banner text from the whole command line and ignores cmndvalue: the
    ''' first character of the third word is the delimiter, and the text runs up to that character's
    ''' next occurrence.
    ''' </summary>
    Private Function condfor_bannercommand(ByVal cmndvalue As String) As Boolean
        Dim condfor_bnrcmnd As Boolean = False
        Dim i As Integer
        Dim strlen As Integer
        Dim parsedcmd As String = ""
        Dim parsedstr As String = ""
        Dim rec As String
        Dim remaining As String
        Dim test As String
        Dim test1 As String
        Dim words() As String
        words = Split(query_rec, " ")
        If UBound(words) > 0 Then
            ' With fewer than three words parsedcmd stays empty, so i stays 0 and the check fails.
            If UBound(words) > 1 Then
                parsedcmd = words(2)
            End If
        End If
        test = Microsoft.VisualBasic.Left(parsedcmd, 1)
        ' Words after the third are rejoined with single spaces; empty elements from repeated
        ' spaces are kept, so the original spacing is restored.
        For h As Integer = 3 To UBound(words)
            parsedcmd = parsedcmd & " " & words(h)
        Next
        If parsedcmd <> "" Then
            parsedstr = Microsoft.VisualBasic.Right(parsedcmd, Len(parsedcmd) - 1)
            ' Example: "banner motd #Welcome all#" gives parsedcmd "#Welcome all#", delimiter "#",
            ' parsedstr "Welcome all#" and i = 12, so the stored text is "Welcome all".
            i = InStr(parsedstr, test)
        End If
        condfor_bnrcmnd = False
        If i <> 0 Then
            parsedstr = Microsoft.VisualBasic.Left(parsedstr, i - 1)
            parsedstr = LTrim(parsedstr)
            parsedstr = RTrim(parsedstr)
            strlen = Len(parsedstr)
            ' Text with no closing delimiter fails; trimmed text of up to 255 characters is
            ' recorded.
            If strlen <= 255 Then
                condfor_bnrcmnd = True
                routvalues(rval) = parsedstr
                rval = rval + 1
            End If
        End If
        Return condfor_bnrcmnd
    End Function
    ''' <summary>
    ''' Records the second space-separated word of query_rec and ignores cmndvalue, accepting it
    ''' when it is at most 255 characters; query_rec needs at least one space, or the index into
    ''' dataarr fails.
    ''' </summary>
    Private Function condfor_LINEcommand(ByVal cmndvalue As String) As Boolean
        Dim consatisfied As Boolean
        Dim dataarr() As String
        dataarr = Split(query_rec, " ")
        Dim str As String
        str = dataarr(1)
        Dim strlen As Integer
        strlen = Len(str)
        consatisfied = False
        If strlen <= 255 Then
            consatisfied = True
            routvalues(rval) = str
            rval = rval + 1
        End If
        Return consatisfied
    End Function
    ''' <summary>
    ''' Accepts a name of at most 40 ASCII letters and nothing else; an empty value fails because
    ''' the loop never sets the flag.
    ''' </summary>
    Private Function condfor_maptagandword1(ByVal cmndvalue As String) As Boolean
        Dim chval As Integer
        Dim strlength As Integer
        Dim consatisfied As Boolean
        Dim flagmaptword As Boolean
        Dim st_length As Integer
        Dim strfirstchar As String
        Dim remaining As String
        st_length = Len(cmndvalue)
        remaining = cmndvalue
        ' Each pass tests the leading character of remaining and then drops it, so the loop walks
        ' the string left to right and stops at the first character outside A-Z or a-z.
        For i As Integer = 1 To Len(cmndvalue)
            strfirstchar = Microsoft.VisualBasic.Left(remaining, 1)
            chval = Asc(strfirstchar)
            If (chval >= 65 And chval <= 90) Or (chval >= 97 And chval <= 122) Then
                flagmaptword = True
            Else
                flagmaptword = False
                Exit For
            End If
            remaining = Microsoft.VisualBasic.Right(remaining, Len(remaining) - 1)
        Next
        consatisfied = False
        If st_length <= 40 And flagmaptword = True Then
            consatisfied = True
            ' Under a route-map command the accepted name is kept in routmapname rather than in
            ' routvalues.
            If scmds(0) = "route-map" Then
                routmapname = cmndvalue
            End If
        End If
        Return consatisfied
    End Function
    ''' <summary>
    ''' Accepts a domain name of at most 40 characters made of ASCII letters, digits and dots (code
    ''' 46).
    ''' </summary>
    Private Function condfor_domainnamecommand(ByVal cmndvalue As String) As Boolean
        Dim ch As String
        Dim chval As Integer
        Dim strlength As Integer
        Dim consatisfied As Boolean
        Dim flagmaptword As Boolean
        Dim st_length As Integer
        Dim strfirstchar As String
        Dim remaining As String
        st_length = Len(cmndvalue)
        ' The value is appended to routvalues and rval is advanced before the character check, so
        ' the slot is taken whether or not the check passes.
        routvalues(rval) = cmndvalue
        rval = rval + 1
        remaining = cmndvalue
        For i As Integer = 1 To Len(cmndvalue)
            strfirstchar = Microsoft.VisualBasic.Left(remaining, 1)
            chval = Asc(strfirstchar)
            If (chval >= 48 And chval <= 57) Or (chval >= 65 And chval <= 90) Or (chval >= 97 And chval <= 122) Or chval = 46 Then
                flagmaptword = True
            Else
                flagmaptword = False
                Exit For
            End If
            remaining = Microsoft.VisualBasic.Right(remaining, Len(remaining) - 1)
        Next
        consatisfied = False
        If st_length <= 40 And flagmaptword = True Then
            consatisfied = True
        End If
        Return consatisfied
    End Function
    ''' <summary>
    ''' Accepts a pool or peer-group name of up to 40 ASCII letters and digits; the name is recorded
    ''' only after it passes, and an empty value fails.
    ''' </summary>
    Private Function condfor_poolnameand_peergroupcommand(ByVal cmndvalue As String) As Boolean
        Dim ch As String
        Dim chval As Integer
        Dim strlength As Integer
        Dim consatisfied As Boolean
        Dim flagmaptword As Boolean
        Dim st_length As Integer
        Dim strfirstchar As String
        Dim remaining As String
        st_length = Len(cmndvalue)
        remaining = cmndvalue
        For i As Integer = 1 To Len(cmndvalue)
            strfirstchar = Microsoft.VisualBasic.Left(remaining, 1)
            chval = Asc(strfirstchar)
            If (chval >= 48 And chval <= 57) Or (chval >= 65 And chval <= 90) Or (chval >= 97 And chval <= 122) Then
                flagmaptword = True
            Else
                flagmaptword = False
                Exit For
            End If
            remaining = Microsoft.VisualBasic.Right(remaining, Len(remaining) - 1)
        Next
        consatisfied = False
        If st_length <= 40 And flagmaptword = True Then
            consatisfied = True
        End If
        If consatisfied Then
            routvalues(rval) = cmndvalue
            rval = rval + 1
        End If
        Return consatisfied
    End Function
    ''' <summary>
    ''' Applies the same rule of at most 40 letters and digits to cmdval and records it on success.
    ''' </summary>
    Private Function validate_alphanumericchar(ByVal v As String, ByVal cmdval As String) As Boolean
        Dim ch As String
        Dim chval As Integer
        Dim strlength As Integer
        Dim consatisfied As Boolean
        Dim flaganame As Boolean
        Dim st_length As Integer
        Dim strfirstchar As String
        Dim remaining As String
        st_length = Len(cmdval)
        remaining = cmdval
        For i As Integer = 1 To Len(cmdval)
            strfirstchar = Microsoft.VisualBasic.Left(remaining, 1)
            chval = Asc(strfirstchar)
            If (chval >= 48 And chval <= 57) Or (chval >= 65 And chval <= 90) Or (chval >= 97 And chval <= 122) Then
                flaganame = True
            Else
                flaganame = False
                Exit For
            End If
            remaining = Microsoft.VisualBasic.Right(remaining, Len(remaining) - 1)
        Next
        consatisfied = False
        If st_length <= 40 And flaganame = True Then
            consatisfied = True
            routvalues(rval) = cmdval
            rval = rval + 1
        End If
        Return consatisfied
    End Function

    ''' <summary>
    ''' Dispatches an IPv6 ping target: with a slash, the part before it is the address and the part
    ''' after it is a prefix length that must contain no space; without a slash, the whole value
    ''' goes to checkforloopbackaddr.
    ''' </summary>
    Private Function validate_ipv6add_forpingcommand(ByVal cmndvalue As String) As Boolean
        Dim split_cmndvalue As String() = Split(cmndvalue, "/")
        If UBound(split_cmndvalue, 1) > 0 Then
            ' Example: "2001:db8::1/64" calls validateipv6forpingcmd("2001:db8::1", "64"), while
            ' "2001:db8::1/64 x" fails here; any text after a second slash is ignored.
            Dim prflenvalue As String() = Split(split_cmndvalue(1), " ")
            If UBound(prflenvalue, 1) > 0 Then
                validate_ipv6add_forpingcommand = False
            Else
                validate_ipv6add_forpingcommand = validateipv6forpingcmd(split_cmndvalue(0), split_cmndvalue(1))
            End If
        ElseIf UBound(split_cmndvalue, 1) = 0 Then
            validate_ipv6add_forpingcommand = checkforloopbackaddr(cmndvalue)
        End If
        Return validate_ipv6add_forpingcommand
    End Function
    ''' <summary>
    ''' Accepts "::1" as the only compressed form. An address without "::" must have exactly eight
    ''' colon-separated groups, and it passes either as all-zero groups ending in 1 or through
    ''' checkforipv6_hexenry when its first group starts with a character from [2-9 a-e A-E].
    ''' </summary>
    Private Function checkforloopbackaddr(ByVal straddr As Object) As Boolean
        Dim checkzero As String
        Dim count As Integer
        Dim h As Integer
        Dim h1 As Integer
        Dim paddress As String
        Dim test1 As String
        Dim valid_ipv6add As Boolean
        Dim value As String
        paddress = straddr
        ' Counts "::" occurrences by cutting the string after each one; h ends as a position
        ' within the last remaining piece, so it only shows whether any "::" was found.
        While InStr(1, paddress, "::", CompareMethod.Binary) <> 0
            h = InStr(1, paddress, "::", CompareMethod.Text)
            paddress = Mid(paddress, h + 2)
            count = count + 1
        End While
        If h > 0 Then
            Dim dataarr() As String = Split(straddr, "::")
            ' Example: "::1" splits into "" and "1" with count 1 and passes; "fe80::1" and "::1::"
            ' fail.
            If dataarr(0) = "" And dataarr(1) = "1" And count = 1 Then
                valid_ipv6add = True
            Else
                valid_ipv6add = False
            End If
        Else
            If count = 0 Then
                Dim dataarr() As String = Split(straddr, ":")
                If UBound(dataarr, 1) > 0 And UBound(dataarr, 1) = 7 Then
                    ' Groups 0 through 6 are checked for a length of 1 to 4; group 7 is only
                    ' compared with 1 in the all-zero test.
                    For i As Integer = 0 To UBound(dataarr, 1) - 1
                        If Len(dataarr(i)) > 0 And Len(dataarr(i)) <= 4 Then
                            checkzero = Microsoft.VisualBasic.Left(dataarr(0), 1)
                            ' Example: "0:0:0:0:0:0:0:1" matches on every pass and is accepted;
                            ' "2001:db8:0:0:0:0:0:1" fails this test on its first group and,
                            ' because "2" is in the class, is handed to checkforipv6_hexenry.
                            If IsNumeric(dataarr(i)) AndAlso IsNumeric(dataarr(7)) AndAlso (dataarr(i) = 0 And dataarr(7) = 1) Then
                                valid_ipv6add = True
                            ElseIf checkzero Like "[2-9 a-e A-E]" Then
                                valid_ipv6add = checkforipv6_hexenry(straddr)
                                Exit For
                            Else
                                valid_ipv6add = False
                                Exit For
                            End If
                        Else
                            valid_ipv6add = False
                            Exit For
                        End If
                    Next
                Else
                    valid_ipv6add = False
                End If
            End If
        End If
        Return valid_ipv6add
    End Function
    ''' <summary>
    ''' Validates an address with a prefix length from 64 to 127, storing the numeric prefix in
    ''' prflen before the range check. A single "::" after position 4 sends the rejoined groups to
    ''' checkforipv6_hexenry; otherwise exactly eight groups are required, the first being four
    ''' characters that start with a character from [2-9 a-e A-E], and every group being 1 to 4 hex
    ''' digits.
    ''' </summary>
    Private Function validateipv6forpingcmd(ByVal strv As Object, ByVal strv1 As Object) As Boolean
        Dim checkzero As String
        Dim count As Integer
        Dim h As Integer
        Dim h1 As Integer
        Dim firstlen As Integer
        Dim paddress As String
        Dim temp2IPv6Addr As String
        Dim test1 As String
        Dim validIPv6Addr As Boolean
        Dim value As String
        paddress = strv
        While InStr(1, paddress, "::", CompareMethod.Binary) <> 0
            h = InStr(1, paddress, "::", CompareMethod.Text)
            paddress = Mid(paddress, h + 2)
            count = count + 1
        End While
        If IsNumeric(strv1) Then
            prflen = strv1
            Dim y As String
            If prflen >= 64 And prflen < 128 Then
                ' Example: "2001:db8::1" has one "::" at position 9 and a length of 11, so the
                ' parts become "2001:db8:1", three groups, which checkforipv6_hexenry then judges.
                If h > 4 And Len(strv) > 6 And count = 1 Then
                    Dim dataarr() As String = Split(strv, "::")
                    If dataarr(1) <> "" Then
                        temp2IPv6Addr = dataarr(0) & ":" & dataarr(1)
                    Else
                        temp2IPv6Addr = dataarr(0)
                    End If
                    Dim dataarr2() As String = Split(temp2IPv6Addr, ":")
                    ' Between two and seven groups are allowed once the "::" is removed.
                    If UBound(dataarr2, 1) > 0 And UBound(dataarr2, 1) <= 6 Then
                        validIPv6Addr = checkforipv6_hexenry(temp2IPv6Addr)
                    Else
                        validIPv6Addr = False
                    End If
                Else
                    Dim dataarr() As String = Split(strv, ":")
                    ' Addresses with "::" at position 4 or earlier, such as "fe::1", reach this
                    ' branch and fail the eight-group test.
                    If UBound(dataarr, 1) > 0 And UBound(dataarr, 1) = 7 Then
                        firstlen = Len(dataarr(0))
                        Dim strFirst As String
                        strFirst = Microsoft.VisualBasic.Left(dataarr(0), 1)
                        validIPv6Addr = (strFirst Like "[2-9 a-e A-E]")
                        If validIPv6Addr And firstlen = 4 Then
                            For Each v1 As String In dataarr
                                Dim len1 As Integer
                                len1 = Len(v1)
                                If len1 > 0 And len1 <= 4 Then
                                    For i As Integer = 1 To len1
                                        strFirst = Microsoft.VisualBasic.Left(v1, 1)
                                        ' Each character is tested against [a-f 0-9 A-F] and then
                                        ' dropped, so "2001:0db8:0000:0000:0000:0000:0000:0001"
                                        ' with prefix 64 passes.
                                        validIPv6Addr = (strFirst Like "[a-f 0-9 A-F]")
                                        If validIPv6Addr = False Then
                                            Exit For
                                        Else
                                            v1 = Microsoft.VisualBasic.Right(v1, Len(v1) - 1)
                                        End If
                                    Next
                                    If Not validIPv6Addr Then Exit For
                                Else
                                    validIPv6Addr = False
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        End If
        If validIPv6Addr Then
            validateipv6forpingcmd = True
        Else
            validateipv6forpingcmd = False
        End If
        Return validateipv6forpingcmd
    End Function
End Module
