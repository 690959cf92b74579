' Adds a design-time smart tag to a DevExpress ComboBoxEdit control with a single action that
' opens a lookup designer dialog. The designer's ActionLists hands out one action list, and that
' list exposes RecordSourceBuilder as its only item. When the dialog closes with OK,
' RecordSourceBuilder writes the results back onto the control and its Properties object through
' property descriptors, so the changes go through the designer's property system rather than
' direct assignment.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

Namespace Controls.Utils.afComboBox

  Public Class afComboBoxSmartTagDesigner
    Inherits ControlDesigner

    Public Overrides ReadOnly Property ActionLists() As DesignerActionListCollection
      Get
        Dim actionListCollection As DesignerActionListCollection = New DesignerActionListCollection()

        ' Me.Component is the control being designed, and the action list works on that same
        ' instance.
        actionListCollection.Add(New afComboBoxSmartTagDesignerActionList(Me.Component))

        Return actionListCollection

      End Get
    End Property

  End Class

  Public Class afComboBoxSmartTagDesignerActionList
    Inherits DesignerActionList

    Public Sub New(ByVal component As IComponent)
      MyBase.New(component)
      ' With AutoShow off, the smart tag panel does not pop open by itself when the control is
      ' placed; the user has to open it.
      AutoShow = False
    End Sub

    Public Overrides Function GetSortedActionItems() As DesignerActionItemCollection

      'Define the task to run.
      Dim items As DesignerActionItemCollection = New DesignerActionItemCollection()
      ' The string must match the public method name RecordSourceBuilder exactly, because the item
      ' invokes that method by name.
      items.Add(New DesignerActionMethodItem(Me, "RecordSourceBuilder", "Show Lookup Designer"))
      Return items

    End Function

    Public Sub RecordSourceBuilder()

      'Get the existing dataBinding from Combo Box 
      Dim lBinding As Binding = Nothing
      ' Only the first binding is handed to the dialog, yet every binding is cleared if the dialog
      ' returns OK.
      If Me.afLookup.DataBindings.Count > 0 Then
        lBinding = Me.afLookup.DataBindings(0)
      End If

      ' Site.Container.Components passes every component on the design surface to the dialog; this
      ' needs the component to be sited, which it is in the designer.
      Using rsDesigner As New afGridLookup.afGridLookupDesigner(Nothing, Nothing, Nothing, 0, lBinding, Component.Site.Container.Components, Me.afLookup.Site.Name, False, True, False)
      rsDesigner.ShowDialog()

      If rsDesigner.DialogResult = DialogResult.OK Then
        ' RecordSource is cleared before RecordSourceXML is set, because the RecordSourceXML
        ' setter deserializes into RecordSource; reversing the order would wipe out the object
        ' just loaded.
        SetChildProperty("RecordSource", Nothing)
        SetChildProperty("RecordSourceXML", rsDesigner.RecordSource.ToXML)
        Me.afLookup.DataBindings.Clear()
        If rsDesigner.DataBinding IsNot Nothing Then
          Me.afLookup.DataBindings.Add(rsDesigner.DataBinding)
        End If
        ' Renaming through the descriptor lets the designer apply the new name to the component's
        ' site.
        SetProperty("Name", rsDesigner.ControlName)
        SetProperty("Text", "")
        ' The dialog's Rows value becomes the popup height.
        SetChildProperty("PopUpHeight", rsDesigner.Rows)
        SetChildProperty("PopUpWidth", rsDesigner.PopUpWidth)
        SetChildProperty("ValueMember", rsDesigner.ValueMember)
        SetChildProperty("ForceReloadPopup", rsDesigner.ForcePopupReload)
      End If
      End Using
    End Sub

#Region "component properties delegates"
    Private ReadOnly Property afLookup() As DevExpress.XtraEditors.ComboBoxEdit
      Get
        ' A component that is not a ComboBoxEdit makes this cast throw an InvalidCastException.
        Return CType(MyBase.Component, DevExpress.XtraEditors.ComboBoxEdit)
      End Get
    End Property

    Private Sub SetProperty(ByVal propertyName As String, ByVal value As Object)
      ' propertyName must name an existing property of the control, or there is no descriptor to
      ' set.
      Dim p As PropertyDescriptor = TypeDescriptor.GetProperties(Me.afLookup)(propertyName)
      p.SetValue(Me.afLookup, value)
    End Sub

    Private Sub SetChildProperty(ByVal propertyName As String, ByVal value As Object)

      ' Looks the name up among the child properties of the control's Properties object, and the
      ' value is then set on that object rather than on the control.
      Dim p As PropertyDescriptor = TypeDescriptor.GetProperties(Me.afLookup)("Properties").GetChildProperties()(propertyName)
      p.SetValue(Me.afLookup.Properties, value)
    End Sub

    Private Function GetCategory(ByVal source As Object, ByVal propertyName As String) As String
      Dim pry As System.Reflection.PropertyInfo = source.GetType().GetProperty(propertyName)
      Dim attrs As Object() = pry.GetCustomAttributes(GetType(CategoryAttribute), False)
      If attrs.Length = 0 Then Return Nothing
      Dim attr As CategoryAttribute = CType(attrs(0), CategoryAttribute)
      If attr Is Nothing Then Return Nothing

      Return attr.Category

    End Function

    Private Function GetDescription(ByVal source As Object, ByVal propertyName As String) As String
      Dim pry As System.Reflection.PropertyInfo = source.GetType().GetProperty(propertyName)
      Dim attrs As Object() = pry.GetCustomAttributes(GetType(DescriptionAttribute), False)
      If attrs.Length = 0 Then Return Nothing
      Dim attr As DescriptionAttribute = CType(attrs(0), DescriptionAttribute)
      If attr Is Nothing Then Return Nothing

      Return attr.Description

    End Function
#End Region

  End Class
End Namespace
