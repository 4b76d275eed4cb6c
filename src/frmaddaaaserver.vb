''' <summary>
''' Dialog that adds an AAA server row for the current question. On load it fills the interface
''' combo with the non-loopback interfaces of the device named in deviceused. OK validates the IP
''' and inserts a row into aaaservtbl only while gblnuserres is False. Closing it clears
''' blnbutendis.
''' </summary>
Public Class frmaddaaaserver
    Private Sub frmaddaaaserver_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Me.Close from either button also reports UserClosing, so every close through this form
        ' clears blnbutendis.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub
    Private Sub frmaddaaaserver_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fill_interfacetypecombo()
    End Sub

    Private Sub fill_interfacetypecombo()
        Dim intrefadd As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim strinterfacename As String = ""
        ' Column 0 of the matching device row is the key for the interface table; if no device
        ' matches, intrefadd stays 0 and the next query asks for ref=0.
        cmd = New OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            intrefadd = dr.Item(0)
        End If
        dr.Close()
        cbointerfacename.Items.Clear()
        cmd = New OleDb.OleDbCommand("select * from " & riptbl & " where ref=" & intrefadd, con)
        dr = cmd.ExecuteReader
        While dr.Read
            strinterfacename = dr.Item(2)
            ' UCase makes the test case-insensitive and InStr returns 0 when absent, so
            ' "Loopback0" is left out.
            If InStr(UCase(strinterfacename), "LOOPBACK") = 0 Then
                cbointerfacename.Items.Add(strinterfacename)
            End If
        End While
        dr.Close()
    End Sub

    ''' <summary>
    ''' Saves a server row of the group in lblservergroup, which the servers list sets.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        ' When gblnuserres is True nothing is saved and the form just closes.
        If gblnuserres = False Then
            If CheckValidate(txtserveripadd.Text) = False Then
                MsgBox("Enter valid server IP address")
                txtserveripadd.Text = ""
                txtserveripadd.Focus()
                Exit Sub
            End If
            ' OleDb binds ? markers by position, so the AddWithValue calls must follow the column
            ' order; their names are not used.
            Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand("insert into aaaservtbl(servgroup,servip,intname,timeout,qid,userstatus,AnsCor) values(?,?,?,?,?,True,False)", con)
            cmd.Parameters.AddWithValue("@servgroup", lblservergroup.Text)
            cmd.Parameters.AddWithValue("@servip", txtserveripadd.Text)
            cmd.Parameters.AddWithValue("@intname", cbointerfacename.Text)
            cmd.Parameters.AddWithValue("@timeout", txttimeout.Text)
            cmd.Parameters.AddWithValue("@qid", gcurqid)
            cmd.ExecuteNonQuery()
        End If
        Me.Close()
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
End Class
