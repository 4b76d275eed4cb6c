' Lets the user enter or edit one address pool (name, starting IP address, ending IP address and
' subnet mask) for the current gcurqid and stores it in the Add_Addresspools table. The text given
' to the constructor decides whether Load fills the boxes from the saved row. OK checks the four
' boxes, updates the saved row if one exists or inserts a new one, and then closes the form. Both
' paths use the shared connection con and select rows by qid with userstatus yes and AnsCor No.
' Load reads the first matching row, while the update writes to every matching row.
Imports System.Data.OleDb

Public Class frmaddippool

    ''' <summary>
    ''' Mode text from the opener; "e" makes Load fill the boxes from the saved row, and any other
    ''' value leaves them empty.
    ''' </summary>
    Private strtemptext As String

    Sub New(ByVal strtmptext As String)
        InitializeComponent()
        strtemptext = strtmptext
    End Sub


    ''' <summary>
    ''' Nothing is checked or saved when gblnuserres is True or the pool name is empty, and in those
    ''' cases the form still closes at the end. Each failed check shows a message, focuses the box
    ''' and leaves the form open. A badly formed address or mask is also cleared.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim cmd As OleDbCommand
        Dim ldev_num As Integer = 0

        If gblnuserres = False Then
            If txtpoolname.Text <> "" Then

            If condfor_poolname(txtpoolname.Text) = False Then
                    MsgBox("Enter valid pool name,up to 40 characters", , "GUI")
                    txtpoolname.Focus()
                    Exit Sub
                End If

                If txtstartingaddress.Text = "" Then
                    MsgBox("Enter Starting IP address")
                    txtstartingaddress.Focus()
                    Exit Sub
                End If
                If CheckValidate(txtstartingaddress.Text) = False Then
                    MsgBox("Enter valid starting address")
                    txtstartingaddress.Text = ""
                    txtstartingaddress.Focus()
                    Exit Sub
                End If

                If txtendingaddress.Text = "" Then
                    MsgBox("Enter ending ip address")
                    txtendingaddress.Focus()
                    Exit Sub
                End If
                If CheckValidate(txtendingaddress.Text) = False Then
                    MsgBox("Enter valid ending address")
                    txtendingaddress.Text = ""
                    txtendingaddress.Focus()
                    Exit Sub
                End If

                If txtsubnetmask.Text = "" Then
                    MsgBox("Enter Subnet Mask")
                    txtsubnetmask.Focus()
                    Exit Sub
                End If
                If CheckValidate(txtsubnetmask.Text) = False Then
                    MsgBox("Enter valid subnet mask")
                    txtsubnetmask.Text = ""
                    txtsubnetmask.Focus()
                    Exit Sub
                End If

                ' The existence check uses the same row filter as the update, so the update branch
                ' writes to the rows this query found.
                Dim addstexistordonotexist = "select * from Add_Addresspools where qid= " & gcurqid & " and userstatus=yes and AnsCor=No"

                cmd = New OleDbCommand(addstexistordonotexist, con)
                Dim addstexistordnotexistreader = cmd.ExecuteReader

                If addstexistordnotexistreader.HasRows Then

                    Dim addupdate As String = "update Add_Addresspools set poolname=?,staddress=?,endaddress=?,subnetmask=? where qid=" & gcurqid & " and userstatus=yes and AnsCor=No"
                    cmd = New OleDbCommand(addupdate, con)
                    cmd.Parameters.AddWithValue("@poolname", txtpoolname.Text)
                    cmd.Parameters.AddWithValue("@staddress", txtstartingaddress.Text)
                    cmd.Parameters.AddWithValue("@endaddress", txtendingaddress.Text)
                    cmd.Parameters.AddWithValue("@subnetmask", txtsubnetmask.Text)
                    cmd.ExecuteNonQuery()
                Else
                    ' The new row gets userstatus True and AnsCor False so that the filters here
                    ' and in Load find it next time.
                    Dim insertaddquery As String = "insert into Add_Addresspools(poolname,staddress,endaddress,subnetmask,qid,userstatus,Anscor) values(?,?,?,?," & gcurqid & "," & True & "," & False & ")"

                    cmd = New OleDbCommand(insertaddquery, con)
                    cmd.Parameters.AddWithValue("@poolname", txtpoolname.Text)
                    cmd.Parameters.AddWithValue("@staddress", txtstartingaddress.Text)
                    cmd.Parameters.AddWithValue("@endaddress", txtendingaddress.Text)
                    cmd.Parameters.AddWithValue("@subnetmask", txtsubnetmask.Text)
                    cmd.ExecuteNonQuery()
                End If
                addstexistordnotexistreader.Close()

            End If
        End If
    Me.Close()

    End Sub


    ''' <summary>
    ''' Accepts only names of 1 to 40 ASCII letters and digits. Each pass takes the first character
    ''' of strname and then drops it, so the loop walks the name from left to right. The first
    ''' character outside those ranges jumps out with nameoktouse False. For example, "Pool1" passes
    ''' and "my pool" fails at the space. A name of 41 letters passes the loop but fails the length
    ''' test. An empty name never enters the loop, so nameoktouse stays False and the result is
    ''' False.
    ''' </summary>
    Private Function condfor_poolname(ByVal strpoolname As String) As Boolean

        Dim chastr As String
        Dim charasc As Integer
        Dim lenname As Integer
        Dim strname As String
        Dim errsts As Boolean = True
        Dim nameoktouse As Boolean

        lenname = Len(strpoolname)
        strname = strpoolname
        For i As Integer = 1 To Len(strpoolname)
            chastr = Microsoft.VisualBasic.Left(strname, 1)
            charasc = Asc(chastr)

            ' And binds tighter than Or, so this tests three ranges: digits, upper case letters
            ' and lower case letters.
            If charasc >= Asc("0") And charasc <= Asc("9") Or charasc >= Asc("A") And charasc <= Asc("Z") Or charasc >= Asc("a") And charasc <= Asc("z") Then
                nameoktouse = True
            Else
                nameoktouse = False
                GoTo lablout
            End If

            strname = Microsoft.VisualBasic.Right(strname, Len(strname) - 1)
        Next
lablout:

        errsts = False

        If lenname <= 40 And nameoktouse = True Then
            errsts = True
        End If

        Return errsts
    End Function


    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only a close with reason UserClosing clears blnbutendis; other close reasons leave it
    ''' unchanged.
    ''' </summary>
    Private Sub frmaddippool_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub

    Private Sub frmaddippool_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If strtemptext = "e" Then
            Dim namelist_netpol, tyname, staddress, endaddress, subnetmask As String
            Dim cmd As OleDbCommand
            Dim addstexistordonotexist = "select * from Add_Addresspools where qid=" & gcurqid & " and userstatus=yes and AnsCor=No"

            cmd = New OleDbCommand(addstexistordonotexist, con)
            Dim addstexistordnotexistreader = cmd.ExecuteReader

            If addstexistordnotexistreader.HasRows Then
                addstexistordnotexistreader.Read()
                ' Columns are read by position, so the first four columns of the table are taken
                ' as pool name, starting address, ending address and subnet mask, in that order.
                tyname = addstexistordnotexistreader.Item(0)
                staddress = addstexistordnotexistreader.Item(1)
                endaddress = addstexistordnotexistreader.Item(2)
                subnetmask = addstexistordnotexistreader.Item(3)

                ' A field holding the text UA is skipped, so its box stays empty.
                If tyname <> "UA" Then
                    txtpoolname.Text = tyname
                End If
                If staddress <> "UA" Then
                    txtstartingaddress.Text = staddress
                End If
                If endaddress <> "UA" Then
                    txtendingaddress.Text = endaddress
                End If
                If subnetmask <> "UA" Then
                    txtsubnetmask.Text = subnetmask
                End If
            End If
            addstexistordnotexistreader.Close()
        End If

    End Sub
    ''' <summary>
    ''' Looks up a device by name in the table named by rdevtble and returns the first column of the
    ''' first matching row. With no match it returns 0, the default value of ldev_num.
    ''' </summary>
    Private Function functoret_devnumfrom_routdevtable(ByVal rout_dev As String) As Integer

        Dim cmd As OleDbCommand
        Dim ldev_num As Integer
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", rout_dev)
        Dim retdevnumreader = cmd.ExecuteReader

        If retdevnumreader.HasRows Then
            retdevnumreader.Read()
            ldev_num = retdevnumreader.Item(0)
        End If
        retdevnumreader.Close()
        Return ldev_num
    End Function

   
End Class
