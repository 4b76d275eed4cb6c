Imports System.Data.OleDb

Partial Module Modcon

    ''' <summary>
    ''' Reads the device section of a lab file through the module-level objread. The RIP, OSPF and
    ''' EIGRP readers then continue from the same position, so they must run in this order while the
    ''' file is still open. Each "&lt;type&gt;" header is followed by a name line, and every other
    ''' line is a "variable:value" pair for the current device.
    ''' </summary>
    Private Sub insertdatato_devtblfromfile(ByVal fname As String)
        Dim routerinfo As String = ""
        Dim devcat As String = ""
        Dim DevColname As String = ""
        Dim x As Integer
        If System.IO.File.Exists(fname) = True Then
            Dim objfs As New System.IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read)
            objread = New System.IO.StreamReader(objfs)
            Try
            Do While objread.Peek <> -1
                routerinfo = objread.ReadLine
                routerinfo = Trim(routerinfo)
                ' Either marker ends the device section. routerinfo keeps the marker so the check
                ' after the loop can tell which section comes next.
                If routerinfo = "<routing information>" Or routerinfo = "<ospf information>" Then Exit Do
                Dim a As Integer = InStr(routerinfo, "<", CompareMethod.Binary)
                Dim b As Integer = InStr(routerinfo, "[", CompareMethod.Binary)
                ' A line beginning with "<" starts a new device. It and the name line after it
                ' both lose their first and last characters, so "<2501>" gives "2501" and a name
                ' line such as "[R1]" gives "R1".
                If a = 1 Then
                    a = 0
                    devcat = Microsoft.VisualBasic.Left(routerinfo, Len(routerinfo) - 1)
                    devcat = Microsoft.VisualBasic.Right(devcat, Len(devcat) - 1)
                    ' Types are grouped into dev_index 1, 2 or 3. A type outside these lists
                    ' leaves x and DevColname as they were for the previous device.
                    If devcat = "2501" Or devcat = "2503" Or devcat = "2610" Or devcat = "2620" Or devcat = "2621" Or devcat = "805" Or devcat = "806" Or devcat = "1710" Or devcat = "1720" Or devcat = "3620" Or devcat = "3640" Then
                        x = 1
                        DevColname = devcat

                    ElseIf devcat = "2950" Or devcat = "1912" Or devcat = "2960-8TC-L" Or devcat = "2960-24TT-L" Or devcat = "2970G-24T" Then
                        x = 2
                        DevColname = devcat
                    ElseIf devcat = "PC" Or devcat = "Work Station" Then
                        x = 3
                        DevColname = devcat
                    End If
                    routerinfo = objread.ReadLine
                    routerinfo = Trim(routerinfo)
                    devcat = Microsoft.VisualBasic.Left(routerinfo, Len(routerinfo) - 1)
                    devcat = Microsoft.VisualBasic.Right(devcat, Len(devcat) - 1)


                    ' OleDb binds ? placeholders by position, so parameters must be added in
                    ' column order; their names are not matched.
                    Dim cmd As New OleDbCommand("INSERT INTO device (dev_index,Dev_cat,Device_Name) VALUES (?, ?, ?)", con)
                    cmd.Parameters.AddWithValue("@dev_index", x)
                    cmd.Parameters.AddWithValue("@Dev_cat", DevColname)
                    cmd.Parameters.AddWithValue("@Device_Name", devcat)
                    cmd.ExecuteNonQuery()
                    ' This runs with the device name before any of that device's variable lines,
                    ' because the UPDATE below writes to a column of that name.
                    addingcolumnto_routervariables_table(devcat)

                Else

                    ' Splits on the first colon. For "hostname:R1" (length 11), b1 is 9, fldname
                    ' is Right(2) = "R1" and varname is Left(11 - 3) = "hostname".
                    Dim b1 As Integer = InStr(routerinfo, ":", CompareMethod.Binary)
                    Dim fldname As String = Microsoft.VisualBasic.Right(routerinfo, Len(routerinfo) - b1)
                    Dim varname As String = Microsoft.VisualBasic.Left(routerinfo, Len(routerinfo) - (Len(routerinfo) - (b1 - 1)))
                    ' netpath is kept in ndgmpath instead of being written to the variables table.
                    If varname = "netpath" Then
                        ndgmpath = fldname
                    Else
                        ' The table and column names are joined into the SQL text, so devcat must
                        ' match a column in rvblestble. The row is picked by Config_Variable.
                        Dim cmd As New OleDbCommand("UPDATE " + rvblestble + " SET " + devcat + " = ? WHERE Config_Variable = ?", con)
                        cmd.Parameters.AddWithValue("@value", fldname)
                        cmd.Parameters.AddWithValue("@Config_Variable", varname)
                        cmd.ExecuteNonQuery()
                    End If
                End If

            Loop
            ' When the device section ended at "<ospf information>", there is no RIP section to
            ' read, so OSPF parsing starts right after that marker.
            If routerinfo <> "<ospf information>" Then insertdatato_riptablefromfile(fname)
            insertdatato_ospftablefromfile(fname)
            insertdatato_eigrptablefromfile(fname)
            Finally
            ' The reader is closed even when parsing or a database call throws, after all three
            ' protocol readers have used it.
            objread.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Continues reading objread after "&lt;routing information&gt;". Each block is one or more
    ''' "&lt;...&gt;" header lines followed by value lines, one per riptbl column in column order.
    ''' Each block becomes one riptbl row.
    ''' </summary>
    Private Sub insertdatato_riptablefromfile(ByVal fname As String)
        Dim ripinfo As String = ""
        Dim fldname As String
        Dim delimiter As Integer
        Dim i, numofcols As Integer
        Dim formattedvalue, templine As String
        Dim final As New System.Collections.Generic.List(Of Object)
        templine = ""
        deviceinfoarr = New String(0) {}
        Dim cmd As New OleDbCommand("select * from " + riptbl, con)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader()
        rdr.Read()
        ' FieldCount becomes the upper bound, so with 5 columns dtypearr runs from 0 to 4. ripinfo
        ' becomes the comma-joined column list, for example "a,b,c", and dtypearr holds the
        ' matching .NET type names for configparam.
        numofcols = rdr.FieldCount
        numofcols -= 1
        Dim dtypearr(numofcols) As String
        For i = 0 To numofcols
            fldname = rdr.GetName(i)
            ripinfo += fldname + ","
            dtypearr(i) = rdr.GetFieldType(i).ToString
        Next
        rdr.Close()
        ripinfo = Microsoft.VisualBasic.Left(ripinfo, Len(ripinfo) - 1)
        Dim r As Integer = 0
        Dim devipinfo As String

        Do While objread.Peek <> -1
            devipinfo = objread.ReadLine
            devipinfo = Trim(devipinfo)
            ' The marker ends the section only when a row is pending, and that row is written
            ' before leaving.
            If devipinfo = "<ospf information>" And final.Count > 0 Then
                insertrowfromfile(riptbl, ripinfo, final)
                final.Clear()
                r = 0
                Exit Do
            End If
            ' Any line containing "<" is a header. Pending values belong to the previous block, so
            ' they are inserted and r restarts at column 0 before the header is stored.
            delimiter = InStr(devipinfo, "<", CompareMethod.Binary)
            If delimiter > 0 Then
                If final.Count > 0 Then

                    insertrowfromfile(riptbl, ripinfo, final)

                    final.Clear()
                    r = 0
                    devipinfo = Microsoft.VisualBasic.Left(devipinfo, Len(devipinfo) - 1)
                    devipinfo = Microsoft.VisualBasic.Right(devipinfo, Len(devipinfo) - 1)
                    ' Consecutive headers accumulate, so "<1>" followed by "<R1>" leaves templine
                    ' as "1:R1:".
                    templine += devipinfo + ":"
                    final.Clear()
                Else
                    devipinfo = Microsoft.VisualBasic.Left(devipinfo, Len(devipinfo) - 1)
                    devipinfo = Microsoft.VisualBasic.Right(devipinfo, Len(devipinfo) - 1)
                    templine += devipinfo + ":"
                End If


            Else
                ' On the first value line of a block, the trailing colon is dropped and "1:R1" is
                ' stored in the last slot of deviceinfoarr, which then grows by one. The array
                ' therefore always ends with an empty slot, and the device loops stop at UBound -
                ' 1 to skip it.
                If templine <> "" Then
                    templine = Microsoft.VisualBasic.Left(templine, Len(templine) - 1)
                    deviceinfoarr(UBound(deviceinfoarr)) = templine

                    ReDim Preserve deviceinfoarr(UBound(deviceinfoarr) + 1)
                End If
                templine = ""
                devipinfo = Trim(devipinfo)

                ' The nth value line of a block is converted with the type of the nth column,
                ' because r counts value lines since the last header.
                final.Add(configparam(devipinfo, dtypearr(r)))
                r += 1
            End If
        Loop
        cmd.Dispose()
        ' Both passes read the rows inserted above, so they must come after the loop.
        insertdatatoroutdevtable()
        insertnexthopipinfotoritable()
    End Sub


    ''' <summary>
    ''' Turns each "number:name" entry from the RIP block headers into a device row. A device number
    ''' already in rdevtble is skipped, so each number is inserted once, into all four device tables
    ''' together.
    ''' </summary>
    Private Sub insertdatatoroutdevtable()
        Dim rname As String
        Dim temparr() As String
        Dim dno As Integer = 0
        Dim x As Integer = 0
        rname = ""
        For x = 0 To UBound(deviceinfoarr) - 1
            temparr = Split(deviceinfoarr(x), ":")
            ' An entry without a colon keeps dno and rname from the previous entry. temparr(0) is
            ' converted implicitly to Integer.
            If UBound(temparr) > 0 Then
                dno = temparr(0)
                rname = temparr(1)

            End If
            Dim cmd As New OleDbCommand("select * from " + rdevtble + " where dev_no = ?", con)
            cmd.Parameters.AddWithValue("@dev_no", dno)
            Dim rdr As OleDbDataReader = cmd.ExecuteReader
            If Not rdr.HasRows Then
                rdr.Read()
                cmd = New OleDbCommand("INSERT INTO " + rdevtble + " (dev_no,dev_name) VALUES (?,?)", con)
                cmd.Parameters.AddWithValue("@dev_no", dno)
                cmd.Parameters.AddWithValue("@dev_name", rname)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("INSERT INTO " + frdevtble + " (dev_no,dev_name) VALUES (?,?)", con)
                cmd.Parameters.AddWithValue("@dev_no", dno)
                cmd.Parameters.AddWithValue("@dev_name", rname)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("INSERT INTO int_device (int_index,dev_name) VALUES (?,?)", con)
                cmd.Parameters.AddWithValue("@int_index", dno)
                cmd.Parameters.AddWithValue("@dev_name", rname)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("INSERT INTO " + tbl_nat_dev + " (dev_no,dev_name) VALUES (?,?)", con)
                cmd.Parameters.AddWithValue("@dev_no", dno)
                cmd.Parameters.AddWithValue("@dev_name", rname)
                cmd.ExecuteNonQuery()
            End If
            rdr.Close()
        Next

    End Sub

    ''' <summary>
    ''' The first pass copies each riptbl row with a nonzero rip_index into friptble and int_det.
    ''' The second pass fills next_hopip and next_hopmask from the neighbouring interface.
    ''' </summary>
    Private Sub insertnexthopipinfotoritable()
        Dim cmd As New OleDbCommand("select * from " + riptbl, con)
        Dim rdr As OleDbDataReader
        Dim devno As Integer
        Dim rname As String
        rdr = cmd.ExecuteReader
        Do While rdr.Read
            If rdr.Item("rip_index") <> 0 Then
                cmd = New OleDbCommand("INSERT INTO " + friptble + " (int_index,int_name,ref) VALUES (?,?,?)", con)
                cmd.Parameters.AddWithValue("@int_index", rdr.Item("rip_index"))
                cmd.Parameters.AddWithValue("@int_name", rdr.Item("int_name").ToString)
                cmd.Parameters.AddWithValue("@ref", rdr.Item("ref"))
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("INSERT INTO int_det (int_index,int_name,ip_address,mask_address,ref) VALUES (?,?,?,?,?)", con)
                cmd.Parameters.AddWithValue("@int_index", rdr.Item("rip_index"))
                cmd.Parameters.AddWithValue("@int_name", rdr.Item("int_name").ToString)
                cmd.Parameters.AddWithValue("@ip_address", rdr.Item("ip").ToString)
                cmd.Parameters.AddWithValue("@mask_address", rdr.Item("Mask").ToString)
                cmd.Parameters.AddWithValue("@ref", rdr.Item("ref"))
                cmd.ExecuteNonQuery()
            End If
        Loop
        rdr.Close()
        ' Columns are read by ordinal across the join, so the column order of rdevtble and riptbl
        ' decides what items 0, 4, 7 and 8 are. Items 7 and 8 name the neighbour device and its
        ' interface, and "UA" in either one skips the row.
        cmd = New OleDbCommand("SELECT * FROM " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] ", con)
        rdr = cmd.ExecuteReader
        Dim connmask As String
        Dim connip As String
        Do While rdr.Read
            If rdr.Item(7) <> "UA" And rdr.Item(8) <> "UA" Then
                devno = rdr.Item(0)
                rname = rdr.Item(4)
                Dim intname As String = rdr.Item(7)
                connip = rdr.Item(8)
                ' intname is passed as the neighbour's device name and connip as its interface
                ' name. The neighbour's ip and mask then replace connip.
                cmd = New OleDbCommand("SELECT [" + riptbl + "].[ip],[" + riptbl + "].[mask] FROM " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? and " + "[" + riptbl + "].[int_name] = ? ", con)
                cmd.Parameters.AddWithValue("@dev_name", intname)
                cmd.Parameters.AddWithValue("@int_name", connip)
                Dim rdr1ip As OleDbDataReader = cmd.ExecuteReader
                If rdr1ip.HasRows Then
                    rdr1ip.Read()
                    connip = rdr1ip.Item(0)
                    connmask = rdr1ip.Item(1)
                    ' An empty neighbour address or mask is stored as "UA", the same value the
                    ' ordinal check above treats as absent.
                    If connip = "" Then
                        connip = "UA"
                    End If
                    If connmask = "" Then
                        connmask = "UA"
                    End If
                    ' The row updated is the one whose interface name matches item 4 and whose ref
                    ' matches item 0.
                    cmd = New OleDbCommand("UPDATE " + riptbl + " SET next_hopip  = ?,next_hopmask  = ? WHERE int_name = ? and ref = ?", con)
                    cmd.Parameters.AddWithValue("@next_hopip", connip)
                    cmd.Parameters.AddWithValue("@next_hopmask", connmask)
                    cmd.Parameters.AddWithValue("@int_name", rname)
                    cmd.Parameters.AddWithValue("@ref", devno)
                    cmd.ExecuteNonQuery()
                End If
                rdr1ip.Close()
            End If
        Loop
        rdr.Close()
        cmd.Dispose()
    End Sub


    ''' <summary>
    ''' Renders a value as SQL literal text: "abc" becomes "'abc'", "12abc" becomes 12 through Val,
    ''' and a Boolean type goes through CBool. Any other type name returns Nothing.
    ''' </summary>
    Public Function configstr(ByVal fldval As Object, ByVal fldtype As String)
        Dim result
        Select Case fldtype
            Case "System.String"
                result = "'" & fldval & "'"
            Case "System.Int32"
                result = Val(fldval)
            Case "System.Boolean"
                result = CBool(fldval)
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Returns the value typed for an OleDb parameter rather than as SQL text. Val turns "12abc"
    ''' into 12 and "" into 0, and any type not listed becomes DBNull.
    ''' </summary>
    Private Function configparam(ByVal fldval As Object, ByVal fldtype As String) As Object
        Select Case fldtype
            Case "System.String"
                Return CStr(fldval)
            Case "System.Int32"
                Return Val(fldval)
            Case "System.Boolean"
                Return CBool(fldval)
        End Select
        Return DBNull.Value
    End Function

    ''' <summary>
    ''' Builds one ? per value, so three values give "?,?,?". cols must list as many columns as
    ''' values holds, so each block has to supply a value for every column of the table.
    ''' </summary>
    Private Sub insertrowfromfile(ByVal tbl As String, ByVal cols As String, ByVal values As System.Collections.Generic.List(Of Object))
        Dim placeholders As String = ""
        For i As Integer = 0 To values.Count - 1
            If i > 0 Then placeholders += ","
            placeholders += "?"
        Next
        Dim cmd As New OleDbCommand("insert into " + tbl + "(" + cols + ") values(" + placeholders + ")", con)
        For i As Integer = 0 To values.Count - 1
            ' The names are labels only, because OleDb matches parameters to ? marks by position.
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub


    ''' <summary>
    ''' Uses the same parsing as the RIP reader, applied to osiptbl and ending at "&lt;eigrp
    ''' information&gt;". It replaces deviceinfoarr, which the RIP device pass has already used, and
    ''' leaves objread positioned for the EIGRP reader.
    ''' </summary>
    Private Sub insertdatato_ospftablefromfile(ByVal fname As String)
        Dim ripinfo As String = ""
        Dim fldname As String
        Dim delimiter As Integer
        Dim i, numofcols As Integer
        Dim formattedvalue, templine As String
        Dim final As New System.Collections.Generic.List(Of Object)
        templine = ""
        deviceinfoarr = New String(0) {}
        Dim cmd As New OleDbCommand("select * from " + osiptbl, con)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader()
        rdr.Read()
        numofcols = rdr.FieldCount
        numofcols -= 1
        Dim dtypearr(numofcols) As String
        For i = 0 To numofcols
            fldname = rdr.GetName(i)
            ripinfo += fldname + ","
            dtypearr(i) = rdr.GetFieldType(i).ToString
        Next
        rdr.Close()
        ripinfo = Microsoft.VisualBasic.Left(ripinfo, Len(ripinfo) - 1)
        Dim r As Integer = 0
        Dim devipinfo As String

        Do While objread.Peek <> -1
            devipinfo = objread.ReadLine
            devipinfo = Trim(devipinfo)
            If devipinfo = "<eigrp information>" And final.Count > 0 Then

                insertrowfromfile(osiptbl, ripinfo, final)
                final.Clear()
                r = 0
                Exit Do
            End If
            delimiter = InStr(devipinfo, "<", CompareMethod.Binary)
            If delimiter > 0 Then
                If final.Count > 0 Then

                    insertrowfromfile(osiptbl, ripinfo, final)
                    final.Clear()
                    r = 0
                    devipinfo = Microsoft.VisualBasic.Left(devipinfo, Len(devipinfo) - 1)
                    devipinfo = Microsoft.VisualBasic.Right(devipinfo, Len(devipinfo) - 1)
                    templine += devipinfo + ":"
                    final.Clear()
                Else
                    devipinfo = Microsoft.VisualBasic.Left(devipinfo, Len(devipinfo) - 1)
                    devipinfo = Microsoft.VisualBasic.Right(devipinfo, Len(devipinfo) - 1)
                    templine += devipinfo + ":"
                End If


            Else
                If templine <> "" Then
                    templine = Microsoft.VisualBasic.Left(templine, Len(templine) - 1)
                    deviceinfoarr(UBound(deviceinfoarr)) = templine

                    ReDim Preserve deviceinfoarr(UBound(deviceinfoarr) + 1)
                End If
                templine = ""
                devipinfo = Trim(devipinfo)

                final.Add(configparam(devipinfo, dtypearr(r)))
                r += 1
            End If
        Loop
        insertdatato_ospfdevtbl()
        insertnexthopipto_ospftable()
    End Sub


    ''' <summary>
    ''' Unlike the RIP version, each new device number is added only to osdevtble.
    ''' </summary>
    Private Sub insertdatato_ospfdevtbl()
        Dim rname As String
        Dim temparr() As String
        Dim dno As Integer
        Dim x As Integer = 0
        rname = ""
        For x = 0 To UBound(deviceinfoarr) - 1
            temparr = Split(deviceinfoarr(x), ":")
            If UBound(temparr) > 0 Then
                dno = temparr(0)
                rname = temparr(1)

            End If
            Dim cmd As New OleDbCommand("select * from " + osdevtble + " where dev_no = ?", con)
            cmd.Parameters.AddWithValue("@dev_no", dno)
            Dim rdr As OleDbDataReader = cmd.ExecuteReader
            If Not rdr.HasRows Then
                rdr.Read()
                cmd = New OleDbCommand("INSERT INTO " + osdevtble + " (dev_no,dev_name) VALUES (?,?)", con)
                cmd.Parameters.AddWithValue("@dev_no", dno)
                cmd.Parameters.AddWithValue("@dev_name", rname)
                cmd.ExecuteNonQuery()

            End If
            rdr.Close()
        Next

    End Sub
    ''' <summary>
    ''' Works like the RIP next-hop pass on the osdevtble and osiptbl join, but with different
    ''' ordinals. Items 12 and 13 name the neighbour device and its interface, item 9 is the
    ''' interface being updated, and item 0 is the device number.
    ''' </summary>
    Private Sub insertnexthopipto_ospftable()
        Dim cmd As New OleDbCommand("SELECT * FROM " + osdevtble + " INNER JOIN " + osiptbl + " ON [" + osdevtble + "].[dev_no]=[" + osiptbl + "].[ref] ", con)
        Dim rdr As OleDbDataReader
        Dim devno As Integer
        Dim rname As String
        rdr = cmd.ExecuteReader
        Dim connmask As String
        Dim connip As String
        Do While rdr.Read

            If rdr.Item(12) <> "UA" And rdr.Item(13) <> "UA" Then
                devno = rdr.Item(0)
                rname = rdr.Item(9)
                Dim intname As String = rdr.Item(12)
                connip = rdr.Item(13)
                cmd = New OleDbCommand("SELECT [" + osiptbl + "].[ip],[" + osiptbl + "].[mask] FROM " + osdevtble + " INNER JOIN " + osiptbl + " ON [" + osdevtble + "].[dev_no]=[" + osiptbl + "].[ref] where [" + osdevtble + "].[dev_name] = ? and " + "[" + osiptbl + "].[int_name] = ? ", con)
                cmd.Parameters.AddWithValue("@dev_name", intname)
                cmd.Parameters.AddWithValue("@int_name", connip)
                Dim rdr1ip As OleDbDataReader = cmd.ExecuteReader
                If rdr1ip.HasRows Then
                    rdr1ip.Read()
                    connip = rdr1ip.Item(0)
                    connmask = rdr1ip.Item(1)
                    If connip = "" Then
                        connip = "UA"
                    End If
                    If connmask = "" Then
                        connmask = "UA"
                    End If
                    cmd = New OleDbCommand("UPDATE " + osiptbl + " SET next_hopip  = ?,next_hopmask  = ? WHERE int_name = ? and ref = ?", con)
                    cmd.Parameters.AddWithValue("@next_hopip", connip)
                    cmd.Parameters.AddWithValue("@next_hopmask", connmask)
                    cmd.Parameters.AddWithValue("@int_name", rname)
                    cmd.Parameters.AddWithValue("@ref", devno)
                    cmd.ExecuteNonQuery()
                End If
                rdr1ip.Close()
            End If
        Loop
        rdr.Close()
        cmd.Dispose()
    End Sub
End Module
