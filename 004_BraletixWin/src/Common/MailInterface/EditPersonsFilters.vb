' Sets the dialog's name and title to the same localized "edit filters" text, then refreshes the
' filter builder so it shows the filter list.
Imports System.Data.SqlClient
Namespace Common.MailInterface
Public Class EditPersonsFilters
    Inherits Braletix.Win.Forms.afDialog

    '
    'Display the Filterlist
    '

    Private Sub EditPersonsFilters_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Name = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_Mail_EditFilters)
        Me.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_Mail_EditFilters)

        AfFilterBuilder1.Refresh()
    End Sub

End Class
End Namespace
