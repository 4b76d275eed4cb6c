Imports System.Data.OleDb

Public Class frmeditanyconnectconnprofile
    Dim strtemptext As String

    Sub New(ByVal strtmptext As String)

        ' This call is required by the designer.
        InitializeComponent()

        Me.strtemptext = strtmptext

    End Sub
    Private Sub frmeditanyconnectconnprofile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user-initiated close resets blnbutendis.
        If e.CloseReason = CloseReason.UserClosing Then
            blnbutendis = False
        End If
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click

    End Sub
    ''' <summary>
    ''' True only when every character is an ASCII digit or letter and the length is at most 40. An
    ''' empty name never enters the loop, so blncond stays False and it fails. "grp_1" stops at "_".
    ''' </summary>
    Private Function condfor_groupname(ByVal strpoolname As String) As Boolean
        Dim blnresult As Boolean = True
        Dim ilenstr As Integer
        Dim intascividx As Integer
        Dim strchar As String
        Dim strtempuse As String
        Dim blncond As Boolean

        ilenstr = Len(strpoolname)
        strtempuse = strpoolname
        For iloop = 1 To Len(strpoolname)
            strchar = Microsoft.VisualBasic.Left(strtempuse, 1)
            intascividx = Asc(strchar)
            Select Case intascividx
                Case 48 To 57, 65 To 90, 97 To 122
                    blncond = True
                Case Else
                    blncond = False
                    Exit For
            End Select
            strtempuse = Microsoft.VisualBasic.Right(strtempuse, Len(strtempuse) - 1)
        Next
        blnresult = False
        If ilenstr <= 40 And blncond = True Then blnresult = True

        Return blnresult
    End Function


    Private Sub frmeditanyconnectconnprofile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Function functoret_devnumfrom_routdevtable(ByVal rout_dev As String) As Integer
        Dim cmdlist As OleDbCommand
        Dim rdrlist As OleDbDataReader
        Dim devno As Integer

        cmdlist = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        ' OleDb binds "?" by position, so parameters must be added in placeholder order.
        cmdlist.Parameters.AddWithValue("?", rout_dev)
        rdrlist = cmdlist.ExecuteReader()
        If rdrlist.HasRows Then
            rdrlist.Read()
            ' Column 0 is taken as the device number. With no matching row the result stays 0.
            devno = rdrlist.Item(0)
        End If

        rdrlist.Close()

        Return devno

    End Function

End Class
