' Lets the user pick a mail recipient from a contacts grid that can be filtered by a search text.
' On load, every visible caption and the window title are localized, and the grid gets focus. The
' search link, or Enter in the filter box, builds a filter clause and refreshes the contacts
' source. OK, a double-click on the grid, or Enter in the grid all confirm the dialog with
' DialogResult.OK; Cancel returns DialogResult.Cancel. The caller reads the chosen row after the
' dialog closes.
Imports Braletix.Win.Forms
Imports Braletix.Win.Localization
Namespace Common.Mail
Public Class AddressPicker

    Private Sub AddressPicker_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Lokalisierung:
        cCancel.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Cancel)
        cOk.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_OK)

        cContactsSearch.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_ApplyFilter)
        LabelControl1.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_FilterFor)

        colFirstName.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_FirstName)
        colLastName.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_LastName)
        colEMailAddress.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_EmailAddress)
        colCompany.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Company)

        ' Several domain columns share one caption text, while colDomain2 gets the
        ' distribution-list caption.
        colDomain.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangeDomain_DomainColumnCaption)
        colDomain1.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangeDomain_DomainColumnCaption)
        colDomain2.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_DistributionLists)
        colDomainGroup.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_DomainGroup)
        colDomain3.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangeDomain_DomainColumnCaption)
        AfGridColumn1.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_FirstName)
        AfGridColumn2.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_LastName)
        AfGridColumn3.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_EmailAddress)

        Me.Name = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_AddressPicker)
        Me.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_SelectRecipient)

        ' Focusing the grid means an immediate Enter goes to cContactsMembersGrid_KeyDown and
        ' confirms the current row.
        cContactsMembersGrid.Focus()
    End Sub

    Public Sub cContactsSearch_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cContactsSearch.LinkClicked
        Try
            ' Single quotes in the filter text are doubled so they stay inside the LIKE literal,
            ' so O'Neil becomes '%O''Neil%'. An empty or Nothing EditValue converts to an empty
            ' string, giving LIKE '%%', which matches every non-null SearchColumn. Rows also need
            ' an EmailAddress containing @.
            stbx_Mail_Contacts.RecordSource.WhereClause = _
            "SearchColumn LIKE '%" & Convert.ToString(cContactsFilterForTxt.EditValue).Replace("'", "''") & "%' AND EmailAddress IS NOT NULL AND EmailAddress LIKE '%@%'"
            ' The new WhereClause takes effect only once the data source is refreshed.
            stbx_Mail_Contacts.RefreshDataSource()
        Catch ex As Exception
            ' Any failure from building the clause or refreshing is shown to the user and the
            ' dialog stays open.
            DevExpress.XtraEditors.XtraMessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub cOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cContactsMembersGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cContactsMembersGrid.DoubleClick
        ' The arguments are passed as Nothing because cOk_Click does not read them.
        cOk_Click(Nothing, Nothing)
    End Sub

    Private Sub cContactsMembersGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cContactsMembersGrid.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            cOk_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cContactsFilterForTxt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cContactsFilterForTxt.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' This reuses the search handler, which ignores its arguments, so Enter filters the
            ' same way as clicking the link.
            cContactsSearch_LinkClicked(Nothing, Nothing)
        End If
    End Sub

End Class
End Namespace
