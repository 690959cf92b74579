''' <summary>
''' Shows a paste error message and reports the user's choice through DialogResult, closing on any
''' button. Abort, Retry and Ignore map to the matching results, while Ignore All returns OK, so
''' callers must read OK as "ignore all further errors".
''' </summary>
Public Class PasteErrorDialog

  Public Sub New(ByVal ErrorMessage As String)
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    cErrorMessage.Text = ErrorMessage
  End Sub

  Private Sub cAbort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cAbort.Click
    DialogResult = Windows.Forms.DialogResult.Abort
    Close()
  End Sub

  Private Sub cRetry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cRetry.Click
    DialogResult = Windows.Forms.DialogResult.Retry
    Close()
  End Sub

  Private Sub cIgnore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cIgnore.Click
    DialogResult = Windows.Forms.DialogResult.Ignore
    Close()
  End Sub

  Private Sub cIgnoreAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cIgnoreAll.Click
    DialogResult = Windows.Forms.DialogResult.OK
    Close()
  End Sub

End Class
