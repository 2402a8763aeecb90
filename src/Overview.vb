''' <summary>
''' When the form loads, its web browser shows RenderHTML\index.html from the folder in
''' WriteUserFolder.UserFolder.
''' </summary>
Public Class Overview

    Private Sub Overview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WebBrowserOverview.Navigate(New Uri(WriteUserFolder.UserFolder + "\RenderHTML\index.html"))
    End Sub
End Class
