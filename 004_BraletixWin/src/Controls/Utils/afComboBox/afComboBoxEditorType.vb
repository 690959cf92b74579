Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports Braletix.Common.Data

Namespace Controls.Utils.afComboBox
    ''' <summary>
    ''' UI type editor for the combo's RecordSource: opens the lookup designer and writes the
    ''' result back to the repository item.
    ''' </summary>
    Public Class afComboBoxEditorType
        Inherits UITypeEditor

        ''' <summary>
        ''' Modal makes the property grid show an ellipsis button, which calls EditValue.
        ''' </summary>
        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' Without a design context or a service provider, the value comes back unchanged. The
            ' same happens for any instance that is not an afComboBoxRepositoryItem.
            If context Is Nothing OrElse context.Instance Is Nothing OrElse provider Is Nothing Then Return value
            Dim lItem As afComboBoxRepositoryItem = TryCast(context.Instance, afComboBoxRepositoryItem)
            If lItem Is Nothing Then Return value

            Dim lComponents As System.ComponentModel.ComponentCollection = Nothing
            Dim lControlName As String = Nothing
            ' The owning editor's container components and site name go to the designer only when
            ' the editor is sited on a design surface; otherwise both stay Nothing.
            If lItem.OwnerEdit IsNot Nothing AndAlso lItem.OwnerEdit.Site IsNot Nothing Then
                lComponents = lItem.OwnerEdit.Site.Container.Components
                lControlName = lItem.OwnerEdit.Site.Name
            End If
            ' The current value is cast to afRecordSource, so a value of another type throws here,
            ' while Nothing passes through.
            Dim lDesigner As New afGridLookup.afGridLookupDesigner(CType(value, afRecordSource), lItem.ValueMember, lItem.PopUpHeight, lItem.PopUpWidth, Nothing, lComponents, lControlName, False, True, lItem.ForceReloadPopup)
            If lDesigner.ShowDialog() = DialogResult.OK Then
                ' RecordSource is cleared before the designer's XML is stored, and the return is
                ' whatever RecordSource reads afterwards, so the property grid gets the item's own
                ' object. On Cancel the original value comes back.
                lItem.RecordSource = Nothing
                lItem.RecordSourceXML = lDesigner.RecordSource.ToXML
                lItem.ValueMember = lDesigner.ValueMember
                Return lItem.RecordSource
            End If
            Return value
        End Function
    End Class
End Namespace
