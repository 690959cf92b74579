' Supplies the smart-tag menu for an afDataObject in the Windows Forms designer.
' GetSortedActionItems lists six entries, and each is bound by name to a public method of this
' class that the designer calls when the entry is picked. Most entries just open a dialog on the
' component. RecordSourceBuilder also writes the dialog's results back, and SetXMLSource converts
' record sources to XML across the whole designer container. Property writes go through
' SetProperty, which sets values via TypeDescriptor property descriptors instead of assigning them
' directly.
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports Braletix.Win.DataObject
Imports Braletix.Win.DataObject.Design

Namespace Data.Utils


  Public Class afDataObjectDesignerActionList
    Inherits DesignerActionList

    Public Sub New(ByVal component As IComponent)
      MyBase.New(component)
      ' With AutoShow off, the panel does not open by itself when the component is dropped on the
      ' form; it appears only when the user opens the smart tag.
      Me.AutoShow = False
    End Sub 'New

    Public Overrides Function GetSortedActionItems() As System.ComponentModel.Design.DesignerActionItemCollection
      Dim items As New DesignerActionItemCollection
      ' Each string must match a public method name of this class exactly, or the entry stops
      ' working. Entries are shown in the order they are added.
      items.Add(New DesignerActionMethodItem(Me, "RecordSourceBuilder", "Show Record Source Designer"))
      items.Add(New DesignerActionMethodItem(Me, "ShowFieldList", "Show Field List"))
      items.Add(New DesignerActionMethodItem(Me, "BuildSPCall", "Build afProcedureCall"))
      items.Add(New DesignerActionMethodItem(Me, "BuildRecordSource", "Build afRecordSource"))
      items.Add(New DesignerActionMethodItem(Me, "ConfigureFilterList", "Configure Filter List"))
      items.Add(New DesignerActionMethodItem(Me, "SetXMLSource", "Convert RecordSources to XML format"))
      Return items
    End Function

    Public Sub RecordSourceBuilder()
      ' The site's container is treated as the designer host, so the component must be sited in a
      ' designer when this runs.
      Dim pDesignerService As IDesignerHost = Component.Site.Container

      ' Get a type descriptor from the type description provider for the component.
      Dim pTypeDescriptionProvider As TypeDescriptionProvider = TypeDescriptor.GetProvider(pDesignerService.RootComponent)
      Dim pTypeDescriptor As ICustomTypeDescriptor = pTypeDescriptionProvider.GetExtendedTypeDescriptor(pDesignerService.RootComponent)
      Dim pProperties As PropertyDescriptorCollection = pTypeDescriptor.GetProperties()

      ' Get the Language Property
      Dim pPropertyDescriptor As PropertyDescriptor = pProperties("Language")
      ' If the root component has no Language property, the localization check is skipped.
      If pPropertyDescriptor IsNot Nothing Then
        ' Try to get the language culture name. If the form is localized, 
        ' then the root culture name property is not null or empty.
        Dim pCulture As System.Globalization.CultureInfo = CType(pPropertyDescriptor.GetValue(pDesignerService.RootComponent), System.Globalization.CultureInfo)
        ' The default language has an empty culture name, so editing goes ahead only in that case.
        If Not String.IsNullOrEmpty(pCulture.Name) Then
          System.Windows.Forms.MessageBox.Show("Recordsource can not be modified in localized forms." & vbCrLf & vbLf & _
                                               "Please select default language")
          Exit Sub
        End If
      End If

      Dim dlg As New afDataObjectSmartTag(afDataObject, Component.Site.Container.Components, afDataObject.Site.Name)
      dlg.ShowDialog()

      If dlg.DialogResult = Windows.Forms.DialogResult.OK Then
        ' This check runs before any property is written, so a name clash throws and leaves the
        ' component unchanged.
        For i As Integer = 0 To Component.Site.Container.Components.Count - 1 Step 1
          ' Keeping the component's own current name passes, for example leaving "dsOrders" as it
          ' is. Renaming it to a name another component already uses, such as "dsCustomers",
          ' throws.
          If Component.Site.Container.Components.Item(i).Site.Name = dlg.ObjectName And afDataObject.Site.Name <> dlg.ObjectName Then
            Throw New Exception("Can't have duplicate names on container components")
          End If
        Next i

        ' If the rename fails, the failure is ignored and the remaining properties are still
        ' written.
        Try
          SetProperty("Name", dlg.ObjectName)
        Catch

        End Try

        ' The record source is stored as an XML string produced by ToXML.
        SetProperty("RecordSourceXML", dlg.RecordSource.ToXML)

        If dlg.MasterRecordSource IsNot Nothing Then
          SetProperty("MasterDataSource", dlg.MasterRecordSource)
          ' The master source is set twice: once through the descriptor and once directly on the
          ' object.
          afDataObject.MasterDataSource = dlg.MasterRecordSource
        Else
          SetProperty("MasterDataSource", Nothing)
          afDataObject.MasterDataSource = Nothing
        End If

        If dlg.LinkFields IsNot Nothing Then
          ' LinkFields is stored as an array copy of the dialog's list, and a missing list clears
          ' it.
          SetProperty("LinkFields", dlg.LinkFields.ToArray)
          afDataObject.LinkFields = dlg.LinkFields.ToArray
        Else
          SetProperty("LinkFields", Nothing)
          afDataObject.LinkFields = Nothing
        End If
      End If

      ' This runs whether the dialog was accepted or cancelled.
      afDataObject.RefreshDataSource()
    End Sub

    Public Sub SetXMLSource()
      Try
        Dim pHost As IDesignerHost = Component.Site.Container
        ' This covers every afDataObject in the container, not only the component this menu
        ' belongs to.
        For Each lComp In pHost.Container.Components
          If TypeOf lComp Is afDataObject Then
            Dim obj As afDataObject = DirectCast(lComp, afDataObject)
            ' Existing XML is kept. XML is generated from RecordSource only for objects that have
            ' none yet.
            If obj.RecordSourceXML Is Nothing Then
              SetProperty("RecordSourceXML", obj.RecordSource.ToXML, obj)
            End If
          End If
        Next
        ' An exception anywhere above shows its message instead of the success message. Components
        ' already converted stay converted.
        SetXMLOnAfDropDowns(pHost)
        MessageBox.Show("The convertion to XML completed successfully")
      Catch ex As Exception
        MessageBox.Show(ex.Message)
      End Try
    End Sub
    Private Sub SetXMLOnAfDropDowns(ByVal pHost As IDesignerHost)
      For Each lComp In pHost.Container.Components
        ' This matches grid columns whose editor is an afGridLookupRepositoryItem.
        If TypeOf lComp Is DevExpress.XtraGrid.Columns.GridColumn AndAlso _
           CType(lComp, DevExpress.XtraGrid.Columns.GridColumn).ColumnEdit IsNot Nothing AndAlso _
           TypeOf CType(lComp, DevExpress.XtraGrid.Columns.GridColumn).ColumnEdit Is Braletix.Win.Controls.Utils.afGridLookup.afGridLookupRepositoryItem Then
          Dim obj As Braletix.Win.Controls.Utils.afGridLookup.afGridLookupRepositoryItem = DirectCast(CType(lComp, DevExpress.XtraGrid.Columns.GridColumn).ColumnEdit, Braletix.Win.Controls.Utils.afGridLookup.afGridLookupRepositoryItem)
          If obj.RecordSourceXML Is Nothing Then
            SetProperty("RecordSourceXML", obj.RecordSource.ToXML, obj)
          End If
          ' Unlike data objects, lookups have RecordSource cleared once their XML exists, which
          ' leaves the XML as their only source.
          SetProperty("RecordSource", Nothing, obj)

        ElseIf TypeOf lComp Is Braletix.Win.Controls.afGridLookup Then
          Dim obj As Braletix.Win.Controls.afGridLookup = DirectCast(lComp, Braletix.Win.Controls.afGridLookup)
          If obj.Properties.RecordSourceXML Is Nothing Then
            ' For the afGridLookup control, these properties live on its Properties object, so
            ' that object is passed as the target.
            SetProperty("RecordSourceXML", obj.Properties.RecordSource.ToXML, obj.Properties)
          End If
          SetProperty("RecordSource", Nothing, obj.Properties)

        ElseIf TypeOf lComp Is DevExpress.XtraEditors.ComboBoxEdit Then
          Dim obj As DevExpress.XtraEditors.ComboBoxEdit = DirectCast(lComp, DevExpress.XtraEditors.ComboBoxEdit)

        ElseIf TypeOf lComp Is DevExpress.XtraEditors.Repository.RepositoryItemComboBox Then
          Dim obj As DevExpress.XtraEditors.Repository.RepositoryItemComboBox = DirectCast(lComp, DevExpress.XtraEditors.Repository.RepositoryItemComboBox)

        End If
      Next
    End Sub

    Public Sub ShowFieldList()
      Dim dlg As New afDataObjectDesignerDlgFieldList(afDataObject)
      dlg.ShowDialog()
    End Sub
    Public Sub BuildSPCall()
      Dim dlg As New afDataObjectSPDesignerDlg
      dlg.ShowDialog()
    End Sub

    Public Sub BuildRecordSource()
      Dim dlg As New afDataObjectRSDesignerDlg
      dlg.ShowDialog()
    End Sub

    Public Sub ConfigureFilterList()
      Dim dlg As New afConfigureFilterListDlg(afDataObject)
      dlg.ShowDialog()
    End Sub

    Private Function afDataObject() As afDataObject
      ' This throws InvalidCastException if the component is not an afDataObject.
      Return DirectCast(Me.Component, afDataObject)
    End Function
    Private Sub SetProperty(ByVal propertyName As String, ByVal value As Object)
      ' The descriptor is looked up by name on each call. A name the component lacks gives
      ' Nothing, and SetValue then fails.
      Dim PropertyDescriptor As PropertyDescriptor = TypeDescriptor.GetProperties(Component)(propertyName)
      PropertyDescriptor.SetValue(Component, value)
    End Sub
    ''' <summary>
    ''' This overload targets another component in the container instead of this action list's own
    ''' component.
    ''' </summary>
    Private Sub SetProperty(ByVal propertyName As String, ByVal value As Object, ByVal pComponent As Component)
      Dim PropertyDescriptor As PropertyDescriptor = TypeDescriptor.GetProperties(pComponent)(propertyName)
      PropertyDescriptor.SetValue(pComponent, value)
    End Sub


    Private Function GetCategory(ByVal source As Object, ByVal propertyName As String) As String
      ' Reflection on the runtime type of source finds the property by name.
      Dim pi As System.Reflection.PropertyInfo = source.GetType().GetProperty(propertyName)

      ' Takes the first CategoryAttribute declared directly on the property; inherited attributes
      ' are not searched because of the False argument.
      Dim category As CategoryAttribute = DirectCast(pi.GetCustomAttributes _
        (GetType(CategoryAttribute), False)(0), CategoryAttribute)

      If category Is Nothing Then
        Return Nothing
      End If

      Return category.Category
    End Function

    Private Function GetDescription(ByVal source As Object, ByVal propertyName As String) As String
      Dim pi As System.Reflection.PropertyInfo = source.GetType().GetProperty(propertyName)

      ' Like GetCategory, this takes the first DescriptionAttribute declared directly on the
      ' property.
      Dim description As DescriptionAttribute = DirectCast(pi.GetCustomAttributes _
        (GetType(DescriptionAttribute), False)(0), DescriptionAttribute)

      If description Is Nothing Then
        Return Nothing
      End If

      Return description.Description
    End Function

  End Class
End Namespace
