''' <summary>
''' Dialog for one AnyConnect client profile of the current exercise ("a" adds, "e" edits). The
''' row of clientprofile is profname, profusage, gpname, proflocation, qid, userstatus, AnsCor.
''' </summary>
Public Class frmaddanyconnectclientprofile

    ''' <summary>
    ''' Load only checks for "e"; any other value opens the dialog with empty fields.
    ''' </summary>
    Private strtemptext As String

    Sub New(ByVal strtmptext As String)
        InitializeComponent()
        strtemptext = strtmptext
    End Sub

    ''' <summary>
    ''' When gblnuserres is True, nothing is checked or written, and OK only closes the dialog. A
    ''' name that fails frmclientlessvpn.condfor_groupname keeps the dialog open with the focus on
    ''' that box.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim cmd As OleDbCommand
        If gblnuserres = False Then
            If frmclientlessvpn.condfor_groupname(txtname.Text) = False Then
                MsgBox("Enter valid profile name,up to 40 characters", , "GUI")
                txtname.Focus()
                Exit Sub
            End If
            ' One learner row per qid: the old one is replaced.
            cmd = New OleDbCommand("delete * from clientprofile where qid=? and userstatus=yes and AnsCor=No", con)
            cmd.Parameters.AddWithValue("@qid", gcurqid)
            cmd.ExecuteNonQuery()
            ' The ? placeholders bind by position, so the parameters must be added in column
            ' order: profname, profusage, gpname, proflocation, qid.
            cmd = New OleDbCommand("insert into clientprofile values(?,?,?,?,?,yes,no)", con)
            cmd.Parameters.AddWithValue("@profname", txtname.Text)
            cmd.Parameters.AddWithValue("@profusage", cbousage.Text)
            cmd.Parameters.AddWithValue("@gpname", cbogrouppolicy.Text)
            cmd.Parameters.AddWithValue("@proflocation", txtlocation.Text)
            cmd.Parameters.AddWithValue("@qid", gcurqid)
            cmd.ExecuteNonQuery()
        End If
        Me.Close()
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmaddanyconnectclientprofile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user close clears blnbutendis; other close reasons leave it as it was.
        If e.CloseReason = CloseReason.UserClosing Then
            blnbutendis = False
        End If
    End Sub

    Private Sub frmaddanyconnectclientprofile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The combo is filled before the saved row is read, so it already lists this qid's
        ' policies when its text is set.
        frmaddgrouppolicy.fill_grouppolicycombo(cbogrouppolicy)
        If strtemptext = "e" Then
            Dim cmd As OleDbCommand = New OleDbCommand("select * from clientprofile where qid=? and userstatus=yes and AnsCor=No", con)
            cmd.Parameters.AddWithValue("@qid", gcurqid)
            Dim rdr As OleDbDataReader = cmd.ExecuteReader
            ' With no learner row for this qid, edit mode shows empty fields, and only the first
            ' row is read.
            If rdr.Read() Then
                txtname.Text = rdr(0)
                cbousage.Text = rdr(1)
                cbogrouppolicy.Text = rdr(2)
                txtlocation.Text = rdr(3)
            End If
            rdr.Close()
        End If
    End Sub

End Class
