''' <summary>
''' Controls and layout are declared in this class's Designer partial. Each pair of mode radio
''' buttons sits in its own panel there, so one accounting and one reactivation mode are chosen.
''' </summary>
Public Class frmaddAAAservergroup

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        ' When gblnuserres is True nothing is checked or saved, and the form just closes.
        If gblnuserres = False Then
            If txtaaaservgroup.Text = "" Then
                MsgBox("Enter AAA server group name")
                txtaaaservgroup.Focus()
                Exit Sub
            End If
            If cboprotocol.SelectedIndex = -1 Then
                MsgBox("Select protocol from drop down")
                cboprotocol.Focus()
                Exit Sub
            End If
            ' Dead time and attempts are whole numbers: one digit or more and nothing else.
            If txtdeadtime.Text = "" Or txtdeadtime.Text Like "*[!0-9]*" Then
                MsgBox("Enter valid dead time")
                txtdeadtime.Text = ""
                txtdeadtime.Focus()
                Exit Sub
            End If
            If txtmaxfailedatt.Text = "" Or txtmaxfailedatt.Text Like "*[!0-9]*" Then
                MsgBox("Enter valid max failed attempts")
                txtmaxfailedatt.Text = ""
                txtmaxfailedatt.Focus()
                Exit Sub
            End If
            ' A group row has no server address (servip); OleDb binds "?" by position.
            Dim cmd As OleDbCommand = New OleDbCommand("insert into aaaservtbl(servgroup,protocol,accmode,reactmode,deadtime,maxfailatt,qid,userstatus,AnsCor) values(?,?,?,?,?,?,?,True,False)", con)
            cmd.Parameters.AddWithValue("@servgroup", txtaaaservgroup.Text)
            cmd.Parameters.AddWithValue("@protocol", cboprotocol.Text)
            cmd.Parameters.AddWithValue("@accmode", If(rdosimultaneous.Checked, rdosimultaneous.Text, rdosingle.Text))
            cmd.Parameters.AddWithValue("@reactmode", If(rdotimed.Checked, rdotimed.Text, rdodepletion.Text))
            cmd.Parameters.AddWithValue("@deadtime", txtdeadtime.Text)
            cmd.Parameters.AddWithValue("@maxfailatt", txtmaxfailedatt.Text)
            cmd.Parameters.AddWithValue("@qid", gcurqid)
            cmd.ExecuteNonQuery()
        End If
        Me.Close()
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmaddAAAservergroup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                ' Only a user close resets blnbutendis.
                blnbutendis = False
        End Select
    End Sub
End Class
