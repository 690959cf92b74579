' Design-time designer for the data object component that supplies its smart-tag action list and,
' when the component is sited on a form designer, gives it a reference to the root form.
Option Strict On
Option Explicit On 
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Namespace Data.Utils

   Public Class afDataObjectDesigner
      Inherits System.ComponentModel.Design.ComponentDesigner

      Public Overrides ReadOnly Property ActionLists() As System.ComponentModel.Design.DesignerActionListCollection
         Get
            Dim pItems As New System.ComponentModel.Design.DesignerActionListCollection()
            pItems.Add(New afDataObjectDesignerActionList(Me.Component))
            Return pItems
         End Get
      End Property

      Public Overrides Sub Initialize(ByVal component As System.ComponentModel.IComponent)
         MyBase.Initialize(component)
         ' If there is no designer host, the root is not a Form, or the component lacks the
         ' parent-form interface, the cast or call throws and is ignored, leaving Parent unset.
         Try
            Dim pDesignerHost As IDesignerHost = CType(Me.GetService(GetType(IDesignerHost)), IDesignerHost)
            Dim pForm As Form = CType(pDesignerHost.RootComponent, Form)

            If (Not (pForm Is Nothing)) Then
               Dim pfadc As IafDataobjectParentFormContainer = CType(Me.Component, IafDataobjectParentFormContainer)
               pfadc.Parent = pForm
            End If
         Catch
         End Try
      End Sub

   End Class

End Namespace
