' Lookup edit control whose Properties are the afLookupEditRepositoryItem defined elsewhere in
' this program, registered under the same editor name. Ctrl+Delete clears the value to an empty
' string, which that item's lookup skips.
Imports DevExpress.XtraEditors.Registrator
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Drawing
Imports DevExpress.XtraEditors.ViewInfo
Imports System.ComponentModel
Imports DevExpress.XtraEditors.Controls
Imports Braletix.Win.Controls.Utils.afGrid
Imports Braletix.Win.Controls.Utils.afBandedGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList

Namespace Controls
Public Class afLookupEdit
	Inherits DevExpress.XtraEditors.LookUpEdit

	Shared Sub New()
		Utils.afLookupEdit.afLookupEditRepositoryItem.RegisterCustomEdit()
	End Sub

	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Must equal CustomPopupEditName, the name the editor was registered under.
	''' </summary>
	Public Overrides ReadOnly Property EditorTypeName() As String
		Get
			Return "afLookupEdit"
		End Get
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
	Public Shadows ReadOnly Property Properties() As Utils.afLookupEdit.afLookupEditRepositoryItem
		Get
			' Gives Nothing if the base properties are of another type.
			Return TryCast(MyBase.Properties, Utils.afLookupEdit.afLookupEditRepositoryItem)
		End Get
	End Property

	Private Sub afLookupEdit_ProcessKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		' An empty string, not Nothing, so RaiseEditValueChangedCore still runs its base event but
		' skips the table lookup.
		If e.Control = True And e.KeyCode = Keys.Delete Then
			Me.EditValue = ""
		End If
	End Sub

End Class
End Namespace
