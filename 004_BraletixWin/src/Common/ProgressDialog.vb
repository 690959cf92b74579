Namespace Common
    ''' <summary>
    ''' The small "loading" window CR3 shows while a form, project or report opens.
    ''' </summary>
    Public Class ProgressDialog
        Inherits DevExpress.XtraEditors.XtraForm

        Private cLabel As DevExpress.XtraEditors.LabelControl
        Private cProgress As ProgressBar

        Public Sub New()
            MyBase.New()
            cLabel = New DevExpress.XtraEditors.LabelControl
            cProgress = New ProgressBar
            cLabel.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afStatusBar_Loading)
            cLabel.Location = New Point(12, 12)
            ' Marquee style animates on its own, so nothing has to set a Value while loading runs.
            cProgress.Style = ProgressBarStyle.Marquee
            cProgress.Location = New Point(12, 36)
            cProgress.Size = New Size(256, 16)
            Me.Controls.Add(cLabel)
            Me.Controls.Add(cProgress)
            ' The size fits the controls with even margins: the bar starts at x 12 and is 256
            ' wide, leaving 12 on the right of 280; it ends at y 52, leaving 12 below 64.
            Me.ClientSize = New Size(280, 64)
            Me.FormBorderStyle = FormBorderStyle.None
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ShowInTaskbar = False
            ' With no border and no taskbar entry, TopMost keeps the dialog above the opening
            ' window.
            Me.TopMost = True
            Me.Name = "ProgressDialog"
        End Sub
    End Class
End Namespace
