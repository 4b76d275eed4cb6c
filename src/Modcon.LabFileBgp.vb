Imports System.IO

Partial Module Modcon

    ''' <summary>
    ''' Reads the part of fname after the "&lt;bgp information&gt;" line into the BGP tables. A
    ''' numeric tag such as "&lt;3&gt;" starts a device, a name tag such as "&lt;R1&gt;" records
    ''' that number and name in bgpdevtbl, and each plain line is the next column value of a
    ''' bgpiptbl row. The pending row is inserted when the next non-name tag or the
    ''' "&lt;switchmacaddress&gt;" line arrives, and the next-hop pass runs afterwards even when the
    ''' file does not exist.
    ''' </summary>
    Private Sub bgptableinfo_fromfile(ByVal fname As String)
        Dim command As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim col As Integer
        Dim chk As Integer
        Dim colinfo() As String
        Dim i As Integer
        Dim devno As String
        Dim devnum As String
        Dim colstr As String
        Dim col_name As String
        Dim result_str As String
        Dim str As String
        Dim strr As String
        colstr = ""
        devno = ""
        Dim j As Integer

        If File.Exists(fname) Then
            Dim MyFile As New FileStream(fname, FileMode.Open, FileAccess.Read)
            Using SR As New StreamReader(MyFile)
            ' Skips everything up to the section marker; if the marker is never found the stream
            ' is exhausted and the parsing loop below reads nothing.
            Do Until SR.Peek = -1
                strr = SR.ReadLine
                strr = Trim(strr)
                If strr = "<bgp information>" Then
                    Exit Do
                End If
            Loop

            devnum = ""
            col_name = ""
            ' Only the schema is needed: column names are joined into the INSERT column list and
            ' each column's .NET type name is kept in colinfo, so the i-th value line is formatted
            ' for the i-th column.
            command = New OleDb.OleDbCommand("select * from " & bgpiptbl, con)
            reader = command.ExecuteReader
            reader.Read()
            col = reader.FieldCount - 1
            ReDim colinfo(0 To col)
            For j = 0 To col
                col_name = col_name & reader.GetName(j) & ","
                colinfo(j) = reader.GetFieldType(j).ToString
            Next

            reader.Close()
            col_name = Microsoft.VisualBasic.Left(col_name, Len(col_name) - 1)
            i = 0
            Do Until SR.Peek = -1
                str = SR.ReadLine
                str = Trim(str)

                ' End of section: the last pending row is written before leaving. With no pending
                ' values this line falls through to the tag handling below and reading continues.
                If str = "<switchmacaddress>" And Trim(colstr) <> "" Then
                    colstr = Microsoft.VisualBasic.Left(colstr, Len(colstr) - 1)
                    command = New OleDb.OleDbCommand("insert into " & bgpiptbl & "(" & col_name & ") values(" & colstr & ")", con)
                    command.ExecuteNonQuery()
                    colstr = ""
                    i = 0
                    Exit Do
                End If
                ' Or combines the InStr positions bitwise, so chk is nonzero when any of these
                ' name prefixes appears anywhere in the line; "<R1>" gives 1 and takes the
                ' device-name branch.
                chk = InStr(str, "<R") Or InStr(str, "<PC") Or InStr(str, "<SW") Or InStr(str, "<WS") Or InStr(str, "<2950")
                If chk = 0 Then
                    chk = InStr(str, "<")
                    If chk > 0 Then
                        If Trim(colstr) <> "" Then
                            colstr = Microsoft.VisualBasic.Left(colstr, Len(colstr) - 1)
                            command = New OleDb.OleDbCommand("insert into " & bgpiptbl & "(" & col_name & ") values(" & colstr & ")", con)
                            command.ExecuteNonQuery()
                            i = 0
                            ' Val reads the leading digits after "<": "<12>" gives 12, so devno
                            ' becomes "12," and devnum "12".
                            devno = CStr(Val(Mid(str, 2))) & ","
                            devnum = devno
                            devnum = Microsoft.VisualBasic.Left(devnum, Len(devnum) - 1)
                            colstr = ""
                        Else
                            devno = CStr(Val(Mid(str, 2))) & ","
                            devnum = devno
                            devnum = Microsoft.VisualBasic.Left(devnum, Len(devnum) - 1)
                        End If
                    Else
                        ' i indexes colinfo by position and is reset to 0 at each flush, so value
                        ' lines must come in the table's column order.
                        result_str = configstr(str, colinfo(i))
                        colstr = colstr & result_str & ","
                        i = i + 1
                    End If
                Else
                    ' devnum is spliced in as a number, so a name tag relies on a numeric tag
                    ' having come before it.
                    command = New OleDb.OleDbCommand("select * from " & bgpdevtbl & " where dev_no = " & devnum & " ", con)
                    reader = command.ExecuteReader

                    str = Microsoft.VisualBasic.Left(str, Len(str) - 1)
                    str = Microsoft.VisualBasic.Right(str, Len(str) - 1)
                    devno = devno & "'" & str & "'"
                    ' Only the first name seen for a device number is stored; later name tags with
                    ' the same number leave bgpdevtbl unchanged.
                    If reader.HasRows = False Then
                        command = New OleDb.OleDbCommand("INSERT INTO " & bgpdevtbl & " (dev_no,dev_name)" & " VALUES (" & devnum & ", ?)", con)
                        command.Parameters.AddWithValue("@dev_name", str)
                        command.ExecuteNonQuery()
                        devno = ""

                    End If
                    reader.Close()

                End If
            Loop
            End Using
        End If
        procto_addnexthopdet()

    End Sub

    ''' <summary>
    ''' For each joined row whose fields 7 and 8 are not "UA", finds the interface named by field 8
    ''' on the device named by field 7 and copies its ip_add and mask_add into next_hopip and
    ''' next_hopmask of the row keyed by field 4 as int_name and field 0 as ref.
    ''' </summary>
    Private Sub procto_addnexthopdet()
        Dim Cmd As OleDb.OleDbCommand
        Dim Rdr1 As OleDb.OleDbDataReader
        Dim Rdr2 As OleDb.OleDbDataReader
        Dim devid As Integer
        Dim Int_name As String
        Dim devname, nextand_intno, nextip, nextmask As String
        ' SELECT * lists the bgpdevtbl columns first and then the bgpiptbl ones, so the ordinals
        ' used below depend on both tables' column order.
        Cmd = New OleDb.OleDbCommand("SELECT * FROM " & bgpdevtbl & " INNER JOIN " & bgpiptbl & " ON [" & bgpdevtbl & "].[dev_no]=[" & bgpiptbl & "].[ref] ", con)
        Rdr1 = Cmd.ExecuteReader
        While (Rdr1.Read)

            If Rdr1(7) <> "UA" And Rdr1(8) <> "UA" Then
                devid = Rdr1(0)
                Int_name = Rdr1(4)
                devname = Rdr1(7)
                nextand_intno = Rdr1(8)
                Cmd = New OleDb.OleDbCommand("SELECT [" & bgpiptbl & "].[ip_add],[" & bgpiptbl & "].[mask_add] FROM " & bgpdevtbl & " INNER JOIN " & bgpiptbl & " ON [" & bgpdevtbl & "].[dev_no]=[" & bgpiptbl & "].[ref] where [" & bgpdevtbl & "].[dev_name] = ? and [" & bgpiptbl & "].[int_name] = ? ", con)
                Cmd.Parameters.AddWithValue("@dev_name", devname)
                Cmd.Parameters.AddWithValue("@int_name", nextand_intno)
                Rdr2 = Cmd.ExecuteReader
                ' Only the first matching row is used; with no match the current row's next-hop
                ' columns keep their values.
                If Rdr2.HasRows Then

                    Rdr2.Read()
                    nextip = Rdr2(0)
                    nextmask = Rdr2(1)
                    ' An empty address or mask is stored as "UA", the same placeholder this pass
                    ' skips on.
                    If nextip = "" Then
                        nextip = "UA"
                    End If

                    If nextmask = "" Then
                        nextmask = "UA"
                    End If
                    Cmd = New OleDb.OleDbCommand("UPDATE " & bgpiptbl & " SET next_hopip  = ?,next_hopmask  = ? WHERE int_name = ? and ref = ?", con)
                    Cmd.Parameters.AddWithValue("@next_hopip", nextip)
                    Cmd.Parameters.AddWithValue("@next_hopmask", nextmask)
                    Cmd.Parameters.AddWithValue("@int_name", Int_name)
                    Cmd.Parameters.AddWithValue("@ref", devid)
                    Cmd.ExecuteNonQuery()

                End If
                Rdr2.Close()

            End If
        End While
        Rdr1.Close()

    End Sub
End Module
