''' <summary>
''' Opens the correct answer window and the flash card from the main window's menu. A second menu
''' click must not open a second window. On the flash card, a highlight must be saved to
''' tblhtmlfilepath and shown again when the card reopens. A question with no explanation must still
''' open.
''' </summary>
Public Class CorrectAnswerAndFlashcardTests

    <Fact>
    Public Sub CorrectAnswerShowsTheQuestionsPictureOnce()
        Dim mainform As frmciscoasdm = StartMainWindow()
        mainform.mnucorans.PerformClick()
        mainform.mnucorans.PerformClick()
        ' Single proves that the second click left one window, not two.
        Dim corans As frmshowcorans = Application.OpenForms.OfType(Of frmshowcorans).Single()
        Assert.Equal(320, corans.piccorans.Image.Width)
        corans.Close()
        mainform.Close()
    End Sub

    <Fact>
    Public Sub FlashcardShowsTheExplanationThenTheSavedPage()
        Dim mainform As frmciscoasdm = StartMainWindow()
        mainform.mnuflashcard.PerformClick()
        mainform.mnuflashcard.PerformClick()
        Dim card As frmhtmlflashcard = Application.OpenForms.OfType(Of frmhtmlflashcard).Single()
        ' With the WebBrowser stub the control's Text is the page markup itself, so the check
        ' looks for tags as well as words.
        Assert.Contains("<body>Explanation of question 1", card.WebBrowser1.Text)
        ' The selection starts at the word and is 11 characters long, the length of "Explanation",
        ' so exactly that word gets the background span.
        card.WebBrowser1.Select(card.WebBrowser1.Text.IndexOf("Explanation"), 11)
        card.mnuhighlightext.PerformClick()
        Dim saved As String = "<span style=""background-color:#FFFF00"">Explanation</span>"
        Assert.Contains(saved, QueryLab("select expln from tblhtmlfilepath where Qid=1").Rows(0)(0))
        card.Close()
        mainform.mnuflashcard.PerformClick()
        card = Application.OpenForms.OfType(Of frmhtmlflashcard).Single()
        Assert.Contains(saved, card.WebBrowser1.Text)
        card.Close()
        mainform.Close()
    End Sub

    <Fact>
    Public Sub FlashcardOpensForAQuestionWithNoExplanation()
        Dim mainform As frmciscoasdm = StartMainWindow()
        QueryLab("update Questions set Expln=NULL where QId=1")
        mainform.mnuflashcard.PerformClick()
        Dim card As frmhtmlflashcard = Application.OpenForms.OfType(Of frmhtmlflashcard).Single()
        ' A NULL explanation gives an empty body instead of a failure.
        Assert.Contains("<body></body>", card.WebBrowser1.Text)
        card.Close()
        mainform.Close()
    End Sub

End Class
