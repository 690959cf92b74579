' A design-time modal editor for the lookup repository item's RecordSource property. It reaches
' the repository item through the provider's "Component" property and collects the owning
' control's first data binding, its sibling components and its site name. It passes these to
' afGridLookupDesigner.Execute, and on OK writes each result back through TypeDescriptor property
' descriptors rather than assigning fields, then replaces the owner control's bindings. The
' incoming value is always returned as is, because the edits reach the item through those
' descriptors.
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports DevExpress.XtraEditors.Registrator

Imports Braletix.Common.Data
Imports Braletix.Win.Controls.Utils.afGridLookup

Namespace Controls.Utils.afGridLookup
    Public Class afGridLookupEditorType
        Inherits UITypeEditor

        ''' <summary>
        ''' Set on each EditValue call; within this class it is only checked for Nothing before the
        ''' dialog opens.
        ''' </summary>
        Dim Service As IWindowsFormsEditorService

        Public Overrides Function EditValue( _
            ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal provider As IServiceProvider, _
            ByVal value As Object) As Object

            ' With no instance or provider there is nothing to edit, so the value goes back
            ' unchanged.
            If context Is Nothing OrElse context.Instance Is Nothing OrElse provider Is Nothing Then
                Return value
            End If

            ' Access the property browser's UI display service, 
            ' IWindowsFormsEditorService. 
            Service = CType(provider.GetService( _
                GetType(IWindowsFormsEditorService)),  _
                IWindowsFormsEditorService)

            If Service Is Nothing Then
                Return value
            End If

            ' Reads the provider's public "Component" property by reflection; the provider must
            ' expose it and it must hold an afGridLookupRepositoryItem, or the call or the
            ' assignment fails.
            Dim oReportItem As afGridLookupRepositoryItem = _
                provider. _
                GetType(). _
                GetProperty("Component"). _
                GetGetMethod. _
                Invoke(provider, New Object(-1) {})

            Dim fComponentList As System.ComponentModel.ComponentCollection = Nothing
            ' When the item has no OwnerEdit, the component list, binding and control name all
            ' stay Nothing and are passed to the dialog as such.
            If Not oReportItem.OwnerEdit Is Nothing Then _
                fComponentList = oReportItem.OwnerEdit.Container.Components()

            Dim fBinding As Binding = Nothing
            ' Only the first binding is handed to the dialog, even if the control has more.
            If (Not oReportItem.OwnerEdit Is Nothing) AndAlso (CType(oReportItem.OwnerEdit, Controls.afGridLookup).DataBindings.Count > 0) Then
                fBinding = CType(oReportItem.OwnerEdit, Controls.afGridLookup).DataBindings(0)
            End If

            Dim fControlName As String = Nothing
            If Not oReportItem.OwnerEdit Is Nothing Then _
                fControlName = oReportItem.OwnerEdit.Site.Name

            ' The dialog starts from the item's current record source, value member, popup size
            ' and reload flag.
            Dim fFrm As Controls.Utils.afGridLookup.afGridLookupDesigner = Controls.Utils.afGridLookup.afGridLookupDesigner.Execute( _
                            CType(value, afRecordSource), _
                            oReportItem.ValueMember, _
                            oReportItem.PopUpHeight, _
                            oReportItem.PopUpWidth, _
                            fBinding, _
                            fComponentList, _
                            fControlName, True, True, _
                            oReportItem.ForceReloadPopup)
            If fFrm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                ' RecordSource is cleared before RecordSourceXML is set because the XML setter
                ' deserializes into RecordSource; in the reverse order the new record source would
                ' be wiped out.
                SetProperty("RecordSource", Nothing, oReportItem)
                SetProperty("RecordSourceXML", fFrm.RecordSource.ToXML, oReportItem)
                SetProperty("ValueMember", fFrm.ValueMember, oReportItem)
                SetProperty("PopUpWidth", fFrm.PopUpWidth, oReportItem)
                ' The dialog's Rows value, not a height, is what goes back into PopUpHeight.
                SetProperty("PopUpHeight", fFrm.Rows, oReportItem)
                SetProperty("ForceReloadPopup", fFrm.ForcePopupReload, oReportItem)
                If Not oReportItem.OwnerEdit Is Nothing Then
                    ' Existing bindings are dropped and the dialog's binding becomes the only one.
                    oReportItem.OwnerEdit.DataBindings.Clear()
                    oReportItem.OwnerEdit.DataBindings.Add(fFrm.DataBinding)
                End If
            End If

            Return value
        End Function
        ''' <summary>
        ''' Sets a property by name on the repository item, or on pGridControl when one is given; an
        ''' unknown name yields no descriptor and the SetValue call throws.
        ''' </summary>
        Private Sub SetProperty(ByVal pProperty As String, ByVal pValue As Object, _
                                 ByVal pContext As afGridLookupRepositoryItem, Optional ByVal pGridControl As Controls.afGridLookup = Nothing)
            If pGridControl Is Nothing Then
                With pContext
                    Dim fPD As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(pContext)(pProperty)
                    fPD.SetValue(pContext, pValue)
                End With
            Else
                Dim fPD As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(pGridControl)(pProperty)
                fPD.SetValue(pGridControl, pValue)
            End If
        End Sub

        ''' <summary>
        ''' Modal makes the property grid show an ellipsis button that calls EditValue; with no
        ''' instance the base style applies.
        ''' </summary>
        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            If Not (context Is Nothing) AndAlso Not (context.Instance Is Nothing) Then
                Return UITypeEditorEditStyle.Modal
            End If

            Return MyBase.GetEditStyle(context)
        End Function
    End Class
End Namespace
