' Lists the interfaces of the device named in Modcon.deviceused in a grid, and shows a summary of
' the selected row. Every query runs on the shared Modcon.con connection. Each query first turns
' the device name into its key through functoret_devindex, then reads interface rows whose ref
' matches that key. Load and every Activated event rebuild the grid. While the shared
' Modcon.blnbutendis flag is True, the Edit and Summary buttons stay disabled and a user close is
' refused.
Imports System.Data.OleDb

Public Class frminterfaceandconnections




    Private Sub butedit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butedit.Click
        ' Edit and Summary stay disabled until Activated sees blnbutendis False again.
        blnbutendis = True
        butedit.Enabled = False
        butsummary.Enabled = False
        ' Passes the first cell (the interface name) and the device key to the edit form. The grid
        ' must have a current row here, or CurrentRow is Nothing.
        Dim fedit As frminterfacefeatureedit = New frminterfacefeatureedit(dginterfacecon.CurrentRow.Cells(0).Value, functoret_devindex())
        fedit.Show()
    End Sub

    Private Sub butsummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butsummary.Click
        Dim strip As String = dginterfacecon.CurrentRow.Cells(1).Value
        lblinterfacename.Text = dginterfacecon.CurrentRow.Cells(0).Value
        lblipaddsubnetmaskvalue.Text = strip & "/" & fetchmaskaddfor_givenip(strip)
        lblencapvalue.Text = fetchencapfor_interface(lblinterfacename.Text)
        ' Cell 4 holds the "Up" or "Down" text written by display_interfacedetails, so exactly one
        ' of the two labels is visible.
        lblintup.Visible = dginterfacecon.CurrentRow.Cells(4).Value = "Up"
        lblintdown.Visible = Not lblintup.Visible
    End Sub

    Private Function fetchmaskaddfor_givenip(ByVal devipadd As String) As String

        Dim maskstr As String = ""
        Dim cmd As OleDbCommand
        Dim dtreader As OleDbDataReader
        Dim iref As Integer

        iref = functoret_devindex()

        ' OleDb parameters are positional, so they must be added in the order of the placeholders:
        ' ref first, then ip.
        cmd = New OleDbCommand("select mask from " & Modcon.riptbl & " where ref=? and ip=?", Modcon.con)
        cmd.Parameters.AddWithValue("?", iref)
        cmd.Parameters.AddWithValue("?", devipadd)
        dtreader = cmd.ExecuteReader()
        If (dtreader.HasRows = True) Then
            dtreader.Read()
            ' Only the first matching row is read. The result stays empty when nothing matches.
            maskstr = dtreader.Item(0)
        End If
        dtreader.Close()
        Return maskstr

    End Function

    Private Function functoret_devindex() As Integer

        Dim cmd As OleDbCommand
        Dim dtreader As OleDbDataReader
        Dim iref As Integer

        cmd = New OleDbCommand("SELECT * from " & Modcon.rdevtble & " where dev_name = ? ", Modcon.con)
        cmd.Parameters.AddWithValue("?", Modcon.deviceused)
        dtreader = cmd.ExecuteReader()
        If (dtreader.HasRows = True) Then
            dtreader.Read()
            ' The first column of the first matching device row is used as the key. If no device
            ' matches, iref stays 0, and the later queries filter on ref 0.
            iref = dtreader.Item(0)
        End If
        dtreader.Close()
        Return iref


    End Function

    Private Function fetchencapfor_interface(ByVal devintname As String) As String

        Dim encapstr As String = ""
        Dim cmd As OleDbCommand
        Dim dtreader As OleDbDataReader
        cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name=?", Modcon.con)
        cmd.Parameters.AddWithValue("?", Modcon.deviceused)
        cmd.Parameters.AddWithValue("?", devintname)
        dtreader = cmd.ExecuteReader()
        If (dtreader.HasRows = True) Then


            dtreader.Read()
            ' Index 11 counts across the joined columns, int_device's followed by int_det's, so it
            ' shifts if either table's columns change.
            encapstr = dtreader.Item(11)

        End If
        dtreader.Close()


        Return encapstr

    End Function

    Private Sub frminterfaceandconnections_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' This runs on every activation, so the list shows what the edit dialog saved.
        display_interfacedetails()
        If Modcon.blnbutendis = False Then

            butedit.Enabled = True


            butsummary.Enabled = True


        End If

    End Sub

    Private Sub frminterfaceandconnections_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim cancel As Boolean = e.Cancel
        Select Case e.CloseReason
            Case CloseReason.UserClosing


                ' Only user closes are blocked; closes for any other reason pass through
                ' unchanged.
                If Modcon.blnbutendis = True Then
                    cancel = True
                    e.Cancel = cancel
                Else
                    Modcon.blnisfrunning = False
                    cancel = False
                End If
            Case Else


        End Select

    End Sub

    Private Sub frminterfaceandconnections_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        display_interfacedetails()
    End Sub

    Private Sub display_interfacedetails()

        Dim cmd As OleDbCommand
        Dim dtreader As OleDbDataReader
        Dim iref As Integer
        Dim stirperm As String
        Dim boolint As Boolean
        Dim intrecs As Integer = 0
        Dim intn As String


        ' Clearing first stops repeated activations from appending duplicate rows, and keeps
        ' intrecs in step with the new row index.
        dginterfacecon.Rows.Clear()
        iref = functoret_devindex()
        cmd = New OleDbCommand("select * from " & Modcon.riptbl & " where ref=" & iref, Modcon.con)
        dtreader = cmd.ExecuteReader()

        Do While dtreader.Read = True

            dginterfacecon.Rows.Add()

            dginterfacecon.Rows(intrecs).Cells(0).Value = dtreader.Item(2)
            dginterfacecon.Rows(intrecs).Cells(1).Value = dtreader.Item(3)
            ' Column 10 holds the interface's up/down flag.
            boolint = dtreader.Item(10)
            If boolint = True Then

                stirperm = "Up"
            Else

                stirperm = "Down"
            End If
            dginterfacecon.Rows(intrecs).Cells(4).Value = stirperm
            intn = dtreader.Item(2)
            ' Matching is case-insensitive and stops at the first hit. "FastEthernet0/0" and
            ' "Ethernet1" both become "Ethernet", "VLAN10" becomes "Vlan", and "Loopback0" matches
            ' nothing, so it keeps its raw name.
            If InStr(UCase(intn), "SERIAL") > 0 Then
                intn = "Serial"
            ElseIf InStr(UCase(intn), "FASTETHERNET") > 0 Then
                intn = "Ethernet"
            ElseIf InStr(UCase(intn), "ETHERNET") > 0 Then
                intn = "Ethernet"
            ElseIf InStr(UCase(intn), "VLAN1") > 0 Then
                intn = "Vlan"
            End If
            dginterfacecon.Rows(intrecs).Cells(2).Value = intn
            ' The fourth column is always filled with "0".
            dginterfacecon.Rows(intrecs).Cells(3).Value = "0"
            intrecs = intrecs + 1
        Loop

        dtreader.Close()
    End Sub
End Class
