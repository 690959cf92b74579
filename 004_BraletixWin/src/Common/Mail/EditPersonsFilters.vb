' On load, sets the form's name and caption to the localized edit-filters string, then refreshes
' the filter builder so it redraws.
Imports Braletix.Win.Localization

Namespace Common.Mail
Public Class EditPersonsFilters
    Private Sub EditPersonsFilters_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Name = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_EditFilters)
        Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_EditFilters)
        AfFilterBuilder1.Refresh()
    End Sub
End Class
End Namespace
