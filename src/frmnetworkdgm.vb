' Shows a network diagram picture next to a grid of interface addresses and host names, all read
' over the shared OleDb connection `con`. On load, rows of the table named by `riptbl` are
' resolved, through their `ref` value, to a device name and type code. Rows of every type except 2
' fill the grid first, then one row per type-2 device is appended after them. Host names and
' switch addresses come from the variables table `rvblestble`, where each device is a column and
' each `Config_Variable` row is a setting. A second group of procedures resolves the selected
' device into the fields `dev_sel` and `dev_hostname`, which later queries bind as `@dev_name`, so
' that resolution must run first, as `proctoload_defconf` does. A separate routine rebuilds
' `netdgm_devcoord` from a text export, and the close handlers share two flags that decide the
' global `gblnnetdgmclose`.
Imports System.IO
Public Class frmnetworkdgm
    Dim dev_sel As String
    ''' <summary>
    ''' Host name value read from the HostName row for the selected device; passed on to
    ''' `confdet_ofipv6` as its second argument.
    ''' </summary>
    Dim dev_hostname As String
    ''' <summary>
    ''' Set only by the close button, so `FormClosing` can tell that route apart from other ways of
    ''' closing; it is reset there.
    ''' </summary>
    Dim blncloseclk As Boolean = False
    ''' <summary>
    ''' When True (and `blncloseclk` False), `FormClosing` clears it and sets `gblnnetdgmclose` to
    ''' False instead of True.
    ''' </summary>
    Dim blnselcloseclk As Boolean = False
    ''' <summary>
    ''' Text after the first '#' of `net_des`, filled by `checkfornetdes`.
    ''' </summary>
    Dim strnetlabel As String
    ''' <summary>
    ''' Text before the first '#' of `net_des`; shown in `txtNetDesc` on load.
    ''' </summary>
    Dim strnetdes As String
    
    ''' <summary>
    ''' Sets the global before `Close` so the value is in place even before `FormClosing` runs its
    ''' third branch, which sets it True again and clears `blncloseclk`.
    ''' </summary>
    Private Sub butclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butclose.Click
        gblnnetdgmclose = True
        blnselcloseclk = False
        blncloseclk = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' A picture box does not take focus itself, so the panel is focused on entry to let wheel
    ''' input over the picture scroll the panel.
    ''' </summary>
    Private Sub picnetdgm_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picnetdgm.MouseEnter
        panelnetdgm.Focus()
    End Sub
    ''' <summary>
    ''' Each wheel event moves the scroll value by a fixed 2 units, whatever the size of `Delta`,
    ''' and clamps at the ends; for example Value 1 with Minimum 0 and a wheel-up gives 1-2 = -1,
    ''' below Minimum, so Value is set to 0.
    ''' </summary>
    Private Sub picnetdgm_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picnetdgm.MouseWheel
        If e.Delta > 0 Then
            If (panelnetdgm.VerticalScroll.Value - 2 >= panelnetdgm.VerticalScroll.Minimum) Then
                panelnetdgm.VerticalScroll.Value -= 2
            Else
                panelnetdgm.VerticalScroll.Value = panelnetdgm.VerticalScroll.Minimum
            End If
        Else
            ' Scrolling down clamps the same way at `Maximum`, so Value 99 with Maximum 100
            ' becomes 100 rather than 101.
            If (panelnetdgm.VerticalScroll.Value + 2 <= panelnetdgm.VerticalScroll.Maximum) Then
                panelnetdgm.VerticalScroll.Value += 2
            Else
                panelnetdgm.VerticalScroll.Value = panelnetdgm.VerticalScroll.Maximum
            End If
        End If

    End Sub


    ''' <summary>
    ''' Neither flag set means the form closed some other way and the global becomes True. Only the
    ''' select flag means it resets and sets the global False. Only the close-button flag means it
    ''' resets and sets True. With both flags True no branch runs and the global keeps its value.
    ''' </summary>
    Private Sub frmnetworkdgm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If (blnselcloseclk = False And blncloseclk = False) Then
            gblnnetdgmclose = True
        ElseIf (blnselcloseclk = True And blncloseclk = False) Then
            blnselcloseclk = False
            gblnnetdgmclose = False
        ElseIf (blnselcloseclk = False And blncloseclk = True) Then
            blncloseclk = False
            gblnnetdgmclose = True
        End If

    End Sub
    ''' <summary>
    ''' Fills the grid, the picture from ndgmpath and the description from net_des ("text#label").
    ''' Image.FromFile does not map backslashes as MONO_IOMAP does, so they become the system's
    ''' separator. Mono draws a copy as a Bitmap on screen, but not a 24-bit JPEG as loaded.
    ''' </summary>
    Private Sub frmnetworkdgm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Fills the grid before the picture loads; every helper it calls runs commands on `con`,
        ' which must already be open.
        fetchdevice_detailsincommunity()
        picnetdgm.Image = New Bitmap(Image.FromFile(Replace(ndgmpath, "\", Path.DirectorySeparatorChar)))
        ' When `net_des` holds no '#', `strnetdes` keeps its earlier value, which is Nothing on a
        ' first load, so the description box stays empty.
        checkfornetdes(net_des)
        txtNetDesc.Text = strnetdes
    End Sub
    ''' <summary>
    ''' Lists every interface row of `riptbl` except those whose device has type code 2, one grid
    ''' row per kept record. `incr` stays equal to the next free grid index because the grid is
    ''' cleared first and each kept record adds exactly one row. The count is handed to
    ''' `fetch_ipaddress_forswitch`.
    ''' </summary>
    Private Sub fetchdevice_detailsincommunity()


        Dim intport As Integer
        Dim incr As Integer = 0
        Dim intref As Integer
        Dim devusedindx As Integer
        Dim strhostname As String = ""
        Dim strdevused As String
        Dim strintname As String
        Dim strceptsubintname As String = ""
        Dim strencptsubintname As String = ""
        Dim strswitchipaddress As String = ""
        Dim strswitch As String = ""
        Dim reader1 As OleDb.OleDbDataReader
        Dim com1 As OleDb.OleDbCommand
        com1 = New OleDb.OleDbCommand("select * from " & riptbl, con)
        reader1 = com1.ExecuteReader()
        dgcommunityinfo.Rows.Clear()
        While (reader1.Read())
            ' Ordinal 11 of `riptbl` holds the device reference that `fetch_devname` matches
            ' against `dev_no` in `rdevtble`.
            intref = reader1(11)
            strdevused = fetch_devname(intref)
            devusedindx = fetch_deviceusedindex(strdevused)
            ' `fetch_deviceusedindex` returns 0 for a device name not found in `device`, so such
            ' rows are kept here like any non-2 type.
            If devusedindx <> 2 Then
                strceptsubintname = reader1(3)
                strintname = reader1(2)
                strhostname = fetchhostname(intref)
                dgcommunityinfo.Rows.Add()
                ' "UA" marks an unset value. Ethernet interfaces (name contains ETHERNET in any
                ' case) get a second chance through `fnd_dhcp_add`. For example, value "UA" on
                ' "FastEthernet0/0" asks `fnd_dhcp_add`, and a "UA" answer from it shows as "Not
                ' Set".
                If strceptsubintname = "UA" Then
                    strceptsubintname = "Not Set"
                    If InStr(UCase(strintname), "ETHERNET") > 0 Or InStr(UCase(strintname), "FASTETHERNET") > 0 Then
                        strceptsubintname = fnd_dhcp_add(strintname, strdevused)
                        If strceptsubintname = "UA" Then
                            strceptsubintname = "Not Set"
                        End If
                    End If
                End If
                ' Grid columns are: cell 0 the address text, cell 1 the raw interface name from
                ' ordinal 2, cell 2 the device host name.
                dgcommunityinfo.Rows.Item(incr).Cells(0).Value = strceptsubintname
                dgcommunityinfo.Rows.Item(incr).Cells(1).Value = reader1(2)
                dgcommunityinfo.Rows.Item(incr).Cells(2).Value = strhostname
                incr = incr + 1
            End If
        End While
        reader1.Close()
        ' Passing `incr` makes switch rows start right after the others; with three kept records
        ' the first switch row is written at index 3.
        fetch_ipaddress_forswitch(incr)
    End Sub
    ''' <summary>
    ''' Rescans `riptbl` and appends one row per type-2 device, with cell 1 fixed to "vlan1".
    ''' `tmpintref` holds the last appended reference and starts at 0. Only consecutive rows of the
    ''' same device are collapsed: a device whose rows are interleaved with another device's rows is
    ''' added again, and a device with reference 0 is never added.
    ''' </summary>
    Private Sub fetch_ipaddress_forswitch(ByVal i As Integer)
        Dim intport As Integer
        Dim tmpintref As Integer
        Dim intref As Integer
        Dim intusedindx As Integer
        Dim strhostname As String = ""
        Dim strdevused As String
        Dim strintname As String
        Dim strceptsubintname As String = ""
        Dim strencptsubintname As String = ""
        Dim strswitchipaddress As String = ""
        Dim strswitch As String = ""
        Dim reader4 As OleDb.OleDbDataReader
        Dim com4 As OleDb.OleDbCommand
        com4 = New OleDb.OleDbCommand("select * from " & riptbl, con)
        reader4 = com4.ExecuteReader()
        While (reader4.Read())
            intref = reader4(11)
            strdevused = fetch_devname(intref)
            intusedindx = fetch_deviceusedindex(strdevused)
            strhostname = fetchhostname(intref)
            ' `i` is the grid index of the next row to write; it must match the row `Rows.Add`
            ' just created, which holds while this method is the only one adding rows after the
            ' first pass.
            If (intref <> tmpintref And intusedindx = 2) Then
                dgcommunityinfo.Rows.Add()
                ' The address comes from the `FastEthernet1_ip_address` row of `rvblestble`, with
                ' "NA" shown as "Unassigned" and "" when the device has no column there.
                strceptsubintname = fetch_switchipaddress(strdevused)
                strencptsubintname = "vlan1"
                dgcommunityinfo.Rows.Item(i).Cells(0).Value = strceptsubintname
                dgcommunityinfo.Rows.Item(i).Cells(1).Value = strencptsubintname
                dgcommunityinfo.Rows.Item(i).Cells(2).Value = strhostname
                i = i + 1
                tmpintref = intref
            End If
        End While
        reader4.Close()
    End Sub

    ''' <summary>
    ''' Looks up `device` by name and returns its first column as the type code, or 0 when no row
    ''' matches; the value 2 selects the switch handling throughout the form.
    ''' </summary>
    Private Function fetch_deviceusedindex(ByVal strdevused As String) As Integer
        Dim reader1 As OleDb.OleDbDataReader
        Dim com As OleDb.OleDbCommand
        Dim intref As Integer
        com = New OleDb.OleDbCommand("select * from device where Device_Name = ?", con)
        com.Parameters.AddWithValue("@Device_Name", strdevused)
        reader1 = com.ExecuteReader()
        If reader1.HasRows Then
            reader1.Read()
            intref = reader1.Item(0)
        End If
        reader1.Close()
        Return intref
    End Function
    ''' <summary>
    ''' Device names are column headers in `rvblestble`, so the host name is found by comparing each
    ''' column name with the device name, ignoring case. Only the first hostname row is examined
    ''' (the outer `Exit For`). The result is "" when there is no row or no matching column.
    ''' </summary>
    Private Function fetchhostname(ByVal intrefid As Integer) As String
        Dim dadptr As OleDb.OleDbDataAdapter
        Dim dt As DataTable
        Dim strrouterhostname As String = ""
        dt = New DataTable
        Dim strdevupdate As String = fetch_devname(intrefid)
        dadptr = New OleDb.OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        dadptr.Fill(dt)
        For Each drow As DataRow In dt.Rows
            For Each dcol As DataColumn In dt.Columns
                If StrComp(dcol.ColumnName, strdevupdate, CompareMethod.Text) = 0 Then
                    strrouterhostname = drow.Item(dcol)
                    Exit For
                End If
            Next
            Exit For
        Next

        Return strrouterhostname
    End Function


    ''' <summary>
    ''' Same column-per-device lookup on the `FastEthernet1_ip_address` row. Every returned row is
    ''' scanned, so with several such rows the last matching one wins. "NA" becomes "Unassigned".
    ''' </summary>
    Private Function fetch_switchipaddress(ByVal strdevused As String) As String
        Dim dadptr As OleDb.OleDbDataAdapter
        Dim dt As DataTable = New DataTable
        Dim strswitchipaddressss As String = ""
        Dim rowincr As Integer = 0
        Dim colincr As Integer = 0
        dadptr = New OleDb.OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        dadptr.Fill(dt)
        For Each drow As DataRow In dt.Rows
            For Each dcol As DataColumn In dt.Columns
                If StrComp(dcol.ColumnName, strdevused, CompareMethod.Text) = 0 Then
                    If drow.Item(dcol) = "NA" Then

                        strswitchipaddressss = "Unassigned"
                    Else

                        strswitchipaddressss = (drow.Item(dcol))
                    End If
                    Exit For
                End If
            Next
        Next
        dt.Rows.Clear()
        Return strswitchipaddressss
    End Function

    ''' <summary>
    ''' Maps a `dev_no` to the second column (ordinal 1) of `rdevtble`; returns "" when no row
    ''' matches. The integer is concatenated into the SQL rather than bound.
    ''' </summary>
    Private Function fetch_devname(ByVal intrefid As Integer) As String
        Dim reader1 As OleDb.OleDbDataReader
        Dim com As OleDb.OleDbCommand
        Dim strrdevname As String = ""

        com = New OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_no = " & intrefid, con)
        reader1 = com.ExecuteReader()
        If reader1.HasRows Then
            reader1.Read()
            strrdevname = reader1(1)
        End If
        reader1.Close()
        Return strrdevname
    End Function

    ''' <summary>
    ''' Splits at the first '#' only; "Lab#A#B" gives description "Lab" and label "A#B". A string
    ''' starting with '#' gives an empty description.
    ''' </summary>
    Private Function checkfornetdes(ByVal strdes As String)
        Dim intpos As Integer
        intpos = InStr(strdes, "#", CompareMethod.Binary)
        If intpos > 0 Then
            strnetdes = Mid(strdes, 1, intpos - 1)

            strnetlabel = Mid(strdes, intpos + 1)
        End If
    End Function
    ''' <summary>
    ''' Order matters: `dev_sel` must be resolved before `functoret_deviceindex` reads it. Type 2
    ''' takes the single-address switch path; any other type, including 0 for an unknown device,
    ''' lists interfaces.
    ''' </summary>
    Private Sub proctoload_defconf()
        Dim intdevtype As Integer = 0

        procto_find_devselanddevhostname()
        filldevin_combobox()
        intdevtype = functoret_deviceindex(dev_sel)
        If intdevtype <> 2 Then
            procto_add_ipaddandmaskaddandintnametolistbox()
        Else
            fetch_ipaddandmaskfor_switch()
        End If
    End Sub
    ''' <summary>
    ''' Reads the selected device's column from two setting rows of `rvblestble`, address then mask.
    ''' Each is prefixed with its label, with "NA" shown as "Unassigned".
    ''' </summary>
    Private Sub fetch_ipaddandmaskfor_switch()
        Dim dadptr As OleDb.OleDbDataAdapter
        Dim dt As DataTable = New DataTable
        Dim strswitchipaddress As String
        Dim strswitchsubmask As String
        dadptr = New OleDb.OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        dadptr.Fill(dt)
        For Each drow As DataRow In dt.Rows
            For Each dcol As DataColumn In dt.Columns
                If StrComp(dcol.ColumnName, dev_sel, Microsoft.VisualBasic.CompareMethod.Text) = 0 Then
                    If drow.Item(dcol) = "NA" Then

                        strswitchipaddress = "Unassigned"
                    Else
                        strswitchipaddress = (drow.Item(dcol))

                    End If
                    strswitchipaddress = "IpAddress:" & strswitchipaddress
                    Exit For
                End If
            Next
        Next
        ' Clearing the rows lets the second `Fill` reuse the same columns without the mask loop
        ' also matching the address row.
        dt.Rows.Clear()
        dadptr = New OleDb.OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'FastEthernet1_dec_mask' ", con)
        dadptr.Fill(dt)
        For Each drow As DataRow In dt.Rows
            For Each dcol As DataColumn In dt.Columns
                If StrComp(dcol.ColumnName, dev_sel, Microsoft.VisualBasic.CompareMethod.Text) = 0 Then
                    If drow.Item(dcol) = "NA" Then
                        strswitchsubmask = "Unassigned"
                    Else
                        strswitchsubmask = (drow.Item(dcol))
                    End If
                    strswitchsubmask = "Subnetmask:" & strswitchsubmask
                    Exit For
                End If
            Next
        Next
        dt.Rows.Clear()
    End Sub
    ''' <summary>
    ''' The first query only tests whether `dev_sel` has any interface in `riptbl` with an address
    ''' other than "UA". If so, the second query lists all its interfaces, including unset ones. If
    ''' not, the work passes to the `IPV_Info` path. Dotted subinterface names are left to
    ''' `proctodisp_subintdet`, which runs after either path.
    ''' </summary>
    Private Sub procto_add_ipaddandmaskaddandintnametolistbox()
        Dim reader As OleDb.OleDbDataReader
        Dim dadptr As OleDb.OleDbDataAdapter
        Dim strcmpdevname As String

        Dim reader1 As OleDb.OleDbDataReader
        Dim strintnt As String
        Dim strup As String
        Dim strdown As String
        Dim sttipaddr As String
        Dim arstddtg() As String
        Dim t_no As Integer
        Dim strtrimno As String
        Dim ststrttrimno As String
        Dim endstrtrimno As String
        Dim endstrt As String
        Dim plusstr As String
        Dim armctr As String
        Dim devnoz As String
        Dim strofip As String
        Dim strofmask As String
        Dim strconcname As String
        Dim stripaddr As String
        Dim stripdev As String
        Dim cmdrtr As OleDb.OleDbCommand
        Dim framtr As String
        Dim strmcid As String
        Dim strsubmask As String
        Dim strfnmask As String
        cmdrtr = New OleDb.OleDbCommand("SELECT [" & riptbl & "].[int_name], [" & riptbl & "].[ip]," & _
                "[" & riptbl & "].[mask] FROM " & rdevtble & _
                " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip]<>'UA'", con)
        cmdrtr.Parameters.AddWithValue("@dev_name", dev_sel)
        reader1 = cmdrtr.ExecuteReader()
        If reader1.HasRows Then
            cmdrtr = New OleDb.OleDbCommand("SELECT [" & riptbl & "].[int_name], [" & riptbl & "].[ip]," & _
                "[" & riptbl & "].[mask] FROM " & rdevtble & _
                " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ?", con)
            cmdrtr.Parameters.AddWithValue("@dev_name", dev_sel)
            reader = cmdrtr.ExecuteReader()
            While (reader.Read())
                strintnt = reader(0)
                ' Keeps the raw interface name for the Ethernet test and DHCP lookups, because
                ' `strintnt` is shortened below.
                strsubmask = reader(0)
                armctr = ""
                ' Only names without '.' are shortened here. "FastEthernet0/1" splits into
                ' "FastEthernet0" and "1", giving prefix "F0" and number "1", hence "F0/1".
                ' "Serial0" has no '/', so its first and last characters give "S0".
                t_no = InStr(strintnt, ".", CompareMethod.Binary)
                If (t_no = 0) Then
                    arstddtg = Split(strintnt, "/")
                    If (UBound(arstddtg) > 0) Then
                        armctr = Microsoft.VisualBasic.Left(arstddtg(0), 1)
                        devnoz = Microsoft.VisualBasic.Right(arstddtg(0), 1)
                        armctr = armctr + devnoz

                        strintnt = arstddtg(1)

                    End If
                    If (Len(strintnt) > 1) Then
                        ststrttrimno = Microsoft.VisualBasic.Left(strintnt, 1)
                        endstrtrimno = Microsoft.VisualBasic.Right(strintnt, 1)
                        endstrt = Microsoft.VisualBasic.Left(endstrtrimno, 1)

                        ' ASCII codes 49 to 57 are the digits '1' to '9'.
                        If Not (Asc(endstrt) >= 49 And Asc(endstrt) <= 57) Then
                            endstrtrimno = Microsoft.VisualBasic.Right(strintnt, 1)
                        End If
                        strtrimno = (ststrttrimno + endstrtrimno)
                    Else
                        strtrimno = strintnt
                    End If

                    If armctr <> "" Then

                        sttipaddr = (armctr & "/" & strtrimno)
                    Else
                        sttipaddr = strtrimno
                    End If
                    ' An empty or "UA" address shows as "Unassigned". For Ethernet interfaces,
                    ' `fnd_dhcp_add` is asked next, and a "UA" reply maps back to "Unassigned".
                    If (reader(1) = "UA" Or reader(1) = "") Then
                        strofip = "Unassigned"
                    Else
                        strofip = reader(1)
                    End If
                    If InStr(UCase(strsubmask), "ETHERNET") > 0 Then
                        If strofip = "Unassigned" Then
                            strofip = fnd_dhcp_add(strsubmask, dev_sel)
                        End If
                        If strofip = "UA" Then
                            strofip = "Unassigned"
                        End If
                    End If

                    ' Builds labels such as "F0/1_ipaddress:Unassigned"; the mask label below
                    ' follows the same form with "_Subnetmask:".
                    strconcname = sttipaddr & "_ipaddress:" & strofip

                    If (reader(2) = "UA" Or reader(2) = "") Then
                        strfnmask = "Unassigned"
                    Else
                        strfnmask = reader(2)
                    End If
                    If InStr(UCase(strsubmask), "ETHERNET") > 0 Then
                        If strfnmask = "Unassigned" Then
                            strfnmask = fnd_dhcp_maskadd(strsubmask, dev_sel)
                        End If
                        If strfnmask = "UA" Then
                            strfnmask = "Unassigned"
                        End If
                    End If

                    strsubmask = sttipaddr & "_Subnetmask:" & strfnmask
                End If
            End While
            reader.Close()
        Else
            ' No assigned address in `riptbl`, so the device is looked up in `IPV_Info` using both
            ' the column name and the host name.
            confdet_ofipv6(dev_sel, dev_hostname)
        End If
        reader1.Close()
        ' Runs whichever branch was taken, so subinterfaces are always processed after the plain
        ' interfaces.
        proctodisp_subintdet()
    End Sub
    ''' <summary>
    ''' Mirrors the `riptbl` listing on `IPV_Info` (`ip_fulladd`, `subnet_mask`). It runs only when
    ''' some row has an address other than "UA", and otherwise falls back to
    ''' `procto_add_ipmaskinterfacedetto_listbox`. Here every name is shortened, dotted or not.
    ''' </summary>
    Sub confdet_ofipv6(ByVal devname As String, ByVal devname1 As String)
        Dim cmdrtr As OleDb.OleDbCommand
        Dim reader0 As OleDb.OleDbDataReader
        Dim reader As OleDb.OleDbDataReader
        Dim readeripv6 As OleDb.OleDbDataReader
        Dim count As Integer
        Dim labvar As String
        Dim strsortdata As String
        Dim parr() As String
        Dim concintrfint As String
        Dim strofip As String
        Dim strmask As String
        Dim plustriplestr As String
        Dim strsubmask As String
        Dim stripaddr As String
        Dim stripmask As String
        Dim ptrstr As String
        Dim ptrstrcont As String
        Dim pstrstr As String
        Dim pstrcont As String
        cmdrtr = New OleDb.OleDbCommand("select IPV_Info.int_name,IPV_Info.ip_fulladd,IPV_Info.subnet_mask from " & rdevtble & " inner join IPV_Info on [" & rdevtble & "].[dev_no]= IPV_Info.ref where [" & rdevtble & "].[dev_name]=? and IPV_Info.ip_fulladd<>'UA'", con)
        cmdrtr.Parameters.AddWithValue("@dev_name", devname)
        readeripv6 = cmdrtr.ExecuteReader()
        If readeripv6.HasRows Then
            cmdrtr = New OleDb.OleDbCommand("select IPV_Info.int_name,IPV_Info.ip_fulladd,IPV_Info.subnet_mask from " & rdevtble & " inner join IPV_Info on [" & rdevtble & "].[dev_no]= IPV_Info.ref where [" & rdevtble & "].[dev_name]=?", con)
            cmdrtr.Parameters.AddWithValue("@dev_name", devname)
            reader = cmdrtr.ExecuteReader()
            While (reader.Read())
                labvar = reader(0)
                strsortdata = labvar
                ' Only the first two '/' parts are used: "Serial0/0/1" gives "S0" and "0", hence
                ' "S0/0". "FastEthernet0/10" keeps the first and last characters of "10", hence
                ' "F0/10". "Loopback0" gives "L0".
                parr = Split(labvar, "/")
                If UBound(parr) > 0 Then
                    stripaddr = Microsoft.VisualBasic.Left(parr(0), 1)
                    ptrstr = Microsoft.VisualBasic.Right(parr(0), 1)
                    stripmask = Microsoft.VisualBasic.Left(parr(1), 1)
                    If Len(parr(1)) > 1 Then
                        ptrstrcont = Microsoft.VisualBasic.Right(parr(1), 1)
                        concintrfint = stripaddr + ptrstr + "/" + stripmask + ptrstrcont
                    Else
                        concintrfint = stripaddr + ptrstr + "/" + stripmask
                    End If
                Else
                    concintrfint = Microsoft.VisualBasic.Left(labvar, 1)
                    labvar = Microsoft.VisualBasic.Right(labvar, 1)
                    concintrfint = concintrfint + labvar
                End If
                If (reader.Item(1) = "UA" Or reader.Item(1) = "") Then
                    strofip = "Unassigned"
                Else
                    strofip = reader(1)
                End If
                If InStr(UCase(strsortdata), "ETHERNET") > 0 Then
                    If strofip = "Unassigned" Then
                        strofip = fnd_dhcp_add(strsortdata, devname)
                    End If
                    If strofip = "UA" Then
                        strofip = "Unassigned"
                    End If
                End If

                ' Labels take the form "F0/1:address" and "F0/1_SubnetMask:mask", with the same
                ' "UA", empty and DHCP handling as the IPv4 listing.
                plustriplestr = concintrfint & ":" & strofip
                If (reader(2) = "UA" Or reader(2) = "") Then
                    strmask = "Unassigned"
                Else
                    strmask = reader(2)
                End If
                If InStr(UCase(strsortdata), "ETHERNET") > 0 Then
                    If strmask = "Unassigned" Then
                        strmask = fnd_dhcp_maskadd(strsortdata, devname)
                    End If
                    If strmask = "UA" Then
                        strmask = "Unassigned"
                    End If
                End If
                strsubmask = concintrfint & "_SubnetMask:" & strmask

            End While
            reader.Close()
        Else
            procto_add_ipmaskinterfacedetto_listbox(devname, devname1)
        End If
        readeripv6.Close()
    End Sub
    ''' <summary>
    ''' Same shortening and DHCP fallback as the `riptbl` listing, but with no check for assigned
    ''' addresses, and keyed by the `devname` argument rather than `dev_sel`. `stripdev` keeps the
    ''' raw name for the Ethernet test.
    ''' </summary>
    Private Sub procto_add_ipmaskinterfacedetto_listbox(ByVal devname As String, ByVal devname1 As String)
        Dim cmdrtr As OleDb.OleDbCommand
        Dim reader1 As OleDb.OleDbDataReader

        Dim strintnt As String
        Dim strup As String
        Dim strdown As String
        Dim sttipaddr As String
        Dim arstddtg() As String
        Dim t_no As Integer
        Dim strtrimno As String
        Dim ststrttrimno As String
        Dim endstrtrimno As String
        Dim endstrt As String
        Dim plusstr As String
        Dim armctr As String
        Dim devnoz As String
        Dim strofip As String
        Dim strofmask As String
        Dim strconcname As String
        Dim stripaddr As String
        Dim stripdev As String

        Dim framtr As String
        Dim strmcid As String
        Dim strsubmask As String
        Dim strfnmask As String
        Dim reader As OleDb.OleDbDataReader

        cmdrtr = New OleDb.OleDbCommand("SELECT [" & riptbl & "].[int_name], [" & riptbl & "].[ip]," & _
            "[" & riptbl & "].[mask] FROM " & rdevtble & _
            " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
        cmdrtr.Parameters.AddWithValue("@dev_name", devname)
        reader = cmdrtr.ExecuteReader()
        While (reader.Read())
            strintnt = reader(0)
            stripdev = reader(0)
            armctr = ""
            t_no = InStr(strintnt, ".", CompareMethod.Binary)
            If (t_no = 0) Then
                arstddtg = Split(strintnt, "/")
                If (UBound(arstddtg) > 0) Then
                    armctr = Microsoft.VisualBasic.Left(arstddtg(0), 1)
                    devnoz = Microsoft.VisualBasic.Right(arstddtg(0), 1)
                    armctr = armctr + devnoz

                    strintnt = arstddtg(1)

                End If
                If (Len(strintnt) > 1) Then
                    ststrttrimno = Microsoft.VisualBasic.Left(strintnt, 1)
                    endstrtrimno = Microsoft.VisualBasic.Right(strintnt, 1)
                    endstrt = Microsoft.VisualBasic.Left(endstrtrimno, 1)

                    If Not (Asc(endstrt) >= 49 And Asc(endstrt) <= 57) Then
                        endstrtrimno = Microsoft.VisualBasic.Right(strintnt, 1)
                    End If
                    strtrimno = (ststrttrimno + endstrtrimno)

                Else
                    strtrimno = strintnt

                End If

                If armctr <> "" Then
                    sttipaddr = (armctr & "/" & strtrimno)
                Else
                    sttipaddr = strtrimno

                End If


                If (reader(1) = "UA" Or reader(1) = "") Then
                    strofip = "Unassigned"
                Else
                    strofip = reader(1)
                End If

                If InStr(UCase(stripdev), "ETHERNET") > 0 Then
                    If strofip = "Unassigned" Then
                        strofip = fnd_dhcp_add(stripdev, devname)
                    End If
                    If strofip = "UA" Then
                        strofip = "Unassigned"
                    End If
                End If

                strconcname = sttipaddr & "_ipaddress:" & strofip

                If (reader(2) = "UA" Or reader(2) = "") Then
                    strfnmask = "Unassigned"
                Else
                    strfnmask = reader(2)
                End If

                If InStr(UCase(stripdev), "ETHERNET") > 0 Then
                    If strfnmask = "Unassigned" Then
                        strfnmask = fnd_dhcp_maskadd(stripdev, devname)
                    End If
                    If strfnmask = "UA" Then
                        strfnmask = "Unassigned"
                    End If
                End If


                strsubmask = sttipaddr & "_Subnetmask:" & strfnmask
            End If
        End While
        reader.Close()
    End Sub

    ''' <summary>
    ''' Handles only names containing '.', the rows the other listing skips. "Serial0.1" has no '/',
    ''' and its part before '.' is "SERIAL0", so the last 2 characters ".1" follow "S0", giving
    ''' "S0.1". "FastEthernet0/0.10" yields prefix "F0", and because of that prefix only the last 3
    ''' characters ".10" are kept, giving "F0/.10".
    ''' </summary>
    Private Sub proctodisp_subintdet()
        Dim cmdrtr As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim strintnt As String
        Dim t_no As Integer
        Dim arstddtg() As String
        Dim strarmctr As String = ""
        Dim strdevno As String
        Dim strtriptrimno As String
        Dim strstriptrimno As String
        Dim striptrimno As String
        Dim stripend As String
        Dim plusstr As String
        Dim strfastmod As String
        Dim strfastnom As String
        Dim stripaddr As String
        Dim stripmask As String
        Dim arstddtgh() As String
        Dim first2ch As String
        Dim fidchhan As String
        Dim iptriptrimno As String
        Dim chkinter As String

        cmdrtr = New OleDb.OleDbCommand("SELECT [" & riptbl & "].[int_name], [" & riptbl & "].[ip]," & _
            "[" & riptbl & "].[mask] FROM " & rdevtble & _
            " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ?", con)
        cmdrtr.Parameters.AddWithValue("@dev_name", dev_sel)
        reader = cmdrtr.ExecuteReader()
        While (reader.Read())
            strintnt = reader(0)
            t_no = InStr(strintnt, ".", CompareMethod.Binary)
            strarmctr = ""
            If (t_no > 0) Then
                arstddtg = Split(strintnt, "/")
                If (UBound(arstddtg) > 0) Then
                    strarmctr = Microsoft.VisualBasic.Left(arstddtg(0), 1)
                    strdevno = Microsoft.VisualBasic.Right(arstddtg(0), 1)
                    strarmctr = strarmctr + strdevno
                    strintnt = arstddtg(1)
                End If
                If (Len(strintnt) > 1) Then
                    arstddtgh = Split(strintnt, ".")
                    first2ch = UCase(arstddtgh(0))
                    strtriptrimno = Microsoft.VisualBasic.Left(first2ch, 1)
                    strstriptrimno = Microsoft.VisualBasic.Right(first2ch, 1)
                    fidchhan = strtriptrimno & strstriptrimno
                    ' SERIAL0 keeps 2 trailing characters and every other base keeps 3, which
                    ' sizes the tail for one- or two-digit subinterface numbers.
                    If first2ch = "SERIAL0" Then
                        iptriptrimno = Microsoft.VisualBasic.Right(strintnt, 2)
                    Else
                        iptriptrimno = Microsoft.VisualBasic.Right(strintnt, 3)
                    End If
                    If UCase(strarmctr) = "F0" Then
                        striptrimno = iptriptrimno
                    Else
                        striptrimno = fidchhan & iptriptrimno
                    End If

                Else
                    striptrimno = strintnt
                End If
                If strarmctr <> "" Then
                    strtriptrimno = (strarmctr & "/" & striptrimno)
                Else
                    strtriptrimno = striptrimno

                End If
                If (reader(1) = "UA" Or reader(1) = "") Then
                    strfastmod = "Unassigned"
                Else
                    strfastmod = reader(1)
                End If

                strfastnom = strtriptrimno & "_ipaddress:" & strfastmod
                If (reader(2) = "UA" Or reader(2) = "") Then
                    strfastnom = "Unassigned"
                Else
                    strfastnom = reader(2)
                End If
                ' Subinterface rows get no DHCP fallback; only "UA" or empty becomes "Unassigned".
                stripmask = strtriptrimno & "_Subnetmask:" & strfastnom

            End If
        End While

        reader.Close()

    End Sub


    ''' <summary>
    ''' The parameter bound to the query is the `dev_sel` field, so the returned type code follows
    ''' `dev_sel`. As in `fetch_deviceusedindex`, it is 0 when the device is not found.
    ''' </summary>
    Private Function functoret_deviceindex(ByVal strdevname As String) As Integer
        Dim devtype As Integer = 0
        Dim cmd2 As OleDb.OleDbCommand
        cmd2 = New OleDb.OleDbCommand("select * from device where Device_Name = ?", con)
        cmd2.Parameters.AddWithValue("@Device_Name", dev_sel)

        Dim reader1 As OleDb.OleDbDataReader

        reader1 = cmd2.ExecuteReader()

        If reader1.HasRows Then
            reader1.Read()

            devtype = reader1.Item(0)

        End If
        reader1.Close()
        Return devtype
    End Function
    ''' <summary>
    ''' Reads the first HostName row of `rvblestble` to get its column count. The two loop shapes
    ''' reflect the two table layouts: in `routervariables`, device columns run from ordinal 1; in
    ''' the other table, every second column from ordinal 2.
    ''' </summary>
    Private Sub filldevin_combobox()
        Dim cmd3 As OleDb.OleDbCommand
        Dim dev_top As Integer = 0
        Dim incr As Integer = 0

        cmd3 = New OleDb.OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'HostName'", con)
        Dim reader1 As OleDb.OleDbDataReader
        reader1 = cmd3.ExecuteReader()

        reader1.Read()
        dev_top = reader1.FieldCount

        If rvblestble = "routervariables" Then
            For incr = 1 To dev_top - 1
            Next
        Else
            For incr = 2 To dev_top Step 2
            Next
        End If

        reader1.Close()
    End Sub
    ''' <summary>
    ''' Takes the first device column's value (ordinal 1 or 2 by layout) as the host name, then sets
    ''' `dev_sel` to the name of the first device column holding that value. For a `routervariables`
    ''' HostName row whose column R1 holds "CoreRouter", `dev_hostname` becomes "CoreRouter" and
    ''' `dev_sel` becomes "R1".
    ''' </summary>
    Private Sub procto_find_devselanddevhostname()
        Dim dev_top As Integer = 0
        Dim incr As Integer = 0
        Dim cmd4 As OleDb.OleDbCommand
        cmd4 = New OleDb.OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'HostName'", con)
        Dim reader1 As OleDb.OleDbDataReader
        Dim ipnt As Integer
        reader1 = cmd4.ExecuteReader()
        reader1.Read()
        dev_top = reader1.FieldCount

        If rvblestble = "routervariables" Then
            ipnt = 1
        Else
            ipnt = 2
        End If

        dev_sel = reader1.Item(ipnt)
        dev_hostname = dev_sel
        If rvblestble = "routervariables" Then
            For incr = 1 To dev_top - 1
                If reader1.Item(incr) = dev_sel Then
                    dev_sel = reader1.GetName(incr)
                    Exit For
                End If
            Next
        Else
            ' In the non-router layout only even ordinals from 2 up are compared, so values in odd
            ' columns are never matched.
            For incr = 2 To dev_top - 1 Step 2
                If reader1.Item(incr) = dev_sel Then
                    dev_sel = reader1.GetName(incr)
                    Exit For
                End If
            Next

        End If
        reader1.Close()
    End Sub

    ''' <summary>
    ''' Treats the current `dev_sel` as a host name and replaces it with the name of the first
    ''' device column holding that value. When nothing matches, `dev_sel` is left unchanged.
    ''' </summary>
    Private Sub procto_find_devselanddevhostname1()
        Dim dev_top As Integer = 0
        Dim incr As Integer = 0
        Dim cmd4 As OleDb.OleDbCommand
        cmd4 = New OleDb.OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'HostName'", con)
        Dim reader1 As OleDb.OleDbDataReader
        Dim ipnt As Integer
        reader1 = cmd4.ExecuteReader()
        reader1.Read()
        dev_top = reader1.FieldCount

        If rvblestble = "routervariables" Then
            ipnt = 1
        Else
            ipnt = 2
        End If

        If rvblestble = "routervariables" Then
            For incr = 1 To dev_top - 1
                If reader1.Item(incr) = dev_sel Then
                    dev_sel = reader1.GetName(incr)
                    Exit For
                End If
            Next
        Else
            For incr = 2 To dev_top - 1 Step 2
                If reader1.Item(incr) = dev_sel Then
                    dev_sel = reader1.GetName(incr)
                    Exit For
                End If
            Next
        End If
        reader1.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds `netdgm_devcoord` from the export file at `gstrpath &amp; expfilepath`. It skips
    ''' lines up to "&lt;img_coordinates&gt;", reads column names and types from the table, deletes
    ''' every row, then reads one value per line in column order. A line starting with "EOR" inserts
    ''' the collected record, and a blank line or the end of the file stops the import. Without the
    ''' marker, the first loop consumes the whole file and the table is left empty.
    ''' </summary>
    Private Sub fetchdevcoord_savetotable()
        Dim reader As OleDb.OleDbDataReader
        Dim cmd3 As OleDb.OleDbCommand
        Dim cmcntr As Integer
        Dim cmstr As Integer
        Dim i As Integer
        Dim gp As Integer
        Dim colNames As String = ""
        Dim strDetval As String
        Dim dtType() As String
        Dim cmfield As Integer
        Dim readfrmstr As String
        Dim cmstline As String
        Dim dets As String
        Dim strConfig As String = ""
        Dim ceptstconfvar As String
        Dim fldType() As Type
        Dim paramVals As New System.Collections.Generic.List(Of Object)

        strDetval = gstrpath & expfilepath
        Dim readstr As System.IO.FileStream
        Dim finreader As StreamReader
        If File.Exists(strDetval) Then
            readstr = New FileStream(strDetval, FileMode.Open, FileAccess.Read)
            finreader = New StreamReader(readstr)
            Try

            While (finreader.Peek() <> -1)
                cmstline = finreader.ReadLine()
                cmstline = Trim(cmstline)
                If cmstline = "<img_coordinates>" Then
                    Exit While
                End If
            End While
            cmd3 = New OleDb.OleDbCommand("select * from netdgm_devcoord", con)
            cmd3.ExecuteNonQuery()
            reader = cmd3.ExecuteReader()

            reader.Read()
            ' Field count, names and types come from the reader's schema; `cmstr` is the highest
            ' column index, so the arrays are sized to hold one entry per column.
            cmstr = reader.FieldCount - 1
            ReDim dtType(cmstr)
            ReDim fldType(cmstr)

            For gp = 0 To cmstr
                colNames = colNames & reader.GetName(gp) & ","
                dtType(gp) = reader.GetFieldType(gp).ToString
                fldType(gp) = reader.GetFieldType(gp)
            Next
            reader.Close()

            'concats all the field names into one string

            colNames = Microsoft.VisualBasic.Left(colNames, Len(colNames) - 1)

            ' `cmfield` is the column index of the next value line; it returns to 0 after every
            ' insert.
            cmfield = 0
            cmd3 = New OleDb.OleDbCommand("delete * from netdgm_devcoord", con)
            cmd3.ExecuteNonQuery()
            While (finreader.Peek() <> -1)

                cmstline = finreader.ReadLine()
                cmstline = Trim(cmstline)

                ' A blank line ends the import, and values collected since the last "EOR" are not
                ' inserted.
                If cmstline = "" Then
                    Exit While

                End If

                cmcntr = InStr(cmstline, "EOR", CompareMethod.Binary)

                If cmcntr = 1 Then
                    ' Drops the trailing comma, so three values give "?,?,?". At least one value
                    ' line must precede each "EOR", since an empty `strConfig` would pass length
                    ' -1 to `Left`.
                    strConfig = Microsoft.VisualBasic.Left(strConfig, Len(strConfig) - 1)

                    cmd3 = New OleDb.OleDbCommand("insert into netdgm_devcoord(" & colNames & ") values(" & strConfig & ")", con)
                    ' OleDb binds '?' markers by position, so values are added in the order read,
                    ' which matches the column order in `colNames`.
                    For Each pval As Object In paramVals
                        cmd3.Parameters.AddWithValue("?", pval)
                    Next

                    cmd3.ExecuteNonQuery()
                    strConfig = ""
                    paramVals.Clear()
                    cmfield = 0

                Else
                    ' Each line is converted to its column's type using the current culture.
                    ' Because of the `Finally` block, a conversion or insert error still closes
                    ' the file.
                    paramVals.Add(Convert.ChangeType(cmstline, fldType(cmfield)))
                    strConfig = strConfig & "?,"
                    cmfield = cmfield + 1
                End If

            End While
            Finally
                finreader.Close()
            End Try
        End If
    End Sub
End Class
