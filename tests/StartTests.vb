''' <summary>
''' Checks that the main window loads the lab's hostnames, writes its window state back on close,
''' and refuses the network diagram while blnisfrunning is set.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowLoadsTheLabAndListsItsHostnames()
        Dim mainform As frmciscoasdm = StartMainWindow()
        Dim devices As ComboBox = mainform.ctlccnasecurity.cbocomumember
        Assert.Equal({"CCNAS-ASA", "R1", "PC-B"}, devices.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray())
        Assert.Equal("CCNAS-ASA", devices.Text)
        Assert.False(mainform.ctlccnasecurity.trdevconf.Enabled)
        ' Set to 2 first, so that the assert shows closing writes the Normal state back.
        gintwindstate = 2
        mainform.Close()
        Assert.Equal(CInt(FormWindowState.Normal), gintwindstate)
    End Sub

    <Fact>
    Public Sub NetworkDialogRefusedWhileAConfigurationFormIsOpen()
        Dim mainform As frmciscoasdm = StartMainWindow()
        ' The flag is reset afterwards so that later tests start with it False.
        blnisfrunning = True
        Dim shown As String = AnswerMessageBox(Sub() mainform.ctlccnasecurity.cmdnetwdgm.PerformClick())
        Assert.Contains("Please close the opened form", shown)
        blnisfrunning = False
        mainform.Close()
    End Sub

End Class
