Imports System.Data.OleDb
Imports System.IO

Partial Module Modcon


	''' <summary>
	''' Fills eiiptbl from the module-level reader objread, starting wherever that reader currently
	''' stands. Tag lines are collected into tmpstr joined by ":", so "&lt;3&gt;" then "&lt;R1&gt;"
	''' gives "3:R1:"; the first value line after them saves "3:R1" into deviceinfoarr, and that
	''' line and the ones after it become the columns of one eiiptbl row. A tag line or
	''' "&lt;description&gt;" flushes the pending row, and the device table and next-hop columns are
	''' filled afterwards.
	''' </summary>
	Private Sub insertdatato_eigrptablefromfile(ByVal fname As String)
		Dim cmd As OleDbCommand, objdreader As OleDbDataReader, l, tmp As Integer, fcaption, ele, curint, tmpstr, tmpint As String
		Dim tmparr() As String, k As Integer
		fcaption = ""
		tmpstr = ""
		curint = ""
		' deviceinfoarr always keeps one unused slot at its end, which is why
		' insertdatato_eigrpdevtbl stops at UBound - 1.
		ReDim deviceinfoarr(0)
		cmd = New OleDbCommand("select * from " & eiiptbl, con)
		objdreader = cmd.ExecuteReader
		objdreader.Read()
		l = objdreader.FieldCount
		l = l - 1
		ReDim tmparr(l)
		For k = 0 To l
			ele = objdreader.GetName(k)
			fcaption = fcaption & ele & ","
			tmparr(k) = objdreader.GetFieldType(k).ToString
		Next
		objdreader.Close()
		fcaption = Left(fcaption, Len(fcaption) - 1)
		tmp = 0
		Do While objread.Peek <> -1
			tmpint = objread.ReadLine()
			tmpint = Trim(tmpint)
			' "<description>" ends the section only when a row is pending; otherwise it is handled
			' as an ordinary tag and reading continues.
			If tmpint = "<description>" And Trim(curint) <> "" Then
				curint = Left(curint, Len(curint) - 1)
				cmd = New OleDbCommand("insert into " & eiiptbl & "(" & fcaption & ") values(" & curint & ")", con)
				cmd.ExecuteNonQuery()
				curint = ""
				tmp = 0
				Exit Do
			ElseIf InStr(tmpint, "<") > 0 Then
				If Trim(curint) <> "" Then
					curint = Left(curint, Len(curint) - 1)
					cmd = New OleDbCommand("insert into " & eiiptbl & "(" & fcaption & ") values(" & curint & ")", con)
					cmd.ExecuteNonQuery()
					curint = ""
					tmp = 0
					' Brackets are stripped before the tag text joins tmpstr: "<R1>" adds "R1:".
					tmpint = Left(tmpint, Len(tmpint) - 1)
					tmpint = Right(tmpint, Len(tmpint) - 1)
					tmpstr = tmpstr & tmpint & ":"
					curint = ""

				Else
					tmpint = Left(tmpint, Len(tmpint) - 1)
					tmpint = Right(tmpint, Len(tmpint) - 1)
					tmpstr = tmpstr & tmpint & ":"
				End If
			Else
				' The first value line after a run of tags closes that device entry; the trailing
				' ":" is dropped and the array grows by one spare slot.
				If tmpstr <> "" Then
					tmpstr = Left(tmpstr, Len(tmpstr) - 1)
					deviceinfoarr(UBound(deviceinfoarr)) = tmpstr
					ReDim Preserve deviceinfoarr(UBound(deviceinfoarr) + 1)
				End If
				tmpstr = ""
				tmpint = Trim(tmpint)
				' tmp picks the column type for this value; the configstr result goes into the
				' VALUES list as-is, followed by a comma that is trimmed at flush time.
				Dim str As String = configstr(tmpint, tmparr(tmp))
				curint = curint & str & ","
				tmp += 1
			End If
		Loop
		insertdatato_eigrpdevtbl()
		insertnexthopip_toeigrptable()
	End Sub
	''' <summary>
	''' Turns each "number:name" entry of deviceinfoarr into an eidevtble row unless that dev_no
	''' already exists. An entry without ":" reuses the number and name of the previous entry, or 0
	''' and an empty name if it is the first.
	''' </summary>
	Private Sub insertdatato_eigrpdevtbl()
		Dim devnum As Integer, devname As String, cmd As OleDbCommand, savedat() As String, dreader As OleDbDataReader, k As Integer, q As String
		devname = ""
		For k = 0 To UBound(deviceinfoarr) - 1
			savedat = Split(deviceinfoarr(k), ":")
			If UBound(savedat) > 0 Then
				devnum = savedat(0)
				devname = savedat(1)
			End If
			cmd = New OleDbCommand("select * from " & eidevtble & " where dev_no = " & devnum, con)
			dreader = cmd.ExecuteReader()
			If Not dreader.HasRows Then
				dreader.Read()
				q = "INSERT INTO " & eidevtble & " (dev_no,dev_name) VALUES (" & devnum & ",?)"
				cmd = New OleDbCommand(q, con)
				cmd.Parameters.AddWithValue("dev_name", devname)
				cmd.ExecuteNonQuery()
			End If
			dreader.Close()
		Next
	End Sub
	''' <summary>
	''' Next-hop pass on eidevtble and eiiptbl: for each joined row whose fields 7 and 8 are not
	''' "UA", the ip and mask of the interface named by field 8 on the device named by field 7 are
	''' written into next_hopip and next_hopmask of the row whose int_name equals field 4 and whose
	''' ref equals field 0.
	''' </summary>
	Private Sub insertnexthopip_toeigrptable()
		Dim cmd As OleDbCommand, dreader As OleDbDataReader, current_dev_index As Integer, current_dev_name As String, current_int_name As String, tdevname As String
		Dim tintname, thopip, thopmask, q As String, dev_not, dev_int As OleDbDataReader
		cmd = New OleDbCommand("SELECT * FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON " & "[" & eidevtble & "]" & ".[dev_no]" & "=" & "[" & eiiptbl & "]" & ".[ref] ", con)
		dreader = cmd.ExecuteReader
		Do While dreader.Read()
			If (dreader(7) <> "UA") And (dreader(8) <> "UA") Then
				current_dev_index = dreader(0)
				current_dev_name = dreader(4)
				tdevname = dreader(7)
				tintname = dreader(8)
				cmd = New OleDbCommand("SELECT " & "[" & eiiptbl & "]" & ".[ip]," & "[" & eiiptbl & "]" & ".[mask]" & " FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON " & "[" & eidevtble & "]" & ".[dev_no]" & "=" & "[" & eiiptbl & "]" & ".[ref] where " & "[" & eidevtble & "]" & ".[dev_name] = ?" & " and " & "[" & eiiptbl & "]" & ".[int_name] = ? ", con)
				cmd.Parameters.AddWithValue("dev_name", tdevname)
				cmd.Parameters.AddWithValue("int_name", tintname)
				dev_int = cmd.ExecuteReader()
				' Only the first match is used; an empty ip or mask is stored as "UA", and with no
				' match the row is left unchanged.
				If dev_int.HasRows Then
					dev_int.Read()
					thopip = dev_int(0)
					thopmask = dev_int(1)
					If thopip = "" Then thopip = "UA"
					If thopmask = "" Then thopmask = "UA"
					' ref is spliced in as a number taken from field 0 of the joined row, the
					' first eidevtble column.
					q = "UPDATE " & eiiptbl & " SET next_hopip  = ?,next_hopmask  = ? WHERE int_name = ? and ref = " & current_dev_index
					cmd = New OleDbCommand(q, con)
					cmd.Parameters.AddWithValue("next_hopip", thopip)
					cmd.Parameters.AddWithValue("next_hopmask", thopmask)
					cmd.Parameters.AddWithValue("int_name", current_dev_name)
					cmd.ExecuteNonQuery()
				End If
				dev_int.Close()
			End If
		Loop
		dreader.Close()
	End Sub

    ''' <summary>
    ''' Rebuilds IPV_Info from scratch: after all its rows are deleted, each device in rdevtble,
    ''' with its field 0 taken as ref, has every riptbl row with that ref copied as interface name,
    ''' next-hop device and next-hop interface. Both readers stay open together on con while each
    ''' insert runs.
    ''' </summary>
    Private Sub addinterfaceinfoto_ipv6table()
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("delete * from IPV_Info", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("SELECT * from " & rdevtble, con)
        Dim dreader As OleDbDataReader = cmd.ExecuteReader
        Do While dreader.Read()
            Dim ref As Integer = dreader(0)
            cmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from " & riptbl & " where ref=" & ref, con)
            Dim ipreader As OleDbDataReader = cmd.ExecuteReader
            Do While ipreader.Read()
                Dim tint As String = ipreader(0)
                Dim hoptdev As String = ipreader(1)
                Dim hoptint As String = ipreader(2)
                ' Only ref is spliced into the text; the three strings are positional OLE DB
                ' parameters, so their AddWithValue order must match the order of the ? marks.
                cmd = New OleDbCommand("insert into IPV_Info(int_name,next_hop_dev,next_hop_intname,ref) values(?,?,?," & ref & ")", con)
                cmd.Parameters.AddWithValue("int_name", tint)
                cmd.Parameters.AddWithValue("next_hop_dev", hoptdev)
                cmd.Parameters.AddWithValue("next_hop_intname", hoptint)
                cmd.ExecuteNonQuery()
            Loop
            ipreader.Close()
        Loop
        dreader.Close()
    End Sub

    ''' <summary>
    ''' Same copy as addinterfaceinfoto_ipv6table but into dhcp_info_tbl, which is emptied first, so
    ''' after a call the table holds only the rows copied by that call.
    ''' </summary>
    Private Sub add_dhcpinfo_totable()
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("delete * from dhcp_info_tbl", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("SELECT * from " & rdevtble, con)
        Dim dreader As OleDbDataReader = cmd.ExecuteReader
        Do While dreader.Read()
            Dim ref As Integer = dreader(0)
            cmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from " & riptbl & " where ref=" & ref, con)
            Dim ipreader As OleDbDataReader = cmd.ExecuteReader
            Do While ipreader.Read()
                Dim tint As String = ipreader(0)
                Dim hoptdev As String = ipreader(1)
                Dim hoptint As String = ipreader(2)
                cmd = New OleDbCommand("insert into dhcp_info_tbl(int_name,next_hop_dev,next_hop_intname,ref) values(?,?,?," & ref & ")", con)
                cmd.Parameters.AddWithValue("int_name", tint)
                cmd.Parameters.AddWithValue("next_hop_dev", hoptdev)
                cmd.Parameters.AddWithValue("next_hop_intname", hoptint)
                cmd.ExecuteNonQuery()
            Loop
            ipreader.Close()
        Loop
        dreader.Close()
    End Sub

    ''' <summary>
    ''' Replaces stp_info with one row per rdevtble device: field 0 goes in as devnum, spliced as a
    ''' literal, and field 1 as devname through a parameter.
    ''' </summary>
    Private Sub adddeviceinfo_tostptable()
        Dim cmd As OleDbCommand, dreader As OleDbDataReader
        cmd = New OleDbCommand("delete * from stp_info", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("SELECT * from " & rdevtble, con)
        dreader = cmd.ExecuteReader
        Do While dreader.Read()
            cmd = New OleDbCommand("insert into stp_info(devnum,devname) values(" & dreader(0) & ",?)", con)
            cmd.Parameters.AddWithValue("devname", dreader(1))
            cmd.ExecuteNonQuery()
        Loop
        dreader.Close()
    End Sub

    ''' <summary>
    ''' Adds a MEMO column named colname to rvblestble. The name goes into the statement unquoted,
    ''' so it must be a plain column name, and a name already in the table makes the database reject
    ''' the statement and ExecuteNonQuery throw.
    ''' </summary>
    Private Sub addingcolumnto_routervariables_table(ByVal colname As String)
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("ALTER TABLE " & rvblestble & " ADD COLUMN " & colname & " MEMO", con)
        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub

	''' <summary>
	''' Loads the "&lt;subint information&gt;" section into frmaptble. A temporary rec_index column
	''' numbers the rows inserted here so each later UPDATE hits the row just created, and it is
	''' dropped at the end. A line starting with "&lt;" gives a device name and the next line its
	''' interface, whose int_index (0 if not found) becomes ref; the following lines fill columns 1,
	''' 2, ... of that row in schema order until "&lt;img_coordinates&gt;".
	''' </summary>
	Public Sub subint_fromfile(ByVal fname As String)
		Dim objread() As String, tempstr As String, tmprdev As String, tmprint As String, cmd As OleDbCommand, dreader, ipreader As OleDbDataReader
		Dim tmpdevref, tmpintrowcount, k, tmpcolcount, i As Integer, q, tmpcolname As String
		Dim nwfile As System.IO.FileStream, fstr As StreamReader, tfields() As String
		ReDim objread(5)
		tempstr = ""
		tmprdev = ""
		tmprint = ""
		If System.IO.File.Exists(fname) Then
			nwfile = New FileStream(fname, FileMode.Open, FileAccess.Read)
			fstr = New StreamReader(nwfile)
			Do While fstr.Peek <> -1
				tempstr = fstr.ReadLine
				tempstr = Trim(tempstr)
				If tempstr = "<subint information>" Then Exit Do
			Loop
			tmpcolcount = 1
			tmpintrowcount = 0
			cmd = New OleDbCommand("ALTER TABLE " & frmaptble & " ADD COLUMN rec_index NUMBER ", con)
			cmd.ExecuteNonQuery()
			cmd = New OleDbCommand("select * from " & frmaptble & " ", con)
			dreader = cmd.ExecuteReader
			dreader.Read()
			' k counts the columns including the new rec_index; tmpcolcount starts at 1, so column
			' 0 is never filled from the file.
			k = dreader.FieldCount
			Do While fstr.Peek <> -1
				tempstr = fstr.ReadLine
				tempstr = Trim(tempstr)
				If tempstr = "<img_coordinates>" Then
					Exit Do
				ElseIf InStr(tempstr, "<") = 1 Then
					i = 0
					tmpcolcount = 1
					tmprdev = Left(tempstr, Len(tempstr) - 1)
					tmprdev = Right(tmprdev, Len(tmprdev) - 1)
					If fstr.EndOfStream Then
						Exit Do
					Else
						tempstr = fstr.ReadLine
						tempstr = Trim(tempstr)
						tmprint = tempstr
						cmd = New OleDbCommand("SELECT " & friptble & ".int_index FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", con)
						cmd.Parameters.AddWithValue("dev_name", tmprdev)
						cmd.Parameters.AddWithValue("int_name", tmprint)
						ipreader = cmd.ExecuteReader
						tmpdevref = 0
						If ipreader.HasRows Then
							ipreader.Read()
							tmpdevref = ipreader(0)
						End If
						ipreader.Close()
						tmpintrowcount = tmpintrowcount + 1
						q = "INSERT INTO " & frmaptble & " (rec_index) VALUES (" & tmpintrowcount & ")"
						cmd = New OleDbCommand(q, con)
						cmd.ExecuteNonQuery()
					End If

				ElseIf tmpcolcount < k Then
					tmpcolname = dreader.GetName(tmpcolcount)
					' "True" and "False" are written as unquoted boolean literals and any other
					' text goes through a parameter; each UPDATE also writes the same ref again.
					If (tempstr = "True") Or (tempstr = "False") Then
						cmd = New OleDbCommand("UPDATE " & frmaptble & " SET " & tmpcolname & "  = " & tempstr & _
											   ",ref = " & tmpdevref & " WHERE rec_index = " & tmpintrowcount, con)
						cmd.ExecuteNonQuery()
					Else
						cmd = New OleDbCommand("UPDATE " & frmaptble & " SET " & tmpcolname & "  = ?" & _
											   ",ref = " & tmpdevref & " WHERE rec_index = " & tmpintrowcount, con)
						cmd.Parameters.AddWithValue(tmpcolname, tempstr)
						cmd.ExecuteNonQuery()
					End If
					tmpcolcount += 1
				End If
			Loop
			dreader.Close()
			fstr.Close()
			cmd = New OleDbCommand("ALTER TABLE " & frmaptble & " DROP COLUMN rec_index ", con)
			cmd.ExecuteNonQuery()
		End If
	End Sub
    ''' <summary>
    ''' Replaces the switch_macaddr rows with records from the "&lt;switchmacaddress&gt;" section:
    ''' each plain line is the next column value, and a line beginning with "[EOR]" inserts the
    ''' collected values as one row. The section ends at "&lt;dev_coordinates&gt;" or "&lt;subint
    ''' information&gt;"; the file is opened and scanned from its start here, independent of the
    ''' other loaders.
    ''' </summary>
    Public Sub spanningtreeswmacaddr_fromfile(ByVal fname As String)
        Dim objread(), tobjstr As String, i, tpos, k, l As Integer, fcaption, ele, curint As String, tmparr(), tobj() As String, dreader As OleDbDataReader
        fcaption = ""
        curint = ""
        Dim cmd, cmd1 As OleDbCommand
        Dim tobjstr2 As String
        Dim nwfile As System.IO.FileStream, fstr As StreamReader
        If System.IO.File.Exists(fname) Then
            nwfile = New FileStream(fname, FileMode.Open, FileAccess.Read)
            fstr = New StreamReader(nwfile)
            Do While fstr.Peek <> -1
                tobjstr2 = fstr.ReadLine
                tobjstr2 = Trim(tobjstr2)
                If tobjstr2 = "<switchmacaddress>" Then Exit Do
            Loop
            cmd = New OleDbCommand("select * from switch_macaddr", con)
            dreader = cmd.ExecuteReader()
            dreader.Read()
            l = dreader.FieldCount
            ' ReDim takes an upper bound, so tmparr gets FieldCount + 1 slots and only indexes 0
            ' to FieldCount - 1 are filled.
            ReDim tmparr(l)
            For k = 0 To l - 1
                ele = dreader.GetName(k)
                fcaption = fcaption & ele & ","
                tmparr(k) = dreader.GetFieldType(k).ToString
            Next
            dreader.Close()
            fcaption = Left(fcaption, Len(fcaption) - 1)
            tpos = 0
            ' The old rows are deleted after the marker scan and the schema read, so a file
            ' without this section still leaves the table empty.
            cmd = New OleDbCommand("delete * from switch_macaddr", con)
            cmd.ExecuteNonQuery()
            Do While fstr.Peek <> -1
                tobjstr2 = fstr.ReadLine
                tobjstr2 = Trim(tobjstr2)
                If (tobjstr2 = "<dev_coordinates>") Or (tobjstr2 = "<subint information>") Then Exit Do
                i = InStr(tobjstr2, "[EOR]")
                ' InStr returning 1 means the line starts with "[EOR]". An "[EOR]" with no values
                ' before it gives Left a length of -1, which throws.
                If i = 1 Then
                    curint = Left(curint, Len(curint) - 1)
                    cmd = New OleDbCommand("insert into switch_macaddr(" & fcaption & ") values(" & curint & ")", con)
                    cmd.ExecuteNonQuery()
                    curint = ""
                    tpos = 0
                Else
                    Dim str As String = configstr(tobjstr2, tmparr(tpos))
                    curint = curint & str & ","
                    tpos = tpos + 1
                End If
            Loop
            fstr.Close()
        End If
    End Sub

    ''' <summary>
    ''' Same record format as spanningtreeswmacaddr_fromfile, applied to the
    ''' "&lt;dev_coordinates&gt;" section and the devicenames table, which is emptied first; reading
    ''' stops at "&lt;subint information&gt;" or "&lt;dev_conntype&gt;".
    ''' </summary>
    Public Sub devcoordinates_fromfile(ByVal fname As String)
        Dim objread(), tobjstr As String, i, tpos, k, l As Integer, fcaption, ele, curint As String, tmparr(), tobj() As String, dreader As OleDbDataReader
        fcaption = ""
        curint = ""
        Dim cmd, cmd1 As OleDbCommand
        Dim tobjstr2 As String
        Dim nwfile As System.IO.FileStream, fstr As StreamReader
        If System.IO.File.Exists(fname) Then
            nwfile = New FileStream(fname, FileMode.Open, FileAccess.Read)
            fstr = New StreamReader(nwfile)
            Do While fstr.Peek <> -1
                tobjstr2 = fstr.ReadLine
                tobjstr2 = Trim(tobjstr2)
                If tobjstr2 = "<dev_coordinates>" Then Exit Do
            Loop
            cmd = New OleDbCommand("select * from devicenames", con)
            dreader = cmd.ExecuteReader()
            dreader.Read()
            l = dreader.FieldCount - 1
            ReDim tmparr(l)
            For k = 0 To l
                ele = dreader.GetName(k)
                fcaption = fcaption & ele & ","
                tmparr(k) = dreader.GetFieldType(k).ToString
            Next
            dreader.Close()
            fcaption = Left(fcaption, Len(fcaption) - 1)
            tpos = 0
            cmd = New OleDbCommand("delete * from devicenames", con)
            cmd.ExecuteNonQuery()
            Do While fstr.Peek <> -1
                tobjstr2 = fstr.ReadLine
                tobjstr2 = Trim(tobjstr2)
                If (tobjstr2 = "<subint information>") Or (tobjstr2 = "<dev_conntype>") Then Exit Do
                i = InStr(tobjstr2, "[EOR]")
                If i = 1 Then
                    curint = Left(curint, Len(curint) - 1)
                    cmd = New OleDbCommand("insert into devicenames(" & fcaption & ") values(" & curint & ")", con)
                    cmd.ExecuteNonQuery()
                    curint = ""
                    tpos = 0
                Else
                    ' tpos restarts at 0 for each record, so a record may hold at most as many
                    ' lines as devicenames has columns.
                    Dim str As String = configstr(tobjstr2, tmparr(tpos))
                    curint = curint & str & ","
                    tpos = tpos + 1
                End If
            Loop
            fstr.Close()
        End If
    End Sub
    ''' <summary>
    ''' Same record format again, for the "&lt;dev_conntype&gt;" section into the dev_conntype
    ''' table, which is emptied first; reading stops at "&lt;subint information&gt;".
    ''' </summary>
    Public Sub devconntype_fromfile(ByVal fname As String)
        Dim objread(), tobjstr As String, i, tpos, k, l As Integer, fcaption, ele, curint As String, tmparr(), tobj() As String, dreader As OleDbDataReader
        fcaption = ""
        curint = ""
        Dim cmd, cmd1 As OleDbCommand
        Dim tobjstr2 As String
        Dim nwfile As System.IO.FileStream, fstr As StreamReader
        If System.IO.File.Exists(fname) Then
            nwfile = New FileStream(fname, FileMode.Open, FileAccess.Read)
            fstr = New StreamReader(nwfile)
            Do While fstr.Peek <> -1
                tobjstr2 = fstr.ReadLine
                tobjstr2 = Trim(tobjstr2)
                If tobjstr2 = "<dev_conntype>" Then Exit Do
            Loop
            cmd = New OleDbCommand("select * from dev_conntype", con)
            dreader = cmd.ExecuteReader()
            dreader.Read()
            l = dreader.FieldCount - 1
            ReDim tmparr(l)
            For k = 0 To l
                ele = dreader.GetName(k)
                fcaption = fcaption & ele & ","
                tmparr(k) = dreader.GetFieldType(k).ToString
            Next
            dreader.Close()
            fcaption = Left(fcaption, Len(fcaption) - 1)
            tpos = 0
            cmd = New OleDbCommand("delete * from dev_conntype", con)
            cmd.ExecuteNonQuery()
            Do While fstr.Peek <> -1
                tobjstr2 = fstr.ReadLine
                tobjstr2 = Trim(tobjstr2)
                If tobjstr2 = "<subint information>" Then Exit Do
                i = InStr(tobjstr2, "[EOR]")
                If i = 1 Then
                    curint = Left(curint, Len(curint) - 1)
                    cmd = New OleDbCommand("insert into dev_conntype(" & fcaption & ") values(" & curint & ")", con)
                    cmd.ExecuteNonQuery()
                    curint = ""
                    tpos = 0
                Else
                    Dim str As String = configstr(tobjstr2, tmparr(tpos))
                    curint = curint & str & ","
                    tpos = tpos + 1
                End If
            Loop
            fstr.Close()
        End If
    End Sub

    ''' <summary>
    ''' Sets the module-level ndgmpath to lbpath with its last extension replaced by "jpg", keeping
    ''' the folder. Example: "labs\net.v2.lab" splits into "net", "v2" and "lab"; the loop rejoins
    ''' all but the last part, giving "labs\net.v2.jpg". A name without any dot gets ".jpg"
    ''' appended.
    ''' </summary>
    Public Sub fetch_netdgmpathfromlabpath(ByVal lbpath As String)
		Dim i As Integer, ndgmpath1, fnm, tmpnm As String, savearr As String()
		' With no backslash, i is 0, the folder part is empty and the whole string is treated as
		' the file name.
		i = InStrRev(lbpath, "\")
		ndgmpath1 = Left(lbpath, i)
		fnm = Right(lbpath, Len(lbpath) - i)
		savearr = Split(fnm, ".", -1, CompareMethod.Binary)
		tmpnm = savearr(0)
		For i = 1 To UBound(savearr) - 1
			tmpnm = tmpnm & "." & savearr(i)
		Next
		tmpnm = tmpnm & "."
		ndgmpath = ndgmpath1 & tmpnm & "jpg"

	End Sub

End Module
