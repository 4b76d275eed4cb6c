' Second wizard page collects a peer IP address and a VPN access interface. On Load it fills both
' fields from an existing answer row for gcurqid, and Next writes them back. Next validates the
' inputs, saves only when gblnuserres is False, sets blnisfrunning to True and opens
' frmvpnwizard3, while Back returns to frmvpnwizard1. Both moves dispose this form before showing
' the other page.
Imports System.Windows.Forms
Imports System.Data.OleDb
Public Class frmvpnwizard2

    Private Sub butback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butback.Click
        Me.Dispose()
        Dim fvpn As New frmvpnwizard1
        fvpn.Show()
    End Sub

    Private Sub butnext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butnext.Click

        If validatedata() = False Then
            Exit Sub
        End If

        If gblnuserres = False Then
            save_peeripaddress()
        End If

        blnisfrunning = True
        Me.Dispose()
        Dim fvpn As New frmvpnwizard3
        fvpn.Show()
    End Sub
    ''' <summary>
    ''' Returns True unless a non-empty address fails CheckValidate or no interface is chosen. The
    ''' interface is checked only when an address was entered, so an empty address passes and Next
    ''' continues without saving.
    ''' </summary>
    Private Function validatedata() As Boolean
        validatedata = True
        If txtpeeripadd.Text <> "" Then
            If CheckValidate(txtpeeripadd.Text) = False Then
                MsgBox("Invalid Peer IP address", MsgBoxStyle.OkOnly, "VPN")
                validatedata = False
                Exit Function
            End If
            If cboaccinterface.Text = "" Then
                MsgBox("Select VPN Access Interface from drop down")
                validatedata = False
                Exit Function
            End If

        Else
            Exit Function
        End If
    End Function

    Private Sub save_peeripaddress()
        If txtpeeripadd.Text <> "" Then
            Dim cmdvpn As OleDbCommand
            Dim drvpn As OleDbDataReader
            ' Looks for this question's user row with AnsCor=No to choose between update and
            ' insert. The reader stays open until after the write.
            cmdvpn = New OleDbCommand("select * from sitetositevpnconf where qid=" & gcurqid & " and userstatus=yes and AnsCor=No", con)
            drvpn = cmdvpn.ExecuteReader()
            If drvpn.HasRows = True Then
                ' The update filters on qid and userstatus only, so it applies to every user row
                ' for this question whatever its AnsCor value.
                cmdvpn = New OleDbCommand("update sitetositevpnconf set peeripaddress=?,vpnaccinterface=? where qid=" & gcurqid & " and userstatus=yes", con)
                cmdvpn.Parameters.AddWithValue("peeripaddress", txtpeeripadd.Text)
                cmdvpn.Parameters.AddWithValue("vpnaccinterface", cboaccinterface.Text)
                cmdvpn.ExecuteNonQuery()
            Else
                ' gcurqid and the True/False literals are joined into the SQL text, and only the
                ' two text fields are bound as positional ? parameters, in the order they are
                ' added.
                cmdvpn = New OleDbCommand("insert into sitetositevpnconf(peeripaddress,vpnaccinterface,qid,userstatus,AnsCor) values(?,?," & gcurqid & "," & True & "," & False & ")", con)
                cmdvpn.Parameters.AddWithValue("peeripaddress", txtpeeripadd.Text)
                cmdvpn.Parameters.AddWithValue("vpnaccinterface", cboaccinterface.Text)
                cmdvpn.ExecuteNonQuery()
            End If
            drvpn.Close()
        End If
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmvpnwizard2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case windows.forms.CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub

    Private Sub frmvpnwizard2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim cmdvpn As OleDbCommand
        cmdvpn = New OleDbCommand("select * from sitetositevpnconf where qid=" & gcurqid & " and userstatus=yes and Anscor=No", con)
        Dim drvpn As OleDbDataReader
        drvpn = cmdvpn.ExecuteReader
        If drvpn.HasRows = True Then
            drvpn.Read()
            ' Reads the first two columns by position as peer IP and interface, turning DBNull
            ' into an empty string. Only the first matching row is used.
            txtpeeripadd.Text = IIf(IsDBNull(drvpn(0)) = True, "", drvpn(0))
            cboaccinterface.Text = IIf(IsDBNull(drvpn(1)) = True, "", drvpn(1))
        End If
        drvpn.Close()
    End Sub

    Private Sub cboaccinterface_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboaccinterface.KeyPress
        ' Marking every key press handled stops typing in the combo box, so the interface can only
        ' be picked from the drop-down list.
        e.Handled = True
    End Sub


End Class
