' Lets the signed-in user change their login password in a dialog. The load handler fills every
' caption from the active localizer. The button checks the typed passwords against the session
' user, changes the SQL password, then updates the session and closes with OK.
Imports Braletix.Common.Data
Imports Braletix.Common
Imports Braletix.Win.Localization
Imports DevExpress.XtraEditors

Public Class ChangePassword

    Private Sub cChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cChangePassword.Click
        ChangeLoginPassword()
    End Sub

    Sub ChangeLoginPassword()
        ' A wrong old password shows a message and keeps the dialog open.
        If cOldPassword.Text <> UserSession.User.Password Then
            XtraMessageBox.Show(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangePassword_IncorrectOldPassword))
            Exit Sub
        End If
        ' The new password and its confirmation must match exactly; on a mismatch, focus returns
        ' to the new password box.
        If cNewPassword.Text <> cConfirmPassword.Text Then
            XtraMessageBox.Show(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangePassword_PasswordsDoesNotMatch))
            cNewPassword.Focus()
            Exit Sub
        End If
        Try
            ' The server change runs first, so if it throws, the session password stays unchanged.
            afAccessLayer.ChangeSqlPassword(cNewPassword.Text)
            UserSession.User.Password = cNewPassword.Text
            ' update all AccessLayers
            afSqlAccessLayer.ConnectionString = UserSession.ConnectionString
        Catch ex As Exception
            ' After a failure, the dialog stays open with no DialogResult set.
            CR3.HandleException(ex)
            Exit Sub
        End Try
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub ChangePassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangePassword_Title)
        lblOldPassword.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangePassword_OldPassword)
        lblNewPassword.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangePassword_NewPassword)
        LblConfirmPassword.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangePassword_ConfirmPassword)

        cChangePassword.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_OK)
        cCancel.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Cancel)

    End Sub
End Class
