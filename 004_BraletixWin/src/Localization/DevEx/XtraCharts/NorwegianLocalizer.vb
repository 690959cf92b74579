' Supplies chart texts, but its Select Case has no cases, so every id gets the base localizer's
' text unchanged.
Namespace Localization.DevEx.XtraCharts
	Public Class NorwegianLocalizer
		Inherits DevExpress.XtraCharts.Localization.ChartLocalizer

		Public Overrides Function GetLocalizedString(ByVal id As DevExpress.XtraCharts.Localization.ChartStringId) As String
			Select Case id
			End Select

			Return MyBase.GetLocalizedString(id)
		End Function
	End Class
End Namespace
