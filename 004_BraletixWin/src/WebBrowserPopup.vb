' Hosts a browser control in a form that resizes to the size the page asks for and closes when the
' browser quits. FormLayoutHelper keeps the form's position, size and window state.
Imports Braletix.Win.Controls.Utils.afGridLookup
Imports Braletix.Win.Controls
Imports Braletix.Win.Helpers

Public Class WebBrowserPopup

  Public Property WebBrowser() As afWebBrowser
    Get
      Return cWebBrowser
    End Get
    Set(ByVal value As afWebBrowser)
      cWebBrowser = value
    End Set
  End Property

  Private Sub cWebBrowser_ClientToHostWindow(ByVal sender As Object, ByVal e As BrowserExtendedNavigatingEventArgs) Handles cWebBrowser.ClientToHostWindow
    Me.SuspendLayout()

    'Use the CX and CY values to set the form size for automatic resizing.
    Me.Width = e.CX + 10
    ' Layout stays suspended from this resize until DocumentCompleted resumes it. For example, CX
    ' 400 and CY 300 give a form 410 wide and 330 high.
    Me.Height = e.CY + 30

  End Sub

  Private Sub cWebBrowser_Quit(ByVal sender As Object, ByVal e As System.EventArgs) Handles cWebBrowser.Quit
    Me.Close()
  End Sub

  Private Sub cWebBrowser_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles cWebBrowser.DocumentCompleted
    Me.ResumeLayout()
  End Sub

  Private Sub WebBrowserPopup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    FormLayoutHelper.PreserveLayout(Me, "Braletix.Win.WebBrowserPopup", FormLayoutHelper.LayoutOptions.PositionSizeAndWindowState)
  End Sub
End Class
