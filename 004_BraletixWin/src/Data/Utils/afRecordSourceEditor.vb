' Design-time property editor that opens a modal dialog for an afDataObject and copies the chosen
' record source, master data source and link fields back onto that object. EditValue gets the
' Windows Forms editor service and shows afDataObjectSmartTag. On any result other than Cancel, it
' writes each value through SetProperty, which uses the component's PropertyDescriptor, and then
' also assigns the master and link fields directly. The record source it returns becomes the
' edited property's new value, and Cancel returns the original value unchanged.
Imports System
Imports System.Drawing.Design
Imports System.Reflection
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports Braletix.Common.Data
Imports System.Reflection.MethodInfo



Imports Braletix.Win.Controls
Namespace Data.Utils
    Public Class afRecordSourceEditor
        Inherits UITypeEditor
        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function
        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            ' Without a designer context or service provider there is no component or dialog host,
            ' so the base editor's behaviour is used instead.
            If context Is Nothing OrElse provider Is Nothing Then
                Return MyBase.EditValue(context, provider, value)
            End If
            Dim pEditorService As IWindowsFormsEditorService
            pEditorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
            If (pEditorService IsNot Nothing) Then
                ' context.Instance is cast directly, so if the instance is not an afDataObject the
                ' cast throws InvalidCastException.
                Dim pDataObject As afDataObject = CType(context.Instance, afDataObject)
                Dim frm As New afDataObjectSmartTag(pDataObject, context.Container.Components, "test")
                If frm.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                    frm.Dispose()
                    Return value
                End If
                SetProperty("RecordSourceXML", frm.RecordSource.ToXML, pDataObject)
                If frm.MasterRecordSource IsNot Nothing Then
                    SetProperty("MasterDataSource", frm.MasterRecordSource, pDataObject)
                    pDataObject.MasterDataSource = frm.MasterRecordSource
                Else
                    SetProperty("MasterDataSource", Nothing, pDataObject)
                    pDataObject.MasterDataSource = Nothing
                End If

                If frm.LinkFields IsNot Nothing Then
                    SetProperty("LinkFields", frm.LinkFields.ToArray, pDataObject)
                    pDataObject.LinkFields = frm.LinkFields.ToArray
                Else
                    SetProperty("LinkFields", Nothing, pDataObject)
                    pDataObject.LinkFields = Nothing
                End If

                ' The record source is read before the dialog is disposed and is then returned as
                ' the property's new value.
                Dim pResult As Object = frm.RecordSource
                frm.Dispose()
                Return pResult
            End If

            Return MyBase.EditValue(context, provider, value)
        End Function
        Private Sub SetProperty(ByVal propertyName As String, ByVal value As Object, ByVal pComponent As Component)
            Dim pProperty As PropertyDescriptor
            pProperty = TypeDescriptor.GetProperties(pComponent)(propertyName)
            pProperty.SetValue(pComponent, value)
        End Sub
    End Class
End Namespace
