Imports Braletix.Win.Controls

''' <summary>
''' An afForm that shows a web page (CR3.OpenWebPage / OpenVelrevanPage); its caption follows the
''' page title and it closes when the page closes its window.
''' </summary>
Public Class WebBrowserForm
    Inherits Forms.afForm

    Friend WithEvents cWebBrowser As afWebBrowser

    Public Sub New()
        MyBase.New()
        cWebBrowser = New afWebBrowser
        cWebBrowser.Dock = DockStyle.Fill
        cWebBrowser.Name = "cWebBrowser"
        Me.Controls.Add(cWebBrowser)
        cWebBrowser.BringToFront()
        Me.MainBar.Visible = False
        Me.ToolBar.Visible = False
        Me.ClientSize = New Size(800, 600)
        Me.Name = "WebBrowserForm"
    End Sub

    Public Property WebBrowser() As afWebBrowser
        Get
            Return cWebBrowser
        End Get
        Set(ByVal value As afWebBrowser)
            cWebBrowser = value
        End Set
    End Property

    Private Sub cWebBrowser_DocumentTitleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cWebBrowser.DocumentTitleChanged
        If Not String.IsNullOrEmpty(cWebBrowser.DocumentTitle) Then Me.Text = cWebBrowser.DocumentTitle
    End Sub

    Private Sub cWebBrowser_Quit(ByVal sender As Object, ByVal e As EventArgs) Handles cWebBrowser.Quit
        Me.Close()
    End Sub
End Class
