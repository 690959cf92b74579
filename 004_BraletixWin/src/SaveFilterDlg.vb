''' <summary>
''' Asks for the name of a filter to save and whether it applies in every domain. OK leaves them
''' in gFilterName and gCrossDomain; Cancel empties gFilterName.
''' </summary>
Public Class SaveFilterDlg
    Inherits Forms.afDialog

    ''' <summary>
    ''' Works both ways. It is copied into the text box each time the form is shown and written
    ''' back, trimmed, on OK. It ends up empty after any close that is not OK.
    ''' </summary>
    Public gFilterName As String = ""
    ''' <summary>
    ''' Also works both ways, through the check box. Cancel does not reset it, so the caller's value
    ''' survives a cancelled dialog.
    ''' </summary>
    Public gCrossDomain As Boolean

    Private cInfo As DevExpress.XtraEditors.LabelControl
    Private cName As DevExpress.XtraEditors.TextEdit
    Private cCrossDomain As DevExpress.XtraEditors.CheckEdit
    ''' <summary>
    ''' WithEvents is needed for the Handles clauses on the buttons below.
    ''' </summary>
    Private WithEvents cOK As DevExpress.XtraEditors.SimpleButton
    Private WithEvents cCancel As DevExpress.XtraEditors.SimpleButton

    Public Sub New()
        MyBase.New()
        cInfo = New DevExpress.XtraEditors.LabelControl
        cName = New DevExpress.XtraEditors.TextEdit
        cCrossDomain = New DevExpress.XtraEditors.CheckEdit
        cOK = New DevExpress.XtraEditors.SimpleButton
        cCancel = New DevExpress.XtraEditors.SimpleButton
        Me.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afFilterBuilder_SaveDialogTitle)
        cInfo.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afFilterBuilder_SaveDialogEnterFilterName)
        cInfo.Location = New Point(12, 12)
        cName.Location = New Point(12, 34)
        cName.Size = New Size(296, 20)
        cCrossDomain.Properties.Caption = "Cross domain"
        cCrossDomain.Location = New Point(12, 62)
        cCrossDomain.Size = New Size(296, 20)
        cOK.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_OK)
        cOK.DialogResult = DialogResult.OK
        cOK.Location = New Point(152, 94)
        cCancel.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_Cancel)
        cCancel.DialogResult = DialogResult.Cancel
        cCancel.Location = New Point(233, 94)
        Me.Controls.AddRange(New Control() {cInfo, cName, cCrossDomain, cOK, cCancel})
        Me.AcceptButton = cOK
        Me.CancelButton = cCancel
        Me.ClientSize = New Size(320, 128)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Name = "SaveFilterDlg"
    End Sub

    ''' <summary>
    ''' Copying on Shown rather than in the constructor lets a caller set the fields after New and
    ''' before ShowDialog.
    ''' </summary>
    Private Sub SaveFilterDlg_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        cName.Text = gFilterName
        cCrossDomain.Checked = gCrossDomain
    End Sub

    Private Sub cOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cOK.Click
        ' Runs before the OK result closes the form. For example, "  Q1 " becomes "Q1". A name of
        ' only spaces becomes "", which a caller cannot tell apart from a cancel.
        gFilterName = cName.Text.Trim
        gCrossDomain = cCrossDomain.Checked
    End Sub

    ''' <summary>
    ''' Esc also arrives here, because CancelButton performs this button's click.
    ''' </summary>
    Private Sub cCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cCancel.Click
        gFilterName = ""
    End Sub

    Private Sub SaveFilterDlg_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Covers closing from the title bar, which raises no button click. Every close other than
        ' OK therefore leaves gFilterName empty.
        If Me.DialogResult <> DialogResult.OK Then gFilterName = ""
    End Sub
End Class
