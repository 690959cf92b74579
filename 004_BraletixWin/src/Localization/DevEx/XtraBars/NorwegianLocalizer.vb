' Supplies bar texts through an override whose empty Select Case sends every id to the base
' localizer unchanged.
Namespace Localization.DevEx.XtraBars
	Public Class NorwegianLocalizer
		Inherits DevExpress.XtraBars.Localization.BarLocalizer

		Public Overrides Function GetLocalizedString(ByVal id As DevExpress.XtraBars.Localization.BarString) As String
			Select Case id
			End Select

			Return MyBase.GetLocalizedString(id)
		End Function
	End Class
End Namespace
