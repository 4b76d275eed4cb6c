' Edits the single clientless profile row (proftype 'cp') that the learner owns in Accprofile for
' the current gcurqid, using the shared connection con. On load it fills the group policy list
' and, if built with "e", copies the stored row into the controls by column position. OK checks
' the name, then updates that row or inserts one with the same ten values, and closes. When
' gblnuserres is True nothing is written. Closing with CloseReason.UserClosing sets blnbutendis to
' False.
Imports System.Data.OleDb
Public Class frmclientlessvpn
    ''' <summary>
    ''' Mode text from the constructor; only the value "e" makes Load read back a saved row.
    ''' </summary>
    Private strtemptext As String
    Public Sub New(ByVal strtmptext As String)
        InitializeComponent()
        strtemptext = strtmptext
    End Sub

    Private Sub frmclientlessvpn_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim cmd As OleDbCommand
        ' With gblnuserres True, validation and the database write are skipped and the form just
        ' closes.
        If gblnuserres = False Then
            If condfor_groupname(txtname.Text) = False Then
                MsgBox("Enter valid name,up to 40 characters", , "GUI")
                txtname.Focus()
                Exit Sub
            End If
            ' A learner row of this kind for this qid decides between update and insert. Both take
            ' the values in the same order, qid last.
            cmd = New OleDbCommand("select * from Accprofile where qid=? and userstatus=yes and AnsCor=No and proftype='cp'", con)
            cmd.Parameters.AddWithValue("@qid", gcurqid)
            Dim rdr As OleDbDataReader = cmd.ExecuteReader
            If rdr.HasRows Then
                cmd = New OleDbCommand("update Accprofile set profilename=?,authmethod=?,servergroup=?,alias=?,sslvpn=?,grouppolicy=?,uselocal=?,dnsgroup=?,dnsservers=?,domainname=? where qid=? and userstatus=yes and AnsCor=No and proftype='cp'", con)
            Else
                cmd = New OleDbCommand("insert into Accprofile(profilename,authmethod,servergroup,alias,sslvpn,grouppolicy,uselocal,dnsgroup,dnsservers,domainname,qid,proftype,userstatus,AnsCor) values(?,?,?,?,?,?,?,?,?,?,?,'cp',yes,no)", con)
            End If
            ' The reader must be closed before the update or insert runs on the same connection.
            rdr.Close()
            ' OleDb matches ? placeholders by position, not by name, so these Add calls must
            ' follow the column order in both statements.
            cmd.Parameters.AddWithValue("@profilename", txtname.Text)
            ' If no radio button is checked, an empty string is stored.
            cmd.Parameters.AddWithValue("@authmethod", If(rdoaaa.Checked, "AAA", If(rdocertificate.Checked, "Certificate", If(rdoboth.Checked, "Both", ""))))
            cmd.Parameters.AddWithValue("@servergroup", cboservergroup.Text)
            cmd.Parameters.AddWithValue("@alias", txtaliasname.Text)
            cmd.Parameters.AddWithValue("@sslvpn", chkenclsslvpn.Checked)
            cmd.Parameters.AddWithValue("@grouppolicy", cbogrouppolicy.Text)
            cmd.Parameters.AddWithValue("@uselocal", chkuselocalservgroup.Checked)
            cmd.Parameters.AddWithValue("@dnsgroup", cbodnservgroup.Text)
            cmd.Parameters.AddWithValue("@dnsservers", txtdnsservadd.Text)
            cmd.Parameters.AddWithValue("@domainname", txtdnsdomname.Text)
            cmd.Parameters.AddWithValue("@qid", gcurqid)
            cmd.ExecuteNonQuery()
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Peels off the leftmost character on each pass and accepts only ASCII digits and letters
    ''' (48-57, 65-90, 97-122), with a total length of at most 40. For example, "ab_1" stops at '_'
    ''' (95) and gives False. An empty string skips the loop, so blnvalid stays False and the result
    ''' is False.
    ''' </summary>
    Friend Shared Function condfor_groupname(ByVal strpoolname As String) As Boolean
        Dim ascii As Integer
        Dim strchar As String
        Dim blnokay As Boolean = True
        Dim strleftstr As String
        Dim blnvalid As Boolean
        Dim i As Integer = Len(strpoolname)
        Dim strleft As String = strpoolname

        For j = 1 To Len(strpoolname)

            strleftstr = Microsoft.VisualBasic.Left(strleft, 1)
            ascii = Asc(strleftstr)

            If (ascii >= 48 And ascii <= 57) Or (ascii >= 65 And ascii <= 90) Or (ascii >= 97 And ascii <= 122) Then
                blnvalid = True
            Else
                blnvalid = False
                Exit For
            End If

            strleft = Microsoft.VisualBasic.Right(strleft, Len(strleft) - 1)
        Next
        blnokay = False

        ' The length is checked after the loop, so 41 valid characters still give False.
        If i <= 40 And blnvalid Then
            blnokay = True
        End If
        condfor_groupname = blnokay
    End Function
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmclientlessvpn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        frmaddgrouppolicy.fill_grouppolicycombo(cbogrouppolicy)
        If strtemptext = "e" Then
            Dim cmd As OleDbCommand = New OleDbCommand("select * from Accprofile where qid=? and userstatus=yes and AnsCor=No and proftype='cp'", con)
            cmd.Parameters.AddWithValue("@qid", gcurqid)
            Dim rdr As OleDbDataReader = cmd.ExecuteReader
            ' Only the first matching row is used, and fields are read by ordinal 0-9, so the
            ' table's column order must match the insert list.
            If rdr.Read() Then
                txtname.Text = rdr(0)
                ' Each radio button is set by comparing the stored text with its label, so an
                ' unrecognised value leaves all three unchecked.
                rdoaaa.Checked = rdr(1) = "AAA"
                rdocertificate.Checked = rdr(1) = "Certificate"
                rdoboth.Checked = rdr(1) = "Both"
                cboservergroup.Text = rdr(2)
                txtaliasname.Text = rdr(3)
                chkenclsslvpn.Checked = rdr(4)
                cbogrouppolicy.Text = rdr(5)
                chkuselocalservgroup.Checked = rdr(6)
                cbodnservgroup.Text = rdr(7)
                txtdnsservadd.Text = rdr(8)
                txtdnsdomname.Text = rdr(9)
            End If
            rdr.Close()
        End If
    End Sub
    ''' <summary>
    ''' Looks up dev_name in the table named by rdevtble and returns the first column of the first
    ''' match as an integer. With no match it returns 0, and a Nothing argument is searched as an
    ''' empty string.
    ''' </summary>
    Private Function functoret_devnumfrom_routdevtable(ByVal rout_dev As String) As Integer
        Dim cmd As OleDbCommand
        Dim sqlrd As OleDbDataReader
        cmd = New OleDbCommand("SELECT * from " + rdevtble + " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(rout_dev, String.Empty))
        sqlrd = cmd.ExecuteReader()
        If sqlrd.HasRows Then
            sqlrd.Read()
            functoret_devnumfrom_routdevtable = CInt(sqlrd(0))
        End If
        sqlrd.Close()
    End Function


End Class
