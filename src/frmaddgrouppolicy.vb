''' <summary>
''' Dialog for one group policy of the current exercise ("a" adds, "e" edits). The row of
''' group_policy is gpname, gptype, tunnelprot, dnsservers, winsservers, domainname, qid,
''' userstatus, AnsCor; the connection-profile forms list column 0.
''' </summary>
Public Class frmaddgrouppolicy

    Private strtemptext As String

    Sub New(ByVal strtmptext As String)
        InitializeComponent()
        strtemptext = strtmptext
    End Sub

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim cmd As OleDbCommand
        ' When gblnuserres is True nothing is checked or saved, and the form just closes.
        If gblnuserres = False Then
            If frmclientlessvpn.condfor_groupname(txtname.Text) = False Then
                MsgBox("Enter valid group policy name,up to 40 characters", , "GUI")
                txtname.Focus()
                Exit Sub
            End If
            ' One learner row per qid: the old one is replaced.
            cmd = New OleDbCommand("delete * from group_policy where qid=? and userstatus=yes and AnsCor=No", con)
            cmd.Parameters.AddWithValue("@qid", gcurqid)
            cmd.ExecuteNonQuery()
            ' The checked protocols are kept as one text, as the list shows them.
            Dim strtunnel As String = Join((From chk In {chkclientless, chksslvpnclient, chkipsecikev2} Where chk.Checked Select chk.Text).ToArray, ", ")
            cmd = New OleDbCommand("insert into group_policy values(?,?,?,?,?,?,?,yes,no)", con)
            cmd.Parameters.AddWithValue("@gpname", txtname.Text)
            cmd.Parameters.AddWithValue("@gptype", cbotype.Text)
            cmd.Parameters.AddWithValue("@tunnelprot", If(strtunnel, ""))
            cmd.Parameters.AddWithValue("@dnsservers", txtdnsservers.Text)
            cmd.Parameters.AddWithValue("@winsservers", txtwinservers.Text)
            cmd.Parameters.AddWithValue("@domainname", txtdomainname.Text)
            cmd.Parameters.AddWithValue("@qid", gcurqid)
            cmd.ExecuteNonQuery()
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lists the names (column 0) of the group policies saved for this qid in a profile form's
    ''' "Group Policy" combo.
    ''' </summary>
    Friend Shared Sub fill_grouppolicycombo(ByVal cbogrouppolicy As ComboBox)
        Dim cmd As OleDbCommand = New OleDbCommand("select * from group_policy where qid=? and userstatus=yes and AnsCor=No", con)
        cmd.Parameters.AddWithValue("@qid", gcurqid)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        Do While rdr.Read()
            cbogrouppolicy.Items.Add(rdr(0))
        Loop
        rdr.Close()
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmaddgrouppolicy_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            blnbutendis = False
        End If
    End Sub

    Private Sub frmaddgrouppolicy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If strtemptext = "e" Then
            Dim cmd As OleDbCommand = New OleDbCommand("select * from group_policy where qid=? and userstatus=yes and AnsCor=No", con)
            cmd.Parameters.AddWithValue("@qid", gcurqid)
            Dim rdr As OleDbDataReader = cmd.ExecuteReader
            ' Only the first matching row is shown.
            If rdr.Read() Then
                txtname.Text = rdr(0)
                cbotype.Text = rdr(1)
                For Each chk As CheckBox In {chkclientless, chksslvpnclient, chkipsecikev2}
                    chk.Checked = InStr(rdr(2), chk.Text) > 0
                Next
                txtdnsservers.Text = rdr(3)
                txtwinservers.Text = rdr(4)
                txtdomainname.Text = rdr(5)
            End If
            rdr.Close()
        End If
    End Sub

End Class
