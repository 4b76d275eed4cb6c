' Validates single arguments of router-style commands, mostly interface identifiers and numeric or
' keyword parameters. Interface checks build a candidate name from a token of scmds, chosen by
' whether the command starts with "show" and what follows, plus the typed value. They then scan
' the int_device/int_det join for rows whose dev_name equals deviceused, accepting on a
' case-insensitive match of int_name. Results go into shared module state (interface_type,
' int_port, int_num, subint_num, loopback_int_num, aut_sysnum), and many checks append the
' accepted value to routvalues at index rval and then advance rval. So scmds, cmndvalue1,
' deviceused and the open connection con must be set before any check runs.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Module Modcon
	
	''' <summary>
	''' Accepts the value only when scmds(7) followed by the value names an interface of deviceused,
	''' e.g. "Serial" and "0" give "Serial0". interface_type keeps the candidate even when no row
	''' matches.
	''' </summary>
	Private Function checkport1_fornat(ByVal cmndvalue As String) As Boolean
		Dim sql_command2 As OleDbCommand
		Dim dreader1 As OleDbDataReader
		Dim cn_status As Boolean = False
		
        interface_type = scmds(7) + cmndvalue
		
		' OLE DB binds the ? placeholder by position, so the parameter name is ignored; a Nothing
		' deviceused is bound as an empty string.
		sql_command2 = New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", con)
		sql_command2.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
		dreader1 = sql_command2.ExecuteReader
		
		Do While dreader1.Read
			' Text comparison ignores case, and the first matching row ends the scan.
			If StrComp(dreader1.Item(1), CStr(interface_type), CompareMethod.Text) = 0 Then
				cn_status = True
				Exit Do
			End If
		Loop 
        dreader1.Close()
		
		checkport1_fornat = cn_status
	End Function
	
	''' <summary>
	''' Checks a "slot/port" value with no dot. subint_num is cleared up front, so a later
	''' subinterface from an earlier check does not carry over.
	''' </summary>
	Private Function checkcondfor_slotnum1byportnum1(ByVal cmndvalue As String) As Boolean
		Dim sql_command2 As OleDbCommand
		Dim dreader1 As OleDbDataReader
		Dim intret, intsubnum As Integer
		Dim j, dott_index As Integer
		Dim sub_num As String
		Dim chassi_slot As String = ""
		Dim chkstatus As Boolean = False
        Dim intfD As String
        subint_num = ""
		
		Dim ch_det() As String
		
		dott_index = InStr(cmndvalue, ".")
		intsubnum = InStr(cmndvalue, "/")
		
		' A value with a dot, or with no slash, skips the lookup and returns False. For "1/0/2"
		' only the first two parts are used.
		If intsubnum <> 0 And dott_index = 0 Then
			ch_det = Split(cmndvalue, "/")
			' The "bri" rewrite is made in scmds itself, so every later check also sees "IsdnBri".
			If scmds(1) = "bri" Then scmds(1) = "IsdnBri"
			If scmds(2) = "bri" Then scmds(2) = "IsdnBri"
			' The type token comes from scmds(3) for "show" with an empty second word and
			' cmndvalue1 "ipv6", from scmds(2) for "show interfaces", and from scmds(1) otherwise.
			If scmds(0) = "show" And scmds(1) = "" And cmndvalue1 = "ipv6" Then
                int_port = scmds(3) + ch_det(0)
                intfD = scmds(3)
			ElseIf scmds(0) = "show" And scmds(1) = "interfaces" Then 
                int_port = scmds(2) + ch_det(0)
                intfD = scmds(2)
			Else
                int_port = scmds(1) + ch_det(0)
                intfD = scmds(1)
			End If

            sql_command2 = New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", con)
            sql_command2.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            dreader1 = sql_command2.ExecuteReader
			
            ' The candidate is rebuilt for each row to fit that row's name shape. With type Serial
            ' and value "1/0", a row containing "WAN Slot" is tested against "WAN Slot 1/Serial0",
            ' a row with a slash against "Serial1/0", and any other row against "Serial1".
            ' interface_type is left as the candidate of the last row examined.
            Do While dreader1.Read
                intret = InStr(dreader1.Item(1), "WAN Slot", CompareMethod.Binary)
                If intret > 0 Then
                    chassi_slot = "WAN Slot " + ch_det(0)
                    interface_type = chassi_slot + "/" + intfD + ch_det(1)
				Else
                    intret = InStr(dreader1.Item(1), "/", CompareMethod.Binary)
					If intret > 0 Then 
						chassi_slot = int_port + "/" + ch_det(1)
						interface_type = chassi_slot
					Else
						chassi_slot = int_port
						interface_type = chassi_slot
					End If
				End If
				If StrComp(dreader1.Item(1), CStr(interface_type), CompareMethod.Text) = 0 Then
					chkstatus = True
					Exit Do
				End If
			Loop 
			dreader1.Close()
		End If
		
		checkcondfor_slotnum1byportnum1 = chkstatus
	End Function
	
	''' <summary>
	''' Checks "slot/port.sub" against a row named by type and slot alone, e.g. "FastEthernet0/1.5"
	''' is tested as "FastEthernet0", while int_port gets type plus port ("FastEthernet1").
	''' </summary>
	Private Function condfor_slotnumslashportnumdotsubintnum(ByVal cmndvalue As String) As Boolean
		Dim ch_det(0) As String
		Dim ch_det1() As String
		Dim good_status As Boolean = False
		Dim dot_index, slash_index As Integer
		Dim i As Integer = 0
		Dim chassi_slot, chassi_port As String
		Dim rd_int_type As String
		Dim sql_command3 As OleDbCommand
		Dim dreader3 As OleDbDataReader
		
		dot_index = InStr(cmndvalue, ".")
		
		' Without a dot, slash_index stays 0 and the function returns False.
		If dot_index <> 0 Then
			ch_det = Split(cmndvalue, ".")
			slash_index = InStr(ch_det(0), "/")
		End If
		
		If slash_index <> 0 Then
			ch_det1 = Split(ch_det(0), "/")
			' For "show" commands the slot candidate is rebuilt from scmds(2), so the scmds(1)
			' value only serves other commands.
			chassi_slot = scmds(1) + ch_det1(0)
			If scmds(0) = "show" Then
                chassi_slot = scmds(2) + ch_det1(0)
                int_port = scmds(2) + ch_det1(1)
            Else
                int_port = scmds(1) + ch_det1(1)
			End If
            interface_type = chassi_slot
			
			sql_command3 = New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", con)
			sql_command3.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
			dreader3 = sql_command3.ExecuteReader
			
			Do While dreader3.Read
				rd_int_type = dreader3.Item(1)
				' A stored "FastEthernet0/0" is compared as "FastEthernet0", so values such as
				' "0/0.7" can match it.
				If rd_int_type = "FastEthernet0/0" Then rd_int_type = "FastEthernet0"
				' And does not short-circuit, so CDbl runs on the sub part for every row; a
				' non-numeric sub part such as "0/0.a" throws instead of returning False. The sub
				' number must lie in 1..429497293.
				If StrComp(rd_int_type, CStr(interface_type), CompareMethod.Text) = 0 And CDbl(ch_det(1)) >= 1 And CDbl(ch_det(1)) <= 429497293 Then 
					good_status = True
					int_num = ch_det1(1)
					subint_num = ch_det(1)
					' On a match interface_type takes the stored row name, e.g. "FastEthernet0/0",
					' not the shortened candidate.
					interface_type = dreader3.Item(1)
					Exit Do
				End If
			Loop 
			dreader3.Close()
			
		End If
		
		condfor_slotnumslashportnumdotsubintnum = good_status
	End Function
	
	Private Function condfor_dot1q(ByVal cmndvalue As String) As Boolean
		Dim status_chk As Boolean = False
		
		' Accepts "dot1q" or "802.1Q" in any letter case.
		If StrComp(cmndvalue, "dot1q", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "802.1Q", CompareMethod.Text) = 0 Then
			' rval is the next free slot of routvalues; each accepted value takes one slot.
			routvalues(rval) = cmndvalue
			rval = rval + 1
			status_chk = True
		End If
		
		condfor_dot1q = status_chk
	End Function
	
	''' <summary>
	''' Accepts a loopback number of 0 through 9 and records it in loopback_int_num without
	''' appending it to routvalues.
	''' </summary>
	Private Function condfor_loopback(ByVal cmndvalue As String) As Boolean
		Dim status_chk As Boolean = False
		If condtocheck_numeric(cmndvalue) Then
			If CDbl(cmndvalue) >= 0 And CDbl(cmndvalue) <= 9 Then
				status_chk = True
                interface_type = "loopback"
                loopback_int_num = CInt(cmndvalue)
			End If
		End If
		
		condfor_loopback = status_chk
	End Function
	
	Private Function checkfor_dialergroupnum(ByVal cmndvalue As String) As Boolean
		Dim chk_status As Boolean = False
		If condtocheck_numeric(cmndvalue) Then
			' Bounds are exclusive, so 1 through 99 pass.
			If CDbl(cmndvalue) > 0 And CDbl(cmndvalue) < 100 Then
				chk_status = True
				routvalues(rval) = cmndvalue
				rval = rval + 1
			End If
		End If
		
		checkfor_dialergroupnum = chk_status
	End Function
	
	Private Function checkfor_permitdeny(ByVal cmndvalue As String) As Boolean
		Dim chk_status As Boolean = False
		' StrComp without a compare argument follows the Option Compare setting, unlike the Text
		' comparisons used elsewhere here.
		If StrComp(cmndvalue, "permit") = 0 Or StrComp(cmndvalue, "deny") = 0 Then
			chk_status = True
			routvalues(rval) = cmndvalue
			rval = rval + 1
		End If
		
		checkfor_permitdeny = chk_status
	End Function
	
	Private Function checkfor_dialerlist(ByVal cmndvalue As String) As Boolean
		Dim status_chk As Boolean = False
		If condtocheck_numeric(cmndvalue) Then
			' Same 1 through 99 range as the dialer group check.
			If CDbl(cmndvalue) > 0 And CDbl(cmndvalue) < 100 Then
				status_chk = True
				routvalues(rval) = cmndvalue
				rval = rval + 1
			End If
		End If
		
		checkfor_dialerlist = status_chk
	End Function
	
	''' <summary>
	''' Accepts a phone number of at most 10 characters whose digits survive conversion to Long.
	''' </summary>
	Private Function checkphonenumindialermap(ByVal cmndvalue As String) As Boolean
		Dim pofn As String
		Dim sim_pofn As Boolean = False
		Dim chk_status As Boolean = False
		
		Dim len_phonenum As Integer, num_phonenum As Long
        Dim chrval As Integer
		
		len_phonenum = Len(cmndvalue)
		' The value must convert with CLng, so text beyond the Long range throws before any
		' length check.
		num_phonenum = CLng(cmndvalue)
		
		' Each pass tests the first character of the number's text and then drops it, until one
		' character remains. A negative value fails at once on "-". Leading zeros vanish in the
		' conversion, but the length test still counts them: "0123" is checked as "123" with
		' length 4.
		For i = 1 To Len(cmndvalue)
			pofn = Left(CStr(num_phonenum), 1)
			chrval = Asc(pofn)
			If chrval >= 48 And chrval <= 57 Then
				sim_pofn = True
			Else
				sim_pofn = False
				Exit For
			End If
			' Assigning the shortened text back to the Long converts it to a number again.
			If Len(CStr(num_phonenum)) > 1 Then num_phonenum = Right(CStr(num_phonenum), Len(CStr(num_phonenum)) - 1)
		Next 
		
		If len_phonenum <= 10 And sim_pofn Then 
			chk_status = True
			routvalues(rval) = cmndvalue
			rval = rval + 1
		End If
		
		checkphonenumindialermap = chk_status
	End Function
	
	Private Function condto_switchtype(ByVal cmndvalue As String) As Boolean
		Dim chk_status As Boolean = False
		
		' Exactly five switch-type keywords are accepted, with the compare mode set by Option
		' Compare.
		If StrComp(cmndvalue, "basic-5ess") = 0 Or StrComp(cmndvalue, "basic-dms100") = 0 Or StrComp(cmndvalue, "basic-ni1") = 0 Or StrComp(cmndvalue, "basic-ni2") = 0 Or StrComp(cmndvalue, "pri-net5") = 0 Then
			routvalues(rval) = cmndvalue
			rval = rval + 1
			chk_status = True
		End If
		
		condto_switchtype = chk_status
	End Function
	
	''' <summary>
	''' Checks "slot/port.sub" against WAN slot names. With type Serial, "1/0.10" becomes "WAN Slot
	''' 1/Serial0"; int_num gets the port ("0") and subint_num the sub part ("10").
	''' </summary>
	Private Function slotnumslashportnumdotsubintnum(ByVal cmndvalue As String) As Boolean
		Dim ch_det() As String
		Dim ch_det1(0) As String
		Dim good_status As Boolean = False
		Dim dot_index, slash_index As Integer
		Dim i As Integer = 0
		Dim chassi_slot, chassi_port As String
		Dim sql_command3 As OleDbCommand
		Dim dreader3 As OleDbDataReader
        dot_index = InStr(cmndvalue, ".")
		
		If dot_index <> 0 Then
			ch_det1 = Split(cmndvalue, ".")
			slash_index = InStr(ch_det1(0), "/")
		End If
		
		If slash_index <> 0 Then
			ch_det = Split(ch_det1(0), "/")
            chassi_slot = "WAN Slot " + ch_det(0)
			If scmds(0) = "show" Then
                int_port = scmds(2) + ch_det(1)
            Else
                int_port = scmds(1) + ch_det(1)
			End If

            interface_type = chassi_slot + "/" + int_port

            sql_command3 = New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", con)
            sql_command3.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            dreader3 = sql_command3.ExecuteReader
			
			Do While dreader3.Read
				' As in the other subinterface checks, CDbl runs for every row and the sub number
				' must lie in 1..429497293.
				If StrComp(dreader3.Item(1), CStr(interface_type), CompareMethod.Text) = 0 And CDbl(ch_det1(1)) >= 1 And CDbl(ch_det1(1)) <= 429497293 Then 
					good_status = True
					int_num = ch_det(1)
					subint_num = ch_det1(1)
					Exit Do
				End If
			Loop 
			dreader3.Close()
			
		End If
		
		slotnumslashportnumdotsubintnum = good_status
	End Function
	
	''' <summary>
	''' Checks "slot/port" in the WAN slot form only, e.g. "1/0" with Serial gives "WAN Slot
	''' 1/Serial0". Text after a dot stays in the port part, so "1/0.5" is looked up as "Serial0.5".
	''' </summary>
	Private Function slotnumportnumchecking(ByVal cmndvalue As String) As Boolean
		Dim ch_det() As String
		Dim sql_command3 As OleDbCommand
		Dim dreader3 As OleDbDataReader
		Dim slash_index As Integer
		Dim chassi_slot, chassi_port As String
		Dim chk_status As Boolean = False
		
		slash_index = InStr(cmndvalue, "/")
		
		If slash_index <> 0 Then
			ch_det = Split(cmndvalue, "/")
			If scmds(1) = "bri" Then scmds(1) = "IsdnBri"
			If scmds(2) = "bri" Then scmds(2) = "IsdnBri"
			
			If scmds(0) = "show" And cmndvalue1 = "ipv6" And scmds(1) = "" Then
                int_port = scmds(3) + ch_det(1)
            ElseIf scmds(0) = "show" And scmds(1) = "interfaces" Then
                int_port = scmds(2) + ch_det(1)
            Else
                int_port = scmds(1) + ch_det(1)
			End If
			
            chassi_slot = "WAN Slot " + ch_det(0)
			
            interface_type = chassi_slot + "/" + int_port

            sql_command3 = New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", con)
            sql_command3.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            dreader3 = sql_command3.ExecuteReader
			
			Do While dreader3.Read
				If StrComp(dreader3.Item(1), CStr(interface_type), CompareMethod.Text) = 0 Then 
					chk_status = True
					Exit Do
				End If
			Loop 
            dreader3.Close()
		End If
		
		slotnumportnumchecking = chk_status
	End Function
	
	''' <summary>
	''' Checks a bare port number with no slash, e.g. "0" with Ethernet gives "Ethernet0".
	''' subint_num is cleared first.
	''' </summary>
	Private Function portnumchecking(ByVal cmndvalue As String) As Boolean
		Dim sql_command3 As OleDbCommand
		Dim dreader3 As OleDbDataReader
		Dim slash_index As Integer
		Dim chk_status As Boolean = False
		subint_num = ""
		
		slash_index = InStr(cmndvalue, "/")
		If slash_index = 0 Then
            If scmds(1) = "bri" Then scmds(1) = "IsdnBri"
			If scmds(2) = "bri" Then scmds(2) = "IsdnBri"
			
			If scmds(0) = "show" And scmds(1) = "" And cmndvalue1 = "ipv6" Then
				interface_type = scmds(3) + cmndvalue
			ElseIf scmds(0) = "show" And scmds(1) = "interfaces" Then
                interface_type = scmds(2) + cmndvalue
            ElseIf scmds(0) = "show" And scmds(1) = "controller" Then
                interface_type = scmds(2) + cmndvalue
            Else
                interface_type = scmds(1) + cmndvalue
			End If
			
			sql_command3 = New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", con)
			sql_command3.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
			dreader3 = sql_command3.ExecuteReader
			
			Do While dreader3.Read
				If StrComp(dreader3.Item(1), CStr(interface_type), CompareMethod.Text) = 0 Then 
					chk_status = True
					Exit Do
				End If
			Loop 
			dreader3.Close()
		End If
		
		portnumchecking = chk_status
	End Function
	
	''' <summary>
	''' Checks "port.sub" with exactly one dot and no slash, e.g. "0.20" with Ethernet looks up
	''' "Ethernet0"; int_num gets "0" and subint_num "20".
	''' </summary>
	Private Function portnumdotsubintnum(ByVal cmndvalue As String) As Boolean
		Dim ch_det() As String
		Dim sql_command3 As OleDbCommand
		Dim dreader3 As OleDbDataReader
		Dim slash_index As Integer
		Dim chk_status As Boolean = False
		
		ch_det = Split(cmndvalue, ".")
		
		If UBound(ch_det) = 1 Then 
			slash_index = InStr(ch_det(0), "/")
			If slash_index = 0 Then 
				If scmds(0) = "show" Then
					interface_type = scmds(2) + ch_det(0)
				Else
					interface_type = scmds(1) + ch_det(0)
				End If
				sql_command3 = New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", con)
				sql_command3.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
				dreader3 = sql_command3.ExecuteReader
				Do While dreader3.Read
					' An empty sub part such as "0." never matches, so the result is False.
					If ch_det(1) <> "" Then 
						If StrComp(dreader3.Item(1), CStr(interface_type), CompareMethod.Text) = 0 And CDbl(ch_det(1)) >= 1 And CDbl(ch_det(1)) <= 429497293 Then 
							chk_status = True
							int_num = ch_det(0)
							subint_num = ch_det(1)
							Exit Do
						End If
					End If
				Loop 
				
				dreader3.Close()
			End If
		End If
		
		portnumdotsubintnum = chk_status
	End Function
	
	''' <summary>
	''' Accepts a switch priority of 0 or a multiple of 4096 up to 61440 (4096 × 15). Nothing is
	''' appended to routvalues.
	''' </summary>
	Private Function condfor_switchpriority(ByVal cmndvalue As String) As Boolean
		Dim prio_val As Object
		Dim strtval As Object
		Dim endval As Integer
		Dim status_check As Boolean = False
		
		strtval = 4096
		
		If condtocheck_numeric(cmndvalue) Then
			If CDbl(cmndvalue) >= 0 And CDbl(cmndvalue) <= 61440 Then
				If CDbl(cmndvalue) = 0 Or CDbl(cmndvalue) = 4096 Then
					status_check = True
				ElseIf CDbl(cmndvalue) > 4096 Then 
					' Multiples from 2 to 15 are compared as text, so "8192" passes but "08192"
					' fails, and values between 1 and 4095 never pass.
					For endval = 2 To 15
						prio_val = strtval * endval
						prio_val = CStr(prio_val)
						If cmndvalue = prio_val Then
							status_check = True
							Exit For
						End If
					Next 
				End If
			End If
		End If
		
		condfor_switchpriority = status_check
	End Function
	
	''' <summary>
	''' strtmpval picks the range: month 1-12, year 2004-2050, areaid and autosys 0-65535, cost
	''' 1-65535, autosysnum 1-64511. Only month, year, areaid and autosys append to routvalues. An
	''' unknown kind returns False.
	''' </summary>
	Private Function condfor_monthyearcheck(ByVal cmndvalue As String, ByVal strtmpval As String) As Boolean
		Dim status_chk As Boolean = False
        Dim cnv_aut_sysnum As Boolean

		If condtocheck_numeric(cmndvalue) Then
			If strtmpval = "month" Then
				If CDbl(cmndvalue) >= 1 And CDbl(cmndvalue) <= 12 Then
					routvalues(rval) = cmndvalue
					rval = rval + 1
					status_chk = True
				End If
			ElseIf strtmpval = "year" Then 
				If CDbl(cmndvalue) >= 2004 And CDbl(cmndvalue) <= 2050 Then
					routvalues(rval) = cmndvalue
					rval = rval + 1
					status_chk = True
				End If
			ElseIf strtmpval = "areaid" Then 
				If CDbl(cmndvalue) >= 0 And CDbl(cmndvalue) <= 65535 Then
					routvalues(rval) = cmndvalue
					rval = rval + 1
					status_chk = True
				End If
			ElseIf strtmpval = "cost" Then 
				If CDbl(cmndvalue) >= 1 And CDbl(cmndvalue) <= 65535 Then
					status_chk = True
				End If
			ElseIf strtmpval = "autosysnum" Then 
				If CDbl(cmndvalue) >= 1 And CDbl(cmndvalue) <= 64511 Then
                    ' The AS number is kept in aut_sysnum only for "router bgp" commands; other
                    ' commands just validate it.
                    cnv_aut_sysnum = (scmds(0) = "router" And scmds(1) = "bgp")
					If cnv_aut_sysnum = True Then aut_sysnum = CLng(cmndvalue)
					status_chk = True
				End If
			ElseIf strtmpval = "autosys" Then 
				If CDbl(cmndvalue) >= 0 And CDbl(cmndvalue) <= 65535 Then
					routvalues(rval) = cmndvalue
					rval = rval + 1
					status_chk = True
				End If
			End If
		End If
		
		condfor_monthyearcheck = status_chk
	End Function
	
	''' <summary>
	''' Accepts a MAC address as three dot-separated groups of exactly four hex digits, e.g.
	''' "00a0.c9ff.1234", and appends it on success.
	''' </summary>
	Private Function condfor_macaddr(ByVal cmndvalue As String) As Boolean
		Dim i As Integer
		Dim ch_index As Integer
		Dim ch_ltr As String
        Dim macch_det() As String
		Dim macch_status As Boolean = False
		
		
		macch_det = Split(cmndvalue, ".")
		macch_status = False
		' Any other group count leaves the status False without testing characters.
		If UBound(macch_det) = 2 Then
			macch_status = True
			For ch_index = 0 To UBound(macch_det)
				ch_ltr = macch_det(ch_index)
				If Len(ch_ltr) = 4 Then
					' Like uses binary comparison here, so case matters. Each character must be
					' 0-9, a-f or A-F.
					If Not ch_ltr Like "[0-9a-fA-F][0-9a-fA-F][0-9a-fA-F][0-9a-fA-F]" Then
						macch_status = False
						Exit For
					End If
				Else
					macch_status = False
					Exit For
				End If
			Next 
		End If
		
		If macch_status Then 
			routvalues(rval) = cmndvalue
			rval = rval + 1
		End If
		
		condfor_macaddr = macch_status
	End Function
	
	''' <summary>
	''' Accepts "hh:mm:ss" with hours 0-23 and minutes and seconds 0-59, appending the whole text on
	''' success.
	''' </summary>
	Private Function condfor_timeformatcheck(ByVal cmndvalue As String) As Boolean
		Dim ch_asc As Integer
		Dim chkarr() As String
		Dim status_chk As Boolean = False
		Dim chk_hours, chk_min As Boolean
        Dim chk_sec As Boolean

        chkarr = Split(cmndvalue, ":")

        chk_hours = False
        chk_min = False
        chk_sec = False
		
		If UBound(chkarr) = 2 Then
			' An empty part maps to 0 and fails the digit test. Only the first character is
			' tested, so CDbl still sees the whole part, and "12:3x:00" throws rather than
			' returning False.
			ch_asc = If(chkarr(0) = "", 0, Asc(chkarr(0)))
			If ch_asc >= 48 And ch_asc <= 57 Then
				If CDbl(chkarr(0)) >= 0 And CDbl(chkarr(0)) <= 23 Then chk_hours = True
			End If
			chk_min = False
			ch_asc = If(chkarr(1) = "", 0, Asc(chkarr(1)))
			
			If ch_asc >= 48 And ch_asc <= 57 Then
				If CDbl(chkarr(1)) >= 0 And CDbl(chkarr(1)) <= 59 Then chk_min = True
			End If
			chk_sec = False
			ch_asc = If(chkarr(2) = "", 0, Asc(chkarr(2)))
			If ch_asc >= 48 And ch_asc <= 57 Then
				If CDbl(chkarr(2)) >= 0 And CDbl(chkarr(2)) <= 59 Then chk_sec = True
			End If
		End If
		
		
		If chk_hours And chk_min And chk_sec Then 
			routvalues(rval) = cmndvalue
			rval = rval + 1
			status_chk = True
		End If
		
		condfor_timeformatcheck = status_chk
	End Function
	
	Private Function condfor_duplextypecheck(ByVal cmndvalue As String) As Boolean
		Dim status_chk As Boolean = False
		
		If StrComp(cmndvalue, "auto", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "full", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "half", CompareMethod.Text) = 0 Then
			routvalues(rval) = cmndvalue
			rval = rval + 1
			status_chk = True
		End If
		
		condfor_duplextypecheck = status_chk
	End Function
	
	''' <summary>
	''' Accepts "0/n" with n from 1 to 12 and sets interface_type to scmds(1) plus the value, e.g.
	''' "FastEthernet0/5", without a database lookup.
	''' </summary>
	Private Function condfor_portnumcheck(ByVal cmndvalue As String) As Boolean
		Dim ch_asc As Integer
		Dim chkarr() As String
		Dim status_chk As Boolean = False
		
		chkarr = Split(cmndvalue, "/")
		
		If UBound(chkarr) = 1 Then
			ch_asc = If(chkarr(0) = "", 0, Asc(chkarr(0)))
			If ch_asc >= 48 And ch_asc <= 57 Then
				ch_asc = If(chkarr(1) = "", 0, Asc(chkarr(1)))
				If ch_asc >= 48 And ch_asc <= 57 Then
					If CDbl(chkarr(0)) = 0 And CDbl(chkarr(1)) >= 1 And CDbl(chkarr(1)) <= 12 Then
						interface_type = scmds(1) + cmndvalue
						' For any command other than "show", the accepted interface is passed on
						' through update_inttypeinstptbl.
						If scmds(0) <> "show" Then update_inttypeinstptbl()
						status_chk = True
					End If
				End If
			End If
		End If
		
		condfor_portnumcheck = status_chk
	End Function
End Module
