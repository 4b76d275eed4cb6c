' Handles BGP neighbour commands and DHCP client address leasing against an OleDb database through
' the shared connection con. Each command procedure takes the raw command line, splits it on
' single spaces and reads its arguments by position. It first resolves the current device
' (deviceused) to its numeric id, which is stored as ref on related rows. The BGP procedures use
' helper lookups to confirm that a neighbour IP, peer group or remote AS exists before inserting,
' updating or deleting rows in bgp_negtbl, and rejected commands set the shared response string.
' The DHCP procedures keep dhcp_info_tbl and the in-memory ipaddarr list of leased addresses in
' step, blanking the array slot and writing 'UA' into ip_add and mac_addr when an address is
' released.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Math
Partial Module Modcon
	
	'Procedure to update bgp table with local preference
	Private Sub proc_to_updatebgptbl(ByVal qrec As String)
		Dim query As String
		Dim temparr() As String
		
		Dim dev_num As Integer
		Dim Comm As OleDbCommand
		
		dev_num = findbgpnegdevid(deviceused)
		temparr = Split(qrec, " ")
		' Needs at least four space-separated tokens. The fourth (index 3) becomes local_pref of
		' this device's BGP row, so a command ending in 200 stores "200". Shorter commands change
		' nothing and set no response.
		If UBound(temparr) > 2 Then
			query = "update " & bgpiptbl & " set local_pref=? where ref=" & dev_num & " and nw_protocol='b'"
			Comm = New OleDbCommand(query, con)
			Comm.Parameters.AddWithValue("?", temparr(3))
			Comm.ExecuteNonQuery()
		End If
	End Sub
	
	
	'Procedure to reset a neighbor
	Private Sub proc_to_resetneighbor(ByVal qrec As String)
		
		Dim query As String
		Dim temparr() As String
		
		Dim dev_num As Integer
		Dim as_num_fromsystble As Long
		Dim Comm As OleDbCommand
		Dim myread As OleDbDataReader
		
		dev_num = findbgpnegdevid(deviceused)
		query = "select as_number from " & bgpiptbl & " where nw_protocol='b' and ref=" & dev_num
		Comm = New OleDbCommand(query, con)
		
		myread = Comm.ExecuteReader()
		' If the device has no BGP row, as_num_fromsystble stays 0, so the AS check below passes
		' only when aut_sysnum is also 0.
		If myread.HasRows Then
			myread.Read()
			as_num_fromsystble = myread.GetValue(0)
		End If
		
		myread.Close()
		temparr = Split(qrec, " ")
		If UBound(temparr) > 2 Then
			If aut_sysnum = as_num_fromsystble Then
				If temparr(3) = "*" Then
					query = "delete * from bgp_negtbl where ref=" & dev_num
					Comm = New OleDbCommand(query, con)
					Comm.ExecuteNonQuery()
				Else
					query = "delete from bgp_negtbl where neg_ip=? and ref=" & dev_num
					Comm = New OleDbCommand(query, con)
					Comm.Parameters.AddWithValue("?", temparr(3))
					Comm.ExecuteNonQuery()
				End If
			Else
				response = "Check the autonomous system number of this device"
			End If
		End If
	End Sub
	
	'Procedure to shutdown a peer neighbor
	Private Sub proc_to_disneighbor(ByVal qrec As String)
		Dim query As String
		Dim temparr() As String
		Dim comm As OleDbCommand
		Dim myread As OleDbDataReader
		Dim tpoint As Integer
		Dim dev_num As Integer
		Dim ipaddexists As String
		
		' Same lookup as findbgpnegdevid, done inline; dev_num stays 0 when the device name has no
		' row.
		query = "SELECT * from " & bgpdevtbl & " where dev_name = ? "
		comm = New OleDbCommand(query, con)
		comm.Parameters.AddWithValue("?", deviceused)
		myread = comm.ExecuteReader()
		If myread.HasRows Then
			myread.Read()
			dev_num = myread.GetValue(0)
		End If
		myread.Close()
		
		temparr = Split(qrec, " ")
		
		If UBound(temparr) > 0 Then
			tpoint = InStr(temparr(1), ".")
			If tpoint > 0 Then
				ipaddexists = checkbgpnegipexists(temparr(1), dev_num)
				
				' checkbgpnegipexists returns "" when the IP is unknown or its AS differs, and a
				' returned "UA" device name is also rejected. This branch then replaces the
				' response that helper set.
				If ipaddexists <> "" And ipaddexists <> "UA" Then
					query = "update bgp_negtbl set shutdown=1 where ref=" & dev_num & " and neg_ip=?"
					comm = New OleDbCommand(query, con)
					comm.Parameters.AddWithValue("?", temparr(1))
					comm.ExecuteNonQuery()
				Else
					response = "Neighbor ip doesn' match"
				End If
			Else
				query = "select * from bgp_negtbl where peer_grpname=? and ref=" & dev_num
				comm = New OleDbCommand(query, con)
				comm.Parameters.AddWithValue("?", temparr(1))
				myread = comm.ExecuteReader()
				' The reader only tests for existence; every row of this device in that group gets
				' shutdown=1.
				If myread.HasRows Then
					query = "update bgp_negtbl set shutdown=1 where ref=" & dev_num & " and peer_grpname=?"
					comm = New OleDbCommand(query, con)
					comm.Parameters.AddWithValue("?", temparr(1))
					comm.ExecuteNonQuery()
				Else
					response = "Peer group name doesn't exist"
				End If
				myread.Close()
			End If
		Else
			
		End If
	End Sub
	
	''' <summary>
	''' Applies a neighbour command. The second token is a neighbour IP or a peer group name, the
	''' third picks the setting and the fourth gives its value. Only the IP form with at least four
	''' tokens reaches the keyword branches, and a name without a dot just adds a peer group row.
	''' </summary>
	Private Sub proc_toset_neighborconn(ByVal qrec As String)

		Dim temparr() As String
		Dim query As String
		Dim comm As OleDbCommand
		Dim tpoint As Integer
		Dim ipaddexists As String
		Dim dev_num, negdev_num, as_num As Integer
		Dim ret As Boolean
		
		dev_num = findbgpnegdevid(deviceused)
		
		temparr = Split(qrec, " ")
		If UBound(temparr) > 0 Then
			
			tpoint = InStr(temparr(1), ".")
			
			If tpoint > 0 Then
				ipaddexists = checkbgpnegipexists(temparr(1), dev_num)
				
				If ipaddexists <> "" And ipaddexists <> "UA" Then
					
					' negdev_num is the neighbour router's own device id, found from the device
					' name the IP resolved to, so the remote-as check reads the neighbour's BGP AS
					' rather than this router's.
					negdev_num = findbgpnegdevid(ipaddexists)
					
					' Commands with fewer than four tokens fall through and change nothing.
					If UBound(temparr) < 3 Then
					ElseIf temparr(2) = "password" Then
						' password and remote-as always insert a new row, even when a row for this
						' neighbour IP already exists.
						query = "insert into bgp_negtbl(neg_ip,neg_pass,ref) values(?,?," & dev_num & ")"
						comm = New OleDbCommand(query, con)
						comm.Parameters.AddWithValue("?", temparr(1))
						comm.Parameters.AddWithValue("?", temparr(3))
						comm.ExecuteNonQuery()
					ElseIf temparr(2) = "remote-as" Then
						' CInt raises an exception for a non-numeric AS token.
						as_num = CInt(temparr(3))
						ret = condtocheckremoteas(negdev_num, as_num)
						
						If ret = True Then
							query = "insert into bgp_negtbl(neg_ip,neg_asnum,ref,neg_conn) values(?,?," & dev_num & "," & True & ")"
							comm = New OleDbCommand(query, con)
							comm.Parameters.AddWithValue("?", temparr(1))
							comm.Parameters.AddWithValue("?", as_num)
							comm.ExecuteNonQuery()
						Else
							response = "This autonomous system number doesn't exist"
						End If
					ElseIf temparr(2) = "peer-group" Then
						ret = check_for_peergroupname(temparr(3))
						If ret = True Then
							' Attaches the IP to the existing peer group row or rows of this
							' device instead of inserting a new row.
							query = "update bgp_negtbl set neg_ip=? where ref=" & dev_num & " and peer_grpname=?"
							comm = New OleDbCommand(query, con)
							comm.Parameters.AddWithValue("?", temparr(1))
							comm.Parameters.AddWithValue("?", temparr(3))
							comm.ExecuteNonQuery()
						Else
							response = "Peer group name doesn't exist,first configure the peer"
						End If
					ElseIf temparr(2) = "weight" Then
						' weight updates the existing neighbour row when there is one and inserts
						' a row otherwise, so repeating the command does not add rows.
						ret = check_for_negip(temparr(1), dev_num)
						
						If ret = True Then
							query = "update bgp_negtbl set weight=? where neg_ip=? and ref=" & dev_num
							comm = New OleDbCommand(query, con)
							comm.Parameters.AddWithValue("?", temparr(3))
							comm.Parameters.AddWithValue("?", temparr(1))
							comm.ExecuteNonQuery()
						Else
							query = "insert into bgp_negtbl(neg_ip,weight,ref) values(?,?," & dev_num & ")"
							comm = New OleDbCommand(query, con)
							comm.Parameters.AddWithValue("?", temparr(1))
							comm.Parameters.AddWithValue("?", temparr(3))
							comm.ExecuteNonQuery()
						End If
					End If
				Else
					response = "Neighbor ip doesn't match or check the AS number of this router"
				End If
			Else
				query = "insert into bgp_negtbl(peer_grpname,ref) values(?," & dev_num & ")"
				comm = New OleDbCommand(query, con)
				comm.Parameters.AddWithValue("?", temparr(1))
				comm.ExecuteNonQuery()
			End If
		Else
			
		End If
	End Sub
	
	''' <summary>
	''' Returns True only when device dev_num has a BGP row whose as_number is nonzero and equals
	''' as_num. A stored 65001 against a given 65001 gives True, while a stored 0 gives False for
	''' any input. With no row the result keeps its default of False.
	''' </summary>
	Private Function condtocheckremoteas(ByVal dev_num As Integer, ByVal as_num As Integer) As Boolean
		
		Dim number As Integer
		Dim comm As OleDbCommand = New OleDbCommand("select as_number from " & bgpiptbl & " where nw_protocol='b' and ref=" & dev_num, con)
		Dim myread As OleDbDataReader = comm.ExecuteReader()
		
		If myread.HasRows Then
			myread.Read()
			number = myread.GetValue(0)
			myread.Close()
			
			If number <> 0 Then
				If number = as_num Then
					condtocheckremoteas = True
				Else
					condtocheckremoteas = False
				End If
			Else
				condtocheckremoteas = False
			End If
		Else
			myread.Close()
			
		End If
	End Function
	
	
	''' <summary>
	''' Looks for the peer group on the current device (deviceused), not on a device passed in.
	''' </summary>
	Private Function check_for_peergroupname(ByVal strpeer As String) As Boolean
		
		Dim dev_num As Integer
		Dim comm As OleDbCommand
		Dim myread As OleDbDataReader
		
		dev_num = findbgpnegdevid(deviceused)
		
		comm = New OleDbCommand("select peer_grpname from bgp_negtbl where peer_grpname=? and ref=" & dev_num, con)
		comm.Parameters.AddWithValue("?", strpeer)
		myread = comm.ExecuteReader()
		If myread.HasRows = True Then
			check_for_peergroupname = True
		Else
			check_for_peergroupname = False
		End If
		myread.Close()
	End Function
	
	Private Function check_for_negip(ByVal ipadd As String, ByVal devnum As Integer) As Boolean
		Dim comm As OleDbCommand
		Dim myread As OleDbDataReader
		
		comm = New OleDbCommand("select * from bgp_negtbl where neg_ip=? and ref=" & devnum, con)
		comm.Parameters.AddWithValue("?", ipadd)
		myread = comm.ExecuteReader()
		If myread.HasRows = True Then
			check_for_negip = True
		Else
			check_for_negip = False
		End If
		myread.Close()
	End Function
	
	''' <summary>
	''' Returns the first column of the first bgpdevtbl row whose name matches, or 0 when none
	''' matches. Callers then build their filters with ref=0.
	''' </summary>
	Private Function findbgpnegdevid(ByVal devname As String) As Integer
		Dim dev_num As Integer
		Dim comm As OleDbCommand
		Dim myread As OleDbDataReader
		Dim query As String
		
		query = "SELECT * from " & bgpdevtbl & " where dev_name = ? "
		comm = New OleDbCommand(query, con)
		comm.Parameters.AddWithValue("?", devname)
		myread = comm.ExecuteReader()
		If myread.HasRows Then
			myread.Read()
			dev_num = myread.GetValue(0)
		End If
		myread.Close()
		findbgpnegdevid = dev_num
	End Function
	
	Private Function checkbgpnegipexists(ByVal ipadd As String, ByVal dev_num As Integer) As String
		Dim query As String
		Dim as_num2 As Long
		Dim comm As OleDbCommand
		Dim myread As OleDbDataReader
		
		' The neighbour is found by its next-hop IP among this device's rows in bgpiptbl; only the
		' first matching row is checked.
		query = "select next_hop_devname,as_number from " & bgpiptbl & " where next_hopip=? and ref=" & dev_num
		comm = New OleDbCommand(query, con)
		comm.Parameters.AddWithValue("?", ipadd)
		myread = comm.ExecuteReader()
		If myread.HasRows Then
			myread.Read()
			as_num2 = myread.GetValue(1)
			' The device name is returned only when the neighbour's AS equals this router's AS.
			' Otherwise an empty string is returned and response is set.
			If as_num2 = aut_sysnum Then
				checkbgpnegipexists = myread.GetValue(0)
			Else
				checkbgpnegipexists = ""
				response = "Please check the AS number of this router"
			End If
		Else
			checkbgpnegipexists = ""
			response = "Neighbor ip doesn't match"
		End If
		myread.Close()
	End Function
	
	''' <summary>
	''' Clears DHCP bindings, but only on a device that acts as a DHCP server. It expects exactly
	''' five tokens. A specific address in the fifth frees that one lease, and "*" frees every
	''' leased address whose next_hop_dev is this device. Other token counts do nothing.
	''' </summary>
	Private Sub procto_clear_clientadd(ByVal strquery As String)
		Dim test As String = ""
		Dim dev_num As Integer
		Dim comm As OleDbCommand
		Dim myread As OleDbDataReader
		Dim temparr(), query, ipadd As String
		Dim i As Integer
		Dim j As Integer
		
		query = "SELECT * from " & rdevtble & " where dev_name = ?"
		comm = New OleDbCommand(query, con)
		comm.Parameters.AddWithValue("?", deviceused)
		myread = comm.ExecuteReader()
		If myread.HasRows Then
			myread.Read()
			dev_num = CInt(myread.GetValue(0))
		End If
		myread.Close()
		comm = New OleDbCommand("select dhcp_type from dhcp_info_tbl where ref=" & dev_num, con)
		myread = comm.ExecuteReader()
		While (myread.Read() = True)
			' test holds server if any row on this device is server, otherwise the last
			' dhcp_type that is not UA. The clear runs only when that value is server.
			If myread.GetValue(0) = "server" Then
				test = myread.GetValue(0)
				Exit While
			ElseIf myread.GetValue(0) <> "UA" Then
				test = myread.GetValue(0)
			End If
		End While
		myread.Close()
		If test = "server" Then
			temparr = Split(strquery, " ")
			If UBound(temparr) > 0 Then
				If UBound(temparr) = 4 AndAlso temparr(4) <> "*" Then
					ipadd = temparr(4)
					' The select requires the address to belong to a client attached to this
					' device. The update then sets 'UA' on every row holding that address,
					' whatever its ref.
					query = "select ip_add from dhcp_info_tbl where ip_add=? and next_hop_dev=?"
					comm = New OleDbCommand(query, con)
					comm.Parameters.AddWithValue("?", ipadd)
					comm.Parameters.AddWithValue("?", deviceused)
					myread = comm.ExecuteReader()
					If myread.HasRows Then
						myread.Read()
						ipadd = myread.GetValue(0)
						' Releasing a lease blanks its ipaddarr slot rather than shrinking the
						' array; only the first matching slot is cleared.
						For i = 0 To UBound(ipaddarr)
							If ipaddarr(i) = ipadd Then
								ipaddarr(i) = ""
								Exit For
							End If
						Next i
						comm = New OleDbCommand("update dhcp_info_tbl set ip_add='UA' ,mac_addr='UA' where ip_add=?", con)
						comm.Parameters.AddWithValue("?", temparr(4))
						comm.ExecuteNonQuery()
					End If
					myread.Close()
				ElseIf UBound(temparr) = 4 AndAlso temparr(4) = "*" Then
					' Each leased row is released in turn: its slot in ipaddarr is blanked and
					' every row with that address is set to 'UA'.
					comm = New OleDbCommand("select ip_add from dhcp_info_tbl where ip_add<>'UA' and next_hop_dev=?", con)
					comm.Parameters.AddWithValue("?", deviceused)
					myread = comm.ExecuteReader()
					If myread.HasRows = True Then
						While (myread.Read())
							ipadd = myread.GetValue(0)
							For j = 0 To UBound(ipaddarr)
								If ipaddarr(j) = ipadd Then
									ipaddarr(j) = ""
									Exit For
								End If
							Next j
							comm = New OleDbCommand("update dhcp_info_tbl set ip_add='UA',mac_addr='UA' where ip_add=?", con)
							comm.Parameters.AddWithValue("?", ipadd)
							comm.ExecuteNonQuery()
						End While
					End If
					myread.Close()
				End If
			End If
		End If
		
	End Sub
	

    '*******************************************************************************
    '*******************************************************************************
    '***************** removes an address from the address pool ********************
    '*******************************************************************************
    '*******************************************************************************
	Private Sub proctodeletedhcp_clientadd(ByVal inttype As String)
		Dim dev_num, i As Integer
		Dim ipadd As String
		Dim comm As OleDbCommand
		Dim myread As OleDbDataReader
		Dim query As String
		
		query = "SELECT * from " & rdevtble & " where dev_name = ?"
		comm = New OleDbCommand(query, con)
		comm.Parameters.AddWithValue("?", deviceused)
		myread = comm.ExecuteReader()
		If myread.HasRows Then
			myread.Read()
			dev_num = CInt(myread.GetValue(0))
		End If
		myread.Close()
		' Only the first row's address for this interface is removed from ipaddarr. The update
		' still sets ip_add and mac_addr to 'UA' on every matching row, and it runs even when
		' nothing was found.
		comm = New OleDbCommand("select ip_add from dhcp_info_tbl where ref=" & dev_num & " and int_name=?", con)
		comm.Parameters.AddWithValue("?", inttype)
		myread = comm.ExecuteReader()
		If myread.HasRows Then
			myread.Read()
			ipadd = myread.GetValue(0)
			For i = 0 To UBound(ipaddarr)
				If ipaddarr(i) = ipadd Then
					ipaddarr(i) = ""
					Exit For
				End If
			Next i
		End If
		myread.Close()
		comm = New OleDbCommand("update dhcp_info_tbl set ip_add='UA',mac_addr='UA' where ref=" & dev_num & " and int_name=?", con)
		comm.Parameters.AddWithValue("?", inttype)
		comm.ExecuteNonQuery()
	End Sub
	
	''' <summary>
	''' Leases an address to the DHCP client on interface_type of the current device. It rejects an
	''' interface that already has an IP in riptbl or is not Ethernet. Otherwise it takes the pool
	''' from the server row in dhcp_info_tbl linked to this interface and device, picks the first
	''' free host number and records the lease in ipaddarr and dhcp_info_tbl. Finally it passes the
	''' lease on to updateroutetable_fordhcp.
	''' </summary>
	Private Sub procto_genipaddfordhcpclient()
		Dim macadd As String = ""
		Dim comm As OleDbCommand
		Dim dnsipadd, defaultguip, domainname As String
		Dim myread As OleDbDataReader
		Dim temparr, macaddress, ipforclient As String
		Dim temparr1(), temparr2() As String
		Dim dev_num, i, k, start1, end1, l As Integer
		Dim query As String
		
		query = "SELECT * from " & rdevtble & " where dev_name = ? "
		comm = New OleDbCommand(query, con)
		comm.Parameters.AddWithValue("?", deviceused)
		myread = comm.ExecuteReader()
		If myread.HasRows Then
			myread.Read()
			dev_num = CInt(myread.GetValue(0))
		End If
		myread.Close()
		i = 1
		' The MAC keeps a fixed prefix; only the tail from CreateMacAddr varies.
		macaddress = "00A0.c914."
		macaddress = macaddress + CreateMacAddr()
		
		comm = New OleDbCommand("select ip from " & riptbl & " where ref=" & dev_num & " and int_name=? and ip<>'UA'", con)
		comm.Parameters.AddWithValue("?", interface_type)
		myread = comm.ExecuteReader()
		If myread.HasRows = True Then
			response = "Address is already assigned to this interface,remove that address using no ip address command"
		Else
			myread.Close()
			' Any name containing ETHERNET passes, so both Ethernet0 and FastEthernet0/1 qualify.
			If InStr(UCase(interface_type), "ETHERNET") = 0 And InStr(UCase(interface_type), "FASTETHERNET") = 0 Then
				response = "Only Ethernet interface is allowed to assign the IP address"
			Else
				comm = New OleDbCommand("select * from dhcp_info_tbl where dhcp_type='server' and ip_add_range<>'UA' and next_hop_intname=? and next_hop_dev=?", con)
				comm.Parameters.AddWithValue("?", interface_type)
				comm.Parameters.AddWithValue("?", deviceused)
				myread = comm.ExecuteReader()
				If myread.HasRows = True Then
					myread.Read()
					' Columns are read by position: 1 is the pool start, 2 the pool end, 3 the DNS
					' server, 4 the default router and 5 the domain name. The first 'UA' among
					' columns 3 to 5 stops the lease with its message.
					temparr = myread.GetValue(1)
					ipforclient = myread.GetValue(2)
					dnsipadd = myread.GetValue(3)
					defaultguip = myread.GetValue(4)
					domainname = myread.GetValue(5)
					myread.Close()
					If dnsipadd = "UA" Then
						response = "IP address of a DNS server that is available to a DHCP client is not specified"
						Return
					ElseIf defaultguip = "UA" Then
						response = "IP address of the default router for a DHCP client is not specified"
						Return
					ElseIf domainname = "UA" Then
						response = "Domain-Name for the DHCP client is not specified"
						Return
					End If
					
					temparr1 = Split(temparr, ".")
					If UBound(temparr1) = 3 Then
						If temparr1(3) = 0 Then
							start1 = 1
						Else
							start1 = temparr1(3)
						End If
					End If
					
					temparr2 = Split(ipforclient, ".")
					If UBound(temparr2) = 3 Then
						If temparr2(3) = 0 Then
							end1 = 255
						Else
							end1 = temparr2(3)
						End If
					End If
					For l = start1 To end1
						macadd = temparr1(0) & "." & temparr1(1) & "." & temparr1(2) & "." & l
						If checkiprepeatfun_fordhcp1(macadd) = False Then Exit For
					Next l
					' When no candidate qualifies, the For loop leaves l at end1 + 1, which marks
					' the pool as exhausted.
					If l > end1 Then
						response = "There is no free address in the pool"
						Return
					End If
					' The new address goes into the last slot, and the array then grows by one so
					' an empty trailing slot is ready for the next lease.
					k = UBound(ipaddarr)
					ipaddarr(k) = macadd 'allocates the ip address to the pc
					ReDim Preserve ipaddarr(UBound(ipaddarr) + 1)
					
					' The lease is written to this device's row for the interface, pairing the
					' chosen IP with the generated MAC.
					comm = New OleDbCommand("update dhcp_info_tbl set ip_add=?,mac_addr=? where ref=" & dev_num & " and int_name=?", con)
					comm.Parameters.AddWithValue("?", macadd)
					comm.Parameters.AddWithValue("?", macaddress)
					comm.Parameters.AddWithValue("?", interface_type)
					comm.ExecuteNonQuery()
					Call updateroutetable_fordhcp(dev_num, macaddress, macadd, ipforclient, interface_type)
				Else
					response = "There is no address in the pool,first configure dhcp pool or there is no proper connection between client and server to assign the address"
				End If
			End If
		End If
		myread.Close()
	End Sub
End Module
