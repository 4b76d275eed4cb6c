Imports System.Data.OleDb

''' <summary>
''' Dialog for one AnyConnect connection profile per question: it loads the learner's saved row from
''' Accprofile in edit mode and writes the controls back on OK.
''' </summary>
Public Class frmeditanyconnectconnprofile
    ''' <summary>
    ''' Mode text given to the constructor; only "e" makes Load pre-fill the controls from the
    ''' stored row, any other value opens the form blank.
    ''' </summary>
    Dim strtemptext As String

    Sub New(ByVal strtmptext As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Stored here because Load runs after construction and reads it to pick the mode.
        Me.strtemptext = strtmptext

    End Sub
    Private Sub frmeditanyconnectconnprofile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user-initiated close resets blnbutendis.
        If e.CloseReason = CloseReason.UserClosing Then
            blnbutendis = False
        End If
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        ' Cancel writes nothing to Accprofile; the close still passes through the FormClosing
        ' handler above.
        Me.Close()
    End Sub

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim cmd As OleDbCommand
        ' When gblnuserres is True nothing is checked or saved, and the form just closes.
        If gblnuserres = False Then
            ' The name is checked before any database work, so an invalid name leaves the table
            ' untouched.
            If condfor_groupname(txtname.Text) = False Then
                MsgBox("Enter valid name,up to 40 characters", , "GUI")
                txtname.Focus()
                Exit Sub
            End If
            ' A learner row of this kind for this qid decides between update and insert. Both take
            ' the values in the same order, qid last.
            cmd = New OleDbCommand("select * from Accprofile where qid=? and userstatus=yes and AnsCor=No and proftype='ancp'", con)
            cmd.Parameters.AddWithValue("@qid", gcurqid)
            Dim rdr As OleDbDataReader = cmd.ExecuteReader
            If rdr.HasRows Then
                cmd = New OleDbCommand("update Accprofile set profilename=?,authmethod=?,servergroup=?,alias=?,sslvpn=?,grouppolicy=?,uselocal=?,dnsservers=?,domainname=?,dhcpservers=?,dhcpmode=?,addrpools=?,ipsec=?,winsservers=? where qid=? and userstatus=yes and AnsCor=No and proftype='ancp'", con)
            Else
                cmd = New OleDbCommand("insert into Accprofile(profilename,authmethod,servergroup,alias,sslvpn,grouppolicy,uselocal,dnsservers,domainname,dhcpservers,dhcpmode,addrpools,ipsec,winsservers,qid,proftype,userstatus,AnsCor) values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,'ancp',yes,no)", con)
            End If
            ' The lookup reader is closed before the chosen insert or update runs on the same
            ' connection con.
            rdr.Close()
            ' Parameter names are ignored by OleDb, so adding a column means changing both SQL
            ' strings and this sequence together, keeping qid as the fifteenth value.
            cmd.Parameters.AddWithValue("@profilename", txtname.Text)
            ' With no radio button checked an empty string is stored, and Load then leaves all
            ' three buttons unchecked.
            cmd.Parameters.AddWithValue("@authmethod", If(rdoaaa.Checked, "AAA", If(rdocertificate.Checked, "Certificate", If(rdoboth.Checked, "Both", ""))))
            cmd.Parameters.AddWithValue("@servergroup", cboservergroup.Text)
            cmd.Parameters.AddWithValue("@alias", txtalias.Text)
            ' Check boxes are stored as their Boolean state, and Load assigns them back directly.
            cmd.Parameters.AddWithValue("@sslvpn", chksslvpnclient.Checked)
            cmd.Parameters.AddWithValue("@grouppolicy", cbogrouppolicy.Text)
            cmd.Parameters.AddWithValue("@uselocal", chklocalservgroup.Checked)
            cmd.Parameters.AddWithValue("@dnsservers", txtdnsservers.Text)
            cmd.Parameters.AddWithValue("@domainname", txtdomainname.Text)
            cmd.Parameters.AddWithValue("@dhcpservers", txtdhcpservers.Text)
            ' Same mapping as the authentication method: the text of the checked button, or an
            ' empty string when none is checked.
            cmd.Parameters.AddWithValue("@dhcpmode", If(rdonone.Checked, "None", If(rdodhcplink.Checked, "DHCP Link", If(rdodhcpsubnet.Checked, "DHCP Subnet", ""))))
            cmd.Parameters.AddWithValue("@addrpools", txtclientaddrpools.Text)
            cmd.Parameters.AddWithValue("@ipsec", chkipsecclientprot.Checked)
            cmd.Parameters.AddWithValue("@winsservers", txtwinservers.Text)
            cmd.Parameters.AddWithValue("@qid", gcurqid)
            ' The update changes every row matching the where clause, so if several learner rows
            ' exist for this qid they all receive the same values.
            cmd.ExecuteNonQuery()
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' True only when every character is an ASCII digit or letter and the length is at most 40. An
    ''' empty name never enters the loop, so blncond stays False and it fails. "grp_1" stops at "_".
    ''' </summary>
    Private Function condfor_groupname(ByVal strpoolname As String) As Boolean
        Dim blnresult As Boolean = True
        Dim ilenstr As Integer
        Dim intascividx As Integer
        Dim strchar As String
        Dim strtempuse As String
        Dim blncond As Boolean

        ilenstr = Len(strpoolname)
        strtempuse = strpoolname
        ' Each pass tests the first remaining character and then drops it, so the whole string is
        ' scanned left to right.
        For iloop = 1 To Len(strpoolname)
            strchar = Microsoft.VisualBasic.Left(strtempuse, 1)
            intascividx = Asc(strchar)
            Select Case intascividx
                ' These code ranges are the digits 0 to 9, the capitals A to Z and the lower case
                ' letters a to z.
                Case 48 To 57, 65 To 90, 97 To 122
                    blncond = True
                Case Else
                    blncond = False
                    Exit For
            End Select
            strtempuse = Microsoft.VisualBasic.Right(strtempuse, Len(strtempuse) - 1)
        Next
        blnresult = False
        ' For example a 41-letter name passes every character test but fails on length, while
        ' "abc123" returns True.
        If ilenstr <= 40 And blncond = True Then blnresult = True

        Return blnresult
    End Function


    Private Sub frmeditanyconnectconnprofile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The group policy list is filled first, so the combo already holds its entries when the
        ' stored policy text is set below.
        frmaddgrouppolicy.fill_grouppolicycombo(cbogrouppolicy)
        If strtemptext = "e" Then
            Dim cmd As OleDbCommand = New OleDbCommand("select * from Accprofile where qid=? and userstatus=yes and AnsCor=No and proftype='ancp'", con)
            cmd.Parameters.AddWithValue("@qid", gcurqid)
            Dim rdr As OleDbDataReader = cmd.ExecuteReader
            ' Only the first matching row is read; with no row the controls keep their designer
            ' defaults.
            If rdr.Read() Then
                ' Columns are read by ordinal position in the table, and index 7 is skipped, so
                ' reordering the table's columns would shift every control.
                txtname.Text = rdr(0)
                ' Each radio button is set by comparing the stored text, so an unrecognised value
                ' leaves all three unchecked.
                rdoaaa.Checked = rdr(1) = "AAA"
                rdocertificate.Checked = rdr(1) = "Certificate"
                rdoboth.Checked = rdr(1) = "Both"
                cboservergroup.Text = rdr(2)
                txtalias.Text = rdr(3)
                chksslvpnclient.Checked = rdr(4)
                cbogrouppolicy.Text = rdr(5)
                chklocalservgroup.Checked = rdr(6)
                txtdnsservers.Text = rdr(8)
                txtdomainname.Text = rdr(9)
                txtdhcpservers.Text = rdr(10)
                rdonone.Checked = rdr(11) = "None"
                rdodhcplink.Checked = rdr(11) = "DHCP Link"
                rdodhcpsubnet.Checked = rdr(11) = "DHCP Subnet"
                txtclientaddrpools.Text = rdr(12)
                chkipsecclientprot.Checked = rdr(13)
                txtwinservers.Text = rdr(14)
            End If
            rdr.Close()
        End If
    End Sub

    Private Function functoret_devnumfrom_routdevtable(ByVal rout_dev As String) As Integer
        Dim cmdlist As OleDbCommand
        Dim rdrlist As OleDbDataReader
        Dim devno As Integer

        ' The table name comes from rdevtble and is joined into the SQL text, while the device
        ' name is passed as a parameter.
        cmdlist = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        ' OleDb binds "?" by position, so parameters must be added in placeholder order.
        cmdlist.Parameters.AddWithValue("?", rout_dev)
        rdrlist = cmdlist.ExecuteReader()
        If rdrlist.HasRows Then
            rdrlist.Read()
            ' Column 0 is taken as the device number. With no matching row the result stays 0.
            devno = rdrlist.Item(0)
        End If

        rdrlist.Close()

        ' Returns 0 when no row has the given dev_name.
        Return devno

    End Function

End Class
