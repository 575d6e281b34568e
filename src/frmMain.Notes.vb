Option Compare Text
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every page of WebBrowser1, such as a product's web address, brings it in front of
    ''' WebBrowser2; the Confirm button of those screens goes back.
    ''' </summary>
    Private Sub WebBrowser1_Navigating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles WebBrowser1.Navigating
        WebBrowser2.Visible = False
        WebBrowser1.Visible = True
    End Sub

    ''' <summary>
    ''' The notes about the nutrients, index.htm in the program folder, shown as loaded.
    ''' </summary>
    Private Sub mnuNotes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuNotes.Click
        dowhat = "notes"
        WebBrowser2.Navigate(GetPath() & "\index.htm")
    End Sub
End Class
