' Adds a designer smart-tag panel to afFileHandler. The designer's ActionLists hands out an action
' list bound to the designed component. That list caches the component's property descriptors in
' its constructor and routes each panel edit through them, so the designer host is told of the
' change instead of the value being set directly. The panel offers three properties and a dock
' toggle.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

Namespace Controls.Utils
Public Class afFileHandlerSmartTagDesigner
    Inherits ParentControlDesigner

    Public Overrides ReadOnly Property ActionLists() As System.ComponentModel.Design.DesignerActionListCollection
        Get
            Dim al As New DesignerActionListCollection
            ' A new list is built on each request, and each one wraps the same component.
            al.Add(New afFileHandlerSmartTagDesignerActionList(Me.Component))
            Return al
        End Get
    End Property
End Class


Public Class afFileHandlerSmartTagDesignerActionList
    Inherits DesignerActionList

    ''' <summary>
    ''' Filled once in the constructor, and every setter below relies on it, so it must be set
    ''' before any panel edit reaches this list.
    ''' </summary>
    Private gProperties As PropertyDescriptorCollection
    Private ReadOnly Property afFileHandler() As afFileHandler
        Get
            Return Me.Component
        End Get
    End Property
    Private gGrid As Braletix.Win.Controls.afGrid
    Private gGridView As Braletix.Win.Controls.Utils.afGrid.afGridView

    <System.ComponentModel.AttributeProvider("System.ComponentModel.IListSource")> _
    Public Property BoundSource() As Object
        Get
            Return gProperties.Find("BoundSource", False).GetValue(afFileHandler)
        End Get
        Set(ByVal value As Object)
            gProperties.Find("BoundSource", False).SetValue(afFileHandler, value)
        End Set
    End Property

    Public Property EnablePopupMenu() As Boolean
        Get
            ' Reads go straight to the control, while the setter goes through the descriptor so
            ' the designer records the change.
            Return afFileHandler.EnablePopupMenu
        End Get
        Set(ByVal value As Boolean)
            gProperties.Find("EnablePopupMenu", False).SetValue(afFileHandler, value)
        End Set
    End Property

    Public Property ShowMenuBar() As Boolean
        Get
            Return afFileHandler.ShowMenuBar
        End Get
        Set(ByVal value As Boolean)
            gProperties.Find("ShowMenuBar", False).SetValue(afFileHandler, value)
        End Set
    End Property

    Public Sub New(ByVal component As System.ComponentModel.IComponent)
        MyBase.New(component)
        gProperties = TypeDescriptor.GetProperties(afFileHandler)
        ' Keeps the panel from opening on its own when the component is added.
        Me.AutoShow = False
    End Sub

    Public Overrides Function GetSortedActionItems() As System.ComponentModel.Design.DesignerActionItemCollection
        Dim acl As New DesignerActionItemCollection
        ' The first argument of each item must match a public property name of this list, because
        ' the panel binds to it by name.
        acl.Add(New DesignerActionPropertyItem("BoundSource", "Bound Source"))
        acl.Add(New DesignerActionPropertyItem("EnablePopupMenu", "Enable PopupMenu"))
        acl.Add(New DesignerActionPropertyItem("ShowMenuBar", "Show MenuBar"))
        acl.Add(New DesignerActionMethodItem(Me, "DockInParent", "Dock/Undock In Parent Control"))
        Return acl
    End Function

    Private Sub DockInParent()
        ' Toggles the dock style: an undocked control fills its parent, and any other dock style,
        ' Top included, is reset to None.
        If Me.afFileHandler.Dock = DockStyle.None Then
            gProperties.Find("Dock", False).SetValue(afFileHandler, DockStyle.Fill)
        Else
            gProperties.Find("Dock", False).SetValue(afFileHandler, DockStyle.None)
        End If
    End Sub

    Private Sub DestroyComponent(ByVal pHost As IDesignerHost)
        For Each ctrl As Object In pHost.Container.Components
            ' Matches on both type and name to find this component among all of the host's
            ' components, and destroys only the first match.
            If TypeOf ctrl Is afFileHandler AndAlso ctrl.Name = Me.afFileHandler.Name Then
                pHost.DestroyComponent(ctrl)
                Exit For
            End If
        Next
    End Sub

    Private Function GetParentControl(ByVal pHost As IDesignerHost) As Windows.Forms.Control
        ' Falls back to the host's first component when no afFileHandler with this name is found.
        Dim mParent As Windows.Forms.Control = pHost.Container.Components(0)
        For Each ctrl As Object In pHost.Container.Components
            If TypeOf ctrl Is afFileHandler AndAlso ctrl.Name = Me.afFileHandler.Name Then
                mParent = CType(ctrl, DevExpress.XtraEditors.TextEdit).Parent
                Exit For
            End If
        Next
        Return mParent
    End Function
End Class
End Namespace
