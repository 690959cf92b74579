' Adds a smart-tag action to the afGridLookup control at design time. The control designer
' supplies one action list with a single item, "Show Lookup Designer", which calls
' RecordSourceBuilder by name. That method opens afGridLookupDesigner preloaded from the control's
' repository item. On OK it writes the results back through property descriptors, both to the
' nested Properties object and to the control's own Name and Text, and replaces the control's data
' bindings. The dialog is disposed whatever the result.
Imports System.ComponentModel
Imports DevExpress.XtraEditors.Registrator
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Repository

Imports Braletix.Win.Controls.Utils.afGridLookup

Namespace Controls.Utils.afGridLookup
    Public Class afGridLookupSmartTagDesigner
        Inherits System.Windows.Forms.Design.ControlDesigner

        Public Overrides ReadOnly Property ActionLists() As System.ComponentModel.Design.DesignerActionListCollection
            Get
                ' A new collection is built on each access, wrapping the designed component.
                Dim fActionLists As New System.ComponentModel.Design.DesignerActionListCollection
                fActionLists.Add(New afGridLookupSmartTagDesignerActionList(Me.Component))
                Return fActionLists
            End Get
        End Property
    End Class
    Public Class afGridLookupSmartTagDesignerActionList
        Inherits System.ComponentModel.Design.DesignerActionList

        Public Sub New(ByVal component As System.ComponentModel.IComponent)
            MyBase.New(component)

            ' False keeps the smart-tag panel from opening by itself when the control is placed.
            AutoShow = False
        End Sub

        Public Overrides Function GetSortedActionItems() As System.ComponentModel.Design.DesignerActionItemCollection
            Dim items As New System.ComponentModel.Design.DesignerActionItemCollection

            ' The item finds its method by the name "RecordSourceBuilder" through reflection, so
            ' renaming the method breaks the action.
            items.Add(New System.ComponentModel.Design.DesignerActionMethodItem(Me, _
                "RecordSourceBuilder", "Show Lookup Designer"))

            Return items
        End Function

        Public Sub RecordSourceBuilder()
            Dim fBinding As Binding = Nothing
            If afLookup.DataBindings.Count > 0 Then
                fBinding = afLookup.DataBindings(0)
            End If
            ' When XML is stored, the dialog gets a newly deserialized record source, so its edits
            ' reach the control only through the write-back below.
            Dim fFrm As New Controls.Utils.afGridLookup.afGridLookupDesigner(afLookup.Properties.LoadRecordSourceFromXML(), _
                                                       afLookup.Properties.ValueMember, _
                                                       afLookup.Properties.PopUpHeight, _
                                                       afLookup.Properties.PopUpWidth, _
                                                       fBinding, _
                                                       Component.Site.Container.Components, _
                                                       afLookup.Site.Name, _
                                                       afLookup.Properties.ForceReloadPopup, _
                                                       False, False)
            fFrm.ShowDialog()
            If fFrm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                ' Cleared before the XML is set because the XML setter rebuilds RecordSource; the
                ' reverse order would discard the new record source.
                SetChildProperty("RecordSource", Nothing)
                SetChildProperty("RecordSourceXML", fFrm.RecordSource.ToXML)
                SetChildProperty("ValueMember", fFrm.ValueMember)
                ' Bindings are always cleared; a new one is added only if the dialog returns one,
                ' so OK without a binding leaves the control unbound.
                afLookup.DataBindings.Clear()
                If Not fFrm.DataBinding Is Nothing Then
                    afLookup.DataBindings.Add(fFrm.DataBinding)
                End If
                SetChildProperty("PopUpHeight", fFrm.Rows)
                ' The control is renamed to the dialog's ControlName and its Text is blanked.
                SetProperty("Name", fFrm.ControlName)
                SetProperty("Text", "")
                SetChildProperty("PopUpWidth", fFrm.PopUpWidth)
                SetChildProperty("ForceReloadPopup", fFrm.ForcePopupReload)
            End If
            ' Disposed after either result, since ShowDialog does not dispose the form.
            fFrm.Dispose()

        End Sub

        ''' <summary>
        ''' Assumes the designed component is an afGridLookup; any other type makes the cast throw.
        ''' </summary>
        Private ReadOnly Property afLookup() As Controls.afGridLookup
            Get
                Return CType(Component, Controls.afGridLookup)
            End Get
        End Property

        Private Sub SetProperty(ByVal propertyName As String, ByVal value As Object)
            Dim descriptor As System.ComponentModel.PropertyDescriptor
            descriptor = TypeDescriptor.GetProperties(Me.afLookup)(propertyName)
            descriptor.SetValue(Me.afLookup, value)
        End Sub
        ''' <summary>
        ''' Finds the named child of the "Properties" descriptor and sets it on the repository item;
        ''' an unknown name yields Nothing and the SetValue call throws.
        ''' </summary>
        Private Sub SetChildProperty(ByVal propertyName As String, ByVal value As Object)
            Dim descriptor As System.ComponentModel.PropertyDescriptor
            descriptor = TypeDescriptor.GetProperties(Me.afLookup)("Properties").GetChildProperties()(propertyName)
            descriptor.SetValue(Me.afLookup.Properties, value)
        End Sub

        Private Function GetCategory(ByVal source As Object, _
        ByVal propertyName As String) As String
            Dim category As System.ComponentModel.CategoryAttribute
            Dim info As System.Reflection.PropertyInfo
            info = source.GetType().GetProperty(propertyName)
            ' Takes the first CategoryAttribute; a missing property or a property without the
            ' attribute throws before the Nothing check.
            category = CType(info.GetCustomAttributes( _
            GetType(System.ComponentModel.CategoryAttribute), False)(0), _
            System.ComponentModel.CategoryAttribute)
            If category Is Nothing Then
                Return Nothing
            Else
                Return category.Category
            End If
        End Function

        Private Function GetDescription(ByVal source As Object, _
        ByVal propertyName As String) As String
            Dim description As System.ComponentModel.DescriptionAttribute
            Dim info As System.Reflection.PropertyInfo

            info = source.GetType().GetProperty(propertyName)
            ' Same lookup pattern as GetCategory, for DescriptionAttribute.
            description = CType(info.GetCustomAttributes( _
            GetType(System.ComponentModel.DescriptionAttribute), False)(0), _
            System.ComponentModel.DescriptionAttribute)
            If description Is Nothing Then
                Return Nothing
            Else
                Return description.Description
            End If
        End Function
    End Class
End Namespace
