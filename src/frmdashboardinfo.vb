Public Partial Class frmdashboardinfo

    ''' <summary>
    ''' Every label and tab stays Nothing until InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()

    End Sub

    ''' <summary>
    ''' Shows the device that "Home" found (deviceused): the model is its Dev_cat (device_cat), the
    ''' rest are its variables.
    ''' </summary>
    Private Sub frmdashboardinfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblmodeltype.Text = device_cat
        lbltotmemory.Text = fetchvariable("hardware_version")
        lbltotflashcapacity.Text = fetchvariable("serial_number")
        Label7.Text = fetchvariable("firmware_version")
        Label9.Text = fetchvariable("software_version")
        Label11.Text = fetchvariable("mac_address_range")
    End Sub

    ''' <summary>
    ''' Reads the variable from the column of deviceused, as the hostname is read. A value the lab
    ''' does not give (no row, no value or "UA") shows as "Not Set".
    ''' </summary>
    Private Function fetchvariable(ByVal strvariable As String) As String
        Dim dt As New DataTable
        Dim dadptr As New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ?", con)
        dadptr.SelectCommand.Parameters.AddWithValue("?", strvariable)
        dadptr.Fill(dt)
        fetchvariable = "Not Set"
        For Each drow As DataRow In dt.Rows
            For Each dcol As DataColumn In dt.Columns
                If StrComp(dcol.ColumnName, deviceused, CompareMethod.Text) = 0 AndAlso Not IsDBNull(drow(dcol)) AndAlso drow(dcol) <> "UA" Then
                    fetchvariable = drow(dcol)
                End If
            Next
        Next
    End Function

End Class
