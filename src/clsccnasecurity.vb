''' <summary>
''' Passes values between the host quiz program and this library through shared globals. The host
''' sets inputs before callingmainform and reads results after it returns.
''' </summary>
Public Class clsccnasecurity
    '---- use to store the the path of database-------
    Dim strpath As String
    '--Set database connectivity path from framework
    Public Property getdatabase_path() As String
        Get
            Return gstrpath
        End Get
        Set(ByVal value As String)
            strpath = value
            gstrpath = strpath
        End Set
    End Property
    Sub callingmainform()
        ' Runs before the window is created, so its effects are already in place when the form
        ' loads.
        procto_accdatabase()
        Dim objfrmciscoasdm As New frmciscoasdm
        ' Values 0 and 1 open the window normal and 2 opens it maximized. Any other value keeps
        ' the designer's state.
        If gintwindstate = 1 Or gintwindstate = 0 Then
            objfrmciscoasdm.WindowState = FormWindowState.Normal
        ElseIf gintwindstate = 2 Then
            objfrmciscoasdm.WindowState = FormWindowState.Maximized

        End If
        ' The window is modal, so the result properties are only final once this returns.
        objfrmciscoasdm.ShowDialog()
    End Sub
    '---returns the current question id
    Public Property fetch_curqid() As Integer
        Get
            Return gcurqid
        End Get
        Set(ByVal value As Integer)
            gcurqid = value
        End Set
    End Property
    '--returns explanationn of the current questions
    Public Property fetch_explanation() As String
        Get
            Return gstrflashcard
        End Get
        Set(ByVal value As String)
            gstrflashcard = value
        End Set
    End Property
    '---returns user's result status i.e whether true or false
    Public Property fetch_userresultstatus() As Boolean
        Get
            Return gblnuserres
        End Get
        Set(ByVal value As Boolean)
            gblnuserres = value
        End Set
    End Property
    '--returns the chosen font size
    Public Property fetch_curfontsize() As Integer
        Get
            Return gintfontsize
        End Get
        Set(ByVal value As Integer)
            gintfontsize = value
        End Set
    End Property
    '---returns current window state i.e either normal,maximum,minimum
    Public Property fetch_curwindowstate() As Integer
        Get
            Return gintwindstate
        End Get
        Set(ByVal value As Integer)
            gintwindstate = value
        End Set
    End Property
    '---use to store the the path of files
    Public Property getfiles_path() As String
        Get
            Return gstrpath1
        End Get
        Set(ByVal value As String)
            strpath = value
            gstrpath1 = strpath
        End Set
    End Property
    '---returns whether the user's answer is correct
    Public Property fetch_corans() As Boolean
        Get
            Return gblnusercorans
        End Get
        Set(ByVal value As Boolean)
            gblnusercorans = value
        End Set
    End Property
End Class
