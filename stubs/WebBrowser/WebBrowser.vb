' Stand-in for the WebBrowser control's HTML engine for Mono, whose WebBrowser has none (its Document
' stays Nothing). These source types shadow the framework's and carry only the members the flash card
' calls. The page is not rendered: its markup is shown as plain text, DocumentCompleted follows
' Navigate, a mouse click raises Document.Click, and ExecCommand works on that markup: BackColor
' wraps the selection in a span of that background colour, Unselect clears the selection.
Namespace Global.System.Windows.Forms

    Public Class WebBrowser
        Inherits TextBox

        Public Property IsWebBrowserContextMenuEnabled As Boolean
        Public Property Document As HtmlDocument
        Public Event DocumentCompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs)

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            ScrollBars = Windows.Forms.ScrollBars.Vertical
            ContextMenu = Nothing ' the text box's own menu, which would hide the form's
        End Sub

        Public Sub Navigate(ByVal urlString As String)
            Text = IO.File.ReadAllText(urlString)
            Document = New HtmlDocument With {.Browser = Me}
            ' Like the browser's, the event comes after Navigate has returned.
            BeginInvoke(New MethodInvoker(Sub() RaiseEvent DocumentCompleted(Me, New WebBrowserDocumentCompletedEventArgs(New Uri(urlString)))))
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Document.OnClick(e.Button)
        End Sub
    End Class

    Public Class HtmlDocument
        Friend Browser As WebBrowser
        Public Event Click(ByVal sender As Object, ByVal e As HtmlElementEventArgs)

        Friend Sub OnClick(ByVal button As MouseButtons)
            RaiseEvent Click(Me, New HtmlElementEventArgs With {.MouseButtonsPressed = button})
        End Sub

        Public Function GetElementsByTagName(ByVal tagName As String) As HtmlElement()
            Return {New HtmlElement With {.OuterHtml = Browser.Text}}
        End Function

        Public Function ExecCommand(ByVal command As String, ByVal showUI As Boolean, ByVal value As Object) As Boolean
            If command = "BackColor" And Browser.SelectionLength > 0 Then Browser.SelectedText = "<span style=""background-color:" & value & """>" & Browser.SelectedText & "</span>"
            If command = "Unselect" Then Browser.SelectionLength = 0
            Return True
        End Function
    End Class

    Public Class HtmlElement
        Public Property OuterHtml As String
    End Class

    Public Class HtmlElementEventArgs
        Inherits EventArgs
        Public Property MouseButtonsPressed As MouseButtons
    End Class

End Namespace
