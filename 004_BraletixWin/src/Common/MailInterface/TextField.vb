' Pairs a caption with a text value and reports user edits through the ReturningValue event.
' _Value keeps its own copy of the text, which is updated and announced only while the editor is
' not read-only.
Imports DevExpress.XtraEditors.Repository

Namespace Common.MailInterface
Public Class TextField

    Private gValue As String = Nothing
    Public Event ReturningValue(ByVal Text As String)

    Public WriteOnly Property _SetReadOnly() As Boolean
        Set(ByVal value As Boolean)
            cValue.Properties.ReadOnly = value
        End Set
    End Property

    Public Property _Caption() As String
        Get
            Return cText.Text
        End Get
        Set(ByVal value As String)
            cText.Text = value
        End Set
    End Property

    Public Property _Value() As String
        Get
            Return gValue
        End Get
        Set(ByVal value As String)
            ' Writing the editor text fires TextChanged, so an editable field raises
            ' ReturningValue for values set in code too.
            gValue = value
            cValue.Text = gValue
        End Set
    End Property

    Private Sub cValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cValue.TextChanged
        If cValue.Properties.ReadOnly Then Return
        gValue = cValue.Text
        RaiseEvent ReturningValue(gValue)
    End Sub

End Class
End Namespace
