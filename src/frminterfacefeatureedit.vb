''' <summary>
''' Lets the user edit one device interface: its IPv4 address, subnet mask, enabled status,
''' bandwidth, keepalive and clock rate. The constructor stores the interface name and ref. The Load
''' handler reads the matching row of the riptbl table, left-joined to int_det, into the boxes. The
''' OK handler checks the boxes and writes them back to both tables. Checks run in a fixed order and
''' stop at the first failure: address and mask format, then an address clash, then the numeric
''' ranges. Every command uses the shared connection con, which must already be open for
''' ExecuteReader and ExecuteNonQuery.
''' </summary>
Public Class frminterfacefeatureedit

    ''' <summary>
    ''' Interface name; with intref it is the key for every read and update of this form.
    ''' </summary>
    Private strintname As String
    ''' <summary>
    ''' The ref column value of the interface's riptbl row.
    ''' </summary>
    Private intref As Integer

    ''' <summary>
    ''' Edits the interface strtmpint of the device whose route_ip ref is iref.
    ''' </summary>
    Sub New(ByVal strtmpint As String, ByVal iref As Integer)
        InitializeComponent()
        strintname = strtmpint
        intref = iref
    End Sub

    Private Sub frminterfacefeatureedit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The left join keeps the riptbl row even when int_det has no match, so the last three
        ' columns may then come back empty.
        Dim cmd As New OleDb.OleDbCommand("select ip,mask,int_status,bandwidth,keepalive,clock_rate from " & riptbl & " left join int_det on (" & riptbl & ".ref=int_det.ref and " & riptbl & ".int_name=int_det.int_name) where " & riptbl & ".ref=? and " & riptbl & ".int_name=?", con)
        cmd.Parameters.AddWithValue("?", intref)
        cmd.Parameters.AddWithValue("?", strintname)
        Dim rd As OleDb.OleDbDataReader = cmd.ExecuteReader
        ' Only the first row is read; the ref and int_name pair is taken to pick out one
        ' interface.
        rd.Read()
        ' Address and mask give the eight boxes; one not set yet ("UA") leaves its four empty.
        Dim ipparts() As String = Split(Replace(rd(0) & "." & rd(1), "UA", "..."), ".")
        For i As Integer = 0 To 3
            Controls.Find("txtipadd" & i + 1, True)(0).Text = ipparts(i)
            Controls.Find("txtsubnetmask" & i + 1, True)(0).Text = ipparts(i + 4)
        Next
        ' The status field is read as a Boolean, so True shows Enable and False shows Disable.
        cbointstatus.Text = If(rd(2), "Enable", "Disable")
        ' Bandwidth, keepalive and clock rate not set yet ("Not Set" or "UA") leave their boxes empty.
        Dim boxes() As TextBox = {txtbandwidth, txtkeepalives, txtclockrate}
        For i As Integer = 0 To 2
            ' Appending "" turns the field into a string before it is compared with "Not Set" and
            ' "UA".
            Dim strvalue As String = rd(i + 3) & ""
            boxes(i).Text = If(strvalue = "Not Set" Or strvalue = "UA", "", strvalue)
        Next
        rd.Close()
    End Sub

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        ' An empty box leaves an empty part, such as "10..0.1", which validateipaddandmask then
        ' rejects.
        Dim ipadd As String = txtipadd1.Text & "." & txtipadd2.Text & "." & txtipadd3.Text & "." & txtipadd4.Text
        Dim ipmask As String = txtsubnetmask1.Text & "." & txtsubnetmask2.Text & "." & txtsubnetmask3.Text & "." & txtsubnetmask4.Text
        If validateipaddandmask(ipadd) = False Or validateipaddandmask(ipmask) = False Then
            MsgBox("Enter valid IP address and subnet mask", , "CYDEVEX")
            Exit Sub
        ElseIf check_iprepeatfuncfor_loopbackaddress(ipadd) = True Then
            MsgBox("This address is already assigned.Please choose another Address", , "CYDEVEX")
            Exit Sub
        ElseIf validateipmaskdefgateway() = False Then
            Exit Sub
        End If
        ' route_ip keeps the status as yes/no, int_det as up/down; a device without int_det rows
        ' updates none there. An empty bandwidth, keepalive or clock rate box leaves its column as it was.
        Dim objstatus() As Object = {cbointstatus.Text = "Enable", If(cbointstatus.Text = "Enable", "up", "down")}
        ' OleDb parameters are positional. Each iif needs its box value twice, once for the empty
        ' test and once as the new value. For example, bandwidth "" gives iif(''='',bandwidth,''),
        ' which keeps the stored bandwidth.
        Dim strupdate() As String = {riptbl & " set ip=?,mask=?,int_status=?", "int_det set ip_address=?,mask_address=?,shutdown=?,bandwidth=iif(?='',bandwidth,?),keepalive=iif(?='',keepalive,?),clock_rate=iif(?='',clock_rate,?)"}
        For i As Integer = 0 To 1
            Dim cmd As New OleDb.OleDbCommand("update " & strupdate(i) & " where ref=? and int_name=?", con)
            cmd.Parameters.AddWithValue("?", ipadd)
            cmd.Parameters.AddWithValue("?", ipmask)
            cmd.Parameters.AddWithValue("?", objstatus(i))
            ' Only the int_det update (i = 1) has the six extra markers, so the riptbl update gets
            ' an empty list here.
            For Each box As TextBox In If(i = 1, {txtbandwidth, txtkeepalives, txtclockrate}, New TextBox() {})
                cmd.Parameters.AddWithValue("?", box.Text)
                cmd.Parameters.AddWithValue("?", box.Text)
            Next
            ' The ref and int_name values must come last to match the WHERE markers that follow
            ' the SET list.
            cmd.Parameters.AddWithValue("?", intref)
            cmd.Parameters.AddWithValue("?", strintname)
            cmd.ExecuteNonQuery()
        Next
        Me.Close()
    End Sub
    Private Function validateipaddandmask(ByVal cmdval As String) As Boolean
        Dim i As Integer
        If InStr(cmdval, "/", CompareMethod.Binary) > 0 Then
            validateipaddandmask = False
            Exit Function
        End If
        If condto_check_aplphanumeric(cmdval) = False Then
            validateipaddandmask = False
            Exit Function
        End If
        ' The earlier character check allows only digits and dots, so every non-empty part
        ' converts to a number in the range test.
        Dim parts() As String = Split(cmdval, ".")
        Dim ubounvalue As Integer
        ubounvalue = UBound(parts)
        ' With any other part count the loop is skipped and the default False is returned.
        If ubounvalue = 3 Then
            For i = 0 To ubounvalue
                ' Reset on each pass so that an empty part returns False through the Exit Function
                ' below.
                validateipaddandmask = False
                If Not parts(i) = "" Then
                    If (parts(i) >= 0) And (parts(i) <= 255) Then
                        validateipaddandmask = True
                    Else
                        validateipaddandmask = False
                        Exit Function
                    End If
                Else
                    Exit Function
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' True only if every character is a digit or a dot, so an empty string returns False.
    ''' </summary>
    Private Function condto_check_aplphanumeric(ByVal cmdval As String) As Boolean
        condto_check_aplphanumeric = False
        Dim j As Integer
        Dim chr As String
        Dim pn As String = cmdval
        ' Takes the first character on each pass and then drops it from pn, so pn shrinks by one
        ' character per pass.
        For j = 1 To Len(cmdval)
            chr = Microsoft.VisualBasic.Left(pn, 1)
            Dim p As Integer = Asc(chr)
            ' And binds tighter than Or, so this reads (digit) Or (dot).
            If p >= 48 And p <= 57 Or p = 46 Then
                condto_check_aplphanumeric = True
            Else
                condto_check_aplphanumeric = False
                Exit Function
            End If
            pn = Microsoft.VisualBasic.Right(pn, Len(pn) - 1)
        Next

    End Function
    ''' <summary>
    ''' Looks for the address in three places and returns True if any of them holds it.
    ''' </summary>
    Private Function check_iprepeatfuncfor_loopbackaddress(ByVal iploopbackadd As String) As Boolean
        Dim dt As New DataTable
        Dim cmd As New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where ip = ?", con)
        cmd.Parameters.AddWithValue("@ip", If(iploopbackadd, ""))
        Dim rd As OleDb.OleDbDataReader
        rd = cmd.ExecuteReader
        Dim ipduplicatecount As Integer = 0
        While rd.Read
            ' Rows of the device named by deviceused are not counted, so that device keeps its own
            ' addresses.
            If Not rd(0) = deviceused Then
                ipduplicatecount = ipduplicatecount + 1
            End If
        End While
        rd.Close()
        ' Columns of the variables table are compared as whole values against the address.
        Dim da As New OleDb.OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        da.Fill(dt)
        Dim countloop As Boolean
        countloop = False
        For Each row As DataRow In dt.Rows
            Dim str As String
            For Each c As DataColumn In dt.Columns
                str = row(c)
                ' A match is ignored when the column name equals deviceused, compared
                ' case-insensitively.
                If ((str = iploopbackadd) And (Not StrComp(c.ColumnName, deviceused, CompareMethod.Text) = 0)) Then
                    countloop = True
                    Exit For
                End If
            Next
            ' Leaves the loop after the first row, so only that row is checked.
            Exit For
        Next
        ' The third check compares every subint_ip value in frmaptble.
        cmd = New OleDb.OleDbCommand("SELECT subint_ip from " & frmaptble & " ", con)
        rd = cmd.ExecuteReader
        Dim ipmanualcount As Boolean = False
        While rd.Read
            If rd(0) = iploopbackadd Then
                ipmanualcount = True
                Exit While
            End If
        End While
        rd.Close()
        If (ipduplicatecount >= 1) Or countloop = True Or ipmanualcount = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Checks the optional keepalive, bandwidth and clock rate boxes, where empty means leave
    ''' unchanged. An out-of-range value is cleared and focused, and non-digit input only gets a
    ''' message; both return False.
    ''' </summary>
    Private Function validateipmaskdefgateway() As Boolean
        validateipmaskdefgateway = True
        ' Digits only, so a negative keepalive is rejected as invalid input before any range test.
        If txtkeepalives.Text <> "" Then

            If condtocheck_numeric(txtkeepalives.Text) = True Then
                If Val(txtkeepalives.Text) > 3600 Then
                    validateipmaskdefgateway = False
                    MsgBox("keepalive must be between 0 to 3600", , "CYDEVEX")
                    txtkeepalives.Text = ""
                    txtkeepalives.Focus()
                    Exit Function
                End If
            Else
                MsgBox("Please enter valid keepalive timer", , "CYDEVEX")
                validateipmaskdefgateway = False
                Exit Function
            End If

        End If
        If txtbandwidth.Text <> "" Then

            If condtocheck_numeric(txtbandwidth.Text) = True Then
                ' Example: 44737 is rejected, while 44736 or 0 is allowed.
                If Val(txtbandwidth.Text) < 0 Or Val(txtbandwidth.Text) > 44736 Then
                    validateipmaskdefgateway = False
                    MsgBox("Bandwidth value must be between 0 to 44736", , "CYDEVEX")
                    txtbandwidth.Text = ""
                    txtbandwidth.Focus()
                    Exit Function
                End If
            Else
                MsgBox("Please enter valid bandwidth", , "CYDEVEX")
                validateipmaskdefgateway = False
                Exit Function
            End If

        End If
        If txtclockrate.Text <> "" Then

            If condtocheck_numeric(txtclockrate.Text) = True Then
                ' No Exit Function here, but nothing below changes the result, so False is still
                ' returned.
                If Val(txtclockrate.Text) < 300 Or Val(txtclockrate.Text) > 8000000 Then
                    validateipmaskdefgateway = False
                    MsgBox("Clockrate value must be between 300 to 8000000", , "CYDEVEX")
                    txtclockrate.Text = ""
                    txtclockrate.Focus()
                Else
                End If
            Else
                MsgBox("Please enter valid clockrate", , "CYDEVEX")
                validateipmaskdefgateway = False
                Exit Function
            End If
        Else

        End If
    End Function
    ''' <summary>
    ''' Same character walk as condto_check_aplphanumeric, but the dot is not allowed.
    ''' </summary>
    Private Function condtocheck_numeric(ByVal cmdval As String) As Boolean
        condtocheck_numeric = False
        Dim j As Integer
        Dim chr As String
        Dim pn As String = cmdval
        For j = 1 To Len(cmdval)
            chr = Microsoft.VisualBasic.Left(pn, 1)
            Dim p As Integer = Asc(chr)
            If p >= 48 And p <= 57 Then
                condtocheck_numeric = True
            Else
                condtocheck_numeric = False
                Exit Function
            End If
            pn = Microsoft.VisualBasic.Right(pn, Len(pn) - 1)
        Next
    End Function

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The OK and Cancel buttons close the form through Close, which also reports UserClosing.
    ''' </summary>
    Private Sub frminterfacefeatureedit_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        With Me
            Select Case e.CloseReason
                Case CloseReason.UserClosing
                    ' Clears the shared flag blnbutendis whenever the form closes this way.
                    blnbutendis = False
                    e.Cancel = False
            End Select

        End With
    End Sub
End Class
