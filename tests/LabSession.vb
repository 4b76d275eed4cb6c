''' <summary>
''' Test helpers: a fresh copy of the built data folder opened as the host opens it, a form's
''' activation, and the answer to a message box that a form shows.
''' </summary>
Module LabSession

    ''' <summary>Sets the paths and the question as the host does, on a fresh copy of the data folder.</summary>
    Function OpenLab(Optional ByVal qid As Integer = 1) As String
        Dim datadir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
        Dim labdir As String = Path.Combine(Path.GetTempPath(), "ccnalab-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(labdir)
        For Each f As String In Directory.GetFiles(datadir)
            File.Copy(f, Path.Combine(labdir, Path.GetFileName(f)))
        Next
        Dim host As New clsccnasecurity
        host.getdatabase_path = labdir
        host.getfiles_path = labdir
        host.fetch_curqid = qid
        host.fetch_userresultstatus = False
        Return labdir
    End Function

    ''' <summary>Opens the main window as callingmainform does, but modeless, so a test can drive it.</summary>
    Function StartMainWindow(Optional ByVal qid As Integer = 1) As frmciscoasdm
        OpenLab(qid)
        procto_accdatabase()
        Dim mainform As New frmciscoasdm
        mainform.Show()
        Application.DoEvents()
        Return mainform
    End Function

    ''' <summary>Runs a query on the lab's database file, beside the library's own connection.</summary>
    Function QueryLab(ByVal sql As String) As DataTable
        Dim table As New DataTable
        Using db As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(gstrpath, "ccnasecurity-quatetro.mdb") & ";Journal Mode=WAL")
            db.Open()
            Using adapter As New Mono.Data.Sqlite.SqliteDataAdapter(sql, db)
                adapter.Fill(table)
            End Using
        End Using
        Return table
    End Function

    ''' <summary>Raises Activated as the program sees it when the form comes to the front (Xvfb has no window manager to do it).</summary>
    Sub RaiseActivated(ByVal f As Form)
        GetType(Form).GetMethod("OnActivated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {EventArgs.Empty})
    End Sub

    ''' <summary>Runs the action and closes the message box it shows; returns the box's texts, or "".</summary>
    Function AnswerMessageBox(ByVal action As Action) As String
        Dim shown As String = ""
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       For Each fi As FieldInfo In f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
                                           If fi.FieldType Is GetType(String) Then shown &= fi.GetValue(f) & "|"
                                       Next
                                       t.Stop()
                                       f.Close()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        action()
        t.Stop()
        Return shown
    End Function

End Module
