Public Partial Class frmdashboardinfo

    ''' <summary>
    ''' Every label and tab stays Nothing until InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()

    End Sub

End Class
