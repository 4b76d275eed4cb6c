Imports System.Data.OleDb

Public Class frmshowcorans

    Private Sub butclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butclose.Click

        Me.Close()

    End Sub
    ''' <summary>
    ''' The Close button also arrives here as UserClosing, so both ways of closing clear the open
    ''' flag.
    ''' </summary>
    Private Sub frmshowcorans_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'user click closing button on form
        If e.CloseReason = CloseReason.UserClosing Then

            'set global variable that form is closed
            blnrevcoransopen = False
            e.Cancel = False

        End If


    End Sub
    Private Sub fetch_coransimage()

        'fetch correct ans image from ccnasec_sim1ques

        'vairbale declaration
        Dim picfilename As String = ""

        ' OLE DB placeholders are positional, so only the parameter order counts, not its name.
        Dim mycmd1 As New OleDbCommand("select * from ccnasec_sim1ques where qid=?", con)
        mycmd1.Parameters.AddWithValue("?", gcurqid)

        Dim myreader As OleDbDataReader

        myreader = mycmd1.ExecuteReader
        Try

        ' The file name is column 4 of select *, so the table's column order must stay fixed. With
        ' no row the picture stays empty.
        If myreader.HasRows Then

            'read one record         
            myreader.Read()

            'fetch correct ans image
            picfilename = myreader.Item(4)

            'show correct ans image 
            'purpose of picfilename is for path which is dynamica 
            'path is define under module file
            ' Path.Combine, as Image.FromFile does not go through MONO_IOMAP.
            Me.piccorans.Image = Image.FromFile(IO.Path.Combine(gstrpath1, picfilename))

        End If

        Finally
            myreader.Close()
        End Try
    End Sub
    Private Sub frmshowcorans_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '*******************************************************************
        'Form_Load Event
        'fetch correct ans image from ccnasec_sim1ques table and display on prictureban
        '*******************************************************************

        Call fetch_coransimage()

    End Sub

    ''' <summary>
    ''' Wheel events go to the focused control, so the panel takes focus on hover.
    ''' </summary>
    Private Sub Panel1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.MouseEnter
        Panel1.Focus()
    End Sub

    Private Sub Panel1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseWheel
        ' Each wheel event scrolls 2 units whatever the Delta. Clamping keeps Value in range, e.g.
        ' Value 1 scrolling up goes to Minimum.
        If e.Delta > 0 Then
            If Panel1.VerticalScroll.Value - 2 >= Panel1.VerticalScroll.Minimum Then
                Panel1.VerticalScroll.Value -= 2
            Else
                Panel1.VerticalScroll.Value = Panel1.VerticalScroll.Minimum
            End If
        Else
            If Panel1.VerticalScroll.Value + 2 <= Panel1.VerticalScroll.Maximum Then
                Panel1.VerticalScroll.Value += 2
            Else
                Panel1.VerticalScroll.Value = Panel1.VerticalScroll.Maximum
            End If
        End If
    End Sub
End Class
