' A dialog wrapping AfFilterBuilder1 for editing a filter. The constructor seeds the builder with
' a view name, filter string and filter name. The OK handler copies the builder's results back
' into this form's properties before closing. Load replaces the title and button captions with
' localized text.
Imports Braletix.Win.Localization
Imports Braletix.Win.Forms

Namespace Controls.Utils.afDataNavigator
	Public Class EditFilter
		Inherits afDialog

#Region " Class Member Declarations "
		Dim gFilterString As String
		Dim gFilterName As String
		Dim gLocalizedFilterString As String
#End Region

		Public Property FilterString As String
			Get
				Return gFilterString
			End Get
			Set(ByVal Value As String)
				gFilterString = Value
			End Set
		End Property

		Public ReadOnly Property LocalizedFilterString As String
			Get
				Return gLocalizedFilterString
			End Get
		End Property


		Public Property FilterName As String
			Get
				Return gFilterName
			End Get
			Set(ByVal value As String)
				gFilterName = value
			End Set
		End Property


		Friend Sub New(ByVal pViewName As String, ByVal pFilterString As String, ByVal pFilterName As String)
			' This call is required by the Windows Form Designer.
			InitializeComponent()

			' Add any initialization after the InitializeComponent() call.
			AfFilterBuilder1.ViewName = pViewName
			AfFilterBuilder1.FilterString = pFilterString
			AfFilterBuilder1.FilterName = pFilterName
			' FilterName is seeded here, so a cancelled dialog still reports the incoming name.
			' FilterString and LocalizedFilterString stay Nothing until OK is pressed.
			FilterName = pFilterName
		End Sub

		Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
			DialogResult = DialogResult.OK
			' The results are read from the builder only on OK, so edits made before Cancel never
			' reach these properties.
			gFilterString = AfFilterBuilder1.FilterString
			gLocalizedFilterString = AfFilterBuilder1.LocalizedFilterString

			' An unsaved filter reports an empty FilterName, so a caller sees a name only when the
			' builder has saved the filter.
			If Not AfFilterBuilder1.IsFilterSaved Then
				FilterName = ""
			Else
				FilterName = AfFilterBuilder1.FilterName
			End If


			Me.Close()

		End Sub

		Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
			DialogResult = DialogResult.Cancel
			Me.Close()
		End Sub

		Private Sub EditFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
			Me.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afDataNavigator_EditFilter_Title)
			Me.OK_Button.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_OK)
			Me.Cancel_Button.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Cancel)
		End Sub

	End Class
End Namespace
