' Dialog form around a record source designer control. Setting RecordSource hands the value to the
' designer and re-initializes it, and getting it asks the designer for a record source filled with
' the current values. The OK and Cancel buttons set the matching DialogResult and close the form.
Imports Braletix.Common.Data

Namespace Data.Utils
Partial Public Class afRecordSourceEditorForm

    Public Property RecordSource() As afRecordSource
        Get
            Return cafRecordSourceDesigner.GetRecordSourceWithValues()
        End Get
        Set(ByVal value As afRecordSource)
            cafRecordSourceDesigner.RecordSource = value
            cafRecordSourceDesigner.Initialize()
        End Set
    End Property

    Private Sub cOkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cOkButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCancelButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
End Namespace
