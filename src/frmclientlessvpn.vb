Imports System.Data.OleDb
Public Class frmclientlessvpn
    Private strtemptext As String
    Public Sub New(ByVal strtmptext As String)
        InitializeComponent()
        strtemptext = strtmptext
    End Sub

    Private Sub frmclientlessvpn_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user close resets blnbutendis; other close reasons leave it unchanged.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click

    End Sub
    ''' <summary>
    ''' Accepts only ASCII letters and digits, up to 40 characters. An empty name returns False
    ''' because the loop never sets blnvalid; "abc-1" stops at "-".
    ''' </summary>
    Private Function condfor_groupname(ByVal strpoolname As String) As Boolean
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

            ' Drops the first character so the next pass reads the following one.
            strleft = Microsoft.VisualBasic.Right(strleft, Len(strleft) - 1)
        Next
        blnokay = False

        If i <= 40 And blnvalid Then
            blnokay = True
        End If
        condfor_groupname = blnokay
    End Function
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmclientlessvpn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
    ''' <summary>
    ''' Returns the first column of the first row whose dev_name matches, or 0 when no row matches.
    ''' Nothing is sent as an empty string.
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
