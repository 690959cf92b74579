' GridLookUpEdit subclass whose Properties are typed as afGridLookupEditRepositoryItem, registered
' in the shared constructor. It moves the data source's current position to the selected value and
' clears the value on Delete.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors

Namespace Controls
    Partial Public Class afGridLookupEdit
        Inherits GridLookUpEdit

        Sub New()
        End Sub

        Shared Sub New()
            Utils.afGridLookupEdit.afGridLookupEditRepositoryItem.RegisterCustomEdit()
        End Sub
        Public Overrides ReadOnly Property EditorTypeName() As String
            Get
                Return "afGridLookupEdit"
            End Get
        End Property
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public Shadows ReadOnly Property Properties() As Utils.afGridLookupEdit.afGridLookupEditRepositoryItem
            Get
                ' TryCast yields Nothing if the repository item is of another type.
                Return TryCast(MyBase.Properties, Utils.afGridLookupEdit.afGridLookupEditRepositoryItem)
            End Get
        End Property

        Private Sub afGridLookupEdit_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EditValueChanged
            ' Late-bound calls: the data source must expose Count, Find and Position. For example,
            ' if the value 42 sits at index 3, Find returns 3 and Position becomes 3; with no
            ' match Find returns -1 and Position stays where it was.
            If Not sender Is Nothing AndAlso Not sender.EditValue Is Nothing AndAlso _
                Not sender.Properties.DataSource Is Nothing AndAlso _
                sender.Properties.DataSource.Count > 0 Then
                Dim index As Integer = 0
                index = sender.Properties.DataSource.Find(sender.Properties.ValueMember.ToString, sender.EditValue)
                If index > -1 Then
                    sender.Properties.DataSource.Position = index
                End If
            End If

        End Sub

        Private Sub afGridLookupEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
            ' Delete on an editable control sets EditValue to an empty string rather than Nothing,
            ' and suppressing the key press keeps the key from reaching the text box.
            If e.KeyCode = Keys.Delete AndAlso Not sender.Properties.ReadOnly Then
                sender.EditValue = ""
                If Not e Is Nothing Then e.SuppressKeyPress = True
            End If
        End Sub

    End Class

End Namespace
