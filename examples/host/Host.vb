''' <summary>
''' An example of the host quiz program's part: it sets the paths, the question and the window
''' state, opens the lab window, and prints what it reads back when the window closes.
''' Usage: host.exe [data folder] [question id] [window state]
''' </summary>
Module Host

    Sub Main(ByVal args As String())
        Dim datapath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
        If args.Length > 0 Then datapath = Path.GetFullPath(args(0))
        Dim lab As New dllccnasecurity.clsccnasecurity
        lab.getdatabase_path = datapath
        lab.getfiles_path = datapath
        lab.fetch_curqid = If(args.Length > 1, CInt(args(1)), 1)
        lab.fetch_curwindowstate = If(args.Length > 2, CInt(args(2)), 0)
        lab.callingmainform()
        Console.WriteLine("question id: " & lab.fetch_curqid)
        Console.WriteLine("window state: " & lab.fetch_curwindowstate)
        Console.WriteLine("correct answer: " & lab.fetch_corans)
        Console.WriteLine("user result status: " & lab.fetch_userresultstatus)
        Console.WriteLine("font size: " & lab.fetch_curfontsize)
        Console.WriteLine("explanation: " & lab.fetch_explanation)
    End Sub

End Module
