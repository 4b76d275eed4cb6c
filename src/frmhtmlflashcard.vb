' Shows a question's explanation as HTML in a WebBrowser, where the user can highlight selected
' text in yellow from a right-click menu. The marked-up page is stored per question in
' tblhtmlfilepath. On load, a saved page for gcurqid is written to tempexpln.html and shown.
' Otherwise the Expln column from Questions is put into the question.txt template and shown from
' testexpln.html. Highlighting saves the page at once, and a user close saves it again and deletes
' tempexpln.html, all through the shared connection con.
Imports System.Data.OleDb
Imports System.IO
Public Class frmhtmlflashcard
    Private Sub butclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butclose.Click
        Me.Close()
    End Sub
    Private Sub frmhtmlflashcard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim blncancel As Boolean = e.Cancel
        ' Only a user-initiated close saves the page and removes the temp file; other close
        ' reasons skip both.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                ' Saves from the live browser document, so highlights are kept whichever file was
                ' displayed.
                save_userhighlightedhtmlfile()
                delete_temphtmlfile()
                blnflashcardopen = False
                blncancel = False
        End Select

    End Sub
    Private Sub delete_temphtmlfile()
        ' Only the temp copy is removed; testexpln.html stays because Load reuses it.
        Dim pathfl = gstrpath1 & "\tempexpln.html"
        If File.Exists(pathfl) Then
            File.Delete(pathfl)
        End If
    End Sub
    Private Sub frmhtmlflashcard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BringToFront()
        Focus()
        Dim strhtmlcontent = File.ReadAllText(gstrpath1 & "\question.txt")
        Dim strexpln = ""
        Dim str1 As String: Dim userhighlightedhtmlexpln As String
        userhighlightedhtmlexpln = fetch_explnfromtblhtmlpathtable()
        ' An empty string means no saved row for this qid; the query itself already filters out
        ' 'NA'.
        If userhighlightedhtmlexpln <> "" And userhighlightedhtmlexpln <> "NA" Then
            DisplayHtml(userhighlightedhtmlexpln)
        Else
            ' Falls back to the plain explanation text, leaving strexpln empty when no Questions
            ' row matches.
            Dim cmd1 As New OleDb.OleDbCommand("select Expln from Questions where QId=?", con)
            cmd1.Parameters.AddWithValue("@qid", gcurqid)
            Dim dr As OleDbDataReader = cmd1.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                strexpln = dr.Item(0).ToString()
            End If
            dr.Close()

            ' Only the exact empty tag pair is replaced: a template "<p><expln></expln></p>" with
            ' Expln "Because x" gives "<p>Because x</p>".
            str1 = strhtmlcontent.Replace("<expln></expln>", strexpln)

            Dim strtestexplnloc = (gstrpath1 & "\testexpln.html")
            ' The file is rewritten only if it already exists in gstrpath1.
            If File.Exists(strtestexplnloc) Then
                Dim fstestexpln = New StreamWriter(strtestexplnloc)
                fstestexpln.Write(str1)
                fstestexpln.Close()
            End If

            WebBrowser1.Refresh()
            WebBrowser1.Navigate(gstrpath1 & "\testexpln.html")
        End If
        ' Navigation runs asynchronously, so the handler is still attached before
        ' DocumentCompleted fires.
        AddHandler WebBrowser1.DocumentCompleted, AddressOf WebBrowser1_documentcompleted
    End Sub
    Private Sub WebBrowser1_documentcompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs)
        ' Removing before adding leaves a single click handler on the document even if this event
        ' fires more than once.
        RemoveHandler WebBrowser1.Document.Click, AddressOf WebBrowser1_click
        AddHandler WebBrowser1.Document.Click, AddressOf WebBrowser1_click
    End Sub
    Private Sub DisplayHtml(ByVal strhtml As String)
        Dim strfileloc = (gstrpath1 & "\tempexpln.html")
        Dim fsview = New StreamWriter(strfileloc)
        fsview.Write(strhtml)
        fsview.Close()
        WebBrowser1.Navigate(gstrpath1 & "\tempexpln.html")
    End Sub

    Private Sub WebBrowser1_click(ByVal sender As Object, ByVal e As System.Windows.Forms.HtmlElementEventArgs)
        If e.MouseButtonsPressed = Windows.Forms.MouseButtons.Right Then
            ' The menu opens at a fixed offset inside the browser, not at the mouse position.
            Dim p As New Point(20, 20)
            popupmenu.Show(WebBrowser1, p)
        End If

    End Sub
    Private Function fetch_explnfromtblhtmlpathtable() As String
        Dim cmd1 As OleDbCommand
        Dim dr As OleDbDataReader
        fetch_explnfromtblhtmlpathtable = ""
        cmd1 = New OleDbCommand("select * from tblhtmlfilepath where qid=? and expln<>'NA'" _
                                    , con)
        cmd1.Parameters.AddWithValue("@qid", gcurqid)
        dr = cmd1.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            ' Reads the third column, so this depends on tblhtmlfilepath keeping expln in that
            ' position.
            fetch_explnfromtblhtmlpathtable = dr.Item(2)
        End If
        dr.Close()
    End Function

    Private Sub save_userhighlightedhtmlfile()
        Dim cmd1 As OleDbCommand
        Dim dr As OleDbDataReader
        ' The root element's outer HTML includes the inserted highlight markup, so DisplayHtml can
        ' reproduce the highlights later.
        Dim stroutertext = WebBrowser1.Document.GetElementsByTagName("HTML")(0).OuterHtml
        ' The count decides between insert and update, keeping one row per qid.
        cmd1 = New OleDbCommand("select count(*) from tblhtmlfilepath where qid=?", con)
        cmd1.Parameters.AddWithValue("@qid", gcurqid)
        dr = cmd1.ExecuteReader
        dr.Read()
        If dr.Item(0) = 0 Then 'case no previous rec exists for this qid
            cmd1 = New OleDbCommand("insert into tblhtmlfilepath(Qid,expln) values(?,?)", con)
            cmd1.Parameters.AddWithValue("@qid", gcurqid)
            cmd1.Parameters.Add("@expln", OleDbType.LongVarWChar).Value = stroutertext
            cmd1.ExecuteNonQuery()
        Else
            cmd1 = New OleDbCommand("update tblhtmlfilepath set expln=? where qid=?", con)
            ' OleDb parameters bind by position, so expln must be added before qid to match the
            ' two ? marks in this update.
            cmd1.Parameters.Add("@expln", OleDbType.LongVarWChar).Value = stroutertext
            cmd1.Parameters.AddWithValue("@qid", gcurqid)
            cmd1.ExecuteNonQuery()
        End If
        dr.Close()
    End Sub

    Private Sub mnuhighlightext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuhighlightext.Click
        'colour hex code for yellow: #FFFF00
        Dim cmd1 As OleDbCommand
        Dim dr As OleDbDataReader
        Dim highlightcolor As String = "#FFFF00"
        ' Colours the current selection, then Unselect clears the selection so it does not obscure
        ' the highlight.
        WebBrowser1.Document.ExecCommand("BackColor", False, highlightcolor)
        WebBrowser1.Document.ExecCommand("Unselect", False, "null")
        'code to update the highlighted content to table
        Dim stroutertext = WebBrowser1.Document.GetElementsByTagName("HTML")(0).OuterHtml
        cmd1 = New OleDbCommand("select count(*) from tblhtmlfilepath where qid=?", con)
        cmd1.Parameters.AddWithValue("@qid", gcurqid)
        dr = cmd1.ExecuteReader
        dr.Read()
        If dr.Item(0) = 0 Then 'case no previous rec exists for this qid
            cmd1 = New OleDbCommand("insert into tblhtmlfilepath(Qid,expln) values(?,?)", con)
            cmd1.Parameters.AddWithValue("@qid", gcurqid)
            cmd1.Parameters.Add("@expln", OleDbType.LongVarWChar).Value = stroutertext
            cmd1.ExecuteNonQuery()
        Else
            cmd1 = New OleDbCommand("update tblhtmlfilepath set expln=? where qid=?", con)
            cmd1.Parameters.Add("@expln", OleDbType.LongVarWChar).Value = stroutertext
            cmd1.Parameters.AddWithValue("@qid", gcurqid)
            cmd1.ExecuteNonQuery()
        End If
        dr.Close()
    End Sub

    Private Sub mnuremovehighlights_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuremovehighlights.Click
        ' Clears the background on the selection only, and the change is stored when the user
        ' closes the form.
        Dim highlightcolor As String = "transparent"
        WebBrowser1.Document.ExecCommand("BackColor", False, highlightcolor)
        WebBrowser1.Document.ExecCommand("Unselect", False, "null")
    End Sub

End Class
