Public Class frmaddaaaserver
    ''' <summary>
    ''' Close() also reports UserClosing, so both Cancel and the title-bar button clear blnbutendis.
    ''' Other close reasons leave it unchanged.
    ''' </summary>
    Private Sub frmaddaaaserver_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub
    Private Sub frmaddaaaserver_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub fill_interfacetypecombo()
        Dim intrefadd As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim strinterfacename As String = ""
        cmd = New OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        ' A missing device name is sent as an empty string. With no match, intrefadd stays 0 and
        ' the second query looks up ref 0.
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
            ' Loopback interfaces are left out, matched case-insensitively anywhere in the name.
            If InStr(UCase(strinterfacename), "LOOPBACK") = 0 Then
                cbointerfacename.Items.Add(strinterfacename)
            End If
        End While
        dr.Close()
    End Sub

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
End Class
